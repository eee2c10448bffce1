Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    '/**********************************************************************************
    ' *  野村ネット証券 (company id 3). The trading pages are under BrokerUrl(3) & "/gw/"
    ' *  (basedir); the scrapers join the pages' "/gw/..." links to basedir.
    ' **********************************************************************************

    ''' <summary>
    ''' Logs in: the login page's form posted with the id and password. The page after a login
    ''' is a frameset whose CT frame carries the session id (jgiwwwID) and the broker's date; a
    ''' refused login returns the login page. The margin account's type (MgnAccountCd3) comes
    ''' from the margin order page.
    ''' </summary>
    Private Sub subLogin3()
        GetoHttp(BrokerUrl(3) & "/login", "Get_ログイン画面")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction3(ObjWebResponse)
        sendparm = "loginId=" & System.Web.HttpUtility.UrlEncode(LoginId_Text(2).Text) & "&passwd=" & System.Web.HttpUtility.UrlEncode(LoginPassWord_Text(2).Text)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_ログイン")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetJgiwwwID(ObjWebResponse)
        If jgiwwwID = "" Then
            MsgBox("ログインできませんでした。" & vbCrLf & fncGetErrInfomation3(ObjWebResponse), MsgBoxStyle.Exclamation, "株てくおーと（野村ネット証券）")
            Exit Sub
        End If
        subGetDate(ObjWebResponse)
        basedir = BrokerUrl(3) & "/gw/"

        GetoHttp(BrokerUrl(3) & "/gw/margin/new", "Get_信用口座区分")
        MgnAccountCd3 = fncGetMgnAccountCd3(ObjWebResponse)
        JoinvestFtLogin = False
        LoginSuccess = True
    End Sub

    ''' <summary>
    ''' Logs out. With YoryokuMailSend the buying power (and the futures margin after a futures
    ''' login) is mailed first. A session that is already gone still gets the logout page.
    ''' </summary>
    Private Sub subLogout3()
        Dim title As String
        Dim data As String
        Dim returncode As Integer
        If YoryokuMailSend Then
            StkYoryoku = ""
            MrgYoryoku = ""
            GetoHttp(BrokerUrl(3) & "/gw/account/power", "Get_余力")
            subGetYoryoku3(ObjWebResponse)
            data = "現物買付余力：" & StkYoryoku & " 円" & vbCrLf & "信用新規建余力：" & MrgYoryoku & " 円"
            If JoinvestFtLogin Then
                GetoHttp(BrokerUrl(3) & "/fopweb/order/new", "Get_先物余力")
                data = data & vbCrLf & "先物余力：" & fncGetFtYoryoku3(ObjWebResponse) & " 円"
            End If
            title = "ログアウト情報（野村ネット証券： " & My.Computer.Name & "）"
            Call Contract_Mail_Send2(title, data, returncode)
        End If
        GetoHttp(BrokerUrl(3) & "/logout", "Get_ログアウト")
    End Sub

    ''' <summary>
    ''' 新規注文 検索: the code entry page of a cash (Deal_Option 0) or margin order posted with
    ''' the code (the two-pass forms 20200/20210) gives the issue's order page, which fills the
    ''' tab. Futures (Deal_Option 2) go to subSearch13f. An unknown code comes back without the
    ''' issue's name: the message, and the search box emptied through meigaracode.
    ''' </summary>
    Private Sub subSearch13(ByRef meigaracode As String)
        Dim yoryoku As String
        If Deal_Option(2).Checked = True Then
            Call subSearch13f(meigaracode)
            Exit Sub
        End If
        If Deal_Option(0).Checked = True Then
            GetoHttp(BrokerUrl(3) & "/gw/stock/buy", "Get_現物注文画面")
            sendparm = fncMakeSendParm(ObjWebResponse, NewOderRefreshId31)
        Else
            GetoHttp(BrokerUrl(3) & "/gw/margin/new", "Get_信用注文画面")
            sendparm = fncMakeSendParm(ObjWebResponse, NewOderRefreshId32)
        End If
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction3(ObjWebResponse)
        sendparm = sendparm & "&stock_sec_code=" & System.Web.HttpUtility.UrlEncode(meigaracode)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_注文銘柄表示")
        If oHttpStatus = False Then
            Exit Sub
        End If
        If fncGetDscrNm3(ObjWebResponse) = "" Then
            If AutoDealMsgControl = False Then
                MsgBox("銘柄コードが不正です。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
            new_order_deal_init()
            meigaracode = ""
            Exit Sub
        End If
        If Deal_Option(1).Checked = True Then
            MgnAccountCd3 = fncGetMgnAccountCd3(ObjWebResponse)
        End If
        yoryoku = ""
        yoryoku3(ObjWebResponse, yoryoku)
        meigara_code.Text = meigaracode
        new_order_form_Change3(ObjWebResponse, yoryoku)
    End Sub

    ''' <summary>
    ''' 新規注文 注文: the order page's form (1020 cash, 2020 margin) with the entered order
    ''' (subNewOderFormSendParm3), then the confirm page's form (1120/2120) with the trading
    ''' password; the result is logged.
    ''' </summary>
    Private Sub subOder13()
        Dim confirmId As Short
        If Deal_Option(2).Checked = True Then
            Call subOder13f()
            Exit Sub
        End If
        If Deal_Option(0).Checked = True Then
            sendparm = fncMakeSendParm(NewOrderFormResponseText, StkNewId3)
            confirmId = StkConfirmId3
        Else
            sendparm = fncMakeSendParm(NewOrderFormResponseText, MgnNewId3)
            confirmId = MgnNewConfirmId3
        End If
        Call subNewOderFormSendParm3(NewOrderFormResponseText)
        subGetAction3(NewOrderFormResponseText)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_新規注文確認")
        If fncPostConfirm3(confirmId, "Post_新規注文発注") Then
            OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomation(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("新規注文", fncGetErrInfomation3(ObjWebResponse))
        End If
    End Sub

    ''' <summary>
    ''' Posts the confirm page in ObjWebResponse (its form of page id confirmId with the trading
    ''' password) and tells whether the broker accepted it. A page without the form is the
    ''' broker's error and is left in ObjWebResponse.
    ''' </summary>
    Private Function fncPostConfirm3(ByVal confirmId As Short, ByVal statusid As String) As Boolean
        fncPostConfirm3 = False
        If oHttpStatus = False Then
            Exit Function
        End If
        subGetAction3(ObjWebResponse)
        If actionstring = "" Then
            Exit Function
        End If
        sendparm = fncMakeSendParm(ObjWebResponse, confirmId) & "&trade_pwd=" & System.Web.HttpUtility.UrlEncode(DealPassWord_Text(2).Text)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, statusid)
        If oHttpStatus = True And InStr(ObjWebResponse, "を受け付けました。") > 0 Then
            fncPostConfirm3 = True
        End If
    End Function

    ''' <summary>The broker's error text on a page (class "error"), or "" when there is none.</summary>
    Private Function fncGetErrInfomation3(ByRef html As String) As String
        Dim m As System.Text.RegularExpressions.Match
        m = System.Text.RegularExpressions.Regex.Match(html, "class=""error"">(?<msg>.*?)<")
        If m.Success Then
            fncGetErrInfomation3 = m.Groups("msg").Value
        Else
            fncGetErrInfomation3 = ""
        End If
    End Function

    ''' <summary>
    ''' 返済注文 検索: the holdings page of the chosen kind (Deal2_Option: 0 cash, 1 margin repay,
    ''' 2 現引/現渡, 3 futures) parsed into Positionlist for the account in accountCd2_Combo, the
    ''' 持ち株情報 files written and the grid shown.
    ''' </summary>
    Private Sub subSearch23()
        Dim filename As String
        Dim filename1 As String
        position_order_deal_enablefalse()
        position_order_deal_visiblefalse()
        If accountCd2_Combo.SelectedIndex = 0 Then
            filename1 = "一般口座_"
        Else
            filename1 = "特定口座_"
        End If
        If Deal2_Option(0).Checked Then
            GetoHttp(BrokerUrl(3) & "/gw/stock/position", "Get_現物保有一覧")
            Positionlistcount = 0
            If oHttpStatus Then
                Positionlistcount = fncGetStkPositionlist3(ObjWebResponse)
            End If
            filename = apppath & filename1 & "持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "現物売り")
        ElseIf Deal2_Option(1).Checked Or Deal2_Option(2).Checked Then
            GetoHttp(BrokerUrl(3) & "/gw/margin/position", "Get_信用建玉一覧")
            Positionlistcount = 0
            If oHttpStatus Then
                Positionlistcount = fncGetMgnPositionlist3(ObjWebResponse)
            End If
            filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, If(Deal2_Option(1).Checked, "返済（売埋）", "返済（現引）"))
            filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, If(Deal2_Option(1).Checked, "返済（買埋）", "返済（現渡）"))
        Else
            Positionlistcount = 0
            If fncFtLogin3() Then
                GetoHttp(BrokerUrl(3) & "/fopweb/position/list", "Get_先物建玉一覧")
                If oHttpStatus Then
                    Positionlistcount = fncGetFtPositionlist3(ObjWebResponse)
                End If
            End If
            filename = apppath & "先物口座_持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（売埋）")
            filename = apppath & "先物口座_持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（買埋）")
        End If
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        showposition(Positionlistcount)
    End Sub

    ''' <summary>
    ''' Opens the repay panel for a holding: its repay page (https, the grid's link) fills the
    ''' panel, Value is the quantity and idx the 建日 chosen (-1 none). A page without the
    ''' repay form means nothing can be repaid. Futures go to ShowPositionOrderForm3f.
    ''' </summary>
    Private Sub ShowPositionOrderForm3(ByRef https As String, ByRef Value As String, ByVal idx As Short)
        PositionOrderhttps = https
        PositionOrderValue = Value
        If Deal2_Option(3).Checked = True Then
            Call ShowPositionOrderForm3f(https, Value, idx)
            Exit Sub
        End If
        GetoHttp(https, "Get_返済注文画面")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction3(ObjWebResponse)
        If actionstring = "" Then
            If AutoDealMsgControl = False Then
                MsgBox("返済注文を依頼中です。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
            Exit Sub
        End If
        position_order_form_Change3(ObjWebResponse, Value, idx)
        position_order_deal_visibletrue()
    End Sub

    ''' <summary>
    ''' 返済注文 注文: the repay page's form (3020 cash sell, 4020 margin repay, 5020 現引, 6020
    ''' 現渡) with the entered order (subPositionOderFormSendParm3), then the confirm page
    ''' (x120) with the trading password; the result is logged.
    ''' </summary>
    Private Sub subOoder23()
        Dim positionId As Short
        Dim confirmId As Short
        If Deal2_Option(3).Checked = True Then
            Call subOoder23f()
            Exit Sub
        End If
        If Deal2_Option(0).Checked = True Then
            positionId = StkPositionId3
            confirmId = StkPositionConfirmId3
        ElseIf Deal2_Option(1).Checked = True Then
            positionId = MgnRepayPositionId3
            confirmId = MgnRepayPositionConfirmId3
        ElseIf ReceiptDeliverytradeType = 3 Then
            positionId = MgnReceiptPositionId3
            confirmId = MgnReceiptPositionConfirmId3
        Else
            positionId = MgnDeliveryPositionId3
            confirmId = MgnDeliveryPositionConfirmId3
        End If
        sendparm = fncMakeSendParm(PositionOrderFormResponseText, positionId)
        Call subPositionOderFormSendParm3()
        subGetAction3(PositionOrderFormResponseText)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_返済注文確認")
        If fncPostConfirm3(confirmId, "Post_返済注文発注") Then
            OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomation(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("返済注文", fncGetErrInfomation3(ObjWebResponse))
        End If
    End Sub

    ''' <summary>
    ''' 注文照会 検索 (Nomura has no filters): the order list parsed into Requestlist. Cash rows
    ''' come back without their account, so each one's detail page (Detailshttps) gives 一般 or
    ''' 特定; margin rows carry MgnAccountCd3.
    ''' </summary>
    Private Sub subSearch33()
        Dim i As Short
        GetoHttp(BrokerUrl(3) & "/gw/order/list", "Get_注文一覧")
        Requestlistcount = 0
        If oHttpStatus Then
            Requestlistcount = fncGetStkRequestlist3(ObjWebResponse)
        End If
        For i = 1 To Requestlistcount
            If Requestlist(i).AccountCd = "" And Mid(Requestlist(i).Detailshttps, 1, 5) = "https" Then
                GetoHttp(Requestlist(i).Detailshttps, "Get_注文詳細" & i)
                Requestlist(i).AccountCd = fncGetStkRequestlistAccountCd3(ObjWebResponse)
            End If
        Next
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub

    ''' <summary>
    ''' The futures site's own login (Joinvest futures): the bridge page's terminal fields (7020)
    ''' posted to the futures site, once a session; tells whether the futures site is logged in.
    ''' </summary>
    Private Function fncFtLogin3() As Boolean
        If JoinvestFtLogin = False Then
            GetoHttp(BrokerUrl(3) & "/gw/fop/login", "Get_先物ログイン画面")
            If oHttpStatus Then
                subGetAction3(ObjWebResponse)
                sendparm = fncMakeSendParm(ObjWebResponse, FtLoginId3)
                PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_先物ログイン")
                If oHttpStatus And fncGetErrInfomation3(ObjWebResponse) = "" Then
                    JoinvestFtLogin = True
                End If
            End If
        End If
        fncFtLogin3 = JoinvestFtLogin
    End Function

    ''' <summary>
    ''' 新規注文 検索 of a futures code (1005 mini, 1006): the futures order page, its margin
    ''' (余力), then new_order_form_Change3f, which fetches the contract's market data.
    ''' </summary>
    Private Sub subSearch13f(ByRef meigaracode As String)
        Dim yoryoku As String
        If fncFtLogin3() = False Then
            Exit Sub
        End If
        GetoHttp(BrokerUrl(3) & "/fopweb/order/new", "Get_先物注文画面")
        If oHttpStatus = False Then
            Exit Sub
        End If
        yoryoku = fncGetFtYoryoku3(ObjWebResponse)
        new_order_form_Change3f(ObjWebResponse, meigaracode, yoryoku)
    End Sub

    ''' <summary>The futures order: the order page's form (7022) with the order (3f, or 3f2 for a stop order), then the confirm page (7120).</summary>
    Private Sub subOder13f()
        sendparm = fncMakeSendParm(NewOrderFormResponseText, FtNewId3)
        If fncCounterbid() Then
            Call subNewOderFormSendParm3f2(NewOrderFormResponseText)
        Else
            Call subNewOderFormSendParm3f(NewOrderFormResponseText)
        End If
        subGetAction3(NewOrderFormResponseText)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_先物新規注文確認")
        If fncPostConfirm3(FtNewConfirmId3, "Post_先物新規注文発注") Then
            OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomationf(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("新規注文", fncGetErrInfomation3(ObjWebResponse))
        End If
    End Sub

    ''' <summary>
    ''' The repay panel of a futures position: https is "https" and the position's contract key,
    ''' posted with the positions page's form (8020) to get its repay page.
    ''' </summary>
    Private Sub ShowPositionOrderForm3f(ByRef https As String, ByRef Value As String, ByVal idx As Short)
        If fncFtLogin3() = False Then
            Exit Sub
        End If
        GetoHttp(BrokerUrl(3) & "/fopweb/position/list", "Get_先物建玉一覧")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction3(ObjWebResponse)
        sendparm = fncMakeSendParm(ObjWebResponse, FtRepayPositionId3) & "&targetContractKey=" & System.Web.HttpUtility.UrlEncode(Mid(https, 6))
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_先物返済注文画面")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction3(ObjWebResponse)
        If actionstring = "" Then
            If AutoDealMsgControl = False Then
                MsgBox("返済注文を依頼中です。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
            Exit Sub
        End If
        position_order_form_Change3f(ObjWebResponse, Value, idx)
        position_order_deal_visibletrue()
    End Sub

    ''' <summary>The futures repay: the repay page's form (8020) with the order (3f), then the confirm page (8120).</summary>
    Private Sub subOoder23f()
        sendparm = fncMakeSendParm(PositionOrderFormResponseText, FtRepayPositionId3)
        Call subPositionOderFormSendParm3f()
        subGetAction3(PositionOrderFormResponseText)
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_先物返済注文確認")
        If fncPostConfirm3(FtRepayPositionConfirmId3, "Post_先物返済注文発注") Then
            OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomationf(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("返済注文", fncGetErrInfomation3(ObjWebResponse))
        End If
    End Sub

    ''' <summary>注文照会 of futures (Ft_Check): the futures order list parsed into Requestlist.</summary>
    Private Sub subSearch33f()
        Requestlistcount = 0
        If fncFtLogin3() Then
            GetoHttp(BrokerUrl(3) & "/fopweb/order/list", "Get_先物注文一覧")
            If oHttpStatus Then
                Requestlistcount = fncGetFtRequestlist3(ObjWebResponse)
            End If
        End If
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub

    ''' <summary>
    ''' Cancels a futures order: https is "https" and the order number; the order list's form
    ''' (7220) with the number gives the cancel page, posted (7222) with the trading password.
    ''' </summary>
    Private Function fncFtCancel3(ByRef https As String) As Boolean
        fncFtCancel3 = False
        If fncFtLogin3() = False Then
            Exit Function
        End If
        GetoHttp(BrokerUrl(3) & "/fopweb/order/list", "Get_先物注文一覧")
        If oHttpStatus = False Then
            Exit Function
        End If
        subGetAction3(ObjWebResponse)
        sendparm = fncMakeSendParm(ObjWebResponse, FtCancel3) & "&orderIds=" & System.Web.HttpUtility.UrlEncode(Mid(https, 6))
        PostoHttp(BrokerUrl(3) & actionstring, sendparm, "Post_先物取消画面")
        fncFtCancel3 = fncPostConfirm3(FtCancelConfirmId3, "Post_先物取消注文")
    End Function
    ''' <summary>
    ''' The order book of a page in text form, like subGetKehaine3s: after the "買気配数量" heading
    ''' the numeric lines, up to 8 levels a side; the first half are asks (quantity, price) from
    ''' the highest, the second half bids (price, quantity). Rows start at 1; the callers shift
    ''' them so that the asks end above the middle.
    ''' </summary>
    Private Sub subGetKehaine3(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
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
        wkmaxkaikeaisu = 0
        For cnt = 1 To maxcnt
            wkstr = fncchardel(wklist(cnt), vbCr)
            If Mid(wkstr, 1, 5) = "買気配数量" Then
                For wkint = 1 To 32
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

        For wkint = 1 To 16
            uri(wkint) = ""
            kehaine(wkint) = ""
            kai(wkint) = ""
        Next

        wkrecount = 1
        For kaikeaisucnt = 1 To wkmaxkaikeaisu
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
    ''' Cancels an order of the list: asks first unless AutoDealMsgControl, then the order's
    ''' cancel page (https) posted with its form (1220) and the trading password; the result is
    ''' logged. Futures orders (TradeValue 先物…) go through the futures cancel pages (7220, 7222).
    ''' </summary>
    Private Sub ShowStkMgnCancelForm3(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
        Dim accepted As Boolean
        If AutoDealMsgControl = False Then
            If MsgBox("取り消しますか？" & vbCrLf & vbCrLf & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        If Mid(TradeValue, 1, 2) = "先物" Then
            accepted = fncFtCancel3(https)
        Else
            GetoHttp(https, "Get_取消画面")
            accepted = fncPostConfirm3(StkMgnCancelConfirmId3, "Post_取消注文")
        End If
        If accepted Then
            OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
        Else
            OutPrintErrInfomation("取消注文", fncGetErrInfomation3(ObjWebResponse))
        End If
    End Sub
End Class
