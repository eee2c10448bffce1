' Sends form-encoded POST requests and builds the order parameter strings those requests carry.
' PostoHttp sends a parameter string to a URI using the shared Cookie container. It decodes the
' reply into ObjWebResponse and shows it in three rich text boxes, can save it to dated files, and
' on failure raises mail and message-box alerts. Each subNewOderFormSendParm routine appends
' '&'-prefixed fields to the form-level sendparm from the current option buttons, text boxes and
' combos, so it extends whatever sendparm already holds. State kept between calls includes
' BeforeStatusid, SameBeforeStatusidCount, GetPostoHttpCount, GetPostError and GetPostErrDateTime.
Imports System.Net
Imports System.IO
Imports System.Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends sendparm as the POST body to strURI and leaves the decoded body in ObjWebResponse.
    ''' oHttpStatus ends True only when that body is non-empty; otherwise ObjWebResponse ends
    ''' holding the error report from a Catch. The ByRef parameters are read but never reassigned
    ''' here.
    ''' </summary>
    Private Sub PostoHttp(ByRef strURI As String, ByRef sendparm As String, ByRef statusid As String)

        ' The shared result flags are reset first, so an early Exit Sub from the repeat guard
        ' below leaves oHttpStatus False and ObjWebResponse empty for the caller.
        oHttpStatus = False

        ObjWebResponse = ""

        'TLS1.2の場合
        System.Net.ServicePointManager.SecurityProtocol = _
