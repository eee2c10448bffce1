' Records the results of automatic dealing and sets up the order screens. Errors and successes go
' as time-stamped lines into daily text logs under apppath, whose names depend on the simulation
' mode. Successes are also appended to one file covering all days, mailed with retries and spoken
' through Agent_Speak. Other routines keep a per-company file that exists only while an account
' has an order executing, delete holding files after a tick-data simulation login, and parse
' quote-board text into sell, price and buy columns. The rest seed combo defaults, lay out the
' panels and enable their controls.
Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Appends "HH:mm:ss,statusid,errmsg" to the error log for the current mode and day, then
    ''' speaks the message unless the call is timer-driven.
    ''' </summary>
    Private Sub OutPrintErrInfomation(ByRef statusid As String, ByRef errmsg As String)
        Dim endstr As String
        Dim line As String
        Dim ff As Integer
        ' A timer-driven call writes nothing unless automatic dealing is executing, so idle timer
        ' ticks leave no error lines.
        If TimerAction = True And AutodealExecution = False Then
            Exit Sub
        End If
        ff = FreeFile()

        ' Tick-data simulation wins over autodealdata.MsgId = 3. The yyyyMMdd part comes from
        ' fncTickDateTime, so each CalvafencompanyidCharacter gets one file per tick day.
        If TickDataSimulationMode Then
            endstr = apppath & "AUTO_DEAL_ERROR_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
        Else
            If autodealdata.MsgId = 3 Then
                endstr = apppath & "AUTO_DEAL_ERROR_SIMULATION_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
            Else
                endstr = apppath & "AUTO_DEAL_ERROR_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
            End If
        End If

        line = Format(fncTickDateTime, "HH:mm:ss") & "," & statusid & "," & errmsg

        ' Append creates a missing file. Opening and closing for each line means every entry is on
        ' disk before the caller goes on.
        FileOpen(ff, endstr, OpenMode.Append, OpenAccess.Write)
        PrintLine(ff, line)
        FileClose(ff)

        ' Timer-driven errors are logged but not spoken, and only reach this point while automatic
        ' dealing runs.
        If TimerAction = True Then
            Exit Sub
        End If

        Agent_Speak(errmsg)
    End Sub

    ''' <summary>
    ''' Writes one success to as many as three logs, mails it, then speaks AgentInfomation. The
    ''' caller must fill AgentInfomation beforehand, because it is cleared at the end.
    ''' </summary>
    Private Sub OutPrintSuccessInfomation(ByRef statusid As String, ByRef Successmsg As String)
        Dim line As String
        Dim allline As String
        Dim endstr As String
        Dim ff As Integer
        Dim cnt As Integer
        Dim retval As Integer

        ' Blocks the calling thread for three seconds before anything is written.
        Threading.Thread.Sleep(3000)

        ff = FreeFile()
        If TickDataSimulationMode Then
            endstr = apppath & "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
        Else
            If autodealdata.MsgId = 3 Then
                endstr = apppath & "AUTO_DEAL_SUCCESS_SIMULATION_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
            Else
                endstr = apppath & "AUTO_DEAL_SUCCESS_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"
            End If
        End If

        ' This short line is also the mail body sent below.
        line = Format(fncTickDateTime, "HH:mm:ss") & "," & statusid & "," & Successmsg

        FileOpen(ff, endstr, OpenMode.Append, OpenAccess.Write)
        PrintLine(ff, line)
        FileClose(ff)

        ' Unlike the daily logs, this file is the same for every mode and company.
        ff = FreeFile()
        endstr = apppath & "AUTO_DEAL_SUCCESS_ALL_DATA.txt"

        Dim PatternString As String

        ' Characters 5 to 12 of statusid are matched against the simulation marker. For
        ' "新規注文シミュレーション", Mid returns "シミュレーション". The flag comes from save_autodealdata_MsgId, not
        ' from autodealdata.MsgId, which picks the file names: 3 or 4 gives "1", 2 or 5 gives "2",
        ' and anything else gives "0".
        If Mid(statusid, 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 3 Then
            PatternString = "1"
        ElseIf Mid(statusid, 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 4 Then
            PatternString = "1"
        ElseIf Mid(statusid, 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 2 Then
            PatternString = "2"
        ElseIf Mid(statusid, 5, 8) = "シミュレーション" And save_autodealdata_MsgId = 5 Then
            PatternString = "2"
        Else
            PatternString = "0"
        End If

        ' This file is never split by day, so each line carries the full date, the first character
        ' of CalvafencompanyidCharacter and the flag.
        allline = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & "," & Mid(CalvafencompanyidCharacter, 1, 1) & "," & PatternString & "," & statusid & "," & Successmsg

        FileOpen(ff, endstr, OpenMode.Append, OpenAccess.Write)
        PrintLine(ff, allline)
        FileClose(ff)

        ' Tick-data simulation writes no extra copy. Otherwise, MsgId 3 together with
        ' TradeSimulationMode 2 also writes the line to a dummy-simulation daily file.
        If TickDataSimulationMode = True Then
        Else
            If autodealdata.MsgId = 3 And TradeSimulationMode = 2 Then
                ff = FreeFile()
                endstr = apppath & "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_" & CalvafencompanyidCharacter & Format(fncTickDateTime, "yyyyMMdd") & ".txt"

                line = Format(fncTickDateTime, "HH:mm:ss") & "," & statusid & "," & Successmsg

                FileOpen(ff, endstr, OpenMode.Append, OpenAccess.Write)
                PrintLine(ff, line)
                FileClose(ff)
            Else
            End If
        End If

        ' Makes up to ten send attempts, one second apart, and stops at the first retval of 0. If
        ' all ten fail, the method carries on without raising or logging anything.
        For cnt = 1 To 10
            retval = 0
            Contract_Mail_Send(line, retval)
            If retval = 0 Then
                Exit For
            Else
                System.Threading.Thread.Sleep(1000)
            End If
        Next

        ' The spoken prefix is used only when the first NTP_REF_ID characters of statusid equal
        ' one of the two simulation order labels. Any other status speaks AgentInfomation alone.
        If (Mid(statusid, 1, NTP_REF_ID) = "新規注文シミュレーション") Then
            Agent_Speak("新規注文シミュレーション" & "　" & AgentInfomation)
        ElseIf (Mid(statusid, 1, NTP_REF_ID) = "返済注文シミュレーション") Then
            Agent_Speak("返済注文シミュレーション" & "　" & AgentInfomation)
        Else
            Agent_Speak(AgentInfomation)
        End If
        ' Cleared so that the text of one success is never spoken again for the next one.
        AgentInfomation = ""

    End Sub

    ''' <summary>
    ''' Rewrites the company's "executing" file with one time-stamped line for each account flag
    ''' that is set. calvafencompanyid 1 to 4 picks the file name, and any other value falls back to
    ''' the name used for 1.
    ''' </summary>
    Private Sub OutPrintExecuting()
        Dim endstr As String
        Dim line As String
        Dim ff As Integer

        ff = FreeFile()

        If calvafencompanyid = 1 Then
            endstr = apppath & "楽天証券_注文執行中情報.txt"
        ElseIf calvafencompanyid = 2 Then
            endstr = apppath & "松井証券_注文執行中情報.txt"
        ElseIf calvafencompanyid = 3 Then
            endstr = apppath & "野村ネット証券_注文執行中情報.txt"
        ElseIf calvafencompanyid = 4 Then
            endstr = apppath & "カブドットコム証券_注文執行中情報.txt"
        Else
            endstr = apppath & "楽天証券_注文執行中情報.txt"
        End If

        ' Output mode truncates the file, so stale lines from an earlier call never remain.
        FileOpen(ff, endstr, OpenMode.Output, OpenAccess.Write)
        If account0_stk_mgn0 = True Then
            line = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & ",現物一般口座の注文執行中"
            PrintLine(ff, line)
        Else
        End If
        If account1_stk_mgn0 = True Then
            line = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & ",現物特定口座の注文執行中"
            PrintLine(ff, line)
        Else
        End If
        If account0_stk_mgn1 = True Then
            line = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & ",信用一般口座の注文執行中"
            PrintLine(ff, line)
        Else
        End If
        If account1_stk_mgn1 = True Then
            line = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & ",信用特定口座の注文執行中"
            PrintLine(ff, line)
        Else
        End If
        If account_futures = True Then
            line = Format(fncTickDateTime, "yyyy/MM/dd HH:mm:ss") & ",先物口座の注文執行中"
            PrintLine(ff, line)
        Else
        End If
        FileClose(ff)

        ' When no flag is set, the file just created is empty and is removed. Other code can
        ' therefore treat the file's existence as "an order is executing".
        If account0_stk_mgn0 = True Or account1_stk_mgn0 = True Or account0_stk_mgn1 = True Or account1_stk_mgn1 = True Or account_futures = True Then
        Else
            ' ﾌｧｲﾙ削除
            Kill(endstr)
        End If

    End Sub

    ''' <summary>
    ''' Only after a tick-data simulation login, deletes the holding files for futures buy and sell,
    ''' and for cash, margin buy and margin sell in the general and specific accounts, all keyed by
    ''' calvafencompanyid.
    ''' </summary>
    Private Sub SubPositionFileDelete()
        Dim endstr As String
        Dim Docname As String

        If TickDataSimulationLogin = True Then

            ' ﾌｧｲﾙ削除
            Docname = "先物口座_"
            endstr = apppath & Docname & "持ち株情報_先物買い_証券会社_" & CStr(calvafencompanyid) & ".txt"
            ' Each file is checked with Dir before Kill, because Kill raises an error for a
            ' missing file.
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_先物売り_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If

            Docname = "一般口座_"
            endstr = apppath & Docname & "持ち株情報_現物_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If

            endstr = apppath & Docname & "持ち株情報_信用買い_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用売り_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用買い_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用売り_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If

            Docname = "特定口座_"
            endstr = apppath & Docname & "持ち株情報_現物_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If

            endstr = apppath & Docname & "持ち株情報_信用買い_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用売り_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用買い_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
            endstr = apppath & Docname & "持ち株情報_信用売り_証券会社_" & CStr(calvafencompanyid) & ".txt"
            If Dir(endstr) <> "" Then
                Kill(endstr)
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Splits the input at LF and finds a line whose second "&gt;" piece starts with "成行". From
    ''' five lines further on, it reads numbers cyclically into uri, kehaine and kai for rows 1 to
    ''' 10. As used here, token fills its array from index 1 and returns the piece count.
    ''' </summary>
    Private Sub subGetKehaines(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)

        Dim wklist(10000) As String
        Dim wklist2(1000) As String
        Dim wklist3(1000) As String
        Dim wkstr As String
        Dim wkint As Short
        Dim i As Short
        Dim j As Short
        Dim cnt As Short
        Dim maxcnt As Short
        Dim wkmaxcnt As Short
        Dim wk3cnt As Short

        token(inputdata, vbLf, wklist, maxcnt)
        For cnt = 1 To maxcnt
            wklist2(1) = ""
            wklist2(2) = ""
            wklist2(3) = ""
            token(wklist(cnt), ">", wklist2, wk3cnt)
            If Mid(wklist2(2), 1, 2) = "成行" Then
                i = 1
                j = 1
                ' The scan starts five lines below the marker line, skipping the rows between
                ' them.
                For wkint = (cnt + 5) To maxcnt
                    token(wklist(wkint), ">", wklist2, wk3cnt)
                    If wk3cnt >= 3 Then
                        token(wklist2(2), "<", wklist3, wkmaxcnt)

                        ' An empty value before "<" means the number sits at the start of the next
                        ' line. Any text that is not numeric is stored as "".
                        If wklist3(1) = "" Then
                            token(wklist(wkint + 1), "<", wklist2, wk3cnt)
                            If IsNumeric(wklist2(1)) Then
                                wkstr = wklist2(1)
                            Else
                                wkstr = ""
                            End If
                        ElseIf IsNumeric(wklist3(1)) Then
                            wkstr = wklist3(1)
                        Else
                            wkstr = ""
                        End If

                        ' j cycles 1, 2, 3, and every third value moves to the next row. For
                        ' example, the values 100, 500 and 200 give uri(1)=100, kehaine(1)=500 and
                        ' kai(1)=200, and then i becomes 2.
                        If j = 1 Then

                            uri(i) = wkstr
                            j = j + 1
                        ElseIf j = 2 Then

                            kehaine(i) = wkstr
                            j = j + 1
                        ElseIf j = 3 Then
                            kai(i) = wkstr
                            i = i + 1
                            j = 1
                        Else

                        End If
                        ' Once ten rows are filled, both loops are left. With fewer rows, the
                        ' outer loop goes on looking for another "成行" line, and finding one resets
                        ' i to 1 and overwrites from row 1.
                        If i > 10 Then
                            GoTo dealwindowrefreshskip
                        End If
                    Else
                    End If
                Next
                If i > 10 Then
                    GoTo dealwindowrefreshskip
                End If
            Else
            End If
        Next
dealwindowrefreshskip:
    End Sub
    ''' <summary>
    ''' Works like subGetKehaines on CR-split input. The header is the line whose first "&gt;" piece
    ''' carries the given TD attributes and whose third piece is "&lt;/TR". Each row then spans
    ''' eight values: the 3rd goes to uri, the 5th to kehaine and the 7th to kai, and the 8th
    ''' advances the row.
    ''' </summary>
    Private Sub subGetKehaine2(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
        Dim wklist(10000) As String
        Dim wklist2(1000) As String
        Dim wklist3(1000) As String
        Dim wkstr As String
        Dim wkint As Short
        Dim i As Short
        Dim j As Short
        Dim cnt As Short
        Dim maxcnt As Short
        Dim wkmaxcnt As Short
        Dim wk3cnt As Short

        token(inputdata, vbCr, wklist, maxcnt)
        For cnt = 1 To maxcnt
            ' Clearing these slots first stops the header test from matching on leftovers from a
            ' longer earlier line.
            wklist2(1) = ""
            wklist2(2) = ""
            wklist2(3) = ""
            wklist2(4) = ""
            wklist3(2) = ""
            token(wklist(cnt), ">", wklist2, wk3cnt)
            token(wklist2(1), "<", wklist3, wkmaxcnt)
            If wklist3(2) = "TD align=center bgColor=""#006633"" nowrap width=""65""" And wklist2(3) = "</TR" Then
                i = 1
                j = 1
                For wkint = (cnt + 1) To maxcnt
                    ' Cleared on every line so that a line with fewer pieces cannot reuse the
                    ' previous line's value.
                    wklist2(4) = ""
                    wklist3(1) = ""
                    token(wklist(wkint), ">", wklist2, wk3cnt)
                    If wk3cnt >= 2 Then
                        token(wklist2(4), "<", wklist3, wkmaxcnt)

                        If wklist3(1) = "" Then
                            token(wklist(wkint + 1), "<", wklist2, wk3cnt)
                            If IsNumeric(wklist2(1)) Then
                                wkstr = wklist2(1)
                            Else
                                wkstr = ""
                            End If
                        ElseIf IsNumeric(wklist3(1)) Then
                            wkstr = wklist3(1)
                        Else
                            wkstr = ""
                        End If

                        If j = 1 Then
                            j = j + 1
                        ElseIf j = 2 Then
                            j = j + 1
                        ElseIf j = 3 Then

                            uri(i) = wkstr
                            j = j + 1
                        ElseIf j = 4 Then
                            j = j + 1
                        ElseIf j = 5 Then

                            kehaine(i) = wkstr
                            j = j + 1
                        ElseIf j = 6 Then
                            j = j + 1
                        ElseIf j = 7 Then

                            kai(i) = wkstr
                            j = j + 1
                        ElseIf j = 8 Then

                            i = i + 1
                            j = 1
                        Else

                        End If
                        If i > 10 Then
                            GoTo dealwindowrefreshskip2
                        End If
                    Else
                    End If
                Next
                If i > 10 Then
                    GoTo dealwindowrefreshskip2
                End If
            Else
            End If
        Next
dealwindowrefreshskip2:
    End Sub
    ''' <summary>
    ''' Converts the HTML to text, finds the first line that begins with "買気配数量", and takes at most
    ''' 20 numeric lines that follow it in a row. It then places them into rows 1 to 10, aligned
    ''' toward the bottom.
    ''' </summary>
    Private Sub subGetKehaine3s(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
        Dim wklist(10000) As String
        Dim wklist2(1000) As String
        Dim wkstr As String
        Dim wkint As Integer
        Dim wkmaxkaikeaisu As Integer
        Dim kaikeaisucnt As Integer
        Dim cnt As Integer
        Dim maxcnt As Short
        Dim wkrecount As Integer

        wkstr = fncFromHtmlToText(inputdata)
        token(wkstr, vbLf, wklist, maxcnt)
        For cnt = 1 To maxcnt
            wkstr = fncchardel(wklist(cnt), vbCr)
            ' Line endings are stripped with fncchardel first, so a trailing CR cannot spoil the
            ' prefix or numeric tests.
            If Not Mid(wkstr, 1, 5) = "買気配数量" Then
            Else
                wkmaxkaikeaisu = 0
                For wkint = 1 To 20
                    If IsNumeric(fncchardel(wklist(cnt + wkint), vbCr)) Then
                        wkmaxkaikeaisu = wkmaxkaikeaisu + 1
                        wklist2(wkmaxkaikeaisu) = fncchardel(wklist(cnt + wkint), vbCr)

                    Else
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next

        ' All ten rows are cleared first, so rows the data does not reach end up "". If the marker
        ' is never found, the count stays 0 and every row remains empty.
        For wkint = 1 To 10
            uri(wkint) = ""
            kehaine(wkint) = ""
            kai(wkint) = ""
        Next

        ' The first row used is CInt((20 - n) / 5 + 1). For n = 20 that is 1, and for n = 10 it is
        ' 3. For n = 12, 2.6 rounds to 3.
        wkrecount = CInt(((20 - wkmaxkaikeaisu) / 5) + 1)
        For kaikeaisucnt = 1 To wkmaxkaikeaisu

            ' Values in the first half alternate between uri and kehaine, and values in the second
            ' half between kehaine and kai, with the row advancing after each pair. With n = 20,
            ' values 1 to 10 fill rows 1 to 5 and values 11 to 20 fill rows 6 to 10.
            If kaikeaisucnt <= wkmaxkaikeaisu / 2 Then
                If kaikeaisucnt Mod 2 = 1 Then
                    uri(wkrecount) = wklist2(kaikeaisucnt)
                Else
                    kehaine(wkrecount) = wklist2(kaikeaisucnt)
                    wkrecount = wkrecount + 1
                End If
            Else
                If kaikeaisucnt Mod 2 = 1 Then
                    kehaine(wkrecount) = wklist2(kaikeaisucnt)
                Else
                    kai(wkrecount) = wklist2(kaikeaisucnt)
                    wkrecount = wkrecount + 1
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Reads the best sell and buy quotes. After a line whose second "&gt;" piece starts with "売気"
    ''' or "買気", the next line holds the price, with spaces removed, and the line after holds the
    ''' quantity, with "[" and "]" removed.
    ''' </summary>
    Private Sub subGetKehaine4f(ByRef inputdata As String, ByRef urikehaine As String, ByRef urikehaidekidaka As String, ByRef kaikehaine As String, ByRef kaikehaidekidaka As String)
        Dim wklist(10000) As String
        Dim wklist2(1000) As String
        Dim wklist3(1000) As String
        Dim maxcnt As Short
        Dim maxcnt2 As Short
        Dim maxcnt3 As Short
        Dim cnt As Short

        token(inputdata, vbLf, wklist, maxcnt)
        For cnt = 1 To maxcnt
            wklist2(1) = ""
            wklist2(2) = ""
            wklist2(3) = ""
            token(wklist(cnt), ">", wklist2, maxcnt2)
            ' A sell match does not stop the scan, but a buy match does, so a sell block after the
            ' first buy block is ignored. Outputs whose markers never appear keep the values the
            ' caller passed in.
            If Mid(wklist2(2), 1, 2) = "売気" Then
                token(wklist(cnt + 1), ">", wklist2, maxcnt2)
                token(wklist2(2), "<", wklist3, maxcnt3)
                urikehaine = spacealldel(wklist3(1))
                token(wklist(cnt + 2), ">", wklist2, maxcnt2)
                token(wklist2(2), "<", wklist3, maxcnt3)
                urikehaidekidaka = fncchardel(fncchardel(wklist3(1), "]"), "[")
            ElseIf Mid(wklist2(2), 1, 2) = "買気" Then
                token(wklist(cnt + 1), ">", wklist2, maxcnt2)
                token(wklist2(2), "<", wklist3, maxcnt3)
                kaikehaine = spacealldel(wklist3(1))
                token(wklist(cnt + 2), ">", wklist2, maxcnt2)
                token(wklist2(2), "<", wklist3, maxcnt3)
                kaikehaidekidaka = fncchardel(fncchardel(wklist3(1), "]"), "[")
                Exit For
            Else
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the request-list filters to fixed defaults, then refreshes the list through showselect.
    ''' accountCd3_Combo needs at least three items and Deal3_Combo at least seven, or SelectedIndex
    ''' raises ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub request_list_form_init()

        accountCd3_Combo.SelectedIndex = 2
        Period3_Combo.SelectedIndex = 0
        Sort3_Combo.SelectedIndex = 0
        Sort34_Combo.SelectedIndex = 0
        Deal3_Combo.SelectedIndex = 6
        Deal34_Combo.SelectedIndex = 0
        Status3_Combo.SelectedIndex = 0
        Call showselect()
    End Sub

    ''' <summary>
    ''' Puts deal2_Frame at the same position as positionlist_Frame so that the two can swap in
    ''' place. It enables the order controls only when a code has been entered, and ends with the
    ''' holdings list showing.
    ''' </summary>
    Private Sub position_order_form_init()

        deal2_Frame.Left = positionlist_Frame.Left
        deal2_Frame.Top = positionlist_Frame.Top

        If meigara_code2.Text = "" Then
            Call position_order_deal_enablefalse()
        Else
            Call position_order_deal_enabletrue()
        End If
        Call showselect2()

        accountCd2_Combo.SelectedIndex = 0 ' "一般" ' 口座区分(一般、特定)

        Call position_order_deal_visiblefalse()

    End Sub

    ''' <summary>
    ''' Hides the order panel, shows the holdings list and resets the list and scroll bar to zero
    ''' rows before drawing it.
    ''' </summary>
    Private Sub position_order_deal_visiblefalse()
        oder2_Command.Visible = False ' "注文" ' 注文ボタン表示設定
        deal2_Frame.Visible = False ' 発注画面表示設定

        positionlist_Frame.Visible = True ' 持ち株画面表示設定
        Positionlistcount = 0
        ' With Positionlistcount 0 and LargeChange L, Maximum becomes L-1 and then L-1+20-L = 19,
        ' with LargeChange 20. The highest scroll value, Maximum-LargeChange+1, is therefore 0, so
        ' an empty list cannot scroll.
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        VScroll2.SmallChange = 1
        Dim shaft_effect As Short
        shaft_effect = 20 '  マウスホイール全体設定
        VScroll2.Maximum = VScroll2.Maximum + shaft_effect - VScroll2.LargeChange
        VScroll2.LargeChange = shaft_effect
        Call showposition(Positionlistcount)
    End Sub

    ''' <summary>
    ''' The counterpart of position_order_deal_visiblefalse: the order panel and its button replace
    ''' the holdings list.
    ''' </summary>
    Private Sub position_order_deal_visibletrue()
        oder2_Command.Visible = True ' "注文" ' 注文ボタン表示設定
        deal2_Frame.Visible = True ' 発注画面表示設定

        positionlist_Frame.Visible = False ' 持ち株画面表示設定
    End Sub
    ''' <summary>
    ''' The new-order controls are enabled only when a code has been entered.
    ''' </summary>
    Private Sub new_order_form_init()

        If meigara_code.Text = "" Then
            Call new_order_deal_enablefalse()
        Else
            Call new_order_deal_enabletrue()
        End If

    End Sub

    ''' <summary>
    ''' Enables the new-order inputs and the board boxes (indices 0 to 5 and 0 to 15). TabStop is
    ''' set to False on the board boxes so that Tab skips them.
    ''' </summary>
    Private Sub new_order_deal_enabletrue()
        Dim i As Short

        For i = 0 To 1
            Futures_Option(i).Enabled = True
        Next

        For i = 0 To 5
            kakaku_Text(i).Enabled = True
            kakaku_Text(i).TabStop = False
        Next
        For i = 0 To 15
            uri_Text(i).Enabled = True
            uri_Text(i).TabStop = False
            kehaine_Text(i).Enabled = True
            kehaine_Text(i).TabStop = False
            kai_Text(i).Enabled = True
            kai_Text(i).TabStop = False
        Next

        For i = 0 To 1
            tradeType_Option(i).Enabled = True
        Next

        For i = 0 To 1
            mgnMaturityCd_Option(i).Enabled = True
        Next
        orderValue_Text.Enabled = True

        For i = 0 To 1
            marketOrderKbn_Option(i).Enabled = True
        Next
        marketOrderPrice_Text.Enabled = True
        execCondCd_Combo.Enabled = True ' "注文条件コード" ' 指値条件
        For i = 0 To 1
            accountCd_Option(i).Enabled = True
        Next
        refresh_Command.Enabled = True
        dde_Command.Enabled = True
        ' In DDE mode, enabling also connects the quote feed for meigara_code, using channel index
        ' 0.
        If DdeMode = True Then
            Call PreDdeConnect(meigara_code.Text, 0)
        Else
        End If
        ' The order button is enabled only when one of the four pass flags is set. This routine
        ' never disables it.
        If administratorpasscheck = True Or calvafenpasscheck = True Or calvafencontinue = True Or trialpasscheck = True Then
            oder_Command.Enabled = True
        Else
        End If

    End Sub

    ''' <summary>
    ''' The position-panel twin of new_order_deal_enabletrue. It uses the "2" controls, tests
    ''' DdeMode2 and connects meigara_code2 on channel index 1.
    ''' </summary>
    Private Sub position_order_deal_enabletrue()
        Dim i As Short

        For i = 0 To 5
            kakaku2_Text(i).Enabled = True
            kakaku2_Text(i).TabStop = False
        Next
        For i = 0 To 15
            uri2_Text(i).Enabled = True
            uri2_Text(i).TabStop = False
            kehaine2_Text(i).Enabled = True
            kehaine2_Text(i).TabStop = False
            kai2_Text(i).Enabled = True
            kai2_Text(i).TabStop = False
        Next

        For i = 0 To 1
            mgnMaturityCd2_Option(i).Enabled = True
        Next
        orderValue2_Text.Enabled = True

        For i = 0 To 1
            marketOrderKbn2_Option(i).Enabled = True
        Next
        marketOrderPrice2_Text.Enabled = True
        execCondCd2_Combo.Enabled = True ' "注文条件コード" ' 指値条件
        For i = 0 To 1
            accountCd2_Option(i).Enabled = True
        Next
        refresh2_Command.Enabled = True
        dde2_Command.Enabled = True
        If DdeMode2 = True Then
            Call PreDdeConnect(meigara_code2.Text, 1)
        Else
        End If
        If administratorpasscheck = True Or calvafenpasscheck = True Or calvafencontinue = True Or trialpasscheck = True Then
            oder2_Command.Enabled = True
        Else
        End If

    End Sub

End Class
