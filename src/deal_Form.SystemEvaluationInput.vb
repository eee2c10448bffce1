' Prepares a day's trade-result text file for the system-evaluation backtest, then loads its
' trades into the evaluation arrays. A second routine collects analysis items from a log into a
' dated CSV. GetSystemEvaluation first merges any pending "NEW_ONLY_DATA" lines into the day's
' file and archives a copy. It rewrites the pending file with today's 02:55–03:00 new trades that
' have no later matching close, and folds in the swing-trade file. It then parses each trade into
' per-code new and repayment slots (EvaluationCode, EvaluationNew, EvaluationRepayment) and into
' AUTO_DEAL_LIST, and these module-level arrays keep growing across calls. GetAnalysisSelectItem
' appends label rows and value rows per new-trade block.
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

#Region "評価用処理"

    'システム評価用バックテスト用_________
    '入力ファイルのコピー

    Private Sub GetSystemEvaluation(ByRef yyyymmdd As Date, ByRef file As String)

        Dim colCount, col3Count, col1Count, col2Count As Short
        Dim codedata As Integer
        Dim bai, bai2 As Decimal
        Dim outfile, PL_FILE As String
        Dim inNo As Integer
        Dim SystemEvaluationdata1 As String
        Dim outNo As Integer
        Dim COL(100) As String
        Dim COL3(100) As String
        Dim COL1(100) As String
        Dim COL2(10) As String
        Dim LOScol(1000) As String
        Dim LOScount As Integer
        Dim newdata As String
        Dim tousiKbn, meigaraIdx, AutoDealKbn As Short
        Dim multino, i, k As Integer
        Dim y As Short
        Dim codeIdx, analysisno As Integer
        Dim PL_EOF As Boolean
        Dim PL_DATE As Date

        ' The path is split on backslashes so that COL1(col1Count), the last segment, names the
        ' archive copy under EvaluationOldDataPath, while PL_FILE adds the same company character
        ' and yyyyMMdd suffix directly to the full prefix in file.
        token(file, "\", COL1, col1Count)
        outfile = EvaluationOldDataPath & COL1(col1Count) & CalvafencompanyidCharacter & Format(yyyymmdd, "yyyyMMdd") & ".txt"
        PL_FILE = file & CalvafencompanyidCharacter & Format(yyyymmdd, "yyyyMMdd") & ".txt"
        ' All the merging, archiving and pending-file work below happens only when the dated
        ' result file already exists.
        If Dir(PL_FILE) <> "" Then
            SystemEvaluationdata1 = file & "NEW_ONLY_DATA.txt"
            ' If pending lines were left by an earlier call, they are written first and the day's
            ' lines appended after them; the combined file then replaces PL_FILE through delete
            ' and rename, so carried-over trades come before today's.
            If Dir(SystemEvaluationdata1) <> "" Then
                outNo = FreeFile()
                FileOpen(outNo, SystemEvaluationdata1, OpenMode.Append, OpenAccess.Write)
                inNo = FreeFile()
                FileOpen(inNo, PL_FILE, OpenMode.Input, OpenAccess.Read)
                Do Until EOF(inNo)
                    newdata = LineInput(inNo)
                    PrintLine(outNo, newdata)
                Loop
                FileClose(inNo)
                FileClose(outNo)
                System.IO.File.Delete(PL_FILE)
                Rename(SystemEvaluationdata1, PL_FILE)
            Else

            End If
            ' The archive copy is taken after the merge, so it includes the carried-over lines,
            ' and it overwrites any earlier archive with the same name.
            System.IO.File.Copy(PL_FILE, outfile, True)

            'EOS切り替え処理2 エヴァリュエーションファイル
            SystemEvaluationdata1 = file & "NEW_ONLY_DATA.txt"
            ' Output mode starts the pending file empty, which is safe because its old content was
            ' just merged into PL_FILE.
            outNo = FreeFile()
            FileOpen(outNo, SystemEvaluationdata1, OpenMode.Output, OpenAccess.Write)
            Try

            ' Every line is held in memory before filtering, because deciding whether a new trade
            ' is still open needs a look ahead at all later lines.
            LOScount = 0
            inNo = FreeFile()
            FileOpen(inNo, PL_FILE, OpenMode.Input, OpenAccess.Read)
            Do Until EOF(inNo)
                newdata = LineInput(inNo)
                LOScount = LOScount + 1
                ' Lines are stored from index 1, and LOScol grows when it is full.
                If LOScount > UBound(LOScol) Then ReDim Preserve LOScol(LOScount * 2)
                LOScol(LOScount) = newdata
            Loop

            For i = 1 To LOScount
                token(LOScol(i), ",", COL, colCount)
                'これ読み飛ばし（ループ対策)
                Do Until IsDate(COL(1))
                    ' Characters are stripped from the first field with Mid, starting at
                    ' NTP_REF_ID and taking the length minus 11, until the remainder parses as a
                    ' date.
                    COL(1) = Mid(COL(1), NTP_REF_ID, Len(COL(1)) - 11)
                Loop
                ' A line qualifies only if it is dated today, its time falls from 02:55 to 03:00
                ' inclusive (zero-padded HH:mm strings compare correctly as text), and its second
                ' field starts with 新規.
                If Format(CDate(COL(1)), "yyyyMMdd") = Format(Today, "yyyyMMdd") And
                    Format(CDate(COL(1)), "HH:mm") >= "02:55" And Format(CDate(COL(1)), "HH:mm") <= "03:00" And Mid(COL(2), 1, 2) = "新規" Then
                    PL_EOF = True
                    ' PL_EOF starts True and is cleared by any later line with the same third
                    ' field whose second field starts with 返済; one such match is enough. COL1 is
                    ' reused as scratch here, since the path tokens are no longer needed.
                    For k = i + 1 To LOScount
                        token(LOScol(k), ",", COL1, col1Count)
                        If COL(3) = COL1(3) And Mid(COL1(2), 1, 2) = "返済" Then
                            PL_EOF = False
                        Else

                        End If
                    Next
                    If PL_EOF = True Then
                        ' Lines written here become the pending file that the next call merges in
                        ' front of its own result file.
                        PrintLine(outNo, LOScol(i))
                    Else

                    End If
                Else

                End If
            Next

            Finally
            FileClose(inNo)
            FileClose(outNo)
            End Try
            ' An empty pending file is deleted, so the existence check on the next call skips the
            ' merge entirely.
            Dim file1 As New IO.FileInfo(SystemEvaluationdata1)
            Dim length1 = file1.Length
            If length1 = 0 Then
                System.IO.File.Delete(SystemEvaluationdata1)
            Else

            End If

        Else

        End If

        If Dir(PL_FILE) <> "" Then
            SystemEvaluationdata1 = apppath & "スイング売買データ.txt"
            ' When the swing-trade file exists, the day's lines are appended to it and the
            ' combined file is renamed over PL_FILE. The swing file is consumed by the rename, and
            ' PL_FILE then holds the swing history followed by the day's trades.
            If Dir(SystemEvaluationdata1) <> "" Then
                '当日データをスイング売買データ.txtに追加
                outNo = FreeFile()
                FileOpen(outNo, SystemEvaluationdata1, OpenMode.Append, OpenAccess.Write)
                inNo = FreeFile()
                FileOpen(inNo, PL_FILE, OpenMode.Input, OpenAccess.Read)
                Do Until EOF(inNo)
                    newdata = LineInput(inNo)
                    PrintLine(outNo, newdata)
                Loop

                FileClose(inNo)
                FileClose(outNo)
                Kill(PL_FILE)
                Rename(SystemEvaluationdata1, PL_FILE)
            Else

            End If
            ' This runs on the merged PL_FILE before it is parsed below, whether or not the swing
            ' merge happened.
            SubMultisystemIdSort(PL_FILE)
        Else

        End If


        '売買実績がある場合########################################################################################################
        If Dir(PL_FILE) <> "" And fncEvaluationFilecheck(PL_FILE) = True Then
            ' Four entries head this file's block in AUTO_DEAL_LIST: a blank, a separator row,
            ' another blank, and the file path itself.
            AUTO_DEAL_LIST_COUNT = AUTO_DEAL_LIST_COUNT + 4
            ReDim Preserve AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT)
            AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT - 3) = ""
            AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT - 2) = "＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋"
            AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT - 1) = ""
            AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT) = PL_FILE
            inNo = FreeFile()
            FileOpen(inNo, PL_FILE, OpenMode.Input, OpenAccess.Read)
            Do Until EOF(inNo)
                newdata = LineInput(inNo)

                token(newdata, ",", COL, colCount)

                'これ読み飛ばし（ループ対策)
                Do Until IsDate(COL(1))
                    COL(1) = Mid(COL(1), NTP_REF_ID, Len(COL(1)) - 11)
                Loop
                ' yyyy/MM/dd strings compare correctly as text; a first-field date before 2000 is
                ' replaced by the yyyymmdd argument, otherwise only its date part is kept as
                ' PL_DATE.
                If Format(CDate(COL(1)), "yyyy/MM/dd") < "2000/01/01" Then
                    PL_DATE = yyyymmdd
                Else
                    PL_DATE = CDate(Format(CDate(COL(1)), "yyyy/MM/dd"))
                End If
                token(COL(8), "：", COL3, col3Count)
                meigaraIdx = searchmeigaraidx(CInt(COL3(2)))

                ' The quantity in field 6 ("label：number") is divided by searchzaimutanikabux to
                ' split the trade into unit rows. For example, 300 with a unit of 100 gives three
                ' rows, and CShort rounds half to even, so 250 gives two.
                token(COL(6), "：", COL3, col3Count)

                For y = 1 To CShort(CDbl(COL3(2)) / searchzaimutanikabux)

                    AUTO_DEAL_LIST_COUNT = AUTO_DEAL_LIST_COUNT + 1
                    ReDim Preserve AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT)
                    ' Each unit row is rebuilt field by field, with field 6 replaced by the unit
                    ' quantity; the other fields are copied unchanged.
                    For i = 1 To colCount
                        If i = 1 Then
                            newdata = COL(i)
                        Else
                            If i = 6 Then
                                newdata = newdata & "," & COL3(1) & "：" & CStr(searchzaimutanikabux)
                            Else
                                newdata = newdata & "," & COL(i)
                            End If
                        End If
                    Next
                    AUTO_DEAL_LIST(AUTO_DEAL_LIST_COUNT) = newdata
                    '新規返済区分の設定
                    token(newdata,
                    ",", COL1, col1Count)

                    ' A second field starting with 新規 gives 0; anything else, including 返済, is
                    ' treated as a repayment (1).
                    Select Case Mid(COL1(2), 1, 2)

                        Case "新規"
                            AutoDealKbn = 0               '新規
                        Case "返済"
                            AutoDealKbn = 1               '返済
                        Case Else
                            AutoDealKbn = 1
                    End Select

                    'マルチシステム番号
                    token(COL1(3),
                    "：", COL2, col2Count)
                    ' Field 3 gives the multi-system number only when its label matches; otherwise
                    ' 0 is stored.
                    If COL2(1) = "マルチシステム番号" Then
                        multino = CInt(COL2(2))
                    Else
                        multino = 0
                    End If

                    '投資区分の設定
                    token(COL1(4),
                    "：", COL2, col2Count)
                    ' Buy kinds, including the buy-side close, map to 0; sell kinds, the sell-side
                    ' close and any unrecognised text map to 1.
                    Select Case COL2(2)

                        Case "現物買い"
                            tousiKbn = 0


                        Case "信用買い"
                            tousiKbn = 0

                        Case "先物買い"
                            tousiKbn = 0

                        Case "返済（買埋）"
                            tousiKbn = 0


                        Case "現物売り"
                            tousiKbn = 1

                        Case "信用売り"
                            tousiKbn = 1

                        Case "先物売り"
                            tousiKbn = 1


                        Case "返済（売埋）"
                            tousiKbn = 1

                        Case Else
                            tousiKbn = 1
                    End Select


                    '金額セット
                    token(COL1(5), "：", COL2, col2Count)
                    ' Price, quantity and code are assigned only when numeric, so a non-numeric
                    ' field leaves the value from the previous row or loop pass in place.
                    If IsNumeric(COL2(2)) = True Then
                        bai = CDec(COL2(2))
                    Else

                    End If

                    '数量セット
                    token(COL1(6), "：", COL2, col2Count)
                    If IsNumeric(COL2(2)) = True Then
                        bai2 = CDec(COL2(2))
                    Else

                    End If

                    '銘柄コードセット
                    token(COL1(8), "：", COL2, col2Count)
                    If IsNumeric(COL2(2)) = True Then
                        codedata = CInt(COL2(2))
                    Else
                    End If

                    '分析連番取得
                    token(COL1(NTP_REF_ID), "：", COL2, col2Count)
                    ' Futures lines carry it in field 12; stock lines have 口座 before it, so field 13.
                    If COL2(1) <> "分析番号" Then token(COL1(NTP_REF_ID + 1), "：", COL2, col2Count)

                    ' A missing analysis-number label in both candidate fields stores 0.
                    If COL2(1) = "分析番号" Then
                        analysisno = CInt(COL2(2))
                    Else
                        analysisno = 0                                                          '0でコピー
                    End If

                    ' codeIdx 0 means not found, so the per-code arrays are used from index 1 and
                    ' slot 0 stays unused.
                    codeIdx = 0
                    For i = 1 To EvaluationCodeCount
                        If EvaluationCode(i).Code = codedata Then
                            codeIdx = i


                            Exit For

                        End If
                    Next
                    ' A first-seen code adds one slot to each of the three parallel arrays, which
                    ' must stay the same length, with both counts starting at 0.
                    If codeIdx = 0 Then
                        EvaluationCodeCount = EvaluationCodeCount + 1
                        ReDim Preserve EvaluationCode(EvaluationCodeCount)
                        ReDim Preserve EvaluationNew(EvaluationCodeCount)
                        ReDim Preserve EvaluationRepayment(EvaluationCodeCount)

                        codeIdx = EvaluationCodeCount
                        EvaluationCode(codeIdx).Code = codedata
                        EvaluationCode(codeIdx).NewCount = 0
                        EvaluationCode(codeIdx).RepaymentCount = 0

                        EvaluationNew(codeIdx).Initialize()
                        EvaluationRepayment(codeIdx).Initialize()

                        ' Entries 0 through 5000 are prefilled with PL_DATE and zeros; counts are
                        ' incremented before writing, so stored trades start at index 1.
                        For i = 0 To 5000
                            EvaluationNew(codeIdx).DealDate(i) = PL_DATE
                            EvaluationNew(codeIdx).DealType(i) = 0
                            EvaluationNew(codeIdx).Price(i) = 0
                            EvaluationNew(codeIdx).Value(i) = 0
                            EvaluationNew(codeIdx).AnalysisNo(i) = 0
                            EvaluationNew(codeIdx).MultiNo(i) = 0
                            EvaluationRepayment(codeIdx).DealDate(i) = PL_DATE
                            EvaluationRepayment(codeIdx).DealType(i) = 0
                            EvaluationRepayment(codeIdx).Price(i) = 0
                            EvaluationRepayment(codeIdx).Value(i) = 0
                            EvaluationRepayment(codeIdx).AnalysisNo(i) = 0
                            EvaluationRepayment(codeIdx).MultiNo(i) = 0
                        Next
                    Else

                    End If

                    If AutoDealKbn = 0 Then
                        EvaluationCode(codeIdx).NewCount = EvaluationCode(codeIdx).NewCount + 1
                        ' The deal time joins PL_DATE with the time of day from field 1 by adding
                        ' their OLE Automation values. A time-only date is a fraction of a day, so
                        ' OADate 45000 plus 10:30:00 (0.4375) gives 45000.4375.
                        EvaluationNew(codeIdx).DealDate(EvaluationCode(codeIdx).NewCount) = Date.FromOADate(PL_DATE.ToOADate + CDate(Format(CDate(COL1(1)), "HH:mm:ss")).ToOADate)
                        EvaluationNew(codeIdx).DealType(EvaluationCode(codeIdx).NewCount) = tousiKbn
                        EvaluationNew(codeIdx).Price(EvaluationCode(codeIdx).NewCount) = bai
                        EvaluationNew(codeIdx).AnalysisNo(EvaluationCode(codeIdx).NewCount) = analysisno                                                                                                                        'V3.2.0.4
                        EvaluationNew(codeIdx).MultiNo(EvaluationCode(codeIdx).NewCount) = multino                                                                                                                              'V3.2.0.4
                        ' The stored quantity is scaled by code: 1006 and 1007 multiply by 1000,
                        ' 1005 by 100, and others keep it as is. For example, a quantity of 2 for
                        ' code 1006 becomes 2000.
                        If codedata = 1006 Or codedata = 1007 Then
                            EvaluationNew(codeIdx).Value(EvaluationCode(codeIdx).NewCount) = bai2 * 1000
                        ElseIf codedata = 1005 Then
                            EvaluationNew(codeIdx).Value(EvaluationCode(codeIdx).NewCount) = bai2 * 100
                        Else
                            EvaluationNew(codeIdx).Value(EvaluationCode(codeIdx).NewCount) = bai2
                        End If

                    ElseIf AutoDealKbn = 1 Then
                        ' Repayment rows fill the parallel repayment arrays with their own
                        ' counter, independent of the new-trade count.
                        EvaluationCode(codeIdx).RepaymentCount = EvaluationCode(codeIdx).RepaymentCount + 1
                        EvaluationRepayment(codeIdx).DealDate(EvaluationCode(codeIdx).RepaymentCount) = Date.FromOADate(PL_DATE.ToOADate + CDate(Format(CDate(COL1(1)), "HH:mm:ss")).ToOADate)
                        EvaluationRepayment(codeIdx).DealType(EvaluationCode(codeIdx).RepaymentCount) = tousiKbn
                        EvaluationRepayment(codeIdx).Price(EvaluationCode(codeIdx).RepaymentCount) = bai
                        EvaluationRepayment(codeIdx).AnalysisNo(EvaluationCode(codeIdx).RepaymentCount) = analysisno                                                                                                            'V3.2.0.4
                        EvaluationRepayment(codeIdx).MultiNo(EvaluationCode(codeIdx).RepaymentCount) = multino                                                                                                                  'V3.2.0.4
                        If codedata = 1006 Or codedata = 1007 Then
                            EvaluationRepayment(codeIdx).Value(EvaluationCode(codeIdx).RepaymentCount) = bai2 * 1000
                        ElseIf codedata = 1005 Then
                            EvaluationRepayment(codeIdx).Value(EvaluationCode(codeIdx).RepaymentCount) = bai2 * 100
                        Else
                            EvaluationRepayment(codeIdx).Value(EvaluationCode(codeIdx).RepaymentCount) = bai2
                        End If

                    Else

                    End If

                Next
            Loop
            ' The input is closed only after every line and every unit row has been processed.
            FileClose(inNo)
        Else

        End If

    End Sub

