Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ' 松井証券: links and form actions on its pages are paths below basedir. Past the login each
    ' page wants the session's attrSrcKey ("attrSrcKey=..." as subGetAttrSrcKey keeps it), so
    ' every URL built here carries it. Orders go input → confirm (trading password) → result.

    ''' <summary>The trading password field of Matsui's confirm pages.</summary>
    Private Const DealPassWordName2 As String = "orderPwd"

    Private Sub subLogin2()
        basedir = BrokerUrl(2)
        ' subGetAttrSrcKey keeps the last key when a page has none: clear it so a refused
        ' login does not pass for a session.
        attrSrcKey = ""
        GetoHttp(basedir & "/", "Get_Login2")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAction2(ObjWebResponse)
        sendparm = "clientCD=" & UrlEncode(LoginId_Text(1).Text) & "&passwd=" & UrlEncode(LoginPassWord_Text(1).Text)
        PostoHttp(basedir & actionstring, sendparm, "Post_Login2")
        If oHttpStatus = False Then
            Exit Sub
        End If
        subGetAttrSrcKey(ObjWebResponse)
        If attrSrcKey = "" Then
            MsgBox("松井証券にログインできませんでした。" & vbCrLf & fncGetErrInfomation2(ObjWebResponse), MsgBoxStyle.Exclamation, "株てくおーと")
            Exit Sub
        End If
        subGetDatematsui(ObjWebResponse)
        LoginSuccess = True
    End Sub

    Private Sub subLogout2()
        Dim returncode As Integer
        If YoryokuMailSend Then
            GetoHttp(basedir & "/yoryoku?" & attrSrcKey, "Get_Yoryoku2")
            subGetYoryoku(ObjWebResponse)
            subGetFtYoryoku(ObjWebResponse)
            Contract_Mail_Send2("ログアウト情報（松井証券： " & My.Computer.Name & "）", "現物買付余力：" & StkYoryoku & " 円" & vbCrLf & "信用新規建余力：" & MrgYoryoku & " 円" & vbCrLf & "証拠金余力：" & FtYoryoku & " 円", returncode)
        End If
        ' The site answers the logout page with or without a live session.
        GetoHttp(basedir & "/logout?" & attrSrcKey, "Get_Logout2")
        attrSrcKey = ""
    End Sub

    ''' <summary>
    ''' The buying-power page first (subGetKabuka2/2f show StkYoryoku, MrgYoryoku or FtYoryoku),
    ''' then the order input page of the code; for futures the contract (期近/期先) is picked from the
    ''' contract list by fncGetNK225NewOrder, which reads meigara_code. An unknown code clears the
    ''' search box (through meigaracode, which search_Command_Click2 passes on ByRef) and shows the
    ''' program's message.
    ''' </summary>
    Private Sub subSearch12(ByRef meigaracode As String)
        Dim link As String
        GetoHttp(basedir & "/yoryoku?" & attrSrcKey, "Get_Yoryoku2")
        If Deal_Option(2).Checked Then
            subGetFtYoryoku(ObjWebResponse)
            meigara_code.Text = meigaracode
            GetoHttp(basedir & "/future/list?" & attrSrcKey, "Get_FtList2")
            link = fncGetNK225NewOrder(ObjWebResponse)
            If link <> "" Then
                GetoHttp(basedir & link, "Get_FtNewOrder2")
                new_order_form_Change2f(ObjWebResponse, meigaracode)
                Exit Sub
            End If
        Else
            subGetYoryoku(ObjWebResponse)
            GetoHttp(basedir & "/order/new?dscrCD=" & UrlEncode(meigaracode) & "&tradeKind=" & IIf(Deal_Option(0).Checked, "0", "1") & "&" & attrSrcKey, "Get_NewOrder2")
            If fncGetDscrNm(ObjWebResponse) <> "" Then
                meigara_code.Text = meigaracode
                new_order_form_Change2(ObjWebResponse)
                Exit Sub
            End If
        End If
        new_order_deal_init()
        meigaracode = ""
        If AutoDealMsgControl = False Then
            MsgBox("銘柄コードが不正です。", MsgBoxStyle.Exclamation, "株てくおーと")
        End If
    End Sub

    ''' <summary>
    ''' Posts the input page's fields (1010 cash, 2010 margin, 7010 futures) with its builder, then
    ''' the confirm page, which carries the same fields (1110/2110 have none of their own), with the
    ''' trading password, and logs the result.
    ''' </summary>
    Private Sub subOder12()
        Dim pageId As Short
        If Deal_Option(2).Checked Then
            ' Futures 7010: a stop order (fncCounterbid) or a W-limit order have their own builders.
            sendparm = fncMakeSendParm(NewOrderFormResponseText, FtNewId2)
            If fncCounterbid() Then
                subNewOderFormSendParm2f2()
            ElseIf WLimitOption <> 0 Then
                subNewOderFormSendParm2fw()
            Else
                subNewOderFormSendParm2f()
            End If
            If fncPostConfirm2(NewOrderFormResponseText, FtNewId2, "FtNewOrder2") Then
                OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomationf(), "注文を受け付けました。")
            Else
                OutPrintErrInfomation("新規注文", fncGetErrInfomation2(ObjWebResponse))
            End If
            Exit Sub
        End If
        If Deal_Option(0).Checked Then
            pageId = StkNewId2
        Else
            pageId = MgnNewId2
        End If
        sendparm = fncMakeSendParm(NewOrderFormResponseText, pageId)
        subNewOderFormSendParm2()
        If fncPostConfirm2(NewOrderFormResponseText, pageId, "NewOrder2") Then
            OutPrintSuccessInfomation("新規注文," & fncNewOderFormInfomation(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("新規注文", fncGetErrInfomation2(ObjWebResponse))
        End If
    End Sub

    ''' <summary>
    ''' The holdings of the chosen kind (現物売, 信用返, 現引渡, 先物) and account. The panel is reset
    ''' without position_order_deal_init, which would set the account combo back to 一般.
    ''' </summary>
    Private Sub subSearch22()
        Dim kind As String
        position_order_deal_enablefalse()
        position_order_deal_visiblefalse()
        If Deal2_Option(0).Checked Then
            kind = "0"
        ElseIf Deal2_Option(1).Checked Then
            kind = "1"
        ElseIf Deal2_Option(2).Checked Then
            kind = "2"
        Else
            kind = "3"
        End If
        GetoHttp(basedir & "/position?kind=" & kind & "&account=" & accountCd2_Combo.SelectedIndex & "&" & attrSrcKey, "Get_Position2")
        position_lst_form_Change2(ObjWebResponse, oHttpStatus)
    End Sub

    ''' <summary>
    ''' The repay page of a holding (its link from the list) into the repay panel. A page without a
    ''' repay form (nothing left to repay) shows the program's message and leaves the list.
    ''' </summary>
    Private Sub ShowPositionOrderForm2(ByRef https As String, ByRef Value As String, ByRef meigaracode As String, ByVal idx As Short)
        PositionOrderhttps = https
        PositionOrderValue = Value
        PositionOrderMeigaracode = meigaracode
        GetoHttp(https, "Get_PositionOrder2")
        If oHttpStatus = False Then
            Exit Sub
        End If
        If fncGetErrInfomation2(ObjWebResponse) <> "" Then
            If AutoDealMsgControl = False Then
                MsgBox("返済注文を依頼中です。", MsgBoxStyle.Exclamation, "株てくおーと")
            End If
            Exit Sub
        End If
        If Deal2_Option(3).Checked Then
            position_order_form_Change2f(ObjWebResponse, Value, meigaracode, idx)
        Else
            position_order_form_Change2(ObjWebResponse, Value, idx)
        End If
        position_order_deal_visibletrue()
    End Sub

    ''' <summary>
    ''' The repay order: 8010 futures, 3010 cash sell, 4010 margin repay, 5010 現引, 6010 現渡, with
    ''' subPositionOderFormSendParm2 and the position rows of subPositionRepayCountSendParm, then
    ''' the confirm page with the trading password.
    ''' </summary>
    Private Sub subOoder22()
        Dim pageId As Short
        If Deal2_Option(3).Checked Then
            ' Futures 8010; the quantity goes per lot (fncGetFtPositionValueNumber).
            sendparm = fncMakeSendParm(PositionOrderFormResponseText, FtRepayPositionId2)
            If WLimitOption <> 0 Then
                subPositionOderFormSendParm2fw()
            Else
                subPositionOderFormSendParm2f()
            End If
            If fncPostConfirm2(PositionOrderFormResponseText, FtRepayPositionId2, "FtPositionOrder2") Then
                OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomationf(), "注文を受け付けました。")
            Else
                OutPrintErrInfomation("返済注文", fncGetErrInfomation2(ObjWebResponse))
            End If
            Exit Sub
        End If
        If Deal2_Option(0).Checked Then
            pageId = StkPositionId2
        ElseIf Deal2_Option(1).Checked Then
            pageId = MgnRepayPositionId2
        ElseIf ReceiptDeliverytradeType = 3 Then
            pageId = MgnReceiptPositionId2
        Else
            pageId = MgnDeliveryPositionId2
        End If
        sendparm = fncMakeSendParm(PositionOrderFormResponseText, pageId)
        subPositionOderFormSendParm2()
        subPositionRepayCountSendParm(PositionOrderFormResponseText)
        If fncPostConfirm2(PositionOrderFormResponseText, pageId, "PositionOrder2") Then
            OutPrintSuccessInfomation("返済注文," & fncPositionOderFormInfomation(), "注文を受け付けました。")
        Else
            OutPrintErrInfomation("返済注文", fncGetErrInfomation2(ObjWebResponse))
        End If
    End Sub

    ''' <summary>The order list with the tab's filters: 状態, 並び替え and the code.</summary>
    Private Sub subSearch32()
        GetoHttp(basedir & "/orders?status=" & Status3_Combo.SelectedIndex & "&sort=" & Sort3_Combo.SelectedIndex & "&dscrCD=" & UrlEncode(meigara_search_code3_Text.Text) & "&" & attrSrcKey, "Get_OrderList2")
        req_lst_form_Change2(ObjWebResponse)
    End Sub

    ''' <summary>The futures order list with the same filters.</summary>
    Private Sub subSearch32f()
        GetoHttp(basedir & "/orders?ft=1&status=" & Status3_Combo.SelectedIndex & "&sort=" & Sort3_Combo.SelectedIndex & "&dscrCD=" & UrlEncode(meigara_search_code3_Text.Text) & "&" & attrSrcKey, "Get_FtOrderList2")
        req_lst_form_Change2f(ObjWebResponse)
    End Sub

    ''' <summary>
    ''' Posts sendparm to the input page's form, then the confirm page's fields (the same page id)
    ''' with the trading password. True when the site accepted the order.
    ''' </summary>
    Private Function fncPostConfirm2(ByRef inputpage As String, ByVal pageId As Short, ByVal statusid As String) As Boolean
        Dim confirmpage As String
        subGetAction2(inputpage)
        PostoHttp(basedir & actionstring, sendparm, "Post_" & statusid)
        If oHttpStatus = False Or fncGetErrInfomation2(ObjWebResponse) <> "" Then
            Return False
        End If
        confirmpage = ObjWebResponse
        sendparm = fncMakeSendParm(confirmpage, pageId) & "&" & DealPassWordName2 & "=" & UrlEncode(DealPassWord_Text(1).Text)
        subGetAction2(confirmpage)
        PostoHttp(basedir & actionstring, sendparm, "Post_" & statusid & "Confirm")
        Return InStr(ObjWebResponse, "ご注文を受け付けました") > 0
    End Function

    ''' <summary>The error text of a Matsui page (its red message), "" when there is none.</summary>
    Private Function fncGetErrInfomation2(ByRef html As String) As String
        Dim m As System.Text.RegularExpressions.Match
        m = System.Text.RegularExpressions.Regex.Match(html, "<FONT color=""#FF0000"">(?<msg>.*?)</FONT>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then
            Return m.Groups("msg").Value
        End If
        Return ""
    End Function
    ''' <summary>Searches the shown code again, as subRefresh13/14 do.</summary>
    Private Sub subRefresh12()
        refresh_Command.Enabled = False
        If IsNumeric(meigara_code.Text) And Len(meigara_code.Text) = 4 Then
            Call subSearch12(meigara_code.Text)
        End If
        refresh_Command.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancels an order of the list (stock or margin): asks first unless AutoDealMsgControl, then the
    ''' order's cancel page (1210: orderNo, commitFlg) with the trading password, and logs the result.
    ''' </summary>
    Private Sub ShowStkMgnCancelForm2(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
        If AutoDealMsgControl = False Then
            If MsgBox("取り消しますか？" & vbCrLf & Infomation, MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        GetoHttp(https, "Get_Cancel2")
        If oHttpStatus And fncGetErrInfomation2(ObjWebResponse) = "" Then
            sendparm = fncMakeSendParm(ObjWebResponse, StkMgnCancelConfirmId2) & "&" & DealPassWordName2 & "=" & UrlEncode(DealPassWord_Text(1).Text)
            subGetAction2(ObjWebResponse)
            PostoHttp(basedir & actionstring, sendparm, "Post_Cancel2")
        End If
        If InStr(ObjWebResponse, "取消を受け付けました") > 0 Then
            OutPrintSuccessInfomation("取消注文," & Infomation, "注文取り消しを受け付けました。")
        Else
            OutPrintErrInfomation("取消注文", fncGetErrInfomation2(ObjWebResponse))
        End If
    End Sub
End Class
