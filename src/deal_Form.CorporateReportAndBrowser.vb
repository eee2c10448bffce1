' Adds to deal_Form four groups of code: helpers that scan report HTML for period rows,
' double-click handlers that copy a price into an order box, handlers where a Ctrl+Shift
' right-click switches a hidden setting, and a navigation layer for the embedded WebBrowser.
' Navigation is a handshake over shared state. SubNavigateInit clears oHttpStatus and
' ObjWebResponse, then an action such as Navigate, a clicked element or an invoked script starts a
' page load. SubNavigateWait pumps messages until WebBrowser1_DocumentCompleted or a poll-count
' timeout sets oHttpStatus, leaving the page body in ObjWebResponse. Login_Button2_Click runs two
' such cycles and passes the resulting HTML to subGetSessionID.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Text
Imports System.Media
Imports System.Net.Mail
Imports System.Math
Imports System.Threading
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks the report rows in document order and returns "meigaracode,period,division,volume" for
    ''' the first row whose period key reaches the current yyMM. Matching stops at the first row
    ''' whose three cells are all "&amp;nbsp;". When either stop happens, or the input has no
    ''' matching rows, the result stays "meigaracode,,,".
    ''' </summary>
    Private Function fncGetCorporateReport3(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim wrsptn As String
        Dim wsptn As String
        Dim wscount As Short
        Dim wstrarray(100) As String
        Dim wregex As System.Text.RegularExpressions.Regex
        Dim wmatch As System.Text.RegularExpressions.Match

        Dim wdate As String
        Dim wdivision As String
        Dim wvolume As String
        Dim wYYMM As String

        ' Each match covers one align-l cell and the next two align-r cells. Lazy .*? with
        ' Singleline lets a match cross line breaks while stopping at the nearest closing </td>,
        ' so consecutive matches step through the rows one by one.
        wsptn = "align-l"">(?<yymm>.*?)</td>.*?align-r"">(?<division>.*?)</td>.*?align-r"">(?<volume>.*?)</td>"
        wregex = New System.Text.RegularExpressions.Regex(wsptn, System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        wmatch = wregex.Match(inputdata)

        wdate = ""
        wdivision = ""
        wvolume = ""

        ' Default result, returned unchanged unless a later row triggers the stop case that
        ' carries data.
        fncGetCorporateReport3 = meigaracode & "," & wdate & "," & wdivision & "," & wvolume

        Do Until Not wmatch.Success

            wYYMM = wmatch.Groups("yymm").Value
            ' fncchardel is applied with "," to every cell, so cell text cannot add extra fields
            ' to the comma-joined result.
            wdate = fncchardel(wYYMM, ",")

            wYYMM = wmatch.Groups("division").Value
            wdivision = fncchardel(wYYMM, ",")

            wYYMM = wmatch.Groups("volume").Value
            wvolume = fncchardel(wYYMM, ",")

            ' Splits the period on "."; element 1 and the first two characters of element 2 are
            ' then turned into a four-digit yyMM key.
            token(wdate, ".", wstrarray, wscount)

            If IsNumeric(wstrarray(1)) And IsNumeric(Mid(wstrarray(2), 1, 2)) Then
                ' A first token of 50 or more is replaced by 00. For example, 75 becomes 00, so
                ' the key starts with 00 and compares below a current yyMM whose year digits are
                ' above 00, and the search continues.
                If CInt(wstrarray(1)) < 50 Then
                Else
                    wstrarray(1) = CStr("00")
                End If
                ' Both parts are padded to two digits, so the key has a fixed width and the string
                ' comparison with Format(Now, "yyMM") orders it like a number.
                wrsptn = Format(CInt(wstrarray(1)), "00") & Format(CInt(Mid(wstrarray(2), 1, 2)), "00")
            Else
                ' Non-numeric periods get fixed keys: 9901 is at or above any current yyMM up to
                ' 9901 and so stops the search, while 0001 sorts low and lets it go on.
                If Mid(wstrarray(1), 1, 1) = "予" Then
                    wrsptn = "9901"
                Else
                    wrsptn = "0001"
                End If
            End If

            ' The loop ends on the first row that is either entirely "&nbsp;" or whose key is at
            ' or after the current month.
            If ((wdate = "&nbsp;") And (wdivision = "&nbsp;") And (wvolume = "&nbsp;")) Or (wrsptn >= Format(Now, "yyMM")) Then
                If (wdate = "&nbsp;") And (wdivision = "&nbsp;") And (wvolume = "&nbsp;") Then
                    wdate = ""
                    wdivision = ""
                    wvolume = ""
                Else
                    ' Only the dated stop case writes the row into the result. The all-"&nbsp;"
                    ' case clears the locals but leaves the default "meigaracode,,," in place.
                    fncGetCorporateReport3 = meigaracode & "," & wdate & "," & wdivision & "," & wvolume
                End If
                Exit Do
            End If

            wmatch = wmatch.NextMatch

        Loop

    End Function

    ''' <summary>
    ''' Uses the same row walk and yyMM key as fncGetCorporateReport3, but rows are found after a
    ''' "date2" cell followed by two plain &lt;td&gt; cells. The result is always rewritten at the
    ''' stop point; for an all-"&amp;nbsp;" row that still gives "meigaracode,,,".
    ''' </summary>
    Private Function fncGetCorporateReport13(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim wrsptn As String
        Dim wsptn As String
        Dim wscount As Short
        Dim wstrarray(100) As String
        Dim wregex As System.Text.RegularExpressions.Regex
        Dim wmatch As System.Text.RegularExpressions.Match

        Dim wdate As String
        Dim wdivision As String
        Dim wvolume As String
        Dim wYYMM As String

        ' Each capture runs up to the next "<", so a cell whose content starts with a nested tag
        ' yields an empty capture.
        wsptn = "date2"">(?<yymm>.*?)<.*?<td>(?<division>.*?)<.*?<td>(?<volume>.*?)<"
        wregex = New System.Text.RegularExpressions.Regex(wsptn, System.Text.RegularExpressions.RegexOptions.Singleline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        wmatch = wregex.Match(inputdata)

        wdate = ""
        wdivision = ""
        wvolume = ""

        fncGetCorporateReport13 = meigaracode & "," & wdate & "," & wdivision & "," & wvolume

        Do Until Not wmatch.Success

            wYYMM = wmatch.Groups("yymm").Value
            wdate = fncchardel(wYYMM, ",")

            wYYMM = wmatch.Groups("division").Value
            wdivision = fncchardel(wYYMM, ",")

            wYYMM = wmatch.Groups("volume").Value
            wvolume = fncchardel(wYYMM, ",")

            token(wdate, ".", wstrarray, wscount)

            If IsNumeric(wstrarray(1)) And IsNumeric(Mid(wstrarray(2), 1, 2)) Then
                If CInt(wstrarray(1)) < 50 Then
                Else
                    wstrarray(1) = CStr("00")
                End If
                wrsptn = Format(CInt(wstrarray(1)), "00") & Format(CInt(Mid(wstrarray(2), 1, 2)), "00")
            Else
                ' Unlike fncGetCorporateReport3, any non-numeric period other than "&nbsp;" ends
                ' the search, not only ones starting with 予.
                If (Mid(wstrarray(1), 1, 1) = "予") Or (wdate <> "&nbsp;") Then
                    wrsptn = "9901"
                Else
                    wrsptn = "0001"
                End If
            End If
            If ((wdate = "&nbsp;") And (wdivision = "&nbsp;") And (wvolume = "&nbsp;")) Or (wrsptn >= Format(Now, "yyMM")) Then
                If (wdate = "&nbsp;") And (wdivision = "&nbsp;") And (wvolume = "&nbsp;") Then
                    wdate = ""
                    wdivision = ""
                    wvolume = ""
                Else
                End If
                fncGetCorporateReport13 = meigaracode & "," & wdate & "," & wdivision & "," & wvolume
                Exit Do
            End If

            wmatch = wmatch.NextMatch

        Loop

    End Function
    ''' <summary>
    ''' Copies the double-clicked cell's text, passed through fncchardel with vbCr, vbLf and vbTab
    ''' in turn, into an order price box. Holding Shift sends it to the secondary price box, but
    ''' only while that box is visible.
    ''' </summary>
    Private Sub kehaine_Text_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _kehaine_Text_15.DoubleClick, _kehaine_Text_14.DoubleClick, _kehaine_Text_13.DoubleClick, _kehaine_Text_12.DoubleClick, _kehaine_Text_11.DoubleClick, _kehaine_Text_10.DoubleClick, _kehaine_Text_9.DoubleClick, _kehaine_Text_8.DoubleClick, _kehaine_Text_7.DoubleClick, _kehaine_Text_6.DoubleClick, _kehaine_Text_5.DoubleClick, _kehaine_Text_4.DoubleClick, _kehaine_Text_3.DoubleClick, _kehaine_Text_2.DoubleClick, _kehaine_Text_1.DoubleClick, _kehaine_Text_0.DoubleClick
        Dim index As Integer
        Dim tmptext As String
        Dim tmptext2 As String
        Dim tb1 As System.Windows.Forms.TextBox

        tb1 = sender
        Dim strPrefix As String = "_kehaine_Text_"
        index = tb1.Name.Substring(strPrefix.Length, tb1.Name.Length - strPrefix.Length)
        index = CInt(tb1.Tag)

        If Control.ModifierKeys = (Keys.Shift) And wmarketOrderPrice_Text.Visible = True Then
            tmptext = fncchardel(tb1.Text, vbCr)
            tmptext2 = fncchardel(tmptext, vbLf)
            wmarketOrderPrice_Text.Text = fncchardel(tmptext2, vbTab)
        Else
            tmptext = fncchardel(tb1.Text, vbCr)
            tmptext2 = fncchardel(tmptext, vbLf)
            marketOrderPrice_Text.Text = fncchardel(tmptext2, vbTab)
        End If

        ' For administrators, also stamps the order label with the current time, the primary price
        ' and a buy or sell word taken from tradeType_Option(0).
        If administratorpasscheck = True Then
            If tradeType_Option(0).Checked Then
                NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & marketOrderPrice_Text.Text & " 買い"
            Else
                NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & marketOrderPrice_Text.Text & " 売り"
            End If
            NewOrderDateTime_Label.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same as kehaine_Text_DoubleClick for the second order panel, without the timestamp label.
    ''' </summary>
    Private Sub kehaine2_Text_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _kehaine2_Text_15.DoubleClick, _kehaine2_Text_14.DoubleClick, _kehaine2_Text_13.DoubleClick, _kehaine2_Text_12.DoubleClick, _kehaine2_Text_11.DoubleClick, _kehaine2_Text_10.DoubleClick, _kehaine2_Text_9.DoubleClick, _kehaine2_Text_8.DoubleClick, _kehaine2_Text_7.DoubleClick, _kehaine2_Text_6.DoubleClick, _kehaine2_Text_5.DoubleClick, _kehaine2_Text_4.DoubleClick, _kehaine2_Text_3.DoubleClick, _kehaine2_Text_2.DoubleClick, _kehaine2_Text_1.DoubleClick, _kehaine2_Text_0.DoubleClick
        Dim index As Integer
        Dim tmptext As String
        Dim tmptext2 As String

        Dim tb1 As System.Windows.Forms.TextBox

        tb1 = sender
        Dim strPrefix As String = "_kehaine2_Text_"
        index = tb1.Name.Substring(strPrefix.Length, tb1.Name.Length - strPrefix.Length)
        index = CInt(tb1.Tag)

        If Control.ModifierKeys = (Keys.Shift) And wmarketOrderPrice2_Text.Visible = True Then
            tmptext = fncchardel(tb1.Text, vbCr)
            tmptext2 = fncchardel(tmptext, vbLf)
            wmarketOrderPrice2_Text.Text = fncchardel(tmptext2, vbTab)
        Else
            tmptext = fncchardel(tb1.Text, vbCr)
            tmptext2 = fncchardel(tmptext, vbLf)
            marketOrderPrice2_Text.Text = fncchardel(tmptext2, vbTab)
        End If

    End Sub
    Private Sub _Deal_Option_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Deal_Option_2.Click
        ' Counts clicks only; the counter is not reset in this handler.
        AutoTradeOnlyCount = AutoTradeOnlyCount + 1
    End Sub
    ''' <summary>
    ''' Dividing by &amp;H100000 maps MouseButtons.Left to 1 and Right to 2, and dividing
    ''' ModifierKeys by &amp;H10000 makes Shift 1 and Control 2. Shift = 3 therefore means
    ''' Ctrl+Shift, and only a right-click with both held acts here.
    ''' </summary>
    Private Sub _Futures_Option_0_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Futures_Option_0.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 3 Then
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
            ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                If MsgBox("マンスリー限月を有効にしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                    ' subPutDravatixRege(50) runs after either answer, so it always sees the
                    ' updated MonthlyContractMonth.
                    MonthlyContractMonth = True
                    Futures_Frame.Text = "先物区分（マンスリー限月は有効）"
                Else
                    MonthlyContractMonth = False
                    Futures_Frame.Text = "先物区分（マンスリー限月は無効）"
                End If

                'SetDefcodeの再設定判断
                subPutDravatixRege(50)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+Shift right-click switches MailStop and shows the state in the frame caption, colour
    ''' and sender label.
    ''' </summary>
    Private Sub Mail_Server_Label_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Mail_Server_Label.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 3 Then
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
            ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                If MsgBox("メール通知を一時的に停止しますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                    MailStop = True
                    Mail_Frame.Text = "メール通知（一時的に停止）"
                    Mail_Frame.ForeColor = System.Drawing.Color.Blue
                    Mail_Send_Label.Text = "メール送信停止"
                Else
                    MailStop = False
                    Mail_Frame.Text = "メール通知"
                    Mail_Frame.ForeColor = System.Drawing.Color.Black
                    Mail_Send_Label.Text = "送信元アドレス："
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+Shift right-click first offers stop-order mode, which sets RLimitOption to 1 and hides
    ''' the secondary price box. Declining clears RLimitOption and moves on to the double-limit
    ''' choice.
    ''' </summary>
    Private Sub _marketOrderKbn_Option_0_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _marketOrderKbn_Option_0.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 3 Then
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
            ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                If MsgBox("逆指値の指定をしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                    _marketOrderKbn_Option_0.Text = "逆指値"
                    _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Red
                    wmarketOrderPrice_Text.Visible = False
                    RLimitOption = 1
                    WLimitOption = 0
                Else
                    RLimitOption = 0
                    ' The double-limit prompts appear only for calvafencompanyid 1, 2 or 4 and
                    ' codes 1005 or 1006. Answering Yes twice gives WLimitOption 3, Yes then No
                    ' gives 2, and any refusal or other code resets the mode to 0.
                    If (calvafencompanyid = 1) Or (calvafencompanyid = 2) Or (calvafencompanyid = 4) Then
                        If meigara_code.Text = "1005" Or meigara_code.Text = "1006" Then
                            If MsgBox("Ｗ指値の指定をしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                                If MsgBox("ターゲット価格に達した後、成行の指定をしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                                    _marketOrderKbn_Option_0.Text = "Ｗ指成"
                                    _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Red
                                    wmarketOrderPrice_Text.Visible = True
                                    WLimitOption = 3
                                Else
                                    _marketOrderKbn_Option_0.Text = "Ｗ指値"
                                    _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Red
                                    wmarketOrderPrice_Text.Visible = True
                                    WLimitOption = 2
                                End If
                            Else
                                _marketOrderKbn_Option_0.Text = "指し値"
                                _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Black
                                wmarketOrderPrice_Text.Visible = False
                                WLimitOption = 0
                            End If
                        Else
                            _marketOrderKbn_Option_0.Text = "指し値"
                            _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Black
                            wmarketOrderPrice_Text.Visible = False
                            WLimitOption = 0
                            MsgBox("日経先物、日経先物ミニ以外でＷ指値の指定はできません。", MsgBoxStyle.Exclamation, "株てくおーと")
                        End If
                    ElseIf calvafencompanyid = 3 Then
                        ' Any calvafencompanyid outside 1 to 4 leaves the caption and WLimitOption
                        ' as they are, with only RLimitOption cleared.
                        _marketOrderKbn_Option_0.Text = "指し値"
                        _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Black
                        wmarketOrderPrice_Text.Visible = False
                        WLimitOption = 0
                        MsgBox("野村ネット証券でＷ指値の指定はできません。", MsgBoxStyle.Exclamation, "株てくおーと")
                    Else
                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the double-limit part of _marketOrderKbn_Option_0_MouseDown for the second panel,
    ''' with no stop-order step. It writes the same WLimitOption field as the first panel, so
    ''' whichever panel was set last decides the value.
    ''' </summary>
    Private Sub _marketOrderKbn2_Option_0_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _marketOrderKbn2_Option_0.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 3 Then
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
            ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                If (calvafencompanyid = 1) Or (calvafencompanyid = 2) Or (calvafencompanyid = 4) Then
                    If meigara_code2.Text = "1005" Or meigara_code2.Text = "1006" Then
                        If MsgBox("Ｗ指値の指定をしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                            If MsgBox("ターゲット価格に達した後、成行の指定をしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                                _marketOrderKbn2_Option_0.Text = "Ｗ指成"
                                _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Red
                                wmarketOrderPrice2_Text.Visible = True
                                WLimitOption = 3
                            Else
                                _marketOrderKbn2_Option_0.Text = "Ｗ指値"
                                _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Red
                                wmarketOrderPrice2_Text.Visible = True
                                WLimitOption = 2
                            End If
                        Else
                            _marketOrderKbn2_Option_0.Text = "指し値"
                            _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Black
                            wmarketOrderPrice2_Text.Visible = False
                            WLimitOption = 0
                        End If
                    Else
                        _marketOrderKbn2_Option_0.Text = "指し値"
                        _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Black
                        wmarketOrderPrice2_Text.Visible = False
                        WLimitOption = 0
                        MsgBox("日経先物、日経先物ミニ以外でＷ指値の指定はできません。", MsgBoxStyle.Exclamation, "株てくおーと")
                    End If
                ElseIf calvafencompanyid = 3 Then
                    _marketOrderKbn2_Option_0.Text = "指し値"
                    _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Black
                    wmarketOrderPrice2_Text.Visible = False
                    WLimitOption = 0
                    MsgBox("野村ネット証券でＷ指値の指定はできません。", MsgBoxStyle.Exclamation, "株てくおーと")
                Else
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' CheckedChanged is raised both when the button becomes checked and when it becomes unchecked,
    ''' so this runs on either change.
    ''' </summary>
    Private Sub DDE_RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDE_RadioButton1.CheckedChanged

        fxddeserverid = 0

    End Sub

    Private Sub DDE_RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DDE_RadioButton2.CheckedChanged

        fxddeserverid = 1

    End Sub
    ''' <summary>
    ''' Ctrl+Shift right-click toggles LogoutControlActionStop and relabels the button to match.
    ''' </summary>
    Private Sub search2_Command_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles search2_Command.MouseDown

        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 3 Then
            If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
            ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then

                If MsgBox("ログアウト抑止の処理を一時停止しますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                    LogoutControlActionStop = True
                    search2_Command.Text = "停止"
                    ' Pausing also clears the five account flags. Resuming only clears the stop
                    ' flag and leaves those flags false.
                    account0_stk_mgn0 = False
                    account1_stk_mgn0 = False
                    account0_stk_mgn1 = False
                    account1_stk_mgn1 = False
                    account_futures = False
                Else
                    LogoutControlActionStop = False
                    search2_Command.Text = "検索"

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' DocumentCompleted also fires for each frame. Comparing e.Url with the browser's own Url
    ''' keeps only the top-level page, whose body becomes the response that SubNavigateWait is
    ''' polling for.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

        If e.Url = CType(sender, System.Windows.Forms.WebBrowser).Url Then

            ObjWebResponse = WebBrowser1.Document.Body.InnerHtml

            oHttpStatus = True

        End If

    End Sub
    ''' <summary>
    ''' Must run before the action that starts a load; otherwise a completion flag left from the
    ''' previous page would end the next wait at once.
    ''' </summary>
    Private Sub SubNavigateInit(ByRef WaitCount As Integer)

        WebBrowser1.ScriptErrorsSuppressed = True
        oHttpStatus = False
        ObjWebResponse = ""
        ' WaitCount is a number of polls rather than milliseconds. Each poll sleeps 10 ms plus
        ' message pumping, so 100 means at least one second.
        DocumentCompletedWaitCount = WaitCount
        DocumentCompletedCount = 0
    End Sub
    ''' <summary>
    ''' Blocks the caller on the UI thread until oHttpStatus is set.
    ''' </summary>
    Private Sub SubNavigateWait()
        Do While (oHttpStatus = False)
            ' DoEvents is what lets WebBrowser1_DocumentCompleted run on this same thread; without
            ' it the loop could only end by timeout.
            Application.DoEvents()
            System.Threading.Thread.Sleep(10)
            DocumentCompletedCount = DocumentCompletedCount + 1
            ' On timeout, whatever body has loaded so far becomes the response. If there is no
            ' document yet, ObjWebResponse stays "" and the wait still ends.
            If DocumentCompletedCount >= DocumentCompletedWaitCount Then

                If WebBrowser1.Document IsNot Nothing AndAlso WebBrowser1.Document.Body IsNot Nothing Then
                    ObjWebResponse = WebBrowser1.Document.Body.InnerHtml
                End If

                oHttpStatus = True

            End If
        Loop
    End Sub
    ''' <summary>
    ''' Loads strURI and waits for it, with the init, navigate, wait order the handshake requires.
    ''' </summary>
    Private Sub SubNavigate(ByRef strURI As String, ByRef WaitCount As Integer)

        Call SubNavigateInit(WaitCount)

        WebBrowser1.Navigate(strURI)

        Call SubNavigateWait()


    End Sub
    ''' <summary>
    ''' Opens the login page, fills both fields and clicks the login button, then waits for the next
    ''' page. Session details are read from that page's HTML, and the buttons are switched to the
    ''' logged-in state.
    ''' </summary>
    Private Sub Login_Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Login_Button2.Click
        Dim strURI As String
        Dim WaitCount As Integer

        strURI = "https://www.rakuten-sec.co.jp/ITS/V_ACT_Login.html"
        WaitCount = 100
        Call SubNavigate(strURI, WaitCount)

        WaitCount = 100

        ' The handshake is re-armed before the click so that the page loaded after login, rather
        ' than the login page, completes the wait.
        Call SubNavigateInit(WaitCount)
        ' Login ids and passwords are indexed by calvafencompanyid - 1.
        WebBrowser1.Document.GetElementById("form-login-id").InnerText = LoginId_Text(calvafencompanyid - 1).Text
        WebBrowser1.Document.GetElementById("form-login-pass").InnerText = LoginPassWord_Text(calvafencompanyid - 1).Text

        WebBrowser1.Document.GetElementById("login-btn").InvokeMember("click")

        Call SubNavigateWait()

        ' ObjWebResponse here holds the body of the page shown after login, or a partial page if
        ' the wait timed out.
        subGetSessionID(ObjWebResponse)
        SessionID = SessionID
        basedir = BrokerUrl(1)

        CorporateReport_Button.Enabled = True
        login_Command.Enabled = False
        Login_Button2.Enabled = False
        logout_Command.Enabled = True

    End Sub
    ''' <summary>
    ''' Clicks the element with the given id and waits for the page it loads.
    ''' </summary>
    Private Sub SubLinkClick(ByRef ElementById As String, ByRef WaitCount As Integer)
        Call SubNavigateInit(WaitCount)
        WebBrowser1.Document.GetElementById(ElementById).InvokeMember("Click")

        Call SubNavigateWait()

    End Sub

    ''' <summary>
    ''' Clicks the first anchor whose InnerText matches SearchChar exactly. If none matches, nothing
    ''' is clicked, and the wait runs until timeout and returns the current page body.
    ''' </summary>
    Private Sub SubLinkClick2(ByRef SearchChar As String, ByRef WaitCount As Integer)

        Dim objCurrent As HtmlElement

        Call SubNavigateInit(WaitCount)

        For Each objCurrent In WebBrowser1.Document.GetElementsByTagName("a")
            If objCurrent.InnerText = SearchChar Then
                objCurrent.InvokeMember("Click")
                Exit For
            End If

        Next

        Call SubNavigateWait()

    End Sub
    ''' <summary>
    ''' Calls the page's script function functionchar with Index as its only argument, then waits as
    ''' for a navigation.
    ''' </summary>
    Private Sub SubJacascriptExec(ByRef functionchar As String, ByRef Index As String, ByRef WaitCount As Integer)

        Dim args As Object() = New Object(0) {}

        args(0) = Index

        Call SubNavigateInit(WaitCount)
        WebBrowser1.Document.InvokeScript(functionchar, args)
        Call SubNavigateWait()

    End Sub
    ''' <summary>
    ''' Administrators only: Ctrl+Shift right-click sets YoryokuMailSend from the prompt, then runs
    ''' the normal logout handler directly, so logout happens whichever answer is given.
    ''' </summary>
    Private Sub logout_Command_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles logout_Command.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If administratorpasscheck = True Then
            If Shift = 3 Then
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                    If MsgBox("ログアウト時、ログアウト情報をメールで通知しますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと（ログアウト情報出力）") = MsgBoxResult.Yes Then
                        YoryokuMailSend = True
                    Else
                        YoryokuMailSend = False
                    End If
                    Call logout_Command_Click(logout_Command, New System.EventArgs())
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only when calvafencompanyid is 2. Ctrl+Shift right-click swaps the option's caption
    ''' between "特定" and "ＮＩＳＡ", and any other caption is left unchanged.
    ''' </summary>
    Private Sub _accountCd_Option_1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _accountCd_Option_1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If calvafencompanyid = 1 Then
        ElseIf calvafencompanyid = 2 Then
            If Shift = 3 Then
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                    If accountCd_Option(1).Text = "特定" Then
                        accountCd_Option(1).Text = "ＮＩＳＡ"
                    ElseIf accountCd_Option(1).Text = "ＮＩＳＡ" Then
                        accountCd_Option(1).Text = "特定"
                    Else
                    End If
                End If
            End If
        ElseIf calvafencompanyid = 3 Then
        ElseIf calvafencompanyid = 4 Then
        End If
    End Sub
    ''' <summary>
    ''' Same caption swap as _accountCd_Option_1_MouseDown, for the second panel's option.
    ''' </summary>
    Private Sub _accountCd2_Option_1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _accountCd2_Option_1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If calvafencompanyid = 1 Then
        ElseIf calvafencompanyid = 2 Then
            If Shift = 3 Then
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                    If accountCd2_Option(1).Text = "特定" Then
                        accountCd2_Option(1).Text = "ＮＩＳＡ"
                    ElseIf accountCd2_Option(1).Text = "ＮＩＳＡ" Then
                        accountCd2_Option(1).Text = "特定"
                    Else
                    End If
                End If
            End If
        ElseIf calvafencompanyid = 3 Then
        ElseIf calvafencompanyid = 4 Then
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking tab 3 as an administrator puts mail notification into the same stopped state
    ''' as Mail_Server_Label_MouseDown; undoing it needs that handler. Tab 4 sets Intargetpath.
    ''' </summary>
    Private Sub SSTab1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SSTab1.DoubleClick

        If SSTab1.SelectedIndex = 3 Then
            If administratorpasscheck = True Then
                MailStop = True                     'メール通知の全てのチェックボックスを無効
                Mail_Frame.Text = "メール通知（一時的に停止）"
                Mail_Frame.ForeColor = System.Drawing.Color.Blue
                Mail_Send_Label.Text = "メール送信停止"
            Else
            End If
        ElseIf SSTab1.SelectedIndex = 4 Then
            Intargetpath = True
        End If

    End Sub
    ''' <summary>
    ''' Ctrl+Shift (Shift = 3) right-click chooses whether voice notification checks exchange rates
    ''' or stock prices and relabels both captions to match. The Shift-only case (1) has no action.
    ''' </summary>
    Private Sub CurrentPriceLabel_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CurrentPriceLabel.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Select Case Shift
            Case 3
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                    If MsgBox("音声通知の対象を株価でなく為替にしますか？" & vbNewLine & "　はい：為替をチェックします。" & vbNewLine & "いいえ：株価をチェックします。", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと") = MsgBoxResult.Yes Then
                        ExchangekCheck = True
                        CurrentPriceLabel.Text = "現在為替"
                        GroupBox3.Text = "音声通知情報　　判定条件　　　　 　設定為替　　　　 音量"
                    Else
                        ExchangekCheck = False
                        CurrentPriceLabel.Text = "現在株価"
                        GroupBox3.Text = "音声通知情報　　判定条件　　　　　 設定株価 　　　　音量"
                    End If
                End If
            Case 1
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                    If administratorpasscheck = True Then
                    Else

                    End If
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Sends the same text as both subject and sender argument: the selected error text followed by
    ''' this computer's name in brackets.
    ''' </summary>
    Private Sub Mail_Send_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mail_Send_Button.Click
        Dim i As Short
        Dim wstrarray(100) As String
        Dim wFromAdr As String
        Dim wkeyword1 As String
        Dim okflg As Integer

        wkeyword1 = ErrorComboBox.Text & " （" & My.Computer.Name & "）"        '件名
        wFromAdr = wkeyword1

        ' Tries up to five times, 500 ms apart. okflg is reset to 0 before each call, and the loop
        ' continues only when Contract_Mail_Send2 leaves it nonzero. After a fifth nonzero result
        ' the handler ends without further notice.
        For i = 1 To 5
            okflg = 0
            Call Contract_Mail_Send2(wkeyword1, wFromAdr, okflg)
            If okflg = 0 Then
                Exit Sub
            End If
            Thread.Sleep(500)

        Next

    End Sub


End Class