#End Region

#Region "指定日分析分の選出"

    '指定日分析分の選出________________________________
    Private Sub GetAnalysisSelectItem(ByRef Infile As String, ByRef yyyymmdd As String, ByRef SystemEvaluationDay As String)

        Dim i As Integer
        Dim col(1000) As String
        Dim col1 As Short
        Dim col2(1000) As String
        Dim col3 As Short
        Dim newdata As String
        Dim flag4 As Boolean
        Dim col4(1000) As String
        Dim col5(1000) As String
        Dim col5L As Integer
        Dim rapi As String
        Dim Outfile As Integer
        Dim OutfileData, OutfileData2 As String
        Dim u As Integer

        Dim col6 As String

        ' col6 holds the date-and-time text of the current new-trade block; it starts empty.
        col6 = ""
        '------------------------------------------------------
        col5L = 0
        ' Each input line may open a block (新規売買 marker), close one (返済売買 marker), or supply an
        ' item while a block is open.
        i = FreeFile()
        FileOpen(i, Infile, OpenMode.Input, OpenAccess.Read)
        Do Until EOF(i)
            newdata = LineInput(i)
            '新規データを分解
            token(newdata, "新規売買", col, col1)
            ' A split into more than one piece means the marker occurs. The text before it, passed
            ' through fncchardel with a space and prefixed by yyyymmdd, becomes the block's first
            ' value, and any items gathered so far are discarded.
            If col1 > 1 Then
                col6 = yyyymmdd & " " & fncchardel(col(1), " ")
                flag4 = True
                col5L = 0
            Else

            End If
            '返済売買試行
            token(newdata, "返済売買", col, col1)         'フラグがあって返済を取得した場合
            ' A closing marker with collected items appends two rows to the dated CSV: 新規注文日 plus
            ' the labels, then col6 plus the values. A closing marker without items just ends the
            ' block.
            If col1 > 1 And col5L >= 1 Then
                Outfile = FreeFile()
                rapi = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SELECT_ITEM_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
                FileOpen(Outfile, rapi, OpenMode.Append, OpenAccess.Write)
                For u = 1 To col5L
                    If u = 1 Then
                        OutfileData = "新規注文日," & col4(u)
                        OutfileData2 = col6 & "," & col5(u)
                    Else
                        OutfileData = OutfileData & "," & col4(u)
                        OutfileData2 = OutfileData2 & "," & col5(u)
                    End If
                Next
                PrintLine(Outfile, OutfileData)
                PrintLine(Outfile, OutfileData2)

                FileClose(Outfile)
                flag4 = False
                col5L = 0
            ElseIf col1 > 1 Then
                flag4 = False
                col5L = 0
            Else

            End If

            If flag4 = True Then
                ' Within a block, only lines whose two halves around a single = are identical
                ' count as items. A line whose halves are both "X：12" adds label X with value 12,
                ' and labels that are numbers are skipped.
                token(fncchardel(newdata, " "), "=", col, col1)
                If col1 = 2 And col(1) = col(2) Then
                    token(col(1), "：", col2, col3)
                    If IsNumeric(col2(1)) = False Then
                        col5L = col5L + 1
                        ' Commas in the label are turned into full-width commas so that they do
                        ' not split the CSV header row into extra columns.
                        col4(col5L) = fncchardel(col2(1).Replace(","c, "，"c), " ")
                        col5(col5L) = fncchardel(col2(2), " ")
                    Else

                    End If
                Else

                End If
            Else

            End If
        Loop
        ' A block still open at end of input is flushed the same way, so trailing items are not
        ' lost; each call appends to the file, so rows from earlier blocks remain.
        If flag4 = True And col5L >= 1 Then
            Outfile = FreeFile()
            rapi = EvaluationPath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SELECT_ITEM_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
            FileOpen(Outfile, rapi, OpenMode.Append, OpenAccess.Write)
            For u = 1 To col5L
                If u = 1 Then
                    OutfileData = "新規注文日," & col4(u)
                    OutfileData2 = col6 & "," & col5(u)
                Else
                    OutfileData = OutfileData & "," & col4(u)
                    OutfileData2 = OutfileData2 & "," & col5(u)
                End If
            Next
            PrintLine(Outfile, OutfileData)
            PrintLine(Outfile, OutfileData2)

            FileClose(Outfile)
        Else

        End If
        FileClose(i)
    End Sub

#End Region

End Class
