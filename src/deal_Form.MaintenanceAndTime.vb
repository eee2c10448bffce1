' Holds maintenance handlers for the order form: reading an input-analysis text file into
' fncGetFtPositionlist2, picking evaluation paths and building evaluation_day.txt plus copies of
' AUTO_DEAL_SUCCESS_* files under apppath's Evaluation folder, switching which of three response
' boxes is visible, and querying an NTP server over UDP. The NTP path runs getButton_Click, then
' MyCreatePacket (which stamps the send time with MyTimeNow), then the send and receive, then
' MyAnalyze (which computes delay and offset and may set the system clock), and finally MyPrint.
' MyTimeNow and MyTimeString share one epoch literal and use seconds as Double, so local and
' server timestamps compare directly. Form-level state such as EvaluationPath,
' EvaluationSystemName and the pass-check flags links the evaluation handlers.
Imports System.Net
Imports System.Net.Sockets

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

#Region "NTP SERVER付随情報"

#End Region


    ''' <summary>
    ''' Opens the help file named by lpszHelp through WinHelp, owned by this form's window handle,
    ''' with command 11 and data 0.
    ''' </summary>
    Private Sub help_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles help_Command.Click
        Call WinHelp(Me.Handle.ToInt32, lpszHelp, 11, 0)
    End Sub

    ''' <summary>
    ''' Reads the whole file named in testfile_Text into one string and passes it to
    ''' fncGetFtPositionlist2, whose result replaces Requestlistcount. The button is disabled while
    ''' this runs and enabled again at the end.
    ''' </summary>
    Private Sub InputAnalysis_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InputAnalysis_Command.Click

        Dim Request(100000) As Byte  'MainFtPing.ktsラインの配列
        Dim Response(100000) As Byte  'MainFtPing.ktsラインの配列


        Dim i As Integer

        Dim FNo As Integer  '入力解析のFileNo
        Dim FilePath As String
        'テキストファイルを読込む初期値
        Dim ReadTextData As String
        Dim strs(16) As String
        Dim strs2(16) As String
        Dim strs3(16) As String

        InputAnalysis_Command.Enabled = False

        ' FreeFile must be called before FileOpen so the number is not already used by another
        ' open file.
        FNo = FreeFile()  ' FNoに使用していないファイル番号を代入

        FilePath = testfile_Text.Text    '入力解析ファイルの設定

        'テキストファイルを読込む初期値の設定
        ReadTextData = ""

        ' Dir$ returns "" for a missing file. And does not short-circuit, so both tests always
        ' run. An empty or missing path skips the read and leaves Requestlistcount unchanged.
        If Dir$(FilePath) <> "" And FilePath <> "" Then

            i = 0

            ' ファイルを開く
            FileOpen(FNo, FilePath, OpenMode.Input, OpenAccess.Read)

            ' Appends one character per pass until EOF, so i ends equal to the number of
            ' characters read.
            Do While Not EOF(FNo)
                '１文字ずつ読み込んでいく
                ReadTextData = ReadTextData & InputString(FNo, 1)
                i = i + 1
            Loop

            ' ファイルを閉じる
            FileClose(FNo)


            Dim LoginAnalysis As String = ""
            Dim strs4 As String = ""
            Dim strs5 As String = ""
            Dim strs6 As String = ""
            Dim strs7 As String = ""
            Dim strs8 As String = ""
            Dim strs9 As String = ""
            Dim AVZNO As String = ""
            Dim strs10 As String = ""
            Dim strs11 As String = ""
            Dim strs12 As String = ""
            Dim strs13 As String = ""
            Dim strs14 As String = ""
            Dim strs15 As String = ""
            Dim strs16 As String = ""
            Dim DealRequestData As String = ""
            Dim strs17 As String = ""
            Dim strs18 As String = ""
            Dim strs19 As String = ""
            Dim strs20 As String = ""
            Dim strs21 As String = ""
            Dim strs22 As String = ""
            Dim strs23 As String = ""
            Dim strs24 As String = ""
            Dim strs25 As String = ""
            Dim strs26 As String = ""
            Dim strs27 As String = ""
            Dim strs28 As String = ""
            Dim strs29 As String = ""
            Dim strs30 As String = ""
            Dim strs31 As String = ""
            Dim strs32 As String = ""
            Dim strs33 As String = ""
            Dim strs34 As String = ""
            Dim strs35 As String = ""
            Dim strs36 As String = ""
            Dim CalvafenDummyAddress As String = "1005"
            Dim NeedLoginSuccess As Boolean = True
            ' Requestlistcount is assigned only on this branch, so a failed file lookup keeps the
            ' previous count.
            Requestlistcount = fncGetFtPositionlist2(ReadTextData)
        Else
        End If

        ' Timer1 is enabled whether or not a file was read.
        Timer1.Enabled = True

        InputAnalysis_Command.Enabled = True

    End Sub

    ''' <summary>
    ''' Shows an open dialog for .txt or .html files, starting from the path already in the text
    ''' box. CommonDialogFileOk is cleared first, so a True left over from an earlier use cannot
    ''' copy a cancelled choice into the box.
    ''' </summary>
    Private Sub testfile_Text_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles testfile_Text.DoubleClick

        CommonDialogFileOk = False

        '初期表示するファイル一覧の種類をテキストファイルに指定
        OpenFileDialog1.Filter = "入力解析ファイル|*.txt;*.html"
        'タイトルを設定する
        OpenFileDialog1.Title = "入力解析ファイル"
        'テキストボックスに表示されるファイルのパスの既定のパス
        OpenFileDialog1.InitialDirectory = testfile_Text.Text
        'ダイアログを表示する
        OpenFileDialog1.ShowDialog()

        ' The selected name is copied only when CommonDialogFileOk is True after ShowDialog
        ' returns; the dialog's return value itself is not checked.
        If CommonDialogFileOk Then
            'OKボタンをクリックしたとき、選択したファイルのパスをテキストボックスに表示する
            testfile_Text.Text = OpenFileDialog1.FileName
        Else
            'キャンセルされた場合
        End If

    End Sub

    ''' <summary>
    ''' With exactly Ctrl+Shift held, a right click passes the path text to Agent_Speak and a left
    ''' click does nothing. Because the modifier test uses equality, also holding Alt matches
    ''' neither case.
    ''' </summary>
    Private Sub InputAnalysis_Command_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InputAnalysis_Command.MouseDown

        Dim pressedKeys As Keys = Control.ModifierKeys

        If pressedKeys = (Keys.Control Or Keys.Shift) Then

            If e.Button = Windows.Forms.MouseButtons.Right Then

                Agent_Speak(testfile_Text.Text)
            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            End If

        End If
    End Sub

    ''' <summary>
    ''' Acts only on a right click while one of the three pass-check flags is True. When
    ''' TickDataSimulationLogin is True or LoginSuccess is False, Ctrl+Shift picks a path and system
    ''' name and then shows analysisday_Form, Ctrl+Alt asks for an evaluation number for
    ''' calvafenevaluation, and Ctrl alone deletes evaluation_day.txt. In any other login state,
    ''' Ctrl alone still deletes the file, while every other key combination only shows the
    ''' logged-in warning.
    ''' </summary>
    Private Sub evaluation_Command_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles evaluation_Command.MouseDown

        Dim EvaluationSystemNameFileName As String  '評価するシステム名を保持するファイル名
        Dim EvaluationSystemNumber As String  '評価するシステム番号
        Dim EvaluationDayFileName As String  '評価する日付を保持するファイル名
        Dim fbd As New FolderBrowserDialog

        If administratorpasscheck = True Or calvafenpasscheck = True Or analysisandtrialpasscheck = True Then
            ' いずれかのパスの入力判定が真の場合

            If e.Button = Windows.Forms.MouseButtons.Right Then  ' マウス押下が右押下の場合

                If TickDataSimulationLogin = True Or LoginSuccess = False Then  ' ティックデータのみシュミレーションのログイン判定が真、またはログインしていない場合

                    If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then

                        fbd.Description = "評価するシステムファイルがあるパスを指定して下さい。" & vbCrLf & "標準のパスは" & EvaluationPath & "です。"
                        'ルートフォルダを指定する
                        fbd.RootFolder = Environment.SpecialFolder.Desktop
                        '初期選択するフォルダを指定する
                        fbd.SelectedPath = EvaluationPath

                        'ユーザーが新しいフォルダを作成するボタンを表示する
                        fbd.ShowNewFolderButton = True

                        ' When Intargetpath is True, the path is typed rather than browsed, and it
                        ' is used exactly as typed. "C:\Eval" without a trailing "\" would give
                        ' the file name "C:\Evalevaluation_day.txt".
                        If Intargetpath = True Then   ' 検証・試用者パスの入力判定を保持するフラグがTrueなら、

                            EvaluationPath = InputBox("評価するシステムファイルがあるパスを入力して下さい。", "株てくおーと（評価システムパス）", EvaluationPath)

                            EvaluationDayFileName = EvaluationPath & "evaluation_day.txt"   '評価する日付を保持するファイル名の設定

                            EvaluationSystemName = InputBox("評価するシステム名を入力して下さい。", "株てくおーと（評価システム名）", EvaluationSystemName)

                            ' analysisday_Form is modal, so the existence check below runs only
                            ' after it closes. The message appears only if that form left
                            ' evaluation_day.txt in place.
                            analysisday_Form.ShowDialog()

                            If Dir$(EvaluationDayFileName) <> "" Then   '取得した値が存在すれば
                                MsgBox("システム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
                            Else
                            End If

                            ' Clearing the flag sends the next Ctrl+Shift right click to the
                            ' folder dialog branch.
                            Intargetpath = False  ' 検証・試用者パスの入力判定を保持するフラグをFalse

                        Else

                            'ダイアログボックスを表示する
                            If fbd.ShowDialog(Me) = DialogResult.OK Then
                                '選択されたディレクトリを取得する
                                If Strings.Right(fbd.SelectedPath, 1) = "\" Then
                                    ' A trailing "\" is guaranteed so the file name can be
                                    ' appended directly. "D:\Eval" becomes "D:\Eval\", while a
                                    ' drive root such as "C:\" already ends with "\" and is kept
                                    ' unchanged.
                                    EvaluationPath = fbd.SelectedPath
                                Else
                                    EvaluationPath = fbd.SelectedPath & "\"
                                End If

                                EvaluationDayFileName = EvaluationPath & "evaluation_day.txt"   '評価する日付を保持するファイル名の設定

                                EvaluationSystemName = InputBox("評価するシステム名を入力して下さい。", "株てくおーと（評価システム名）", EvaluationSystemName)

                                analysisday_Form.ShowDialog()

                                If Dir$(EvaluationDayFileName) <> "" Then   '取得した値が存在すれば
                                    MsgBox("システム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
                                Else
                                End If

                            Else
                            End If

                        End If

                    Else

                        If Control.ModifierKeys = (Keys.Control Or Keys.Alt) Then

                            EvaluationSystemNumber = InputBox("評価するシステムの番号を入力して下さい。" & vbCrLf & "１：指定日の週間システム評価" & vbCrLf & "２：指定日の月間システム評価" & vbCrLf & "３：指定日の年間システム評価" & vbCrLf & "４：指定日の前年年間システム評価" & vbCrLf & "５：指定日から今日までのシステム評価", "株てくおーと（評価システム番号）", "")

                            ' Cancelling the InputBox returns "", which fails IsNumeric and shows
                            ' the warning. "2.5" passes, and CInt rounds it to 2. Any number
                            ' outside 1 to 5 reaches calvafenevaluation's last branch, which
                            ' evaluates the picked day alone.
                            If IsNumeric(EvaluationSystemNumber) = True Then
                                calvafenevaluation(CInt(EvaluationSystemNumber))
                            Else
                                MsgBox("評価するシステムの番号が入力されていません。", MsgBoxStyle.Exclamation, "株てくおーと（システム評価番号）")
                            End If

                        Else

                            If Control.ModifierKeys = Keys.Control Then

                                ' The name is rebuilt here from the current EvaluationPath,
                                ' because this branch has not set it.
                                EvaluationDayFileName = EvaluationPath & "evaluation_day.txt"

                                If Dir$(EvaluationDayFileName) <> "" Then   '取得した値が存在すれば
                                    System.IO.File.Delete(EvaluationDayFileName)
                                Else
                                End If

                                ' Clearing the name together with the file resets the evaluation
                                ' selection.
                                EvaluationSystemName = ""

                            Else

                            End If

                        End If
                    End If
                Else

                    ' Deleting stays allowed while logged in; only creating the file is refused.
                    If Control.ModifierKeys = Keys.Control Then

                        EvaluationDayFileName = EvaluationPath & "evaluation_day.txt"   '評価する日付を保持するファイル名の設定

                        If Dir$(EvaluationDayFileName) <> "" Then   '取得した値が存在すれば
                            System.IO.File.Delete(EvaluationDayFileName)
                        Else
                        End If

                        EvaluationSystemName = ""

                    Else
                        MsgBox("ログイン中はシステム評価日付ファイルを作成できません。", MsgBoxStyle.Exclamation, "株てくおーと（システム評価）")

                    End If

                End If
            Else

            End If

        Else

        End If
    End Sub

    ''' <summary>
    ''' Empties or creates apppath's Evaluation folder and derives a FromDate to ToDate range from
    ''' DateTimePicker1 and dateid. It writes every non-Sunday day in the range to
    ''' evaluation_day.txt as yyyy/MM/dd. Then, for each month from the start month to the end
    ''' month, it copies matching AUTO_DEAL_SUCCESS files from old\yyyyMM\ and from apppath into
    ''' that folder. EvaluationPath and EvaluationSystemName are overwritten along the way.
    ''' </summary>
    Private Sub calvafenevaluation(ByVal dateid As Integer)
        Dim FromDate As Date   'システム評価開始時間
        Dim ToDate As Date   'システム評価終了時間
        Dim ToIcsDate As Date    '分析開始日付を保持する
        Dim files() As String
        Dim SourceFilePath As String   'コピー元ファイルのパス
        Dim CopyFilePath As String
        Dim PasteFilePath As String
        Dim PasteTargetPath As String
        Dim DestinationFilePath As String   'コピー先ファイルのパス
        Dim SplitCount As Short
        Dim strs2(10) As String
        Dim EvaluationDayFileName As String  '評価する日付を保持するファイル名

        ' This replaces any path chosen earlier in evaluation_Command_MouseDown.
        EvaluationPath = apppath & "Evaluation\"

        '指定されたフォルダのパスにフォルダが存在するか判断
        If System.IO.Directory.Exists(EvaluationPath) = True Then
            '指定されたパスのフォルダ以下のすべてのファイルのパスを取得する
            Dim fs2() As String = System.IO.Directory.GetFiles(EvaluationPath)

            '取得したすべてのファイルを順に処理
            For Each f2 As String In fs2
                'ファイルを削除
                System.IO.File.Delete(f2)
            Next
        Else
            ' The folder is created when missing. When it exists, only its top-level files are
            ' deleted, so copies from a previous run never mix with this one.
            System.IO.Directory.CreateDirectory(EvaluationPath)
        End If

        If dateid = 1 Then

            ' Week mode moves forward to the Sunday that ends the picked week. A Wednesday
            ' (DayOfWeek 3) gains 7 - 3 = 4 days, and a Sunday gains 0.
            ToDate = Me.DateTimePicker1.Value.AddDays(If(Me.DateTimePicker1.Value.DayOfWeek = DayOfWeek.Sunday, 0, 7 - Me.DateTimePicker1.Value.DayOfWeek))

            ' Clamping to Today keeps the range from reaching into future days.
            If ToDate > Today Then
                ToDate = Today
            End If

            ' Goes back to the Monday of ToDate's week. Sunday goes back 6 days, and a Thursday
            ' clamp (4) moves by 1 - 4 = -3 days.
            FromDate = ToDate.AddDays(If(ToDate.DayOfWeek = DayOfWeek.Sunday, -6, 1 - ToDate.DayOfWeek))

            EvaluationSystemName = FromDate.ToString("yyyy年MM月dd日") & "の週の全システム評価"

        Else
            If dateid = 2 Then

                ' DaysInMonth gives 28 to 31, so ToDate is the month's last day, for example the
                ' 29th in a leap-year February. It is then clamped to today for the current month.
                ToDate = New DateTime(Me.DateTimePicker1.Value.Year, Me.DateTimePicker1.Value.Month, DateTime.DaysInMonth(Me.DateTimePicker1.Value.Year, Me.DateTimePicker1.Value.Month))

                If ToDate > Today Then
                    ToDate = Today
                End If

                ' The month start is taken from the clamped ToDate, which stays in the picked
                ' month because both dates fall in it.
                FromDate = New DateTime(ToDate.Year, ToDate.Month, 1)

                EvaluationSystemName = FromDate.ToString("yyyy年MM月") & "の全システム評価"

            Else
                If dateid = 3 Then

                    ' Year mode runs from January 1 to December 31 of the picked year, or to today
                    ' when that year is the current one.
                    ToDate = New DateTime(Me.DateTimePicker1.Value.Year, 12, 31)

                    If ToDate > Today Then
                        ToDate = Today
                    End If

                    FromDate = New DateTime(ToDate.Year, 1, 1)

                    EvaluationSystemName = FromDate.ToString("yyyy年") & "の全システム評価"

                Else
                    If dateid = 4 Then

                        ' One year is subtracted from December 31 of the picked year, giving the
                        ' whole previous year. This branch applies no clamp.
                        ToDate = New DateTime(Me.DateTimePicker1.Value.Year, 12, 31)
                        ToDate = ToDate.AddYears(-1)
                        FromDate = New DateTime(ToDate.Year, 1, 1)

                        EvaluationSystemName = FromDate.ToString("yyyy年") & "の全システム評価"

                    Else
                        ' Runs from the picked day to today. A future pick is clamped, which
                        ' leaves a single day.
                        If dateid = 5 Then
                            ToDate = Today
                            ' The picked day at midnight, as ToDate, so the day loop reaches today.
                            FromDate = Me.DateTimePicker1.Value.Date

                            If FromDate > Today Then
                                FromDate = Today
                            End If

                            EvaluationSystemName = FromDate.ToString("yyyy年MM月dd日") & "から今日までの全システム評価"
                        Else
                            ' For any other id, the range is just the picked day, clamped, and the
                            ' name is cleared. If that day is a Sunday, the file is left empty.
                            ToDate = Me.DateTimePicker1.Value
                            If ToDate > Today Then
                                ToDate = Today
                            End If
                            FromDate = ToDate

                            EvaluationSystemName = ""
                        End If
                    End If
                End If
            End If
        End If

        ' The start is saved because the day loop below advances FromDate.
        ToIcsDate = FromDate
        EvaluationDayFileName = EvaluationPath & "evaluation_day.txt"   '評価する日付を保持するファイル名の設定

        ' EvaluationDayfileno is a form-level field that holds the number of the file opened next.
        EvaluationDayfileno = FreeFile()   '評価する日付を保持するファイルのFileNo
        '開く
        FileOpen(EvaluationDayfileno, EvaluationDayFileName, OpenMode.Output, OpenAccess.Write)

        '評価する日付を保持するファイルに日付を書く
        Do

            ' Sundays are skipped by the day of the week, so it works under any culture.
            If FromDate.DayOfWeek <> DayOfWeek.Sunday Then
                'ファイルに追記
                PrintLine(EvaluationDayfileno, FromDate.ToString("yyyy/MM/dd"))
            End If

            ' Do...Loop Until runs the body at least once, so a one-day range still writes that
            ' day. The loop stops once FromDate passes ToDate.
            FromDate = FromDate.AddDays(1)
        Loop Until FromDate > ToDate

        ' ファイルを閉じる
        FileClose(EvaluationDayfileno)

        ' Restarting at day 1 of the start month means AddMonths(1) never has to shorten a day
        ' such as the 31st.
        FromDate = CDate(ToIcsDate.ToString("yyyy/MM/01"))

        Do

            ' The monthly archive folder is apppath & "old\" followed by the six-digit year and
            ' month of FromDate.
            CopyFilePath = apppath & "old\" & FromDate.ToString("yyyyMM") & "\"
            PasteTargetPath = EvaluationPath

            ' The pattern matches on the year only, so in each month's folder every file for that
            ' year is copied. Four prefixes are tried: plain, SIMULATION, CALVAFENDUMMY_SIMULATION
            ' and TICKDATA_SIMULATION.
            PasteFilePath = "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                ' Sorting fixes the copy order. Since File.Copy overwrites, a later source with
                ' the same file name wins.
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    ' The destination name is strs2(SplitCount), as filled by token splitting the
                    ' source path on "\". strs2 has 11 slots.
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            ' Same copy step as above, for the SIMULATION prefix.
            PasteFilePath = "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            ' Same copy step, for the CALVAFENDUMMY_SIMULATION prefix.
            PasteFilePath = "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            ' Same copy step, for the TICKDATA_SIMULATION prefix.
            PasteFilePath = "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            ' The same four patterns are then applied to apppath itself. It is scanned again on
            ' every month pass, so the same files are copied repeatedly and simply overwritten.
            CopyFilePath = apppath
            PasteTargetPath = EvaluationPath
            PasteFilePath = "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            PasteFilePath = "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            PasteFilePath = "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            PasteFilePath = "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & FromDate.ToString("yyyy") & "*" & ".txt"

            If IO.Directory.Exists(CopyFilePath) = True Then
                files = IO.Directory.GetFiles(CopyFilePath, PasteFilePath)
                Array.Sort(Of String)(files)

                For Each SourceFilePath In files
                    Call token(SourceFilePath, "\", strs2, SplitCount)
                    DestinationFilePath = PasteTargetPath & "\" & strs2(SplitCount)
                    '処理が比較的遅い
                    IO.File.Copy(SourceFilePath, DestinationFilePath, True)
                Next SourceFilePath
            Else
            End If

            ' The month loop compares zero-padded yyyyMM strings, which order the same way as the
            ' numbers. It ends after ToDate's month has been copied.
            FromDate = FromDate.AddMonths(1)

        Loop Until FromDate.ToString("yyyyMM") > ToDate.ToString("yyyyMM")

        ' A confirmation is shown only for ids 1 to 4; id 5 and other ids finish without a
        ' message.
        If Dir$(EvaluationDayFileName) <> "" Then   '取得した値が存在すれば
            If dateid = 1 Then
                MsgBox("今週のシステム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
            Else
                If dateid = 2 Then
                    MsgBox("今月のシステム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
                Else
                    If dateid = 3 Then
                        MsgBox("今年のシステム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
                    Else
                        If dateid = 4 Then
                            MsgBox("前年のシステム評価日付ファイル" & vbCrLf & "（" & EvaluationDayFileName & "）" & vbCrLf & "を作成しました。", MsgBoxStyle.Information, "株てくおーと（システム評価ファイル作成）")
                        Else
                        End If
                    End If
                End If
            End If
        Else
        End If

    End Sub

    '******************************************************************************
    '    機能：_oHttpResponse_Option_0のCheckedChangedイベント
    '******************************************************************************
    Private Sub _oHttpResponse_Option_0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _oHttpResponse_Option_0.CheckedChanged
        ' Each option shows only its own response box. The handlers do not read Checked, so
        ' whichever handler fires last decides which box stays visible.
        _oHttpResponse_RichTextBox_0.Visible = True
        _oHttpResponse_RichTextBox_1.Visible = False
        _oHttpResponse_RichTextBox_2.Visible = False
    End Sub

    '******************************************************************************
    '    機能：_oHttpResponse_Option_1のCheckedChangedイベント
    '******************************************************************************
    Private Sub _oHttpResponse_Option_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _oHttpResponse_Option_1.CheckedChanged
        _oHttpResponse_RichTextBox_0.Visible = False
        _oHttpResponse_RichTextBox_1.Visible = True
        _oHttpResponse_RichTextBox_2.Visible = False
    End Sub

    '******************************************************************************
    '    機能：_oHttpResponse_Option_2のCheckedChangedイベント
    '******************************************************************************
    Private Sub _oHttpResponse_Option_2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _oHttpResponse_Option_2.CheckedChanged
        _oHttpResponse_RichTextBox_0.Visible = False
        _oHttpResponse_RichTextBox_1.Visible = False
        _oHttpResponse_RichTextBox_2.Visible = True
    End Sub

    ''' <summary>
    ''' With exactly Ctrl+Shift held, a right click on the form asks a yes/no question and stores
    ''' the answer in MaximizedContinue. A left click does nothing.
    ''' </summary>
    Private Sub deal_Form_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Dim pressedKeys As Keys = Control.ModifierKeys

        If pressedKeys = (Keys.Control Or Keys.Shift) Then

            If e.Button = Windows.Forms.MouseButtons.Left Then  ' マウス押下が左押下の場合

            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then ' マウス押下が右押下の場合

                If MsgBox("注文時フォームの最小化を継続しますか？", (vbInformation + vbYesNo), "株てくおーと") = MsgBoxResult.Yes Then

                    MaximizedContinue = True

                Else

                    MaximizedContinue = False

                End If
            End If
        End If
    End Sub

    '時刻を取得
    Private Sub getButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getButton.Click

        ' Sends one 48-byte request to UDP port 123 of the first IPv4 address for hostBox.Text and
        ' waits up to 5 seconds for the reply. Any failure lands in the Catch: a DNS error, no
        ' IPv4 address (Array.Find returns Nothing and the IPEndPoint constructor throws), or a
        ' receive timeout. The Catch closes the socket, enables the button again and prints a
        ' starred header with the message.
        Dim sock As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)

        Try
            ' The button stays disabled while the blocking calls run on the UI thread.
            Me.getButton.Enabled = False

            sock = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)

            ' timeout 5sec
            sock.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 5000)

            ' DNS名前解決する
            Dim ih As IPHostEntry = Dns.GetHostEntry(hostBox.Text)
            ' The socket is IPv4, so the first resolved IPv4 address is used.
            Dim ia As IPAddress = Array.Find(ih.AddressList, Function(a) a.AddressFamily = AddressFamily.InterNetwork)
            ' 123 is the well-known NTP port.
            Dim port As Integer = 123
            Dim ep As EndPoint = New IPEndPoint(ia, port)

            ' 送信
            Dim sbuf() As Byte = MyCreatePacket()
            ' The packet's transmit timestamp was taken inside MyCreatePacket, just before this
            ' send.
            sock.SendTo(sbuf, ep)

            ' 受信
            Dim rep As EndPoint = New IPEndPoint(IPAddress.Any, 0)
            ' The 256-byte buffer is larger than needed; MyAnalyze reads only the fixed header
            ' fields.
            Dim rbuf(255) As Byte
            ' ReceiveFrom blocks for at most the 5000 ms set above and then throws a
            ' SocketException, which the Catch reports.
            sock.ReceiveFrom(rbuf, rep)

            ' おおよその受信時刻
            Dim timestamp As Double = MyTimeNow()

            ' The local time taken right after the receive serves as the arrival timestamp in the
            ' offset calculation.
            Dim result As String = MyAnalyze(rbuf, timestamp)
            MyPrint("---------------------------- " & hostBox.Text)
            MyPrint(result)

            ' The socket is closed on the success path here, and in the Catch on failure.
            sock.Close()
            Me.getButton.Enabled = True

        Catch ex As Exception
            If IsNothing(sock) = False Then sock.Close()

            Me.getButton.Enabled = True

            MyPrint("******************************* " & hostBox.Text)
            MyPrint(ex.Message)
            MyPrint("")
        End Try
    End Sub
    'パケットの作成
    Public Function MyCreatePacket() As Byte()
        '48バイト分の領域を確保する
        Dim ntp As New NetDataClass(48)
        'LIとVNとモードをセットする

        Const Li As Integer = 0   ' LI=0 (00000000)
        ' The first byte packs LI into the top 2 bits, the version into the next 3 and the mode
        ' into the low 3. So 0*64 + 3*8 + 3 = 27, binary 00011011, which is a version 3 client
        ' request.
        Const Vn As Integer = 3   ' VN=3 (00011000)
        Const md As Integer = 3   ' MD=3 (00011011)

        '1バイト目  00011011 
        ntp.ByteData(0) = CByte(Li * 64 + Vn * 8 + md)

        '送信時刻をセットする
        ntp.Ufp64Data(NTP_TRANS_TIMESTAMP) = MyTimeNow()

        ' Only the transmit timestamp is filled. An NTP server echoes it back as the originate
        ' timestamp, which MyAnalyze reads as org_t.
        Return ntp.ByteData
    End Function
    '解析処理
    Public Function MyAnalyze(ByVal buf() As Byte, ByVal timestamp As Double) As String

        Dim sb As New System.Text.StringBuilder()
        ' NetDataClass wraps the received bytes. Ufp64Data at the NTP_* offsets is read as seconds
        ' on the same scale as MyTimeNow, so the values can be subtracted directly.
        Dim ntp As New NetDataClass(buf)

        ' LI  ----------------------------------------------------
        Dim LI As Integer = ntp.ByteData(0) \ 64
        ' LI is the top two bits of byte 0. 27 \ 64 gives 0, and any byte of 192 or more gives 3,
        ' meaning the server is unsynchronised. LI 0 adds no line.
        Select Case LI
            Case 1
                sb.Append("※うるう秒が挿入されます。本日最後の1分は61秒です。＠")
            Case 2
                sb.Append("※うるう秒が削除されます。本日最後の1分は59秒です。＠")
            Case 3
                sb.Append("※接続したサーバーは標準時計と同期していません。＠")
                sb.Append("　そのため、取得時刻は信頼できません。＠")
        End Select

        '誤差計算
        Dim org_t As Double = ntp.Ufp64Data(NTP_ORG_TIMESTAMP)
        Dim rcv_t As Double = ntp.Ufp64Data(NTP_RECV_TIMESTAMP)
        Dim xmt_t As Double = ntp.Ufp64Data(NTP_TRANS_TIMESTAMP)
        Dim dst_t As Double = timestamp

        sb.Append("●時計に関する情報＠")
        sb.AppendFormat("・受信した時刻データ　　 : {0}＠", MyTimeString(xmt_t))
        sb.AppendFormat("・その瞬間のあなたの時計 : {0}＠", MyTimeString(dst_t))
        '・遅延時間を計算する
        Dim delay As Double = (dst_t - org_t) - (rcv_t - xmt_t)
        sb.AppendFormat("・往復の経路による遅延時間は {0:F3}秒 でした。＠", delay)
        '・時計のずれを計算する
        Dim exahg As Double = ((rcv_t - org_t) + (xmt_t - dst_t)) / 2
        ' Below 0.0005 seconds, the offset would print as 0.000 at F3, so it is reported as an
        ' exact match.
        If Math.Abs(exahg) < 0.0005 Then
            sb.Append("・あなたの時計はピッタリ合っています。＠")
        Else
            If exahg >= 0 Then
                sb.AppendFormat("・あなたの時計は {0:F3}秒 遅れています。＠", exahg)
            Else
                sb.AppendFormat("・あなたの時計は {0:F3}秒 進んでいます。＠", -exahg)
            End If
        End If

        'Stratum  ----------------------------------------------------
        Dim st As Integer = ntp.ByteData(1)
        ' The clock is corrected only when the stratum is non-zero, LI is not 3 and the offset is
        ' at least 0.2 seconds. Assigning Today and TimeOfDay sets the system date and time, which
        ' can fail without the needed rights; that failure is caught and reported in the text.
        If st <> 0 And LI <> 3 And Math.Abs(exahg) >= 0.2 Then
            '時刻補正
            Try
                Dim DateNow As DateTime

                ' Adds the offset to the current local time. An offset of 0.5 moves the clock half
                ' a second forward. Time spent since the reply arrived is not counted.
                DateNow = Date.Now.AddSeconds(exahg)

                Today = DateNow
                TimeOfDay = DateNow
                sb.Append("※時計の補正をしました。＠")

            Catch ex As Exception
                sb.AppendFormat("※時計が変更できませんでした。{0}＠", ex.Message)

            End Try
        Else
            sb.Append("※時計の補正はしませんでした。＠")
        End If
        'サーバーについての情報を取得する
        sb.Append("●サーバーに関する情報＠")
        ' For stratum 0 and 1 the reference ID is shown as text. For 2 to 15 it is shown as an
        ' IPv4 address, but only when the reply's version is 3. Stratum 16 and above adds no
        ' server line.
        If st = 0 Then
            Dim s As String = ntp.TextData(NTP_REF_ID)
            sb.Append("・サーバーは正体不明です。（Stratum=0）＠")
            sb.AppendFormat("・参照ソースは ""{0}"" です。＠", s)
        ElseIf st = 1 Then
            Dim s As String = ntp.TextData(NTP_REF_ID)
            sb.Append("・プライマリサーバーです。（Stratum=1）＠")
            sb.AppendFormat("・参照ソースは ""{0}"" です。＠", s)
        ElseIf (st >= 2 And st <= 15) Then
            ' The version is bits 3 to 5 of byte 0. For 27, 27 \ 8 = 3, and 3 And 7 = 3.
            Dim VN As Integer = ((ntp.ByteData(0) \ 8) And 7)
            sb.AppendFormat("・上位サーバーを参照中。（Stratum={0}）＠", st)
            If VN = 3 Then
                '昔のバージョン(~3)の場合
                Dim s As System.Net.IPAddress = ntp.IPAddressData(NTP_REF_ID)
                sb.AppendFormat("・参照した上位サーバーは [{0}] です。＠", s)
            End If
        End If
        ' Offsets 16, 4 and 8 follow the standard NTP header layout: reference timestamp, root
        ' delay and root dispersion.
        Dim ref_t As Double = ntp.Ufp64Data(16)
        Dim rootdelay As Double = ntp.Sfp32Data(4)
        Dim rootdisp As Double = ntp.Ufp32Data(8)
        ' Sign-extends the precision byte. 236 Xor 128 = 108, and 108 - 128 = -20, which is about
        ' 0.00000095 seconds. 5 stays 5.
        Dim precision As Integer = (CInt(ntp.ByteData(3)) Xor 128) - 128
        sb.AppendFormat("・最新データの取得時刻 : {0}＠", MyTimeString(ref_t))
        sb.AppendFormat("・このサーバーの誤差は {0:F3}±{1:F3}秒です＠", rootdelay, rootdisp)
        sb.AppendFormat("・このサーバーの精度は {0:F10}秒（2の{1}乗秒）です。＠", Math.Pow(2.0, precision), precision)
        sb.AppendFormat("※システム時計の補正処理は終了しました。＠")

        Return sb.ToString()
    End Function
    'NTP基準時との差計算
    Public Function MyTimeNow() As Double
        ' Ticks are 100 ns units, so dividing by 1e7 gives seconds since the epoch literal. Using
        ' UtcNow keeps the result in UTC, as NTP timestamps are.
        Dim ticks As Long = DateTime.UtcNow.Ticks - #1/1/1900#.Ticks
        Return ticks / 1.0E+7
    End Function
    '計算後の時刻を文字に変換
    Public Function MyTimeString(ByVal timestamp As Double) As String
        ' Reverses MyTimeNow. The new DateTime has Kind Unspecified, which ToLocalTime treats as
        ' UTC, so the text is shown in local time.
        Dim ticks As Long = CLng(timestamp * 1.0E+7) + #1/1/1900#.Ticks
        Dim dt As New DateTime(ticks)
        Dim localDt As DateTime = dt.ToLocalTime()
        Return localDt.ToString("yyyy/MM/dd HH:mm:ss.fff")
    End Function
    '時刻表示
    Public Sub MyPrint(ByVal lines As String)
        ' Splitting on "＠" turns MyAnalyze's text into lines. The trailing "＠" yields a final
        ' empty piece, which appends a blank line.
        Dim lineList() As String = lines.Split("＠"c)

        For Each line As String In lineList
            If line.StartsWith("●") Then
                ' SelectionColor is set before AppendText so the appended line takes the colour:
                ' "●" lines are blue, "※" lines red and all other lines black. Output always goes
                ' to box 0, whichever option is selected.
                _oHttpResponse_RichTextBox_0.SelectionColor = Color.FromArgb(0, 0, 255)

            ElseIf line.StartsWith("※") Then
                _oHttpResponse_RichTextBox_0.SelectionColor = Color.FromArgb(255, 0, 0)

            Else
                _oHttpResponse_RichTextBox_0.SelectionColor = Color.FromArgb(0, 0, 0)

            End If

            _oHttpResponse_RichTextBox_0.AppendText(line + vbCrLf)
        Next

        ' Focus and ScrollToCaret bring the newly appended lines into view.
        _oHttpResponse_RichTextBox_0.Focus()
        _oHttpResponse_RichTextBox_0.ScrollToCaret()
    End Sub
End Class
