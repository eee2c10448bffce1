Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------
    '        楽天証券 (company id 1)
    '-----------------------------------------------------------------------------------------

    ''' <summary>
    ''' Logs in to the member site: the login page's form (loginform), the id and password posted to
    ''' its action, then the session (BV_SessionID, BV_EngineID) from the links of the page that
    ''' follows, basedir, the site's date and the mobile site's ids for futures (Login1mobile). A
    ''' page without a session id is a refused login.
    ''' </summary>
    Private Sub subLogin1()
        Dim strURI As String

        strURI = BrokerUrl(1) & "/ITS/V_ACT_Login.html"
        Call GetoHttp(strURI, "Get_Login1")
        If oHttpStatus = False Then
            Exit Sub
        End If

        Call subGetAction(ObjWebResponse)
        sendparm = "loginid=" & System.Web.HttpUtility.UrlEncode(LoginId_Text(calvafencompanyid - 1).Text) & "&passwd=" & System.Web.HttpUtility.UrlEncode(LoginPassWord_Text(calvafencompanyid - 1).Text)
        strURI = BrokerUrl(1) & actionstring
        Call PostoHttp(strURI, sendparm, "Post_Login1")
        If oHttpStatus = False Then
            Exit Sub
        End If

        Call subGetSessionID(ObjWebResponse)
        If SessionID = "" Then
            MsgBox("ログインできませんでした。ログインＩＤとパスワードを確認して下さい。（楽天証券）", MsgBoxStyle.Exclamation, "株てくおーと")
            Exit Sub
        End If

        basedir = BrokerUrl(1)
        Call subGetDate(ObjWebResponse)
        ' Futures are traded through the mobile site's pages, reached by the links of its menu.
        Call subGetMobileID(ObjWebResponse)
        Login1mobile = (Mobile1ID <> "")
        LoginSuccess = True
    End Sub

    ''' <summary>
    ''' Mails the buying power when YoryokuMailSend is set, then requests the logout page. A
    ''' session that has already ended only gets the site's page back.
    ''' </summary>
    Private Sub subLogout1()
        Dim strURI As String
        Dim ReturnCode As Integer

        If YoryokuMailSend = True Then
            strURI = basedir & "/app/Yoryoku.do" & fncBvSession1()
            Call GetoHttp(strURI, "Get_Yoryoku1")
            Call subGetYoryoku(ObjWebResponse)
            Call Contract_Mail_Send2("ログアウト情報（楽天証券： " & My.Computer.Name & "）", "現物買付余力：" & StkYoryoku & " 円" & vbNewLine & "信用新規建余力：" & MrgYoryoku & " 円", ReturnCode)
        End If

        strURI = basedir & "/app/MhLogout.do" & fncBvSession1()
        Call GetoHttp(strURI, "Get_Logout1")
    End Sub

    ''' <summary>A page of the mobile site's futures menu, with its session ids (subGetMobileID).</summary>
    Private Function fncMobileUrl1(ByVal page As String) As String
        fncMobileUrl1 = basedir & Mobile1ID & page & ";" & Mobile2ID & "?" & Mobile3ID
    End Function

    ''' <summary>The session part of a member-site URL, as the site's own links carry it.</summary>
    Private Function fncBvSession1() As String
        fncBvSession1 = ";BV_SessionID=" & SessionID & ";BV_EngineID=" & EngineID
    End Function

    ''' <summary>
    ''' Fetches the order-entry page of a stock (現物) or margin (信用) code and fills the tab; for
    ''' futures the mobile site's order entry (期近 or 期先), its price page and its board. A page
    ''' without the code's fields (an unknown code) clears the search box through meigaracode.
    ''' </summary>
    Private Sub subSearch11(ByRef meigaracode As String)
        Dim strURI As String
        Dim tmp As String
        Dim orderPage As String
        Dim kakakuPage As String

        If Deal_Option(2).Checked = True Then
            If Futures_Option(1).Checked = True Then
                strURI = fncMobileUrl1("doSelectInit.do") & "&product_code=" & meigaracode & "&contract=1"
            Else
                strURI = fncMobileUrl1("doSelectInit.do") & "&product_code=" & meigaracode & "&contract=0"
            End If
            Call GetoHttp(strURI, "Get_FtNewOrder1")
            orderPage = ObjWebResponse
            strURI = fncGetKakakuUrl(orderPage)
            If oHttpStatus = False Or strURI = "" Then
                If oHttpStatus = True And AutoDealMsgControl = False Then
                    MsgBox("銘柄コードが不正です。", MsgBoxStyle.Exclamation, "株てくおーと")
                End If
                Call new_order_deal_init()
                meigaracode = ""
                Exit Sub
            End If
            Call GetoHttp(basedir & strURI, "Get_FtKakaku1")
            kakakuPage = ObjWebResponse
            Call GetoHttp(basedir & fncGetItaUrl(kakakuPage), "Get_FtIta1")
            Call new_order_form_Changef(orderPage, meigaracode, kakakuPage, ObjWebResponse)
            Exit Sub
        End If

        If Deal_Option(1).Checked = True Then
            strURI = basedir & "/app/MgnNew.do" & fncBvSession1() & "?dscrCd=" & meigaracode
        Else
            strURI = basedir & "/app/StkNew.do" & fncBvSession1() & "?dscrCd=" & meigaracode
        End If
        Call GetoHttp(strURI, "Get_NewOrder1")

        parm(1) = "dscrCd"
        parmcount = 1
        tmp = fncGetSendParm(ObjWebResponse)
        If oHttpStatus = False Or getparmcount = 0 Then
            If oHttpStatus = True And AutoDealMsgControl = False Then
                MsgBox("銘柄コードが不正です。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
            Call new_order_deal_init()
            meigaracode = ""
            Exit Sub
        End If

        meigara_code.Text = outvalue(1)
        Call new_order_form_Change(ObjWebResponse)
    End Sub

    ''' <summary>
    ''' Places the new order shown on the tab: the entry page's fields (1000 cash, 2000 margin) with
    ''' the tab's values posted to its action, then the confirm page's fields (1100, 2100) with the
    ''' trading password; futures through the mobile entry (or its stop or W-limit entry) and its
    ''' confirm. The result is logged.
    ''' </summary>
    Private Sub subOder11()
        Dim pageid As Short
        Dim contractId As Short
        Dim orderPage As String
        Dim action As String

        If Deal_Option(2).Checked = True Then
            ' Futures: a stop order (fncCounterbid) and a W-limit order have their own entry pages,
            ' linked from the entry's menu of order kinds; each is built by its own builder.
            orderPage = NewOrderFormResponseText
            If fncCounterbid() = True Then
                Call GetoHttp(basedir & fncCounterbidPageUrlft(NewOrderFormResponseText), "Get_FtCounterbid1")
                orderPage = ObjWebResponse
            ElseIf WLimitOption <> 0 Then
                Call GetoHttp(basedir & fncWbidPageUrlft(NewOrderFormResponseText), "Get_FtWbid1")
                orderPage = ObjWebResponse
            End If
            action = fncGetActionft(orderPage, 1)
            If action = "" Then
                Call OutPrintErrInfomation("新規注文", "注文画面を表示できませんでした。")
                Exit Sub
            End If
            ' The entry's product and token with the contract month (期近 0, 期先 1).
            If Futures_Option(1).Checked = True Then
                contractId = 1
            Else
                contractId = 0
            End If
            sendparm = fncGetHiddenNamenValue(orderPage, "product_code", 1) & "&" & fncGetHiddenNamenValue(orderPage, "order_token", 1) & "&contract_month=" & fncGetContractMonthId(orderPage, contractId)
            If fncCounterbid() = True Then
                Call subNewOderFormSendParmf2()
            ElseIf WLimitOption <> 0 Then
                Call subNewOderFormSendParmfw()
            Else
                Call subNewOderFormSendParmf()
            End If
            Call PostoHttp(basedir & action, sendparm, "Post_FtNewOrder1")
            If fncFtConfirm1("Post_FtNewOrderConfirm1") = True Then
                Call OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomationf(), "注文を受け付けました。")
            Else
                Call OutPrintErrInfomation("新規注文", "注文が受け付けられませんでした。")
            End If
            Exit Sub
        End If

        If Deal_Option(1).Checked = True Then
            pageid = 2000
        Else
            pageid = 1000
        End If

        sendparm = fncMakeSendParm(NewOrderFormResponseText, pageid)
        Call subNewOderFormSendParm()
        If fncPostConfirm1(NewOrderFormResponseText, pageid, "新規注文", "NewOrder") Then
            Call OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomation(), "注文を受け付けました。")
        End If
    End Sub

    ''' <summary>
    ''' Posts sendparm to the order form's action, then its confirm page (page id + 100) with the
    ''' trading password. True when the site accepted the order; otherwise the reason is logged
    ''' under kind (新規注文 or 返済注文).
    ''' </summary>
    Private Function fncPostConfirm1(ByRef formhtml As String, ByVal pageid As Short, ByVal kind As String, ByVal statusid As String) As Boolean
        fncPostConfirm1 = False
        Call subGetAction(formhtml)
        Call PostoHttp(basedir & actionstring, sendparm, "Post_" & statusid & "1")

        Call subGetAction(ObjWebResponse)
        If oHttpStatus = False Or actionstring = "" Then
            Call OutPrintErrInfomation(kind, "注文の確認画面を表示できませんでした。")
            Exit Function
        End If

        sendparm = fncMakeSendParm(ObjWebResponse, pageid + 100) & "&password=" & System.Web.HttpUtility.UrlEncode(DealPassWord_Text(calvafencompanyid - 1).Text)
        Call PostoHttp(basedir & actionstring, sendparm, "Post_" & statusid & "Confirm1")

        If oHttpStatus = True And InStr(ObjWebResponse, "ご注文を受け付けました") > 0 Then
            fncPostConfirm1 = True
        Else
            Call OutPrintErrInfomation(kind, "注文が受け付けられませんでした。")
        End If
    End Function

    ''' <summary>
    ''' The futures confirm page left in ObjWebResponse: its token and the trading password posted to
    ''' its form's action. True when the site accepted.
    ''' </summary>
    Private Function fncFtConfirm1(ByVal statusid As String) As Boolean
        Dim action As String

        fncFtConfirm1 = False
        action = fncGetActionft(ObjWebResponse, 1)
        If oHttpStatus = False Or action = "" Then
            Exit Function
        End If
        sendparm = fncGetHiddenNamenValue(ObjWebResponse, "order_token", 1) & "&password=" & System.Web.HttpUtility.UrlEncode(DealPassWord_Text(calvafencompanyid - 1).Text)
        Call PostoHttp(basedir & action, sendparm, statusid)
        fncFtConfirm1 = oHttpStatus = True And InStr(ObjWebResponse, "受け付けました") > 0
    End Function

    ''' <summary>
    ''' Lists the holdings of the chosen kind (現物売, 信用返, 現引渡, 先物) and account, and writes
    ''' the 持ち株情報 files.
    ''' </summary>
    Private Sub subSearch21()
        Dim strURI As String
        Dim accountIndex As Short

        ' position_order_deal_init puts the account combo back to its first entry; the chosen
        ' account is kept.
        accountIndex = accountCd2_Combo.SelectedIndex
        Call position_order_deal_init()
        accountCd2_Combo.SelectedIndex = accountIndex

        If Deal2_Option(3).Checked = True Then
            Call GetoHttp(fncMobileUrl1("positionList.do"), "Get_FtPositionList1")
            Call position_lst_form_Changef(ObjWebResponse, oHttpStatus)
            Exit Sub
        End If

        If Deal2_Option(0).Checked = True Then
            strURI = basedir & "/app/StkPositionList.do" & fncBvSession1() & "?accountCd=" & accountIndex
        ElseIf Deal2_Option(1).Checked = True Then
            strURI = basedir & "/app/MgnPositionList.do" & fncBvSession1() & "?accountCd=" & accountIndex & "&dealKind=repay"
        Else
            strURI = basedir & "/app/MgnPositionList.do" & fncBvSession1() & "?accountCd=" & accountIndex & "&dealKind=receipt"
        End If
        Call GetoHttp(strURI, "Get_PositionList1")
        Call position_lst_form_Change(ObjWebResponse, oHttpStatus)
    End Sub

    ''' <summary>
    ''' Opens the repay panel for a holding's link: its page fills the panel (idx is the 建日
    ''' selection to keep on a refresh, -1 at first). Value is the quantity to repay.
    ''' </summary>
    Private Sub ShowPositionOrderForm(ByRef https As String, ByRef Value As String, ByVal idx As Short)
        Dim tmp As String
        Dim orderPage As String
        Dim kakakuPage As String

        PositionOrderhttps = https
        PositionOrderValue = Value

        If Deal2_Option(3).Checked = True Then
            ' A futures contract's repay page lists its 建玉; the quantity may be split over them
            ' (fncGetRepaymentNo). Prices and board come from its price page.
            Call GetoHttp(https, "Get_FtPositionOrder1")
            orderPage = ObjWebResponse
            tmp = fncGetKakakuUrl(orderPage)
            If oHttpStatus = False Or tmp = "" Then
                Exit Sub
            End If
            Call fncGetRepaymentNo(orderPage, Value)
            Call GetoHttp(basedir & tmp, "Get_FtKakaku1")
            kakakuPage = ObjWebResponse
            Call GetoHttp(basedir & fncGetItaUrl(kakakuPage), "Get_FtIta1")
            Call position_order_form_Changef(orderPage, Value, idx, kakakuPage, ObjWebResponse)
            Call position_order_deal_visibletrue()
            Exit Sub
        End If

        Call GetoHttp(https, "Get_PositionOrder1")
        parm(1) = "dscrCd"
        parmcount = 1
        tmp = fncGetSendParm(ObjWebResponse)
        If oHttpStatus = False Or getparmcount = 0 Then
            Exit Sub
        End If

        Call position_order_form_Change(ObjWebResponse, Value, idx)
        Call position_order_deal_visibletrue()
    End Sub

    ''' <summary>
    ''' Places the repay order on the panel: the repay page's fields (3000 現物売, 4000 信用返済,
    ''' 5000 現引, 6000 現渡) with the panel's values, then the confirm page's fields (x100) with the
    ''' trading password; futures through the contract's repay page (a W-limit with its stop) and its
    ''' confirm. The result is logged.
    ''' </summary>
    Private Sub subOoder21()
        Dim pageid As Short
        Dim quantity As String
        Dim repaymentNo As Short

        If Deal2_Option(3).Checked = True Then
            ' Futures: the 建玉 that takes the quantity, by its position_key.
            quantity = orderValue2_Text.Text
            repaymentNo = fncGetRepaymentNo(PositionOrderFormResponseText, quantity)
            sendparm = fncGetHiddenNamenValue(PositionOrderFormResponseText, "order_token", 1) & "&" & fncGetHiddenNamenValue(PositionOrderFormResponseText, "position_key", repaymentNo) & "&order_qty=" & quantity
            If WLimitOption <> 0 Then
                Call subPositionOderFormSendParmfw()
            Else
                Call subPositionOderFormSendParmf()
            End If
            Call PostoHttp(basedir & fncGetActionft(PositionOrderFormResponseText, 1), sendparm, "Post_FtPositionOrder1")
            If fncFtConfirm1("Post_FtPositionOrderConfirm1") = True Then
                Call OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomationf(), "注文を受け付けました。")
            Else
                Call OutPrintErrInfomation("返済注文", "注文が受け付けられませんでした。")
            End If
            Exit Sub
        End If

        If Deal2_Option(0).Checked = True Then
            pageid = 3000
        ElseIf Deal2_Option(1).Checked = True Then
            pageid = 4000
        ElseIf ReceiptDeliverytradeType = 3 Then
            pageid = 5000
        Else
            pageid = 6000
        End If

        sendparm = fncMakeSendParm(PositionOrderFormResponseText, pageid)
        Call subPositionOderFormSendParm()
        If fncPostConfirm1(PositionOrderFormResponseText, pageid, "返済注文", "PositionOrder") Then
            Call OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomation(), "注文を受け付けました。")
        End If
    End Sub

    ''' <summary>
    ''' Lists the orders with the tab's filters (account, period, kind, order, code): the cash list
    ''' for Deal3 entries whose item data is 0, else the margin list.
    ''' </summary>
    Private Sub subSearch31()
        Dim strURI As String

        If Microsoft.VisualBasic.Compatibility.VB6.GetItemData(Deal3_Combo, Deal3_Combo.SelectedIndex) = 0 Then
            strURI = basedir & "/app/StkOrderList.do" & fncBvSession1()
        Else
            strURI = basedir & "/app/MgnOrderList.do" & fncBvSession1()
        End If
        strURI = strURI & "?accountCd=" & accountCd3_Combo.SelectedIndex & "&period=" & Period3_Combo.SelectedIndex & "&dealKind=" & Deal3_Combo.SelectedIndex & "&sort=" & Sort3_Combo.SelectedIndex & "&dscrCd=" & System.Web.HttpUtility.UrlEncode(meigara_search_code3_Text.Text)
        Call GetoHttp(strURI, "Get_OrderList1")
        Call req_lst_form_Change(ObjWebResponse)
    End Sub

    ''' <summary>
    ''' Lists the futures orders: each page of the list (following its "次の" link) is kept and
    ''' parsed with the orders' detail pages.
    ''' </summary>
    Private Sub subSearch31f()
        Dim pages(100) As String
        Dim number As Integer
        Dim strURI As String

        strURI = fncMobileUrl1("orderList.do")
        number = 0
        Do
            Call GetoHttp(strURI, "Get_FtOrderList1_" & number)
            number = number + 1
            pages(number) = ObjWebResponse
            strURI = fncGetFtNextRequestList(ObjWebResponse)
            If strURI = "" Or number = 100 Then
                Exit Do
            End If
            strURI = basedir & strURI
        Loop
        Call req_lst_form_Change1f(pages, number)
    End Sub
    ''' <summary>Searches the shown code again (a four-digit code only).</summary>
    Private Sub subRefresh11()
        refresh_Command.Enabled = False
        If IsNumeric(meigara_code.Text) And Len(meigara_code.Text) = 4 Then
            Call subSearch11(meigara_code.Text)
        Else
        End If
        refresh_Command.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the order book of Rakuten's order pages into uri, kehaine and kai at indexes 1 to 16,
    ''' as subGetKehaines does: from five lines after the line whose second "&gt;" field begins
    ''' with "成行", each line with at least three "&gt;" fields gives one value, taken in turn as
    ''' sell quantity, price and buy quantity. Asks come first, then bids.
    ''' </summary>
    Private Sub subGetKehaine(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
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
                For wkint = (cnt + 5) To maxcnt
                    token(wklist(wkint), ">", wklist2, wk3cnt)
                    If wk3cnt >= 3 Then
                        token(wklist2(2), "<", wklist3, wkmaxcnt)
                        If IsNumeric(wklist3(1)) Then
                            wkstr = wklist3(1)
                        Else
                            wkstr = ""
                        End If
                        If j = 1 Then
                            uri(i) = wkstr
                            j = j + 1
                        ElseIf j = 2 Then
                            kehaine(i) = wkstr
                            j = j + 1
                        Else
                            kai(i) = wkstr
                            i = i + 1
                            j = 1
                        End If
                        If i > 16 Then
                            Exit Sub
                        End If
                    End If
                Next
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>Asks for confirmation, then cancels a cash order through its cancel page (1200).</summary>
    Private Sub ShowStkCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
        If AutoDealMsgControl = False Then
            If MsgBox("取り消しますか？" & vbCrLf & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Call subCancelOrder1(https, Infomation, 1200)
    End Sub

    ''' <summary>Asks for confirmation, then cancels a margin order through its cancel page (2200).</summary>
    Private Sub ShowMgnCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
        If AutoDealMsgControl = False Then
            If MsgBox("取り消しますか？" & vbCrLf & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Call subCancelOrder1(https, Infomation, 2200)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then cancels a futures order through the cancel form of its detail
    ''' page, keyed as its 注文区分 says, and the confirm page.
    ''' </summary>
    Private Sub ShowFtCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
        Dim action As String

        If AutoDealMsgControl = False Then
            If MsgBox("取り消しますか？" & vbCrLf & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Call GetoHttp(https, "Get_FtCancel1")
        action = fncGetActionft(ObjWebResponse, 1)
        If oHttpStatus = False Or action = "" Then
            Call OutPrintErrInfomation("取消注文", "取消画面を表示できませんでした。")
            Exit Sub
        End If
        ' A stop order (逆指値注文) waits in the site's pool under its pool number; a W-limit order
        ' (逆指値付通常注文) is the order with its stop in the pool, so both numbers go.
        If fncCounterbidCancelPageft(ObjWebResponse) = True Then
            sendparm = fncGetHiddenNamenValue(ObjWebResponse, "pool_order_no", 1)
        ElseIf fncWbidCancelPageft(ObjWebResponse) = True Then
            sendparm = fncGetHiddenNamenValue(ObjWebResponse, "order_no", 1) & "&" & fncGetHiddenNamenValue(ObjWebResponse, "pool_order_no", 1)
        Else
            sendparm = fncGetHiddenNamenValue(ObjWebResponse, "order_no", 1)
        End If
        Call PostoHttp(basedir & action, sendparm, "Post_FtCancel1")
        If fncFtConfirm1("Post_FtCancelConfirm1") = True Then
            Call OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
        Else
            Call OutPrintErrInfomation("取消注文", "注文を取り消せませんでした。")
        End If
    End Sub

    ''' <summary>
    ''' The cancel page of an order, its fields (pageid) with the trading password posted to its
    ''' action, and the result logged.
    ''' </summary>
    Private Sub subCancelOrder1(ByRef https As String, ByRef Infomation As String, ByVal pageid As Short)
        Call GetoHttp(https, "Get_Cancel1")
        Call subGetAction(ObjWebResponse)
        If oHttpStatus = False Or actionstring = "" Then
            Call OutPrintErrInfomation("取消注文", "取消画面を表示できませんでした。")
            Exit Sub
        End If

        sendparm = fncMakeSendParm(ObjWebResponse, pageid) & "&password=" & System.Web.HttpUtility.UrlEncode(DealPassWord_Text(calvafencompanyid - 1).Text)
        Call PostoHttp(basedir & actionstring, sendparm, "Post_Cancel1")

        If oHttpStatus = True And InStr(ObjWebResponse, "取消を受け付けました") > 0 Then
            Call OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
        Else
            Call OutPrintErrInfomation("取消注文", "注文を取り消せませんでした。")
        End If
    End Sub
End Class