System.Net.SecurityProtocolType.Tls12

        Dim strResHTML As String

        Dim wFreeFile As Integer
        Dim wPath As String
        Dim wTickDate As String
        Dim wTickTime As String
        ' wError stays empty when no exception is caught, so an empty body without an exception
        ' reports empty error text.
        Dim wError As String = ""
        ' Repeat guard for consecutive calls with the same statusid. Repeats 1 to 9 are still
        ' sent. From the 10th repeat the call returns without sending, and at the 100th the
        ' application exits. A different statusid resets the count to 0. Early exits skip the
        ' BeforeStatusid update, which already equals statusid.
        If BeforeStatusid = statusid Then
            SameBeforeStatusidCount = SameBeforeStatusidCount + 1
            If SameBeforeStatusidCount >= 100 Then
                ' Application.Exit only asks the message loops to close and then returns, so Exit
                ' Sub is still needed to stop this method going on to send.
                Application.Exit()
                Exit Sub
            ElseIf SameBeforeStatusidCount >= 10 Then
                Exit Sub
            End If
        Else
            SameBeforeStatusidCount = 0
        End If

        Dim oHttpRequest As HttpWebRequest
        Dim oHttpResponse As HttpWebResponse = Nothing
        Dim charset As String
        Dim myResponseStream As Stream
        Dim StreamReader As StreamReader
        Try

            Dim strPOST As String = sendparm
            ' The body is encoded as ASCII, so sendparm must already be form-encoded text;
            ' non-ASCII characters would not survive as typed.
            Dim bytPostData As Byte() = System.Text.Encoding.ASCII.GetBytes(strPOST)

            oHttpRequest = CType(HttpWebRequest.Create(strURI), HttpWebRequest)


            oHttpRequest.UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64; Trident/7.0; rv:11.0) like Gecko"

            ' When Expect100ContinueFalse is set, the body is sent without first waiting for a
            ' 100-Continue reply. The setting lives on the ServicePoint, so it also affects later
            ' requests to the same host.
            If Expect100ContinueFalse Then

                'Expect100-Continueヘッダを送信しない
                oHttpRequest.ServicePoint.Expect100Continue = False
            Else
            End If

            oHttpRequest.Method = "POST"
            oHttpRequest.ContentType = "application/x-www-form-urlencoded"


            ' ContentLength must equal the number of bytes written below, so it comes from the
            ' encoded array and not from the string.
            oHttpRequest.ContentLength = bytPostData.Length

            ' Sharing the form's Cookie container sends cookies from earlier responses with this
            ' request and stores any cookies this response sets.
            oHttpRequest.CookieContainer = Cookie

            ' Using closes the request stream, which completes the body before GetResponse is
            ' called.
            Using postData As Stream = oHttpRequest.GetRequestStream()
                postData.Write(bytPostData, 0, bytPostData.Length)
            End Using

            ' The counter is raised before the response is read, so failed requests get a number
            ' too. That number appears in error reports and saved file names.
            GetPostoHttpCount = GetPostoHttpCount + 1

            oHttpResponse = CType(oHttpRequest.GetResponse(), HttpWebResponse)
            myResponseStream = oHttpResponse.GetResponseStream()
            ' The whole body is read to bytes first so fncWebGuessEncoding can choose an encoding
            ' name from the raw bytes before any decoding.
            Dim bytResBody As Byte() = fncWebReadAllBytes(myResponseStream)    'サブルーチンで実行
            Dim strBoudary As String = fncWebGuessEncoding(bytResBody)  'サブルーチンで実行
            Dim myMemoryStream As New MemoryStream(bytResBody)
            ' An encoding name that GetEncoding does not know throws here and falls into the
            ' generic Catch, leaving ObjWebResponse empty.
            StreamReader = New StreamReader(myMemoryStream, System.Text.Encoding.GetEncoding(strBoudary))

            ObjWebResponse = StreamReader.ReadToEnd()

        Catch ex As System.Net.WebException
            ' The report lists the counter padded to seven digits (42 becomes 0000042), the URI,
            ' the parameters and the exception details, one per line. It is used only if the body
            ' stays empty.
            wError = "  GetPostカウント:" + Format$(GetPostoHttpCount, "0000000") + vbCrLf + _
                     "  strURI:" + strURI + vbCrLf + _
                     "  sendparm:" + sendparm + vbCrLf + _
                     "  WebExcp:Message - " + ex.Message + vbCrLf + _
                     "  WebExcp:HelpLink - " + ex.HelpLink + vbCrLf + _
                     "  WebExcp:Source - " + ex.Source + vbCrLf + _
                     "  WebExcp:StackTrace - " + ex.StackTrace + vbCrLf + _
                     "  WebExcp:TargetSite - " + ex.TargetSite.ToString
            ' A WebException for an HTTP error status carries the server response; closing it
            ' releases the connection.
            If ex.Response IsNot Nothing Then ex.Response.Close()
        Catch ex As System.UriFormatException
            wError = "  GetPostカウント:" + Format$(GetPostoHttpCount, "0000000") + vbCrLf + _
                     "  strURI:" + strURI + vbCrLf + _
                     "  sendparm:" + sendparm + vbCrLf + _
                     "  UriExcp:Message - " + ex.Message + vbCrLf + _
                     "  UriExcp:HelpLink - " + ex.HelpLink + vbCrLf + _
                     "  UriExcp:Source - " + ex.Source + vbCrLf + _
                     "  UriExcp:StackTrace - " + ex.StackTrace + vbCrLf + _
                     "  UriExcp:TargetSite - " + ex.TargetSite.ToString
        Catch ex As Exception
            wError = "  GetPostカウント:" + Format$(GetPostoHttpCount, "0000000") + vbCrLf + _
                     "  strURI:" + strURI + vbCrLf + _
                     "  sendparm:" + sendparm + vbCrLf + _
                     "  Excp:Message - " + ex.Message + vbCrLf + _
                     "  Excp:HelpLink - " + ex.HelpLink + vbCrLf + _
                     "  Excp:Source - " + ex.Source + vbCrLf + _
                     "  Excp:StackTrace - " + ex.StackTrace + vbCrLf + _
                     "  Excp:TargetSite - " + ex.TargetSite.ToString
        Finally
            ' Runs after success or any caught exception, so the response is closed on every path
            ' that opened one.
            If oHttpResponse IsNot Nothing Then oHttpResponse.Close()
        End Try

        ' Recorded only when a request was actually attempted, because the repeat-guard exits
        ' return before this point.
        BeforeStatusid = statusid
        strResHTML = fncFromHtmlToText(ObjWebResponse)
        ' Shows the raw body, the text produced by fncFromHtmlToText, and the request as URI and
        ' parameters on two lines.
        _oHttpResponse_RichTextBox_0.Text = ObjWebResponse
        _oHttpResponse_RichTextBox_1.Text = strResHTML

        _oHttpResponse_RichTextBox_2.Text = strURI + vbCrLf + sendparm
        ' Success means only a non-empty decoded body. On failure ObjWebResponse is replaced by
        ' wError after the boxes were filled, so the boxes show the empty body while callers read
        ' the error text.
        If Len(ObjWebResponse) = 0 Then
            ObjWebResponse = wError
        Else
            oHttpStatus = True
        End If

        ' When OutprintResponse is set, each exchange is saved under
        ' apppath\Response\<yyyyMMdd>_<calvafencompanyid>. Files go in Html and Parm, and also in
        ' Text when administratorpasscheck is True. Names follow
        ' H<yyyyMMdd>_<id>_<HHmmss>_<count>_<statusid>.html, with count 17 and statusid A ending
        ' in _17_A.html.
        If OutprintResponse = True Then
            wTickDate = Format$(fncTickDateTime(), "yyyyMMdd") + "_" + CStr(calvafencompanyid)
            wTickTime = Format$(fncTickDateTime(), "HHmmss")
            ' CreateDirectory also creates missing parent folders, so the first save under a new
            ' date folder builds the whole path.
            If Not Directory.Exists(apppath + "Response\" + wTickDate + "\Html") Then
                Directory.CreateDirectory(apppath + "Response\" + wTickDate + "\Html")
            End If
            If Not Directory.Exists(apppath + "Response\" + wTickDate + "\Parm") Then
                Directory.CreateDirectory(apppath + "Response\" + wTickDate + "\Parm")
            End If

            'ObjWebResponseを月日でファイル保存
            wFreeFile = FreeFile()
            wPath = apppath + "Response\" + wTickDate + "\Html\H" + wTickDate + "_" + wTickTime + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".html"
            ' OpenMode.Output replaces an existing file of the same name; the request count in the
            ' name separates files written in the same second.
            FileOpen(wFreeFile, wPath, OpenMode.Output, OpenAccess.Write)
            PrintLine(wFreeFile, ObjWebResponse)
            FileClose(wFreeFile)

            'strResHTMLを月日でファイル保存
            If administratorpasscheck Then
                If Not Directory.Exists(apppath + "Response\" + wTickDate + "\Text") Then
                    Directory.CreateDirectory(apppath + "Response\" + wTickDate + "\Text")
                End If
                wFreeFile = FreeFile()
                wPath = apppath + "Response\" + wTickDate + "\Text\T" + wTickDate + "_" + wTickTime + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".txt"
                FileOpen(wFreeFile, wPath, OpenMode.Output, OpenAccess.Write)
                PrintLine(wFreeFile, strResHTML)
                FileClose(wFreeFile)
            End If

            'strURI in sendparmを月日でファイル保存
            wFreeFile = FreeFile()
            wPath = apppath + "Response\" + wTickDate + "\Parm\P" + wTickDate + "_" + wTickTime + "_" + CStr(GetPostoHttpCount) + "_" + statusid + ".txt"
            FileOpen(wFreeFile, wPath, OpenMode.Output, OpenAccess.Write)
            ' The parameter file holds the URI on its first line and the parameters on its second.
            PrintLine(wFreeFile, strURI)
            PrintLine(wFreeFile, sendparm)
            FileClose(wFreeFile)

        End If


        ' Failure path: it builds the alert text, mails it when administratorpasscheck is set,
        ' always shows a message box, and then records the failure time.
        If oHttpStatus = False Then

            Dim sub_subject As String
            Dim sub_text As String
            Dim intResult As Integer
            Dim MailTryCount As Integer
            If administratorpasscheck Then
                ' GetPostError only grows in this method. Once it passes 10, Contract_Mail_Send2
                ' is no longer called from here; intResult then stays 0 and the retry loop ends on
                ' its first pass.
                GetPostError = GetPostError + 1
                ' A failure within five minutes of the previous one (GetPostErrDateTime) selects
                ' the restart-needed subject, otherwise the re-login subject. For example, a
                ' previous failure at 10:00 gives restart for a failure at 10:04 and re-login for
                ' one at 10:06.
                If GetPostErrDateTime.AddMinutes(5) >= Now Then

                    ' The branches differ only in the company label inside the subject; any id
                    ' other than 1 to 4 uses the same label as id 1.
                    If calvafencompanyid = 1 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（楽天証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 2 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（松井証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 3 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（野村ネット証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 4 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（カブドットコム証券： " + My.Computer.Name + "）"
                    Else
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再起動が必要です。（楽天証券： " + My.Computer.Name + "）"
                    End If

                Else

                    If calvafencompanyid = 1 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（楽天証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 2 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（松井証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 3 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（野村ネット証券： " + My.Computer.Name + "）"
                    ElseIf calvafencompanyid = 4 Then
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（カブドットコム証券： " + My.Computer.Name + "）"
                    Else
                        sub_subject = "ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。再ログインが必要です。（楽天証券： " + My.Computer.Name + "）"
                    End If

                End If
                ' The mail body is the subject followed by the error report built in the Catch.
                sub_text = sub_subject + vbCrLf + wError
                ' Up to five send attempts, with a 500 ms pause after each failed one.
                ' Contract_Mail_Send2 reports through intResult, and 0 ends the loop.
                For MailTryCount = 1 To 5
                    intResult = 0
                    If GetPostError <= 10 Then
                        Call Contract_Mail_Send2(sub_subject, sub_text, intResult)
                    End If
                    If intResult = 0 Then
                        Exit For
                    Else
                        Call System.Threading.Thread.Sleep(500)
                    End If
                Next MailTryCount
            Else
            End If

            ' The same five-minute test picks the message-box caption. MsgBox is modal, so this
            ' method blocks until the user closes it.
            If GetPostErrDateTime.AddMinutes(5) >= Now Then

                If calvafencompanyid = 1 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 2 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（松井証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 3 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（野村ネット証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 4 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（カブドットコム証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                Else
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（再起動：ＧｅｔまたはＰｏｓｔエラー）")
                End If

            Else
                If calvafencompanyid = 1 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 2 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（松井証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 3 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（野村ネット証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                ElseIf calvafencompanyid = 4 Then
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（カブドットコム証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                Else
                    MsgBox("ＧｅｔまたはＰｏｓｔで予期しないエラーが発生しました。（楽天証券）", MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton1, "株てくおーと（ＧｅｔまたはＰｏｓｔエラー）")
                End If

            End If
            ' Stored after both tests, so the next failure is measured from this one.
            GetPostErrDateTime = Now
        Else
        End If
    End Sub

    ''' <summary>
    ''' Appends one field layout. Market code comes from the first checked of four options, and none
    ''' checked adds nothing. A maturity field is added only when Deal_Option(0) is unchecked. The
    ''' combo item's data value is sent, not its index. For example, marketCd_Option(1),
    ''' tradeType_Option(0), Deal_Option(0), marketOrderKbn_Option(0) and accountCd_Option(0)
    ''' checked, quantity 100, price 1500 and item data 0 give
    ''' &amp;marketCd=2&amp;tradeType=3&amp;orderValue=100&amp;marketOrderKbn=0&amp;marketOrderPrice=1500&amp;execCondCd=0&amp;accountCd=0.
    ''' </summary>
    Private Sub subNewOderFormSendParm()

        '現物
        If marketCd_Option(0).Checked Then
            sendparm = sendparm + "&marketCd=1"
        ElseIf marketCd_Option(1).Checked Then
            sendparm = sendparm + "&marketCd=2"
        ElseIf marketCd_Option(2).Checked Then
            sendparm = sendparm + "&marketCd=5"
        ElseIf marketCd_Option(3).Checked Then
            sendparm = sendparm + "&marketCd=9"
        End If

        If tradeType_Option(0).Checked Then
            sendparm = sendparm + "&tradeType=3"
        Else
            sendparm = sendparm + "&tradeType=1"
        End If

        If Deal_Option(0).Checked Then
        Else
            If mgnMaturityCd_Option(0).Checked Then
                sendparm = sendparm + "&mgnMaturityCd=1"
            Else
                sendparm = sendparm + "&mgnMaturityCd=2"
            End If
        End If

        ' The text box values go in exactly as typed here, whereas the other routines pass them
        ' through fncchardel with ",".
        sendparm = sendparm + "&orderValue=" + orderValue_Text.Text

        If marketOrderKbn_Option(0).Checked Then
            sendparm = sendparm + "&marketOrderKbn=0"
            sendparm = sendparm + "&marketOrderPrice=" + marketOrderPrice_Text.Text
        Else
            sendparm = sendparm + "&marketOrderKbn=1"
            ' The other price option still sends the marketOrderPrice field, only with an empty
            ' value.
            sendparm = sendparm + "&marketOrderPrice="
        End If
        ' VB6.GetItemData returns the integer stored with the selected combo item, so the value
        ' sent depends on how the combo was filled.
        sendparm = sendparm + "&execCondCd=" + CStr(VB6.GetItemData(execCondCd_Combo, execCondCd_Combo.SelectedIndex))
        If accountCd_Option(0).Checked Then
            sendparm = sendparm + "&accountCd=0"
        Else
            sendparm = sendparm + "&accountCd=1"
        End If

    End Sub
    ''' <summary>
    ''' Appends another layout. The market code is sent under two field names. tradeKbn combines
    ''' maturity and trade type and is added only when Deal_Option(0) is unchecked. Quantity and
    ''' price pass through fncchardel with ",". Validity and condition fields depend on
    ''' execCondCd_Combo's index, and spAccKbn depends on the account options.
    ''' </summary>
    Private Sub subNewOderFormSendParm2()

        '現物
        If marketCd_Option(0).Checked Then
            sendparm = sendparm + "&marketCDInfo=1"
            sendparm = sendparm + "&marketCDOrder=1"
        ElseIf marketCd_Option(1).Checked Then
            sendparm = sendparm + "&marketCDInfo=2"
            sendparm = sendparm + "&marketCDOrder=2"
        ElseIf marketCd_Option(2).Checked Then
            sendparm = sendparm + "&marketCDInfo=5"
            sendparm = sendparm + "&marketCDOrder=5"
        ElseIf marketCd_Option(3).Checked Then
            sendparm = sendparm + "&marketCDInfo=9"
            sendparm = sendparm + "&marketCDOrder=9"
        End If

        If Deal_Option(0).Checked Then
        Else
            ' Example values: mgnMaturityCd_Option(0) with tradeType_Option(1) gives tradeKbn=21,
            ' and mgnMaturityCd_Option(1) with tradeType_Option(0) gives 323.
            If mgnMaturityCd_Option(0).Checked Then
                If tradeType_Option(0).Checked Then
                    sendparm = sendparm + "&tradeKbn=23"
                Else
                    sendparm = sendparm + "&tradeKbn=21"
                End If
            Else
                If tradeType_Option(0).Checked Then
                    sendparm = sendparm + "&tradeKbn=323"
                Else
                    sendparm = sendparm + "&tradeKbn=321"
                End If
            End If

        End If

        sendparm = sendparm + "&orderNominal=" + fncchardel(orderValue_Text.Text, ",")
        If marketOrderKbn_Option(0).Checked Then
            sendparm = sendparm + "&orderPrc=" + fncchardel(marketOrderPrice_Text.Text, ",")
        Else
            sendparm = sendparm + "&orderNari=1"
            sendparm = sendparm + "&orderPrc="
        End If

        ' The index sets validDt and execCondCD. Indexes 0, 1, 3 and any other value also append
        ' the same fixed paymentReserveKbn group; indexes 2 and 4 do not. For example, index 3
        ' gives &validDt=0&execCondCD=3 followed by that group.
        If execCondCd_Combo.SelectedIndex = 0 Then
            ' 今日中
            sendparm = sendparm + "&validDt=0"
            sendparm = sendparm + "&execCondCD=0"
            sendparm = sendparm + "&paymentReserveKbn=1&profitWidth=&lossWidth=&paymentReserveValidDt=2"

        ElseIf execCondCd_Combo.SelectedIndex = 1 Then
            ' 期間指定
            sendparm = sendparm + "&validDt=1"
            sendparm = sendparm + "&execCondCD=0"
            sendparm = sendparm + "&paymentReserveKbn=1&profitWidth=&lossWidth=&paymentReserveValidDt=2"

        ElseIf execCondCd_Combo.SelectedIndex = 2 Then
            '  OCOらしい
            sendparm = sendparm + "&validDt=0"
            sendparm = sendparm + "&execCondCD=2"

        ElseIf execCondCd_Combo.SelectedIndex = 3 Then
            '  OCO-Oらしい
            sendparm = sendparm + "&validDt=0"
            sendparm = sendparm + "&execCondCD=3"
            sendparm = sendparm + "&paymentReserveKbn=1&profitWidth=&lossWidth=&paymentReserveValidDt=2"

        ElseIf execCondCd_Combo.SelectedIndex = 4 Then
            'Oらしい
            sendparm = sendparm + "&validDt=0"
            sendparm = sendparm + "&execCondCD=1"

        Else
            sendparm = sendparm + "&validDt=0"
            sendparm = sendparm + "&execCondCD=0"
            sendparm = sendparm + "&paymentReserveKbn=1&profitWidth=&lossWidth=&paymentReserveValidDt=2"
        End If

        ' The first option gives spAccKbn=2. Otherwise the value depends on the second option's
        ' caption, and a caption matching neither compared text adds no spAccKbn field.
        If accountCd_Option(0).Checked Then
            sendparm = sendparm + "&spAccKbn=2"
        Else
            If accountCd_Option(1).Text = "特定" Then
                sendparm = sendparm + "&spAccKbn=1"
            ElseIf accountCd_Option(1).Text = "ＮＩＳＡ" Then
                sendparm = sendparm + "&spAccKbn=5"
            Else
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends a layout without market or maturity fields: tradeKbn, quantity, price or the
    ''' orderNari flag, then validDt, execCondCD and sessionKbn. It may change
    ''' execCondCd_Combo.SelectedIndex on the form. That change stays after the call and raises the
    ''' combo's change event.
    ''' </summary>
    Private Sub subNewOderFormSendParm2f()

        '現物
        If tradeType_Option(0).Checked Then
            sendparm = sendparm + "&tradeKbn=123"
        Else
            sendparm = sendparm + "&tradeKbn=121"
        End If

        sendparm = sendparm + "&orderNominal=" + fncchardel(orderValue_Text.Text, ",")
        If marketOrderKbn_Option(0).Checked Then
            sendparm = sendparm + "&orderPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
        Else
            sendparm = sendparm + "&orderNari=1"
            sendparm = sendparm + "&orderPrice="
        End If

        ' For meigara_code 1005 or 1006, indexes 2 to 4 are forced back to 0 before the fields are
        ' chosen, so those codes send what index 0 sends.
        If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
            execCondCd_Combo.SelectedIndex = 0
        End If

        ' Index 1 always gives validDt=2. Index 0 and every other index give validDt=0 when
        ' OrderMarket_Combo is at index 0, else 1. execCondCD is 0 in all branches. For example,
        ' exec index 4 with market index 1 gives &validDt=1&execCondCD=0.
        If execCondCd_Combo.SelectedIndex = 0 Then
            ' 今日中
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
            sendparm = sendparm + "&execCondCD=0"
        ElseIf execCondCd_Combo.SelectedIndex = 1 Then
            ' 期間指定
            sendparm = sendparm + "&validDt=2"
            sendparm = sendparm + "&execCondCD=0"
        Else
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
            sendparm = sendparm + "&execCondCD=0"
        End If

        ' sessionKbn is 2 for OrderMarket_Combo index 0 and 5 for any other index, including no
        ' selection.
        If OrderMarket_Combo.SelectedIndex = 0 Then
            sendparm = sendparm + "&sessionKbn=2"
        Else
            sendparm = sendparm + "&sessionKbn=5"
        End If

    End Sub

    ''' <summary>
    ''' Same fields as subNewOderFormSendParm2f except the price part. It always sends triggerPrice
    ''' from marketOrderPrice_Text plus a reserve part chosen by ReverseLimitOperationId, and it
    ''' does not read the price options.
    ''' </summary>
    Private Sub subNewOderFormSendParm2f2()

        '現物
        If tradeType_Option(0).Checked Then
            sendparm = sendparm + "&tradeKbn=123"
        Else
            sendparm = sendparm + "&tradeKbn=121"
        End If

        sendparm = sendparm + "&orderNominal=" + fncchardel(orderValue_Text.Text, ",")
        ' Id 0, and any value outside 0 to 2, appends reserveOrderNari=1. Id 1 sends the trigger
        ' text again as reserveOrderPrc. Id 2 takes reserveOrderPrc from kakaku_Text(3). For
        ' example, id 2 with trigger 1,500 and kakaku_Text(3) 1,480 sends both texts after
        ' fncchardel.
        If ReverseLimitOperationId = 0 Then
            sendparm = sendparm + "&triggerPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
            sendparm = sendparm + "&reserveOrderNari=1"
        ElseIf ReverseLimitOperationId = 1 Then
            sendparm = sendparm + "&triggerPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
            sendparm = sendparm + "&reserveOrderPrc=" + fncchardel(marketOrderPrice_Text.Text, ",")
        ElseIf ReverseLimitOperationId = 2 Then
            sendparm = sendparm + "&triggerPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
            sendparm = sendparm + "&reserveOrderPrc=" + fncchardel(kakaku_Text(3).Text, ",")
        Else
            sendparm = sendparm + "&triggerPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
            sendparm = sendparm + "&reserveOrderNari=1"
        End If

        If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
            execCondCd_Combo.SelectedIndex = 0
        End If

        If execCondCd_Combo.SelectedIndex = 0 Then
            ' 今日中
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
            sendparm = sendparm + "&execCondCD=0"
        ElseIf execCondCd_Combo.SelectedIndex = 1 Then
            ' 期間指定
            sendparm = sendparm + "&validDt=2"
            sendparm = sendparm + "&execCondCD=0"
        Else
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
            sendparm = sendparm + "&execCondCD=0"
        End If

        If OrderMarket_Combo.SelectedIndex = 0 Then
            sendparm = sendparm + "&sessionKbn=2"
        Else
            sendparm = sendparm + "&sessionKbn=5"
        End If

    End Sub

    ''' <summary>
    ''' Like subNewOderFormSendParm2f, but it sends orderPrice from marketOrderPrice_Text and
    ''' triggerPrice from wmarketOrderPrice_Text. The reserve part is picked by WLimitOption. It
    ''' appends neither execCondCD nor sessionKbn.
    ''' </summary>
    Private Sub subNewOderFormSendParm2fw()

        '現物
        If tradeType_Option(0).Checked Then
            sendparm = sendparm + "&tradeKbn=123"
        Else
            sendparm = sendparm + "&tradeKbn=121"
        End If

        sendparm = sendparm + "&orderNominal=" + fncchardel(orderValue_Text.Text, ",")
        sendparm = sendparm + "&orderPrice=" + fncchardel(marketOrderPrice_Text.Text, ",")
        sendparm = sendparm + "&triggerPrice=" + fncchardel(wmarketOrderPrice_Text.Text, ",")

        ' WLimitOption 3 appends reserveOrderNari=1. Any other value sends wmarketOrderPrice_Text
        ' as reserveOrderPrc, the same text used for triggerPrice.
        If WLimitOption = 3 Then
            sendparm = sendparm + "&reserveOrderNari=1"
        Else
            sendparm = sendparm + "&reserveOrderPrc=" + fncchardel(wmarketOrderPrice_Text.Text, ",")
        End If

        ' Same code-based reset of the combo as in subNewOderFormSendParm2f, changing the form's
        ' selection.
        If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
            execCondCd_Combo.SelectedIndex = 0
        End If

        ' validDt follows the same rule as in subNewOderFormSendParm2f; this routine sends no
        ' execCondCD.
        If execCondCd_Combo.SelectedIndex = 0 Then
            ' 今日中
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
        ElseIf execCondCd_Combo.SelectedIndex = 1 Then
            ' 期間指定
            sendparm = sendparm + "&validDt=2"
        Else
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm + "&validDt=0"
            Else
                sendparm = sendparm + "&validDt=1"
            End If
        End If

        If OrderMarket_Combo.SelectedIndex = 0 Then
        Else
        End If

    End Sub


    ''' <summary>
    ''' Appends a layout with underscore field names: side, order_qty, price_type with order_price,
    ''' exec_num_cond_cd, and validity_type. It still applies the code-based combo reset even though
    ''' the combo no longer changes the output.
    ''' </summary>
    Private Sub subNewOderFormSendParmf()

        '現物
        If tradeType_Option(0).Checked Then
            sendparm = sendparm + "&side=3"
        Else
            sendparm = sendparm + "&side=1"
        End If

        sendparm = sendparm + "&order_qty=" + fncchardel(orderValue_Text.Text, ",")
        If marketOrderKbn_Option(0).Checked Then
            sendparm = sendparm + "&price_type=1"
            sendparm = sendparm + "&order_price=" + fncchardel(marketOrderPrice_Text.Text, ",")
        Else
            sendparm = sendparm + "&price_type=2"
            sendparm = sendparm + "&order_price="
        End If

        ' Here the reset only changes the form's selection, since every index below yields
        ' validity_type=1.
        If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
            execCondCd_Combo.SelectedIndex = 0
        End If

        ' exec_num_cond_cd follows the same price option as price_type. For example,
        ' tradeType_Option(0) and marketOrderKbn_Option(0) checked give &side=3, &price_type=1 and
        ' &exec_num_cond_cd=3, while the other price option gives price_type=2 with an empty
        ' order_price and exec_num_cond_cd=2.
        If marketOrderKbn_Option(0).Checked Then
            sendparm = sendparm + "&exec_num_cond_cd=3"
        Else
            sendparm = sendparm + "&exec_num_cond_cd=2"
        End If

        If execCondCd_Combo.SelectedIndex = 0 Then
            '今日中
            sendparm = sendparm + "&validity_type=1"
        ElseIf execCondCd_Combo.SelectedIndex = 1 Then
            '期間指定
            sendparm = sendparm + "&validity_type=1"
        Else
            sendparm = sendparm + "&validity_type=1"
        End If

        If OrderMarket_Combo.SelectedIndex = 0 Then
        Else
        End If

    End Sub


End Class
