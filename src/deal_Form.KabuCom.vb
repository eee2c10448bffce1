Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------
    '        カブドットコム証券 (company id 4)
    '-----------------------------------------------------------------------------------------

    ''' <summary>
    ''' Logs in with the id and password: the login page's form action (subGetAction), the post,
    ''' then the date from the member page (subGetDate). The site keeps the session in cookies.
    ''' The login form served again means the login was refused. A form that posts to the Light
    ''' (mobile) site makes this a mobile login.
    ''' </summary>
    Private Sub subLogin4()
        Dim loginparm As String
        Dim errtext As String

        LoginSuccess = False
        Call GetoHttp(BrokerUrl(4) & "/_mem_bin/members/login.asp", "Get_ログインページ表示")
        If oHttpStatus = False Then
            Exit Sub
        End If
        Call subGetAction(ObjWebResponse)
        Login4mobile = (InStr(1, actionstring, "/Light/", CompareMethod.Text) > 0)

        loginparm = "SsLogonUser=" & UrlEncode(LoginId_Text(3).Text) & "&SsLogonPassword=" & UrlEncode(LoginPassWord_Text(3).Text)
        Call PostoHttp(BrokerUrl(4) & actionstring, loginparm, "Post_ログイン")
        If oHttpStatus = False Then
            Exit Sub
        End If
        If fncTimeOutLogoutCheck4(ObjWebResponse) = True Then
            errtext = fncGetErrInfomation4(ObjWebResponse, "ログイン")
            MsgBox("ログインできませんでした。" & vbNewLine & errtext, MsgBoxStyle.Exclamation, "株てくおーと（カブドットコム証券）")
            Exit Sub
        End If

        Call subGetDate(ObjWebResponse)
        LoginSuccess = True
    End Sub

    ''' <summary>
    ''' Mails the buying power first when YoryokuMailSend is set, then requests the logout page.
    ''' A session that is already gone still gets the logout page (GetoHttp does not throw).
    ''' </summary>
    Private Sub subLogout4()
        Dim yoryoku, d1, d2, d3, d4, d5, d6, d7, d8, d9, d10 As String
        Dim returncode As Integer

        If YoryokuMailSend = True Then
            yoryoku = ""
            d1 = "" : d2 = "" : d3 = "" : d4 = "" : d5 = "" : d6 = "" : d7 = "" : d8 = "" : d9 = "" : d10 = ""
            Call GetoHttp(BrokerUrl(4) & "/Members/Account/AC01101.asp", "Get_余力表示")
            Call subGetKabuka4(ObjWebResponse, "", d1, d2, d3, d4, d5, d6, d7, yoryoku, d8, d9, d10)
            Call Contract_Mail_Send2("ログアウト情報（カブドットコム証券： " & My.Computer.Name & "）", "買付可能額：" & yoryoku & "円", returncode)
        End If
        Call GetoHttp(BrokerUrl(4) & "/_mem_bin/members/logout.asp", "Get_ログアウト")
    End Sub

    ''' <summary>
    ''' Fetches the cash-buy (現物) or margin-new (信用) order page for the code and fills the tab
    ''' through new_order_form_Change4. A page with an error, or not for this code, shows the
    ''' site's message (not in automatic dealing) and leaves the search box empty through
    ''' meigaracode, which search_Command_Click2 writes back to it.
    ''' </summary>
    Private Sub subSearch14(ByRef meigaracode As String)
        Dim errtext As String

        If Deal_Option(2).Checked = True Then
            Call subSearch14f(meigaracode)
            Exit Sub
        End If
        If Deal_Option(0).Checked = True Then
            Call GetoHttp(BrokerUrl(4) & "/Members/Trade/KabuBuy/KB01101.asp?StockCode=" & UrlEncode(meigaracode), "Get_現物新規注文フォーム表示")
        Else
            Call GetoHttp(BrokerUrl(4) & "/Members/Trade/MarginNew/MN01101.asp?StockCode=" & UrlEncode(meigaracode), "Get_信用新規注文フォーム表示")
        End If
        errtext = fncGetErrInfomation4(ObjWebResponse, "新規注文フォーム表示")
        If oHttpStatus = False Or errtext <> "" Or fncGetStockCode4(ObjWebResponse) <> meigaracode Then
            If errtext <> "" And AutoDealMsgControl = False Then
                MsgBox(errtext, MsgBoxStyle.Exclamation, "株てくおーと（カブドットコム証券）")
            End If
            Call new_order_deal_init()
            meigaracode = ""
            Exit Sub
        End If
        meigara_code.Text = meigaracode
        Call new_order_form_Change4(ObjWebResponse)
    End Sub

    ''' <summary>
    ''' Posts the order page's hidden fields (1030 cash, 2030 margin) with the order
    ''' (subNewOderFormSendParm4), then the confirm page's fields (1130, 2130) with the trading
    ''' password, and logs the result.
    ''' </summary>
    Private Sub subOder14()
        Dim errtext As String = ""
        Dim confirmid As Short

        If Deal_Option(2).Checked = True Then
            Call subOder14f()
            Exit Sub
        End If
        If Deal_Option(0).Checked = True Then
            sendparm = fncMakeSendParm(NewOrderFormResponseText, StkNewId4)
            confirmid = StkConfirmId4
        Else
            sendparm = fncMakeSendParm(NewOrderFormResponseText, MgnNewId4)
            confirmid = MgnNewConfirmId4
        End If
        Call subNewOderFormSendParm4(NewOrderFormResponseText)
        If fncPostOrder4(NewOrderFormResponseText, confirmid, "新規注文", errtext) Then
            Call OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomation(), "注文を受け付けました。")
        Else
            Call OutPrintErrInfomation("新規注文", errtext)
        End If
    End Sub

    ''' <summary>
    ''' The two posts of a kabu.com order: sendparm to the order page's form action, then the
    ''' confirm page's hidden fields (page id confirmid) with the trading password to its action.
    ''' True when both pages came back without an error; errtext is the site's message otherwise.
    ''' </summary>
    Private Function fncPostOrder4(ByRef formpage As String, ByVal confirmid As Short, ByVal title As String, ByRef errtext As String) As Boolean
        Dim confirmpage As String

        fncPostOrder4 = False
        Call subGetAction3(formpage)
        Call PostoHttp(BrokerUrl(4) & actionstring, sendparm, "Post_" & title & "確認")
        errtext = fncGetErrInfomation4(ObjWebResponse, title & "確認")
        If oHttpStatus = False Or errtext <> "" Then
            If errtext = "" Then errtext = title & "の確認画面が表示されませんでした。"
            Exit Function
        End If
        confirmpage = ObjWebResponse
        sendparm = fncMakeSendParm(confirmpage, confirmid) & "&Password=" & UrlEncode(DealPassWord_Text(3).Text)
        Call subGetAction3(confirmpage)
        Call PostoHttp(BrokerUrl(4) & actionstring, sendparm, "Post_" & title & "発注")
        errtext = fncGetErrInfomation4(ObjWebResponse, title & "発注")
        If oHttpStatus = False Or errtext <> "" Then
            If errtext = "" Then errtext = title & "の結果が表示されませんでした。"
            Exit Function
        End If
        fncPostOrder4 = True
    End Function

    ''' <summary>
    ''' Fetches the holdings for Deal2_Option (現物売 per account, 信用返 and 現引渡 from the margin
    ''' list, which keeps the rows of the chosen account), writes the 持ち株情報 files and shows the
    ''' grid. The account combo is left as chosen: auto-trading sets it before searching.
    ''' </summary>
    Private Sub subSearch24()
        Dim filename As String
        Dim filename1 As String
        Dim page As String

        Call position_order_deal_enablefalse()
        Call position_order_deal_visiblefalse()
        If accountCd2_Combo.SelectedIndex = 0 Then
            filename1 = "一般口座_"
        Else
            filename1 = "特定口座_"
        End If

        If Deal2_Option(3).Checked = True Then
            Call subSearch24f()
            Exit Sub
        ElseIf Deal2_Option(0).Checked = True Then
            If accountCd2_Combo.SelectedIndex = 0 Then
                Call GetoHttp(BrokerUrl(4) & "/Members/Trade/KabuSell/SK00101.asp?Taxation=2", "Get_現物保有一覧表示")
            Else
                Call GetoHttp(BrokerUrl(4) & "/Members/Trade/KabuSell/SK00101.asp?Taxation=4", "Get_現物保有一覧表示")
            End If
            page = ObjWebResponse
            If oHttpStatus = True And fncGetErrInfomation4(page, "現物保有一覧表示") = "" Then
                Positionlistcount = fncGetStkPositionlist4(page)
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            Call position_lst_output(filename, "現物売り")
        Else
            Call GetoHttp(BrokerUrl(4) & "/Members/Position/Margin/MG00101.asp", "Get_信用建玉一覧表示")
            page = ObjWebResponse
            If oHttpStatus = True And fncGetErrInfomation4(page, "信用建玉一覧表示") = "" Then
                Positionlistcount = fncGetMgnPositionlist4(page)
            Else
                Positionlistcount = 0
            End If
            If Deal2_Option(1).Checked = True Then
                filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                Call position_lst_output(filename, "返済（売埋）")
                filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                Call position_lst_output(filename, "返済（買埋）")
            Else
                filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                Call position_lst_output(filename, "返済（現引）")
                filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                Call position_lst_output(filename, "返済（現渡）")
            End If
        End If
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        Call showposition(Positionlistcount)
    End Sub

    ''' <summary>
    ''' Opens the repay page of a holding (its row link) and fills the order panel. The link, the
    ''' quantity and the code are kept for 更新 (PositionRefreshCase24).
    ''' </summary>
    Private Sub ShowPositionOrderForm4(ByRef https As String, ByRef Value As String, ByRef meigaracode As String, ByVal idx As Short)
        Dim errtext As String

        PositionOrderhttps = https
        PositionOrderValue = Value
        PositionOrderMeigaracode = meigaracode
        If Deal2_Option(3).Checked = True Then
            Call ShowPositionOrderForm4f(https, Value, meigaracode, idx)
            Exit Sub
        End If
        Call GetoHttp(https, "Get_返済注文フォーム表示")
        errtext = fncGetErrInfomation4(ObjWebResponse, "返済注文フォーム表示")
        If oHttpStatus = False Or errtext <> "" Then
            If errtext <> "" And AutoDealMsgControl = False Then
                MsgBox(errtext, MsgBoxStyle.Exclamation, "株てくおーと（カブドットコム証券）")
            End If
            Exit Sub
        End If
        Call position_order_form_Change4(ObjWebResponse, Value, idx)
        Call position_order_deal_visibletrue()
    End Sub

    ''' <summary>
    ''' The repay order: 現物売 3030/3130, 信用返済 4030/4130, 現引 5030/5130, 現渡 6030/6130 (the
    ''' site keeps the holding of the repay page in the session), with
    ''' subPositionOderFormSendParm4; logged like a new order.
    ''' </summary>
    Private Sub subOoder24()
        Dim errtext As String = ""
        Dim pageid As Short
        Dim confirmid As Short

        If Deal2_Option(3).Checked = True Then
            Call subOoder24f()
            Exit Sub
        End If
        If Deal2_Option(0).Checked = True Then
            pageid = StkPositionId4
            confirmid = StkPositionConfirmId4
        ElseIf Deal2_Option(1).Checked = True Then
            pageid = MgnRepayPositionId4
            confirmid = MgnRepayPositionConfirmId4
        ElseIf ReceiptDeliverytradeType = 3 Then
            pageid = MgnReceiptPositionId4
            confirmid = MgnReceiptPositionConfirmId4
        Else
            pageid = MgnDeliveryPositionId4
            confirmid = MgnDeliveryPositionConfirmId4
        End If
        sendparm = fncMakeSendParm(PositionOrderFormResponseText, pageid)
        Call subPositionOderFormSendParm4(PositionOrderFormResponseText)
        If fncPostOrder4(PositionOrderFormResponseText, confirmid, "返済注文", errtext) Then
            Call OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomation(), "注文を受け付けました。")
        Else
            Call OutPrintErrInfomation("返済注文", errtext)
        End If
    End Sub

    ''' <summary>
    ''' The order list (Deal34_Combo: 0 cash, 1 margin) with the state and sort filters, into
    ''' Requestlist and the grid. The scrapers request each order's cancel page for its account,
    ''' so they read a copy of the list page.
    ''' </summary>
    Private Sub subSearch34()
        Dim page As String

        Call GetoHttp(BrokerUrl(4) & "/Members/Trade/OrderList/OL00101.asp?Kind=" & CStr(Deal34_Combo.SelectedIndex + 1) & "&Sort=" & CStr(Sort34_Combo.SelectedIndex) & "&Status=" & CStr(Status3_Combo.SelectedIndex), "Get_注文照会")
        page = ObjWebResponse
        If oHttpStatus = False Or fncGetErrInfomation4(page, "注文照会") <> "" Then
            Requestlistcount = 0
        ElseIf Deal34_Combo.SelectedIndex = 0 Then
            Requestlistcount = fncGetStkRequestlist4(page)
        Else
            Requestlistcount = fncGetStkRequestlist42(page)
        End If
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        Call showreqlst(Requestlistcount)
    End Sub

    ''' <summary>
    ''' Futures (PC site): the contract link of the chosen month from the futures board
    ''' (fncGetNFutureHttp4, which sets FtNewMonth4), its order page, the near month's last trading
    ''' day (Futures0Limitday) and the open position counts (fncGetFtPosition4), then the tab
    ''' through new_order_form_Change4f. No contract for the code leaves the search box empty.
    ''' </summary>
    Private Sub subSearch14f(ByRef meigaracode As String)
        Dim http As String
        Dim errtext As String
        Dim page As String

        Call GetoHttp(BrokerUrl(4) & "/ap/PC/Trade/OrderDeriv/Board", "Get_先物銘柄一覧表示")
        http = ""
        If oHttpStatus = True Then
            http = fncGetNFutureHttp4(ObjWebResponse, meigaracode)
        End If
        errtext = ""
        If http <> "" Then
            Call GetoHttp(BrokerUrl(4) & http, "Get_先物新規注文フォーム表示")
            errtext = fncGetErrInfomation4(ObjWebResponse, "先物新規注文フォーム表示")
        End If
        If http = "" Or oHttpStatus = False Or errtext <> "" Then
            If errtext <> "" And AutoDealMsgControl = False Then
                MsgBox(errtext, MsgBoxStyle.Exclamation, "株てくおーと（カブドットコム証券）")
            End If
            Call new_order_deal_init()
            meigaracode = ""
            Exit Sub
        End If
        page = ObjWebResponse
        Futures0Limitday = fncGetNFutureLastDay4(page)
        Call GetoHttp(BrokerUrl(4) & "/ap/PC/Trade/OrderDeriv/PositionList", "Get_先物建玉一覧表示")
        If oHttpStatus = True Then
            Call fncGetFtPosition4(ObjWebResponse)
        End If
        Call new_order_form_Change4f(page, meigaracode)
    End Sub

    ''' <summary>The futures order: page 7030 with subNewOderFormSendParm4f (4fw for a W limit), confirm 7130.</summary>
    Private Sub subOder14f()
        Dim errtext As String = ""

        sendparm = fncMakeSendParm(NewOrderFormResponseText, FtNewId4)
        If WLimitOption = 0 Then
            Call subNewOderFormSendParm4f(NewOrderFormResponseText)
        Else
            Call subNewOderFormSendParm4fw(NewOrderFormResponseText)
        End If
        If fncPostOrder4(NewOrderFormResponseText, FtNewConfirmId4, "新規注文", errtext) Then
            Call OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomationf(), "注文を受け付けました。")
        Else
            Call OutPrintErrInfomation("新規注文", errtext)
        End If
    End Sub

    ''' <summary>The futures positions (fncGetFtPositionlist4) and their 先物口座 files.</summary>
    Private Sub subSearch24f()
        Dim filename As String
        Dim page As String

        Call GetoHttp(BrokerUrl(4) & "/ap/PC/Trade/OrderDeriv/PositionList", "Get_先物建玉一覧表示")
        page = ObjWebResponse
        If oHttpStatus = True And fncGetErrInfomation4(page, "先物建玉一覧表示") = "" Then
            Positionlistcount = fncGetFtPositionlist4(page)
        Else
            Positionlistcount = 0
        End If
        filename = apppath & "先物口座_持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
        Call position_lst_output(filename, "返済（売埋）")
        filename = apppath & "先物口座_持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
        Call position_lst_output(filename, "返済（買埋）")
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        Call showposition(Positionlistcount)
    End Sub

    Private Sub ShowPositionOrderForm4f(ByRef https As String, ByRef Value As String, ByRef meigaracode As String, ByVal idx As Short)
        Dim errtext As String

        Call GetoHttp(https, "Get_先物返済注文フォーム表示")
        errtext = fncGetErrInfomation4(ObjWebResponse, "先物返済注文フォーム表示")
        If oHttpStatus = False Or errtext <> "" Then
            If errtext <> "" And AutoDealMsgControl = False Then
                MsgBox(errtext, MsgBoxStyle.Exclamation, "株てくおーと（カブドットコム証券）")
            End If
            Exit Sub
        End If
        Call position_order_form_Change4f(ObjWebResponse, Value, meigaracode, idx)
        Call position_order_deal_visibletrue()
    End Sub

    ''' <summary>The futures repay order: page 8030 with subPositionOderFormSendParm4f (4fw for a W limit), confirm 8130.</summary>
    Private Sub subOoder24f()
        Dim errtext As String = ""

        sendparm = fncMakeSendParm(PositionOrderFormResponseText, FtRepayPositionId4)
        If WLimitOption = 0 Then
            Call subPositionOderFormSendParm4f(PositionOrderFormResponseText)
        Else
            Call subPositionOderFormSendParm4fw(PositionOrderFormResponseText)
        End If
        If fncPostOrder4(PositionOrderFormResponseText, FtRepayPositionConfirmId4, "返済注文", errtext) Then
            Call OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomationf(), "注文を受け付けました。")
        Else
            Call OutPrintErrInfomation("返済注文", errtext)
        End If
    End Sub

    ''' <summary>The futures order list (fncGetFtRequestlist4) into Requestlist and the grid.</summary>
    Private Sub subSearch34f()
        Dim page As String

        Call GetoHttp(BrokerUrl(4) & "/ap/PC/Trade/OrderDeriv/OrderList", "Get_先物注文照会")
        page = ObjWebResponse
        If oHttpStatus = True And fncGetErrInfomation4(page, "先物注文照会") = "" Then
            Requestlistcount = fncGetFtRequestlist4(page)
        Else
            Requestlistcount = 0
        End If
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        Call showreqlst(Requestlistcount)
    End Sub
    ''' <summary>
    ''' The order book rows of a stock page (ita_uri, ita_ne, ita_kai cells), at most 16, into
    ''' indexes 1 to 16: the asks first (quantity in uri), then the bids (quantity in kai). Rows
    ''' not on the page are left empty.
    ''' </summary>
    Private Sub subGetKehaine4(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
        Dim i As Short
        Dim m As System.Text.RegularExpressions.Match

        For i = 1 To 16
            uri(i) = ""
            kehaine(i) = ""
            kai(i) = ""
        Next i
        i = 0
        m = System.Text.RegularExpressions.Regex.Match(inputdata, "<td class=""ita_uri"">(?<uri>[^<]*)</td><td class=""ita_ne"">(?<ne>[^<]*)</td><td class=""ita_kai"">(?<kai>[^<]*)</td>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Do While m.Success And i < 16
            i = i + 1
            uri(i) = spacealldel(m.Groups("uri").Value)
            kehaine(i) = spacealldel(m.Groups("ne").Value)
            kai(i) = spacealldel(m.Groups("kai").Value)
            m = m.NextMatch()
        Loop
    End Sub

    ''' <summary>
    ''' Only the line right after the OrderMarket select is read, with all of its options on it.
    ''' MarketCd4 gets the market codes (the part before the comma of each option value), for
    ''' example "1,2"; the result is the selected one, else the first. Without the select both
    ''' stay "", and the caller falls back to the hidden OrderMarket field.
    ''' </summary>
    Private Function fncGetMarketCd4(ByRef inputdata As String, ByRef MarketCd4 As String) As String
        Dim Mc4_rc As String
        Dim Mc4_value(10000) As String
        Dim Mc4_top As Short
        Dim Mc4_mid As Integer
        Dim Mc4_res As System.Text.RegularExpressions.Match

        Mc4_rc = ""
        MarketCd4 = ""
        Call token(inputdata, vbLf, Mc4_value, Mc4_top)
        For Mc4_mid = 1 To Mc4_top - 1
            If System.Text.RegularExpressions.Regex.IsMatch(Mc4_value(Mc4_mid), "<select name=""OrderMarket""", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                Mc4_res = System.Text.RegularExpressions.Regex.Match(Mc4_value(Mc4_mid + 1), "<option value=""(?<code>\d+),\d*""(?<selected> selected)?", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Do While Mc4_res.Success
                    If MarketCd4 = "" Then
                        MarketCd4 = Mc4_res.Groups("code").Value
                    Else
                        MarketCd4 = MarketCd4 & "," & Mc4_res.Groups("code").Value
                    End If
                    If Mc4_res.Groups("selected").Success Or Mc4_rc = "" Then
                        Mc4_rc = Mc4_res.Groups("code").Value
                    End If
                    Mc4_res = Mc4_res.NextMatch()
                Loop
                Exit For
            End If
        Next Mc4_mid
        fncGetMarketCd4 = Mc4_rc
    End Function

    ''' <summary>The issue's name, from the order page's hidden StockName field.</summary>
    Private Function fncGetDscrNm4(ByRef inputdata As String) As String
        Dim GDsNm4_res As System.Text.RegularExpressions.Match

        fncGetDscrNm4 = ""
        GDsNm4_res = System.Text.RegularExpressions.Regex.Match(inputdata, "type=""hidden"" name=""StockName"" value=""(?<meigaraname>[^""]*)""", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If GDsNm4_res.Success Then
            fncGetDscrNm4 = GDsNm4_res.Groups("meigaraname").Value
        End If
    End Function

    ''' <summary>
    ''' The error text of a kabu.com page (its err paragraph, line breaks and tabs removed), or ""
    ''' when the page carries none. A found error goes to the module trace under title.
    ''' </summary>
    Private Function fncGetErrInfomation4(ByRef inputdata As String, ByRef title As String) As String
        Dim GErr4_res As System.Text.RegularExpressions.Match

        fncGetErrInfomation4 = ""
        GErr4_res = System.Text.RegularExpressions.Regex.Match(inputdata, "<p class=""err"">(?<errmsg>.*?)</p>", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        If GErr4_res.Success Then
            fncGetErrInfomation4 = fncchardel(fncchardel(fncchardel(GErr4_res.Groups("errmsg").Value, vbCr), vbLf), vbTab)
            Call PutModuleTrace("fncGetErrInfomation4", title, fncGetErrInfomation4)
        End If
    End Function

    ''' <summary>
    ''' Cancels an order from the list: confirmation (not in automatic dealing), the order's cancel
    ''' page, its hidden fields (1230 cash, 2230 margin) with the trading password, and the result
    ''' logged.
    ''' </summary>
    Private Sub ShowStkMgnCancelForm4(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String, ByRef meigaracode As String)
        Dim errtext As String
        Dim cancelid As Short

        If AutoDealMsgControl = False Then
            If MsgBox("注文を取り消しますか？" & vbNewLine & vbNewLine & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        If Mid(TradeValue, 1, 2) = "先物" Then
            Call ShowFtCancelForm4(https, Infomation, AccountCd, TradeValue, meigaracode)
            Exit Sub
        End If
        If TradeValue = "現物" Then
            cancelid = StkCancelConfirmId4
        Else
            cancelid = MgnCancelConfirmId4
        End If
        Call GetoHttp(https, "Get_注文取消フォーム表示")
        errtext = fncGetErrInfomation4(ObjWebResponse, "注文取消フォーム表示")
        If oHttpStatus = True And errtext = "" Then
            sendparm = fncMakeSendParm(ObjWebResponse, cancelid) & "&Password=" & UrlEncode(DealPassWord_Text(3).Text)
            Call subGetAction3(ObjWebResponse)
            Call PostoHttp(BrokerUrl(4) & actionstring, sendparm, "Post_注文取消")
            errtext = fncGetErrInfomation4(ObjWebResponse, "注文取消")
            If oHttpStatus = True And errtext = "" Then
                Call OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
                Exit Sub
            End If
        End If
        If errtext = "" Then errtext = "注文取消画面が表示されませんでした。"
        Call OutPrintErrInfomation("取消注文", errtext)
    End Sub

    ''' <summary>A futures order's cancel page: its hidden fields (7230) with the trading password.</summary>
    Private Sub ShowFtCancelForm4(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String, ByRef meigaracode As String)
        Dim errtext As String

        Call GetoHttp(https, "Get_先物注文取消フォーム表示")
        errtext = fncGetErrInfomation4(ObjWebResponse, "先物注文取消フォーム表示")
        If oHttpStatus = True And errtext = "" Then
            sendparm = fncMakeSendParm(ObjWebResponse, FtCancelConfirmId4) & "&Password=" & UrlEncode(DealPassWord_Text(3).Text)
            Call subGetAction3(ObjWebResponse)
            Call PostoHttp(BrokerUrl(4) & actionstring, sendparm, "Post_先物注文取消")
            errtext = fncGetErrInfomation4(ObjWebResponse, "先物注文取消")
            If oHttpStatus = True And errtext = "" Then
                Call OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
                Exit Sub
            End If
        End If
        If errtext = "" Then errtext = "注文取消画面が表示されませんでした。"
        Call OutPrintErrInfomation("取消注文", errtext)
    End Sub
End Class
