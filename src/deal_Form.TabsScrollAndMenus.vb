' Handles a group of the deal form's events: a search button that picks one of eight search
' routines by company id and a feature check, scroll bars that redraw the request and position
' lists, a password entry on the limit label that extends the license, a reader for a DDE error
' file that logs and speaks new errors, and a context menu that edits whichever of three response
' text boxes is chosen. Form-level state such as calvafencompanyid, DdeErrorcount, DDEretry,
' AgentSpeakStop and the license flags is read and written here and elsewhere in the class.
' Several handlers act only when Shift and Control are held together with a given mouse button.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports NDde.Client
Imports Microsoft.Win32
Imports System.Deployment.Application

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Freezes repainting of the active window and shows a wait cursor while a search runs, then
    ''' picks a variant by company id 1 to 4. The routines ending in 'f' run when Ft_Check is
    ''' enabled and checked, when company 1 has the third Deal_Option checked, or when Login4mobile
    ''' is set; otherwise the plain routines run. Example: calvafencompanyid = 3 with Ft_Check
    ''' unchecked and Login4mobile False runs subSearch33. Ids outside 1 to 4 run no search.
    ''' </summary>
    Private Sub search3_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles search3_Command.Click
        LockWindowUpdate(GetActiveWindow())
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' VB's And and Or evaluate every operand, so each part of this condition is read even when
        ' an earlier part already decides it.
        If (Ft_Check.Enabled = True And Ft_Check.CheckState = System.Windows.Forms.CheckState.Checked) Or (calvafencompanyid = 1 And Deal_Option.Item(2).Checked = True) Or Login4mobile = True Then
            If calvafencompanyid = 1 Then
                subSearch31f()
            ElseIf calvafencompanyid = 2 Then
                subSearch32f()
            ElseIf calvafencompanyid = 3 Then
                subSearch33f()
            ElseIf calvafencompanyid = 4 Then
                subSearch34f()
            Else

            End If
        Else
            If calvafencompanyid = 1 Then
                subSearch31()
            ElseIf calvafencompanyid = 2 Then
                subSearch32()
            ElseIf calvafencompanyid = 3 Then
                subSearch33()
            ElseIf calvafencompanyid = 4 Then
                subSearch34()
            Else

            End If
        End If
        ' Passing 0 releases the repaint lock taken at the start so the window draws the search
        ' results; the cursor is then restored.
        LockWindowUpdate(0)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

	''' <summary>
	''' A Static local keeps its value between calls: it is set from the tab index on the first
	''' change event and updated at the end of every call.
	''' </summary>
	Private Sub SSTab1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SSTab1.SelectedIndexChanged
        Static SSTab1_PreviousTab As Short = SSTab1.SelectedIndex
        Select Case SSTab1.SelectedIndex
            Case 0
                If search_Command.Enabled = True And meigara_code.Text <> "" Then
                Else
                End If
            Case 1
            Case 2
            Case 3
            Case 4

        End Select
		SSTab1_PreviousTab = SSTab1.SelectedIndex
    End Sub


    ''' <summary>
    ''' Reads a DDE error file line by line and splits each line on colons with token, so log(1) is
    ''' the key and log(2) onward the value. Error-content lines are counted, and once the count
    ''' passes the stored DdeErrorcount the new total and that message are kept, so only errors
    ''' beyond those already handled are picked up. When the count grew, a summary line is appended
    ''' to a daily log file under apppath. The newest message is then spoken, depending on its time,
    ''' the DDEretry flag and the clock.
    ''' </summary>
    Private Sub DdeErrorNotification(ByVal filename As String)

        Dim errorcount As Integer
        Dim kosu As Short
        Dim log(100) As String
        Dim data, errorno, errormsg As String
        Dim filenumber As Integer

        Dim logfilenumber As Integer
        Dim logfilepath As String
        ' Snapshot taken before the loop raises DdeErrorcount, so the file's count can later be
        ' compared with what had already been handled.
        Dim preverrorcount As Integer = DdeErrorcount
        Dim errortime As Date

        errorcount = 0
        errorno = ""
        errormsg = ""
        filenumber = FreeFile()
        FileOpen(filenumber, filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
        Do Until EOF(filenumber)
            data = LineInput(filenumber)
            ' Because the split is on colons, a time value such as 10:15:30 arrives in log(2),
            ' log(3) and log(4), which is why the time branch joins three parts.
            token(data, ":", log, kosu)
            If log(1) = "エラー内容" Then
                errorcount = errorcount + 1
                ' Example: with DdeErrorcount at 2 and a file of four error-content lines, the
                ' third and fourth lines raise DdeErrorcount to 3 and then 4, and errormsg ends as
                ' the fourth message.
                If errorcount > DdeErrorcount Then
                    DdeErrorcount = errorcount
                    errormsg = log(2)
                Else
                End If
            ElseIf log(1) = "エラー番号" Then
                ' Each error-number line overwrites the last, so the number from the final such
                ' line in the file is used.
                errorno = log(2)
            ElseIf log(1) = "エラー時刻" Then
                ' If the three parts do not form a valid time, 09:00:00 is used instead.
                If IsDate(log(2) & ":" & log(3) & ":" & log(4)) = True Then
                    errortime = log(2) & ":" & log(3) & ":" & log(4)
                Else
                    errortime = "09:00:00"
                End If
            Else
            End If
        Loop
        FileClose(filenumber)
        ' Logs only when this file holds more error lines than were counted before the call; the
        ' date in the file name gives each day its own log.
        If errorcount > preverrorcount Then
            logfilenumber = FreeFile()
            logfilepath = apppath & "Agent_Speak_" & Format(Now, "yyyyMMdd") & ".txt"
            ' One comma-separated line: timestamp, error number, message, the updated
            ' DdeErrorcount and this file's count.
            data = Format(Now, "yyyyMMdd HH:mm:ss") & ",errorno:" & errorno & ",errormsg:" & errormsg & ",DdeErrorcount:" & CStr(DdeErrorcount) & ",errorcount:" & CStr(errorcount)
            FileOpen(logfilenumber, logfilepath, OpenMode.Append, OpenAccess.Write)
            PrintLine(logfilenumber, data)
            FileClose(logfilenumber)
        Else
        End If
        ' An alert is considered when a new message was found and its time is within the last ten
        ' minutes, or when an earlier call left DDEretry set. errortime holds a time only, and
        ' TimeOfDay carries the same default date part, so the comparison is by time of day.
        If (errormsg <> "" And errortime.AddMinutes(10) > TimeOfDay) Or DDEretry = True Then
            DDEretry = True
            ' Between 07:00 and 08:45 nothing is spoken and DDEretry stays True, so a later call
            ' speaks the alert even with no new message. The HH:mm strings compare correctly as
            ' text because both are zero-padded.
            If Format(Now, "HH:mm") > "07:00" And Format(Now, "HH:mm") < "08:45" Then
            Else
                DDEretry = False
                ' For error numbers 295 and 282, AgentSpeakStop is cleared around the speech call
                ' when it was set, then set again, so these messages are spoken even while spoken
                ' notices are muted.
                If errorno = "295" Or errorno = "282" Then
                    If AgentSpeakStop = False Then
                        Agent_Speak(errormsg)
                    Else
                        AgentSpeakStop = False
                        Agent_Speak(errormsg)
                        AgentSpeakStop = True
                    End If
                    If Dir("C:\Program Files\UWSC\uwsc.exe") <> "" And Dir("C:\Program Files\uwsc\リアル株価取得用株てくてく再起動.UWS") <> "" Then
                    ElseIf Dir("C:\Program Files (x86)\UWSC\uwsc.exe") <> "" And Dir("C:\Program Files (x86)\uwsc\リアル株価取得用株てくてく再起動.UWS") <> "" Then
                    End If
                Else
                    Agent_Speak(errormsg)
                End If
            End If
        Else
        End If
    End Sub


    'UPGRADE_WARNING: イベント VScroll1.Change はフォームがアクティブにならないと発生しません。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="ADC6256D-1CF8-476E-8889-41CFC8237257"' をクリックしてください。
    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)
		' Only the request list count is passed on; the new scroll value is not.
		showreqlst(Requestlistcount)
    End Sub

    'UPGRADE_WARNING: イベント VScroll2.Change はフォームがアクティブにならないと発生しません。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="ADC6256D-1CF8-476E-8889-41CFC8237257"' をクリックしてください。
    Private Sub VScroll2_Change(ByVal newScrollValue As Integer)
		' Only the position list count is passed on; the new scroll value is not.
		showposition(Positionlistcount)
    End Sub



    ''' <summary>
    ''' Redraws only on EndScroll, so the request list is repainted once per scroll gesture rather
    ''' than for every intermediate thumb position.
    ''' </summary>
    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Dim newScrollValue As Integer
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll 'UPGRADE_ISSUE: Constant EndScroll には新しい値があります。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="4CA88B13-4361-46FE-9331-F8409E78AB01"' をクリックしてください。
                newScrollValue = eventArgs.NewValue
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Same EndScroll-only rule for the position list.
    ''' </summary>
    Private Sub VScroll2_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll2.Scroll
        Dim newScrollValue As Integer
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll 'UPGRADE_ISSUE: Constant EndScroll には新しい値があります。 詳細については、'ms-help://MS.VSCC.v100/dv_commoner/local/redirect.htm?keyword="4CA88B13-4361-46FE-9331-F8409E78AB01"' をクリックしてください。
                newScrollValue = eventArgs.NewValue
                VScroll2_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Shift+Control+right-click on the limit label opens license password entry. While
    ''' Limit_Label_Click_Count is below 3, a continuation password is asked for, which removes the
    ''' expiry. Otherwise a trade-enabled password is asked for, which sets a 90-day expiry. That
    ''' request is made only when the stored expiry deciphers to the marker date, a login date was
    ''' obtained, and fewer than ten days have passed since nowdate.
    ''' </summary>
    Private Sub Limit_Label_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Limit_Label.MouseDown
        Select Case System.Windows.Forms.Control.ModifierKeys
            ' Matches only when Shift and Control are both held with no other modifier; either key
            ' alone, or either with Alt, falls through with no action.
            Case CInt(System.Windows.Forms.Keys.Shift) Or CInt(System.Windows.Forms.Keys.Control)
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    Dim calvafencontinuationpasscheckstr As String
                    Dim calvafencontinuationpasscheck As String
                    Dim kosu As Short
                    Dim log(100) As String
                    Dim calvafencontinuationpasswordstr As String
                    Dim calvafencontinuationpasscheckdate As String
                    Dim inputpassword As String
                    Dim elapsed As TimeSpan
                    If Limit_Label_Click_Count < 3 Then
                        inputpassword = InputBox("継続使用ユーザのパスワードを入力して下さい。", "株てくおーと")
                        If inputpassword <> "" Then
                            token(calvafenstartdate, "/", log, kosu)
                            calvafencontinuationpasscheckdate = log(1) & log(2) & log(3)
                            token(calvafenstartversion, ".", log, kosu)
                            calvafencontinuationpasscheckdate = calvafencontinuationpasscheckdate & log(1) & log(2) & log(3) & log(4)
                            calvafencontinuationpasswordstr = inputpassword
                            ' The entered text is deciphered with a fixed key and must equal that
                            ' string. A match stores the raw input, saves state through
                            ' subPutDravatixRege(0) and shows an unlimited term.
                            Decipher(calvafencontinuationpasswordstr, "calvafencontinue")
                            If calvafencontinuationpasscheckdate = calvafencontinuationpasswordstr Then
                                calvafencontinuationpassword = inputpassword
                                subPutDravatixRege(0)
                                License_Frame.Text = "ライセンス情報 (自動売買不可ユーザ)"
                                Limit_Label.Text = "利用期限：　期限はありません。"
                                calvafencontinue = True
                            Else
                                MsgBox("入力したバスワードに誤りがあります。正しく入力して下さい。", MsgBoxStyle.Exclamation, "株てくおーと")
                            End If
                        Else
                        End If
                    Else

                        ' calvafenday holds the enciphered expiry. Its key is the start date
                        ' joined with the start version, the same key used to encipher it below.
                        calvafencontinuationpasscheckstr = calvafenday
                        calvafencontinuationpasscheck = calvafenstartdate & calvafenstartversion
                        ' Wrapping the key in parentheses passes a copy, so the key variable stays
                        ' unchanged whatever Decipher does to its argument.
                        Decipher(calvafencontinuationpasscheckstr, (calvafencontinuationpasscheck))
                        ' Days since nowdate; the ten-day check below stops entry when the system
                        ' clock is far from the recorded date.
                        elapsed = Today - nowdate
                        If IsDate(calvafencontinuationpasscheckstr) = True And GetLoginDate = True And calvafencontinuationpasscheckstr = "1960/03/30" And Format(nowdate, "yyyy/MM/dd") <> "1960/03/30" And elapsed.Days < 10 Then
                            inputpassword = InputBox("自動売買可能ユーザのパスワードを入力して下さい。", "株てくおーと")
                            If inputpassword <> "" Then
                                token(calvafenstartdate, "/", log, kosu)
                                calvafencontinuationpasscheckdate = log(1) & log(2) & log(3)
                                token(calvafenstartversion, ".", log, kosu)
                                calvafencontinuationpasscheckdate = calvafencontinuationpasscheckdate & log(1) & log(2) & log(3) & log(4)
                                calvafencontinuationpasswordstr = inputpassword
                                Decipher(calvafencontinuationpasswordstr, "calvafenpassword")
                                If calvafencontinuationpasscheckdate = calvafencontinuationpasswordstr Then
                                    ' The new expiry is today plus 90 days, worked through OLE
                                    ' Automation day numbers. It is stored enciphered in
                                    ' calvafenday.
                                    calvafencontinuationpasswordstr = Format(System.DateTime.FromOADate(Today.ToOADate + 90), "yyyy/MM/dd")
                                    ' This is the same key used to decipher calvafenday above, so
                                    ' the value written back deciphers to the new expiry on later
                                    ' reads.
                                    calvafencontinuationpasscheckdate = calvafenstartdate & calvafenstartversion
                                    Encipher(calvafencontinuationpasswordstr, calvafencontinuationpasscheckdate)
                                    calvafenday = calvafencontinuationpasswordstr
                                    subPutDravatixRege(0)
                                    License_Frame.Text = "ライセンス情報 (自動売買可能ユーザ)"
                                    ' The expiry shown on the label is worked out the same way as
                                    ' the enciphered value, today plus 90 days.
                                    Limit_Label.Text = "利用期限：　" & Format(System.DateTime.FromOADate(Today.ToOADate + 90), "yyyy/MM/dd") & "　までです。"
                                    calvafenpasscheck = True
                                Else
                                    MsgBox("入力したバスワードに誤りがあります。正しく入力して下さい。", MsgBoxStyle.Exclamation, "株てくおーと")
                                End If
                            Else
                            End If
                        ElseIf IsDate(calvafencontinuationpasscheckstr) = True And calvafencontinuationpasscheckstr <> "1960/03/30" Then
                            ' Any valid date other than the marker date means an expiry is already
                            ' stored, so a second entry is refused.
                            MsgBox("パスワードは入力済みのため、再度入力する必要はありません。", MsgBoxStyle.Exclamation, "株てくおーと")
                        Else
                            ' Remaining cases: the deciphered value is not a date, or the login or
                            ' clock check failed. Without a login date the user is asked to
                            ' connect to the internet. Otherwise the message blames the clock when
                            ' ten or more days have passed, and the registry when they have not.
                            If GetLoginDate = True Then
                                If Not (elapsed.Days < 10) Then
                                    MsgBox("システム日付が間違っている可能性があります。", MsgBoxStyle.Exclamation, "株てくおーと")
                                Else
                                    MsgBox("レジストリが破壊されている可能性があります。", MsgBoxStyle.Exclamation, "株てくおーと")
                                End If
                            Else
                                MsgBox("インターネットに接続してからパスワード入力して下さい。", MsgBoxStyle.Exclamation, "株てくおーと")
                            End If
                        End If
                    End If
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
                End If
        End Select
    End Sub
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
		' Marks that the user accepted a file in the open dialog; the flag is read elsewhere in
		' the form.
		CommonDialogFileOk = True
    End Sub

    ''' <summary>
    ''' Sizes each grid to run from its left edge up to its scroll bar, and sizes grids and scroll
    ''' bars to the frame height, using each control's top offset as an equal bottom margin.
    ''' Example: frame height 300 and grid top 10 give a grid height of 280.
    ''' </summary>
    Private Sub scrollgrid_init()

        MSFlexGrid1.Width = VScroll1.Location.X - MSFlexGrid1.Location.X
        MSFlexGrid1.Height = Frame14.Size.Height - (MSFlexGrid1.Location.Y * 2)
        VScroll1.Height = Frame14.Size.Height - (VScroll1.Location.Y * 2)
        MSFlexGrid2.Width = VScroll2.Location.X - MSFlexGrid2.Location.X
        MSFlexGrid2.Height = deal2_Frame.Size.Height - (MSFlexGrid2.Location.Y * 2)
        VScroll2.Height = deal2_Frame.Size.Height - (VScroll2.Location.Y * 2)



        ' The bottom margin is half the box's left offset. With Option Strict Off, the Double
        ' result is rounded to an Integer by banker's rounding. Example: page height 400, top 40
        ' and left 5 give 400 - 40 - 2.5 = 357.5, which becomes 358.
        _oHttpResponse_RichTextBox_0.Height = _SSTab1_TabPage3.Height - _oHttpResponse_RichTextBox_0.Location.Y - (_oHttpResponse_RichTextBox_0.Location.X / 2)
        _oHttpResponse_RichTextBox_1.Height = _SSTab1_TabPage3.Height - _oHttpResponse_RichTextBox_1.Location.Y - (_oHttpResponse_RichTextBox_1.Location.X / 2)
        _oHttpResponse_RichTextBox_2.Height = _SSTab1_TabPage3.Height - _oHttpResponse_RichTextBox_2.Location.Y - (_oHttpResponse_RichTextBox_2.Location.X / 2)
    End Sub

	''' <summary>
	''' Acts only for an administrator, licensed, continuing or trial user, and only if the agent
	''' server executable exists at the fixed Windows path. Shift+Control+right-click asks whether
	''' to mute spoken trade notices. Yes sets AgentSpeakStop and MaximizedContinue and shows the
	''' muted caption in blue; No clears both and restores the normal caption in black.
	''' </summary>
	Private Sub Agent_Command_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Agent_Command.MouseDown
        If administratorpasscheck = True Or calvafenpasscheck = True Or calvafencontinue = True Or trialpasscheck = True Then
            If Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
                Select Case System.Windows.Forms.Control.ModifierKeys
                Case CInt(System.Windows.Forms.Keys.Shift) Or CInt(System.Windows.Forms.Keys.Control)
                    If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                        If MsgBox("音声による売買通知を抑止しますか？", CType(MsgBoxStyle.Information + MsgBoxStyle.YesNo, MsgBoxStyle), "株てくおーと") = MsgBoxResult.Yes Then
                            MaximizedContinue = True
                            AgentSpeakStop = True
                            Agent_Frame.Text = "音声通知抑止（Agentキャラクタ指定）"
                            Agent_Frame.ForeColor = Color.Blue
                        Else
                            MaximizedContinue = False
                            AgentSpeakStop = False
                            Agent_Frame.Text = "音声通知（Agentキャラクタ指定）"
                            Agent_Frame.ForeColor = Color.Black
                        End If
                    End If
                Case Else

                End Select
            Else
                MsgBox("Microsoftエージェントがインストールされていません。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
        Else
        End If
    End Sub


    ''' <summary>
    ''' Refreshes the menu items each time the context menu opens, for the rich text box whose
    ''' option button is checked: Undo follows CanUndo, and Cut, Copy and Delete need a non-empty
    ''' selection. If no option is checked these items keep their previous state. Paste depends only
    ''' on the clipboard holding text.
    ''' </summary>
    Private Sub AutoVerbMenu_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoVerbMenu.Opened
        If _oHttpResponse_Option_0.Checked = True Then
            If _oHttpResponse_RichTextBox_0.CanUndo = True Then Undo.Enabled = True Else Undo.Enabled = False
            If _oHttpResponse_RichTextBox_0.SelectedText <> "" Then
                Cut.Enabled = True
                Copy.Enabled = True
                Delete.Enabled = True
            Else
                Cut.Enabled = False
                Copy.Enabled = False
                Delete.Enabled = False
            End If
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If _oHttpResponse_RichTextBox_1.CanUndo = True Then Undo.Enabled = True Else Undo.Enabled = False
            If _oHttpResponse_RichTextBox_1.SelectedText <> "" Then
                Cut.Enabled = True
                Copy.Enabled = True
                Delete.Enabled = True
            Else
                Cut.Enabled = False
                Copy.Enabled = False
                Delete.Enabled = False
            End If
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If _oHttpResponse_RichTextBox_2.CanUndo = True Then Undo.Enabled = True Else Undo.Enabled = False
            If _oHttpResponse_RichTextBox_2.SelectedText <> "" Then
                Cut.Enabled = True
                Copy.Enabled = True
                Delete.Enabled = True
            Else
                Cut.Enabled = False
                Copy.Enabled = False
                Delete.Enabled = False
            End If
        Else
        End If
        If My.Computer.Clipboard.ContainsText = True Then
            Paste.Enabled = True
        Else
            Paste.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This handler and the editing handlers below choose the target box by option buttons 0, 1 and
    ''' 2 in that order. Each re-checks the same condition used to enable its menu item before
    ''' acting.
    ''' </summary>
    Private Sub Undo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Undo.Click
        If _oHttpResponse_Option_0.Checked = True Then
            If _oHttpResponse_RichTextBox_0.CanUndo = True Then _oHttpResponse_RichTextBox_0.Undo()
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If _oHttpResponse_RichTextBox_1.CanUndo = True Then _oHttpResponse_RichTextBox_1.Undo()
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If _oHttpResponse_RichTextBox_2.CanUndo = True Then _oHttpResponse_RichTextBox_2.Undo()
        Else
        End If
    End Sub
    Private Sub Cut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cut.Click
        If _oHttpResponse_Option_0.Checked = True Then
            If _oHttpResponse_RichTextBox_0.SelectedText <> "" Then _oHttpResponse_RichTextBox_0.Cut()
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If _oHttpResponse_RichTextBox_1.SelectedText <> "" Then _oHttpResponse_RichTextBox_1.Cut()
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If _oHttpResponse_RichTextBox_2.SelectedText <> "" Then _oHttpResponse_RichTextBox_2.Cut()
        Else
        End If
    End Sub
    Private Sub Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copy.Click
        If _oHttpResponse_Option_0.Checked = True Then
            If _oHttpResponse_RichTextBox_0.SelectedText <> "" Then _oHttpResponse_RichTextBox_0.Copy()
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If _oHttpResponse_RichTextBox_1.SelectedText <> "" Then _oHttpResponse_RichTextBox_1.Copy()
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If _oHttpResponse_RichTextBox_2.SelectedText <> "" Then _oHttpResponse_RichTextBox_2.Copy()
        Else
        End If
    End Sub
    Private Sub Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Paste.Click
        If _oHttpResponse_Option_0.Checked = True Then
            ' Paste is skipped unless the clipboard holds text, so images or files on the
            ' clipboard are ignored.
            If My.Computer.Clipboard.ContainsText = True Then _oHttpResponse_RichTextBox_0.Paste()
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If My.Computer.Clipboard.ContainsText = True Then _oHttpResponse_RichTextBox_1.Paste()
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If My.Computer.Clipboard.ContainsText = True Then _oHttpResponse_RichTextBox_2.Paste()
        Else
        End If
    End Sub
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Delete.Click
        If _oHttpResponse_Option_0.Checked = True Then
            ' Setting SelectedText to an empty string removes the selection without touching the
            ' clipboard, unlike Cut.
            If _oHttpResponse_RichTextBox_0.SelectedText <> "" Then _oHttpResponse_RichTextBox_0.SelectedText = ""
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            If _oHttpResponse_RichTextBox_1.SelectedText <> "" Then _oHttpResponse_RichTextBox_1.SelectedText = ""
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            If _oHttpResponse_RichTextBox_2.SelectedText <> "" Then _oHttpResponse_RichTextBox_2.SelectedText = ""
        Else
        End If
    End Sub

    Private Sub SelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAll.Click
        If _oHttpResponse_Option_0.Checked = True Then
            ' Focus is moved to the box so the whole-text selection is visible and the next key
            ' press acts on it.
            _oHttpResponse_RichTextBox_0.SelectAll()
            _oHttpResponse_RichTextBox_0.Focus()
        ElseIf _oHttpResponse_Option_1.Checked = True Then
            _oHttpResponse_RichTextBox_1.SelectAll()
            _oHttpResponse_RichTextBox_1.Focus()
        ElseIf _oHttpResponse_Option_2.Checked = True Then
            _oHttpResponse_RichTextBox_2.SelectAll()
            _oHttpResponse_RichTextBox_2.Focus()
        Else
        End If
    End Sub

    Private Sub _Deal_Option_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Deal_Option_0.Click
		' Counts clicks on the first deal option in DummyLoginCount; the count is read elsewhere
		' in the form.
		DummyLoginCount = DummyLoginCount + 1
    End Sub

    ''' <summary>
    ''' On leaving the field, keeps a single number or exactly two comma-separated numbers and
    ''' otherwise resets the field to 25. Examples: "587" and "25,465" are kept, while "abc" and
    ''' "25,465,587" become "25".
    ''' </summary>
    Private Sub Mail_Port_TextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mail_Port_TextBox.Leave
        Dim log(100) As String
        Dim kosu As Short
        If IsNumeric(Mail_Port_TextBox.Text) = True Then

        Else
            token(Mail_Port_TextBox.Text, ",", log, kosu)
            If kosu = 2 Then
                If IsNumeric(log(1)) = True And IsNumeric(log(2)) = True Then
                Else
                    Mail_Port_TextBox.Text = "25"
                End If
            Else
                Mail_Port_TextBox.Text = "25"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shift+Control+right-click toggles OutprintResponse and shows the current state in the frame
    ''' caption. The other branches take no action.
    ''' </summary>
    Private Sub oHttpResponse_Command_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles oHttpResponse_Command.MouseDown
        Select Case System.Windows.Forms.Control.ModifierKeys
            Case CInt(System.Windows.Forms.Keys.Shift) Or CInt(System.Windows.Forms.Keys.Control)
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                    If OutprintResponse = True Then
                        OutprintResponse = False
                        oHttpResponseFrame.Text = "表示内容"
                    Else
                        OutprintResponse = True
                        oHttpResponseFrame.Text = "表示内容（レスポンス情報出力）"
                    End If
                End If
            Case CInt(System.Windows.Forms.Keys.Shift)
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    If administratorpasscheck = True Then
                    Else
                    End If
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                End If
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Clears all three response boxes. A button's Click event fires for the left button only, so
    ''' the Shift+Control right-click toggle in MouseDown does not also clear them.
    ''' </summary>
    Private Sub oHttpResponse_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oHttpResponse_Command.Click
        _oHttpResponse_RichTextBox_0.Text = ""
        _oHttpResponse_RichTextBox_1.Text = ""
        _oHttpResponse_RichTextBox_2.Text = ""
    End Sub

End Class
