' Stand-in for 楽天証券's member site (company id 1), part of the brokers' stand-in: the pages that
' the program's Rakuten code requests, in EUC-JP, in the shapes its scrapers parse (login, the
' buying-power page, the stock and margin order pages with their confirm and complete steps, the
' holdings lists, the repay pages, the order lists and the cancel pages). The session id and engine
' id ride in the links (";BV_SessionID=…;BV_EngineID=…") and in the forms' hidden fields. Links are
' paths below the broker's base URL; the scrapers drop the leading "a href=" and prefix basedir.
Partial Public Class Broker1
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 1)
    End Sub

    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            Return Encoding.GetEncoding("EUC-JP")
        End Get
    End Property

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        If request.Path.StartsWith("/oms/") Then Return ReportPage(request)
        Dim parts = request.Path.Split(";"c)
        Dim route = parts(0)
        Dim bv = request.Form("BV_SessionID")
        Dim mbId As String = Nothing
        For Each p In parts.Skip(1)
            If p.StartsWith("BV_SessionID=") Then bv = p.Substring(13)
            If p.StartsWith("MB_SessionID=") Then mbId = p.Substring(13)
        Next
        Select Case route
            Case "/ITS/V_ACT_Login.html"
                Return LoginPage("")
            Case "/app/MhLogin.do"
                Return Login(request)
            Case "/app/MhLogout.do"
                Site.EndSession(request.Session)
                Return Finish(Head("楽天証券 ログアウト"), "<p>ログアウトしました。ご利用ありがとうございました。</p>")
        End Select
        If route.StartsWith("/mb/ft/") Then Return FuturesPage(request, route, mbId)
        If Not route.StartsWith("/app/") Then Return Nothing
        If request.Session Is Nothing OrElse Not request.Session.Values.ContainsKey("BV_SessionID") OrElse (bv IsNot Nothing AndAlso bv <> request.Session.Values("BV_SessionID")) Then
            Return ErrorPage("セッションが切断されました。お手数ですが再度ログインしてください。")
        End If
        Dim s = request.Session
        Select Case route
            Case "/app/home.do"
                Return HomePage(s)
            Case "/app/Yoryoku.do"
                Return YoryokuPage()
            Case "/app/StkNew.do"
                Return NewOrderPage(s, request.Value("dscrCd"), False)
            Case "/app/MgnNew.do"
                Return NewOrderPage(s, request.Value("dscrCd"), True)
            Case "/app/StkNewConfirm.do", "/app/MgnNewConfirm.do", "/app/StkSellConfirm.do", "/app/MgnRepayConfirm.do", "/app/MgnReceiptConfirm.do"
                Return ConfirmPage(s, request, route.Replace("Confirm.do", ""))
            Case "/app/StkNewComplete.do", "/app/MgnNewComplete.do", "/app/StkSellComplete.do", "/app/MgnRepayComplete.do", "/app/MgnReceiptComplete.do"
                Return CompletePage(s, request, route.Replace("Complete.do", ""))
            Case "/app/StkPositionList.do"
                Return StkPositionList(s, request)
            Case "/app/MgnPositionList.do"
                Return MgnPositionList(s, request)
            Case "/app/StkSell.do", "/app/MgnRepay.do", "/app/MgnReceipt.do"
                Return RepayPage(s, route, Account.FindHolding(CInt(Val(request.Value("positionId")))))
            Case "/app/StkOrderList.do"
                Return OrderList(request, False)
            Case "/app/MgnOrderList.do"
                Return OrderList(request, True)
            Case "/app/StkCancel.do", "/app/MgnCancel.do"
                Return CancelPage(s, route, Account.FindOrder(CInt(Val(request.Value("orderNo")))))
            Case "/app/StkCancelComplete.do", "/app/MgnCancelComplete.do"
                Return CancelComplete(request)
        End Select
        Return Nothing
    End Function

    ' ---- page pieces ----

    Private Shared Function Head(ByVal title As String) As List(Of String)
        Return New List(Of String) From {"<html>", "<head>", "<meta http-equiv=""Content-Type"" content=""text/html; charset=EUC-JP"">", "<title>" & title & "</title>", "</head>", "<body>"}
    End Function

    Private Shared Function Finish(ByVal lines As List(Of String), ParamArray more() As String) As String
        lines.AddRange(more)
        lines.Add("</body>")
        lines.Add("</html>")
        Return String.Join(vbLf, lines) & vbLf
    End Function

    Private Shared Function ErrorPage(ByVal message As String) As String
        Return Finish(Head("楽天証券 エラー"), "<p class=""error"">" & message & "</p>")
    End Function

    Private Shared Function Hidden(ByVal name As String, ByVal value As Object) As String
        Return "<input type=""hidden"" name=""" & name & """ value=""" & CStr(value) & """>"
    End Function

    Private Shared Function Bv(ByVal s As Session) As String
        Return ";BV_SessionID=" & s.Values("BV_SessionID") & ";BV_EngineID=" & s.Values("BV_EngineID")
    End Function

    Private Shared Function N(ByVal d As Decimal) As String
        Return d.ToString("0.####", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Signed(ByVal d As Decimal) As String
        Return If(d > 0, "+", "") & N(d)
    End Function

    ''' <summary>The exchange codes of Rakuten's marketCd: 1 東証, 2 大証, 5 名証, 9 JASDAQ.</summary>
    Private Shared Function MarketCode(ByVal market As String) As String
        Select Case market
            Case "東証" : Return "1"
            Case "大証", "大阪" : Return "2"
            Case "名証" : Return "5"
            Case "JASDAQ", "ジャスダック" : Return "9"
        End Select
        Return "1"
    End Function

    Private Shared Function AccountName(ByVal accountCd As String) As String
        Return If(accountCd = "0", "一般", "特定")
    End Function

    Private Shared Function IsFutures(ByVal q As Quote) As Boolean
        Return q.Markets.Contains("大阪")
    End Function

    Private Function NextSequence(ByVal s As Session) As String
        Dim seq = CInt(Val(If(s.Values.ContainsKey("seq"), s.Values("seq"), "0"))) + 1
        s.Values("seq") = CStr(seq)
        Return CStr(seq)
    End Function

    ' ---- login ----

    Private Shared Function LoginPage(ByVal message As String) As String
        Dim lines = Head("楽天証券 ログイン")
        If message <> "" Then lines.Add("<p class=""error"">" & message & "</p>")
        Return Finish(lines,
            "<form name=""loginform"" action=""/app/MhLogin.do"" method=""post"">",
            "<input type=""text"" name=""loginid"" id=""form-login-id"" value="""">",
            "<input type=""password"" name=""passwd"" id=""form-login-pass"" value="""">",
            "<button type=""submit"" id=""login-btn"">ログイン</button>",
            "</form>")
    End Function

    Private Function Login(ByVal request As SiteRequest) As String
        If request.Method <> "POST" OrElse Not Site.CheckLogin(request.Value("loginid"), request.Value("passwd")) Then
            Return LoginPage("ログインIDまたはパスワードが正しくありません。")
        End If
        Dim s = request.StartSession(Site)
        s.Values("BV_SessionID") = "@@@@" & Site.Token(16)
        s.Values("BV_EngineID") = Site.Token(24)
        s.Values("MB_SessionID") = Site.Token(20)
        Return HomePage(s)
    End Function

    Private Shared Function HomePage(ByVal s As Session) As String
        Return Finish(Head("楽天証券 総合口座 ホーム"),
            "<div class=""date""><span>" & Date.Now.ToString("yyyy/MM/dd HH:mm") & " 現在</span></div>",
            "<a href=""/app/home.do" & Bv(s) & """>ホーム</a>",
            "<a href=""/app/MhLogout.do" & Bv(s) & """>ログアウト</a>",
            "<div>先物・オプション 注文</div>",
            "<a href=""/mb/ft/doSelectInit.do" & Mb(s) & "?menu=ft"">新規注文</a><br>",
            "<a href=""/mb/ft/positionList.do" & Mb(s) & "?menu=ft"">建玉一覧</a><br>",
            "<a href=""/mb/ft/orderList.do" & Mb(s) & "?menu=ft"">注文照会</a><br>")
    End Function

    ''' <summary>Buying power in the layout of subGetYoryoku: the label in the 7th "&gt;" piece, the amount on the next line.</summary>
    Private Function YoryokuPage() As String
        Dim power = Account.BuyingPower.ToString("#,##0")
        Return Finish(Head("楽天証券 余力"),
            "<table><tr><td><div><span><b>現物買付余力</b></span></div></td>",
            "<td>" & power & "円</td></tr>",
            "<tr><td><div><span><b>信用新規建余力</b></span></div></td>",
            "<td>" & power & "円</td></tr></table>")
    End Function

    ' ---- quotes on the order pages (subGetKabuka, fncGetMarketCd, the order book) ----

    Private Shared Sub AddMarketSelect(ByVal lines As List(Of String), ByVal q As Quote)
        lines.Add("<select name=""marketCd"">")
        For i = 0 To q.Markets.Length - 1
            lines.Add("<option value=""" & MarketCode(q.Markets(i)) & """" & If(i = 0, " selected=""selected""", "") & ">" & q.Markets(i) & "</option>")
        Next
        lines.Add("</select>")
    End Sub

    ''' <summary>
    ''' The quote block: 前日比 with the price 17 lines and the change 21 lines below it, 始値 高値
    ''' 安値 出来高 each 4 lines above their values, then the buying power, the unit and the price
    ''' limits, then the order book after its 成行 row (asks from the highest down, then bids).
    ''' </summary>
    Private Sub AddQuote(ByVal lines As List(Of String), ByVal q As Quote, ByVal powerLabel As String)
        lines.Add("<th class=""hd"">前日比</th>")
        lines.Add("<th class=""hd"">始値</th>")
        lines.Add("<th class=""hd"">高値</th>")
        lines.Add("<th class=""hd"">安値</th>")
        lines.Add("<th class=""hd"">出来高</th>")
        lines.Add(N(q.Open) & " 円")
        lines.Add(N(q.High) & " 円")
        lines.Add(N(q.Low) & " 円")
        lines.Add(q.Volume.ToString("#,##0") & " 株")
        For i = 9 To 16
            lines.Add("<br>")
        Next
        lines.Add("<td><span>&nbsp;" & N(q.Price) & "</span></td>")
        lines.Add("<br>")
        lines.Add("<br>")
        lines.Add("<br>")
        lines.Add(Signed(q.Change) & "<br>")
        If powerLabel <> "" Then
            lines.Add("<tr><th>" & powerLabel & "</th>")
            lines.Add("<td><span><b>" & Account.BuyingPower.ToString("#,##0") & " 円</b></span></td></tr>")
        End If
        lines.Add("<th class=""hd"">単元株数&nbsp;:&nbsp;" & q.Unit & " 株</th>")
        lines.Add("<tr><th>値幅制限&nbsp;:&nbsp;" & N(q.LimitLow) & "&nbsp;～&nbsp;" & N(q.LimitHigh) & " 円</th></tr>")
        lines.Add("<table class=""board"">")
        lines.Add("<tr>")
        lines.Add("<td class=""mkt"">成行</td>")
        lines.Add("<td>&nbsp;</td>")
        lines.Add("</tr>")
        lines.Add("<tr>")
        lines.Add("<!-- 気配 -->")
        For Each a In Enumerable.Reverse(q.Asks)
            lines.AddRange({"<tr>", "<td>" & a.Quantity & "</td>", "<td>" & N(a.Price) & "</td>", "<td>&nbsp;</td>", "</tr>"})
        Next
        For Each b In q.Bids
            lines.AddRange({"<tr>", "<td>&nbsp;</td>", "<td>" & N(b.Price) & "</td>", "<td>" & b.Quantity & "</td>", "</tr>"})
        Next
        lines.Add("</table>")
    End Sub

    ' ---- new orders ----

    Private Function NewOrderPage(ByVal s As Session, ByVal code As String, ByVal margin As Boolean) As String
        Dim q = Site.Market.Find(code)
        Dim title = If(margin, "楽天証券 国内株式 信用新規注文", "楽天証券 国内株式 現物買い注文")
        If q Is Nothing OrElse IsFutures(q) Then
            Return Finish(Head(title), "<p class=""error"">該当する銘柄はありません。</p>")
        End If
        Dim lines = Head(title)
        lines.Add("<form action=""/app/" & If(margin, "MgnNew", "StkNew") & "Confirm.do" & Bv(s) & """ method=""post"" name=""orderForm"">")
        lines.Add(Hidden("dscrCd", q.Code))
        lines.Add(Hidden("dscrNm", q.Name))
        lines.Add(Hidden("hiddenMarketCd", MarketCode(q.Markets(0))))
        lines.Add(Hidden("marketNm", q.Markets(0)))
        lines.Add(Hidden("stopOrderType", "0"))
        lines.Add(Hidden("newStopOrderType", "0"))
        lines.Add(Hidden("priceFlag", "0"))
        lines.Add(Hidden("marketExecCond", "0"))
        lines.Add(Hidden("waitExecCond", "0"))
        lines.Add(Hidden("BV_SessionID", s.Values("BV_SessionID")))
        lines.Add(Hidden("BV_EngineID", s.Values("BV_EngineID")))
        lines.Add(Hidden("type", "order"))
        lines.Add(Hidden("sub_type", If(margin, "mgn_new", "stk_new")))
        lines.Add(Hidden("local", "ja"))
        lines.Add(Hidden("eventType", "confirm"))
        lines.Add(Hidden("orderSequence", NextSequence(s)))
        AddMarketSelect(lines, q)
        lines.Add("</form>")
        AddQuote(lines, q, If(margin, "信用余力", "購買余力"))
        Return Finish(lines)
    End Function

    ''' <summary>The confirm step: the order's fields again as hidden fields, and the trading password.</summary>
    Private Function ConfirmPage(ByVal s As Session, ByVal request As SiteRequest, ByVal kind As String) As String
        Dim q = Site.Market.Find(request.Value("dscrCd"))
        If request.Method <> "POST" OrElse q Is Nothing Then Return ErrorPage("注文内容に誤りがあります。")
        Dim margin = kind <> "/app/StkNew" AndAlso kind <> "/app/StkSell"
        Dim pending As New List(Of String)
        If kind = "/app/MgnRepay" OrElse kind = "/app/MgnReceipt" Then
            ' The chosen dates of the holding: chkRepay/chkOrder i with marginNo i and its quantity. A
            ' repay takes repayTotalValue from the chosen dates in turn, none beyond a date's free quantity.
            Dim count = CInt(Val(request.Value(If(kind = "/app/MgnRepay", "repayCnt", If(request.Value("receiptCnt") <> "", "receiptCnt", "deliveryCnt")))))
            Dim total = CLng(Val(request.Value("repayTotalValue").Replace(",", "")))
            For i = 0 To count - 1
                If request.Value("chkRepay" & i) = "on" OrElse request.Value("chkOrder" & i) = "on" Then
                    Dim qty = request.Value("quotOrderValue" & i)
                    If kind = "/app/MgnRepay" Then
                        Dim h = Account.FindHolding(CInt(Val(request.Value("marginNo" & i))))
                        Dim taken = Math.Min(total, If(h Is Nothing, 0, h.Free))
                        total -= taken
                        If taken = 0 Then Continue For
                        qty = CStr(taken)
                    End If
                    pending.Add(request.Value("marginNo" & i) & ":" & qty)
                End If
            Next
            If pending.Count = 0 Then Return ErrorPage("返済する建玉が選択されていません。")
            If total > 0 Then Return ErrorPage("返済可能数量を超えています。")
        End If
        s.Values("pending") = String.Join(",", pending)
        Dim values As New Dictionary(Of String, String) From {
            {"tradeType", request.Value("tradeType")}, {"dscrCd", q.Code}, {"dscrNm", q.Name},
            {"marketCd", If(request.Value("marketCd") = "", MarketCode(q.Markets(0)), request.Value("marketCd"))},
            {"execCondCd", request.Value("execCondCd")}, {"orderValue", request.Value("orderValue")},
            {"marketOrderKbn", request.Value("marketOrderKbn")}, {"marketOrderPrice", request.Value("marketOrderPrice")},
            {"accountCd", request.Value("accountCd")}, {"marginType", If(request.Value("mgnMaturityCd") = "2", "1", "0")},
            {"orderSequence", request.Value("orderSequence")}, {"BV_SessionID", s.Values("BV_SessionID")},
            {"BV_EngineID", s.Values("BV_EngineID")}, {"eventType", "complete"}, {"type", "order"}, {"local", "ja"}}
        If kind = "/app/MgnRepay" Then
            values("orderValue") = request.Value("repayTotalValue")
            values("marginType") = request.Value("marginType")
        ElseIf kind = "/app/MgnReceipt" Then
            values("orderValue") = If(request.Value("receiptTotalValue") <> "", request.Value("receiptTotalValue"), request.Value("deliveryTotalValue"))
            values("marginType") = request.Value("marginType")
        ElseIf kind = "/app/StkSell" Then
            values("tradeType") = "1"
        End If
        Dim names = {"sonarTradeType", "tradeType", "dscrCd", "dscrNm", "marketCd", "execCondCd", "orderValue", "marketOrderKbn", "marketOrderPrice", "stopOrderType", "stopCondPrice", "stopCondKbn", "stopOrderKbn", "stopPrice", "insiderKbn", "insiderReason", "settlementCd", "taxCondCd", "marginType", "marginTypeNm", "maturityType", "maturityNm", "accountCd", "commissionKbn", "commissionCourseName", "excessFlg", "dispMessage", "repayCnt", "orderCnt", "orderSequence", "BV_SessionID", "BV_EngineID", "eventType", "type", "sub_type", "local"}
        Dim lines = Head("楽天証券 注文内容確認")
        lines.Add("<p>注文内容をご確認の上、取引暗証番号を入力してください。</p>")
        lines.Add("<form action=""" & kind & "Complete.do" & Bv(s) & """ method=""post"" name=""confirmForm"">")
        For Each name In names
            lines.Add(Hidden(name, If(values.ContainsKey(name), values(name), "")))
        Next
        lines.Add("<input type=""password"" name=""password"" value="""">")
        lines.Add("</form>")
        Return Finish(lines)
    End Function

    ''' <summary>The complete step: the trading password checked, then the order placed in the account.</summary>
    Private Function CompletePage(ByVal s As Session, ByVal request As SiteRequest, ByVal kind As String) As String
        If request.Method <> "POST" Then Return ErrorPage("注文内容に誤りがあります。")
        If Not Site.CheckDealPassword(request.Value("password")) Then Return ErrorPage("取引暗証番号が正しくありません。")
        Dim code = request.Value("dscrCd")
        Dim side = If(request.Value("tradeType") = "3", "買", "売")
        Dim price As Decimal = 0
        Dim ids As New List(Of Integer)
        Try
            If request.Value("marketOrderKbn") = "0" Then
                price = Decimal.Parse(request.Value("marketOrderPrice").Replace(",", ""), Globalization.CultureInfo.InvariantCulture)
            End If
            Select Case kind
                Case "/app/StkNew", "/app/MgnNew"
                    Dim qty = Long.Parse(request.Value("orderValue").Replace(",", ""))
                    ids.Add(Account.PlaceOrder(code, side, If(kind = "/app/StkNew", "現物", "信用新規"), AccountName(request.Value("accountCd")), qty, price).Id)
                Case "/app/StkSell"
                    Dim qty = Long.Parse(request.Value("orderValue").Replace(",", ""))
                    Dim h = Account.Holdings.FirstOrDefault(Function(x) x.Code = code AndAlso x.Kind = "現物" AndAlso x.AccountType = AccountName(request.Value("accountCd")))
                    If h Is Nothing Then Return ErrorPage("売却できる保有株がありません。")
                    ids.Add(Account.PlaceRepay(h, "売", "現物", qty, price).Id)
                Case Else
                    Dim pending = If(s.Values.ContainsKey("pending"), s.Values("pending"), "")
                    If pending = "" Then Return ErrorPage("返済する建玉が選択されていません。")
                    For Each item In pending.Split(","c)
                        Dim pq = item.Split(":"c)
                        Dim h = Account.FindHolding(CInt(Val(pq(0))))
                        If h Is Nothing Then Return ErrorPage("該当する建玉はありません。")
                        Dim repaySide = If(h.Kind = "信用買", "売", "買")
                        Dim repayKind = If(kind = "/app/MgnRepay", "信用返済", If(h.Kind = "信用買", "現引", "現渡"))
                        ids.Add(Account.PlaceRepay(h, repaySide, repayKind, Long.Parse(pq(1)), If(kind = "/app/MgnRepay", price, 0D)).Id)
                    Next
                    s.Values("pending") = ""
            End Select
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        Catch ex As FormatException
            Return ErrorPage("注文数量または単価が正しくありません。")
        End Try
        Return Finish(Head("楽天証券 注文受付"), "<p>ご注文を受け付けました。</p>", "<p>注文番号&nbsp;:&nbsp;" & String.Join(",", ids) & "</p>")
    End Function

    ' ---- holdings ----

    ''' <summary>The holdings of one kind and account, one row per issue with its quantities summed.</summary>
    Private Function Grouped(ByVal kinds As String(), ByVal accountCd As String) As List(Of List(Of Holding))
        Return Account.Holdings.Where(Function(h) kinds.Contains(h.Kind) AndAlso (accountCd = "" OrElse h.AccountType = AccountName(accountCd))).
            GroupBy(Function(h) h.Code & "/" & h.Kind & "/" & h.AccountType).
            Select(Function(g) g.OrderBy(Function(h) h.OpenDate).ToList()).ToList()
    End Function

    Private Shared Function Profit(ByVal g As List(Of Holding), ByVal q As Quote, ByVal sign As Integer) As String
        Dim cost = g.Sum(Function(h) h.Price * h.Quantity)
        Dim gain = g.Sum(Function(h) (q.Price - h.Price) * h.Quantity) * sign
        Return Signed(gain) & "|" & Signed(If(cost = 0, 0D, Math.Round(gain / cost * 100, 2)))
    End Function

    ''' <summary>Cash holdings: six ta1 cells a row (link, issue, quantity, -, price, profit).</summary>
    Private Function StkPositionList(ByVal s As Session, ByVal request As SiteRequest) As String
        Dim lines = Head("楽天証券 保有商品一覧 国内株式")
        lines.Add("<table class=""tbl-data"">")
        For Each g In Grouped({"現物"}, request.Value("accountCd"))
            Dim q = Site.Market.Find(g(0).Code)
            Dim pl = Profit(g, q, 1).Split("|"c)
            lines.AddRange({"<tr>", "<td class=""ta1"">", "<div>", "<div><nobr><a href=""/app/StkSell.do" & Bv(s) & "?positionId=" & g(0).Id & """>売却</a></nobr></div>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", q.Name & "<br>", "<span>" & q.Code & " " & q.Markets(0) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & g.Sum(Function(h) h.Quantity) & " 株</span>", "<span>" & g.Sum(Function(h) h.Ordered) & " 株</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & N(g(0).Price) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & N(q.Price) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "</div>", "<span>" & pl(0) & "</span>", "<br>", "<br>", "<span>" & pl(1) & " %</span>", "</td>", "</tr>"})
        Next
        lines.Add("</table>")
        Return Finish(lines)
    End Function

    ''' <summary>Margin holdings: ten ta1 cells a row; the link goes to the repay page, or with dealKind=receipt to 現引/現渡.</summary>
    Private Function MgnPositionList(ByVal s As Session, ByVal request As SiteRequest) As String
        Dim receipt = request.Value("dealKind") = "receipt"
        Dim lines = Head("楽天証券 建玉一覧 信用取引")
        lines.Add("<table class=""tbl-data"">")
        For Each g In Grouped({"信用買", "信用売"}, request.Value("accountCd"))
            Dim q = Site.Market.Find(g(0).Code)
            Dim buy = g(0).Kind = "信用買"
            Dim pl = Profit(g, q, If(buy, 1, -1)).Split("|"c)
            Dim link = If(receipt, "<div><nobr><a href=""/app/MgnReceipt.do" & Bv(s) & "?positionId=" & g(0).Id & """>" & If(buy, "現引", "現渡") & "</a></nobr></div>",
                                   "<div><nobr><a href=""/app/MgnRepay.do" & Bv(s) & "?positionId=" & g(0).Id & """>返済</a></nobr></div>")
            lines.AddRange({"<tr>", "<td class=""ta1"">", "<div>", link, "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", q.Name & "<br>", "<span>" & q.Code & " " & q.Markets(0) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & If(buy, "買建", "売建") & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & AccountNameOf(g(0)) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & g.Sum(Function(h) h.Quantity) & " 株</span>", "<span>" & g.Sum(Function(h) h.Ordered) & " 株</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "</div>", "<span>" & N(q.Price) & "</span>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & N(g(0).Price) & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>制度</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & g(0).OpenDate.ToString("yyyy/MM/dd") & "</span>", "</div>", "</td>"})
            lines.AddRange({"<td class=""ta1"">", "<div>", "</div>", "<span>" & pl(0) & "</span>", "<span>" & pl(1) & " %</span>", "</td>", "</tr>"})
        Next
        lines.Add("</table>")
        Return Finish(lines)
    End Function

    Private Shared Function AccountNameOf(ByVal h As Holding) As String
        Return h.AccountType
    End Function

    ''' <summary>
    ''' A holding's sell (現物), repay (信用) or 現引/現渡 page: its fields, the quote block and, for
    ''' margin, one row of nine ta1 cells per open date after the 建日 header with marginNo i,
    ''' quotAccountCd i, quotValue i and orderValue i as hidden fields.
    ''' </summary>
    Private Function RepayPage(ByVal s As Session, ByVal route As String, ByVal holding As Holding) As String
        If holding Is Nothing Then Return ErrorPage("該当する建玉はありません。")
        Dim q = Site.Market.Find(holding.Code)
        Dim kind = route.Replace(".do", "")
        Dim accountCd = If(holding.AccountType = "一般", "0", "1")
        Dim buy = holding.Kind = "信用買"
        Dim lines = Head(If(kind = "/app/StkSell", "楽天証券 国内株式 現物売り注文", If(kind = "/app/MgnRepay", "楽天証券 信用返済注文", "楽天証券 現引・現渡注文")))
        lines.Add("<form action=""" & kind & "Confirm.do" & Bv(s) & """ method=""post"" name=""orderForm"">")
        lines.Add(Hidden("dscrCd", q.Code))
        lines.Add(Hidden("dscrNm", q.Name))
        lines.Add(Hidden("marketNm", q.Markets(0)))
        lines.Add(Hidden("stopOrderType", "0"))
        lines.Add(Hidden("accountCd", accountCd))
        lines.Add(Hidden("newStopOrderType", "0"))
        lines.Add(Hidden("priceFlag", "0"))
        lines.Add(Hidden("marketExecCond", "0"))
        lines.Add(Hidden("waitExecCond", "0"))
        lines.Add(Hidden("BV_SessionID", s.Values("BV_SessionID")))
        lines.Add(Hidden("BV_EngineID", s.Values("BV_EngineID")))
        lines.Add(Hidden("eventType", "confirm"))
        lines.Add(Hidden("type", "order"))
        lines.Add(Hidden("sub_type", kind.Substring(5)))
        lines.Add(Hidden("local", "ja"))
        lines.Add(Hidden("orderSequence", NextSequence(s)))
        Dim rows As List(Of Holding) = Nothing
        If kind = "/app/StkSell" Then
            If holding.Kind <> "現物" Then Return ErrorPage("該当する保有株はありません。")
            lines.Add(Hidden("hiddenMarketCd", MarketCode(q.Markets(0))))
            lines.Add(Hidden("tradeType", "1"))
            lines.Add(Hidden("stockValue", holding.Quantity))
            lines.Add(Hidden("orderWaitValue", holding.Ordered))
            AddMarketSelect(lines, q)
        Else
            If holding.Kind <> "信用買" AndAlso holding.Kind <> "信用売" Then Return ErrorPage("該当する建玉はありません。")
            rows = Account.Holdings.Where(Function(h) h.Code = holding.Code AndAlso h.Kind = holding.Kind AndAlso h.AccountType = holding.AccountType).OrderBy(Function(h) h.OpenDate).ToList()
            lines.Add(Hidden("marketCd", MarketCode(q.Markets(0))))
            ' 3: a buy closes (返済 買埋 / 現引); 1: a sell closes (売埋 / 現渡).
            lines.Add(Hidden("tradeType", If(kind = "/app/MgnRepay", If(buy, "1", "3"), If(buy, "3", "1"))))
            lines.Add(Hidden("quotAccountCd", accountCd))
            lines.Add(Hidden("marginType", "0"))
            lines.Add(Hidden("marginTypeNm", "制度"))
            lines.Add(Hidden("maturityType", "6"))
            lines.Add(Hidden("maturityNm", "6ヶ月"))
            lines.Add(Hidden(If(kind = "/app/MgnRepay", "repayCnt", If(buy, "receiptCnt", "deliveryCnt")), rows.Count))
            For i = 0 To rows.Count - 1
                lines.Add(Hidden("marginNo" & i, rows(i).Id))
                lines.Add(Hidden("quotAccountCd" & i, accountCd))
                lines.Add(Hidden("quotValue" & i, rows(i).Free))
                lines.Add(Hidden("orderValue" & i, rows(i).Free))
            Next
        End If
        lines.Add("</form>")
        AddQuote(lines, q, "")
        If rows IsNot Nothing Then
            lines.Add("<table class=""tbl-repay"">")
            lines.Add("<tr><th><span>建日</span></th><th>期日</th><th>信用区分</th><th>市場</th><th>売買</th><th>注文数</th><th>建単価</th><th>条件</th><th>おまかせ</th></tr>")
            For Each h In rows
                Dim cells = {h.OpenDate.ToString("yyyy/MM/dd"), h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd"), "制度", q.Markets(0), If(buy, "買", "売"), h.Free & " 株", N(h.Price), "-", "-"}
                lines.Add("<tr>")
                For Each c In cells
                    lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & c & "</span>", "</div>", "</td>"})
                Next
                lines.Add("</tr>")
            Next
            lines.Add("</table>")
        End If
        Return Finish(lines)
    End Function

    ' ---- order lists and cancels ----

    Private Shared Function TradeText(ByVal o As Order) As String
        Select Case o.Kind
            Case "現物" : Return "現物　" & o.Side
            Case "信用新規" : Return "信新　" & o.Side
            Case "信用返済" : Return "信返　" & o.Side
        End Select
        Return o.Kind & "　" & o.Side
    End Function

    ''' <summary>
    ''' The order list with its filters: accountCd 0/1 (else all), period (days back: 当日, 1, 3, 6
    ''' months, 1 year), dealKind (the Deal3 index), sort 0 newest first, dscrCd.
    ''' </summary>
    Private Function OrderList(ByVal request As SiteRequest, ByVal margin As Boolean) As String
        Dim accountCd = request.Value("accountCd")
        Dim code = request.Value("dscrCd")
        Dim dealKind = request.Value("dealKind")
        Dim since = Date.Today.AddMonths(-{0, 1, 3, 6, 12}(Math.Min(4, Math.Max(0, CInt(Val(request.Value("period")))))))
        Dim orders = Account.Orders.Where(Function(o) (o.Kind = "現物") <> margin AndAlso o.Placed >= since AndAlso
                                              (accountCd <> "0" AndAlso accountCd <> "1" OrElse o.AccountType = AccountName(accountCd)) AndAlso
                                              (code = "" OrElse o.Code = code) AndAlso KindMatches(o, dealKind))
        orders = If(request.Value("sort") = "1", orders.OrderBy(Function(o) o.Id), orders.OrderByDescending(Function(o) o.Id))
        Dim lines = Head(If(margin, "楽天証券 注文照会 信用取引", "楽天証券 注文照会 国内株式"))
        lines.Add("<table class=""tbl-data"">")
        For Each o In orders
            Dim q = Site.Market.Find(o.Code)
            Dim price = If(o.Price = 0, "成行", N(o.Price) & " 円")
            Dim href = "/app/" & If(margin, "Mgn", "Stk") & "Cancel.do?orderNo=" & o.Id
            lines.Add("<tr>")
            If margin Then
                lines.AddRange({"<td class=""ta1"">", "<div>", "<nobr>", "<span>" & o.Id & "</span>", "</nobr>", "<br>", "</div>", "<span>" & o.Placed.ToString("MM/dd") & "</span>", "<span>" & o.Placed.ToString("HH:mm") & "</span>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div><span>" & o.Status & "</span></div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", q.Name & "<br>", "<span>" & o.Code & " " & q.Markets(0) & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "</div>", "<span>" & TradeText(o) & "</span>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div><span>制度</span></div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div><span>" & If(o.Price = 0, "成行", "指値") & "</span></div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & o.AccountType & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & o.Quantity & " 株</span>", "<span>" & price & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<nobr>", "<nobr><a href=""" & href & """>取消</a></nobr>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>-</div>", "</td>"})
            Else
                lines.AddRange({"<td class=""ta1"">", "<div>", "<nobr>", "<span>" & o.Placed.ToString("MM/dd") & "</span>", "<span>" & o.Placed.ToString("HH:mm") & "</span>", "</nobr>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & o.Status & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", q.Name & "<br>", "<span>" & o.Code & " " & q.Markets(0) & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & TradeText(o) & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & o.AccountType & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div><span>" & If(o.Price = 0, "成行", "指値") & "</span></div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & o.Quantity & " 株</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<span>" & price & "</span>", "</div>", "</td>"})
                lines.AddRange({"<td class=""ta1"">", "<div>", "<nobr>", "<nobr><a href=""" & href & """>取消</a></nobr>", "</div>", "</td>"})
            End If
            lines.Add("</tr>")
        Next
        lines.Add("</table>")
        Return Finish(lines)
    End Function

    ''' <summary>Deal3's entries: 現物買い, 現物売り, 信用新規, 信用返済, 現引き, 現渡し, 全現物取引, 全信用取引.</summary>
    Private Shared Function KindMatches(ByVal o As Order, ByVal dealKind As String) As Boolean
        Select Case dealKind
            Case "0" : Return o.Kind = "現物" AndAlso o.Side = "買"
            Case "1" : Return o.Kind = "現物" AndAlso o.Side = "売"
            Case "2" : Return o.Kind = "信用新規"
            Case "3" : Return o.Kind = "信用返済"
            Case "4" : Return o.Kind = "現引"
            Case "5" : Return o.Kind = "現渡"
        End Select
        Return True
    End Function

    ''' <summary>The cancel page: the order's fields as hidden fields (ids 1200 / 2200) and the trading password.</summary>
    Private Function CancelPage(ByVal s As Session, ByVal route As String, ByVal o As Order) As String
        If o Is Nothing Then Return ErrorPage("該当する注文はありません。")
        Dim q = Site.Market.Find(o.Code)
        Dim lines = Head("楽天証券 注文取消")
        lines.Add("<p>以下の注文を取り消します。取引暗証番号を入力してください。</p>")
        lines.Add("<form action=""" & route.Replace(".do", "Complete.do") & Bv(s) & """ method=""post"" name=""cancelForm"">")
        Dim values As New Dictionary(Of String, String) From {
            {"orderNo", CStr(o.Id)}, {"corrCancelKbn", "2"}, {"tradeType", If(o.Side = "買", "3", "1")}, {"dscrCd", o.Code}, {"dscrNm", q.Name},
            {"marketCd", MarketCode(q.Markets(0))}, {"orderValue", CStr(o.Quantity)}, {"marketOrderKbn", If(o.Price = 0, "1", "0")},
            {"marketOrderPrice", If(o.Price = 0, "", N(o.Price))}, {"accountCd", If(o.AccountType = "一般", "0", "1")},
            {"BV_SessionID", s.Values("BV_SessionID")}, {"BV_EngineID", s.Values("BV_EngineID")}, {"eventType", "cancel"}, {"type", "order"}, {"local", "ja"}}
        For Each name In {"orderNo", "corrCancelKbn", "sonarTradeType", "tradeType", "dscrCd", "dscrNm", "marketCd", "execCondCd", "orderValue", "marketOrderKbn", "marketOrderPrice", "stopOrderType", "stopCondPrice", "stopCondKbn", "stopOrderKbn", "stopPrice", "settlementCd", "taxCondCd", "marginType", "maturityType", "maturityNm", "accountCd", "marginTypeNm", "lstType", "BV_SessionID", "BV_EngineID", "eventType", "type", "sub_type", "local"}
            lines.Add(Hidden(name, If(values.ContainsKey(name), values(name), "")))
        Next
        lines.Add("<input type=""password"" name=""password"" value="""">")
        lines.Add("</form>")
        Return Finish(lines)
    End Function

    Private Function CancelComplete(ByVal request As SiteRequest) As String
        If request.Method <> "POST" Then Return ErrorPage("取消内容に誤りがあります。")
        If Not Site.CheckDealPassword(request.Value("password")) Then Return ErrorPage("取引暗証番号が正しくありません。")
        Dim o = Account.FindOrder(CInt(Val(request.Value("orderNo"))))
        If o Is Nothing Then Return ErrorPage("該当する注文はありません。")
        Account.Cancel(o)
        Return Finish(Head("楽天証券 取消受付"), "<p>ご注文の取消を受け付けました。</p>", "<p>注文番号&nbsp;:&nbsp;" & o.Id & "</p>")
    End Function
End Class
