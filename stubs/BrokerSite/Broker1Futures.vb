' Stand-in for 楽天証券's futures pages (company id 1), which the program reaches through the
' mobile site's links on the home page (Login1mobile): the order entry with its contract months
' and margin (通常, and the 逆指値 and 逆指値付通常 entries linked from its menu of order kinds),
' the price and board pages, the positions, a contract's repay page, the order list with a detail
' page per order, and the cancel. Paths are below the broker's base URL under /mb/ft/, with the
' mobile session (";MB_SessionID=…") in the links. A stop (逆指値注文) or W-limit
' (逆指値付通常注文) order is held as a plain order (a stop at its price after the trigger) with its
' 注文区分 and trigger kept here; a stop is cancelled by its pool_order_no, a W-limit by its
' order_no and pool_order_no.
Partial Public Class Broker1
    Private Shared ReadOnly FuturesNames As New Dictionary(Of String, String) From {{"1005", "日経225ミニ"}, {"1006", "日経225先物"}, {"1009", "東証マザーズ先物"}}
    Private Shared ReadOnly OrderKinds As String() = {"通常", "逆指値", "逆指値付通常"}
    Private Shared ReadOnly OrderEntries As String() = {"doSelectInit.do", "doStopSelectInit.do", "doWSelectInit.do"}
    Private Shared ReadOnly OrderActions As String() = {"orderConfirm.do", "stopOrderConfirm.do", "wOrderConfirm.do"}

    ''' <summary>A stop or W-limit order's 注文区分 and trigger text, by order id.</summary>
    Private ReadOnly Conditions As New Dictionary(Of Integer, String())

    Private Function KindOf(ByVal o As Order) As String
        Return If(Conditions.ContainsKey(o.Id), Conditions(o.Id)(0), "通常注文")
    End Function

    Private Shared Function Mb(ByVal s As Session) As String
        Return ";MB_SessionID=" & s.Values("MB_SessionID")
    End Function

    ''' <summary>The SQ dates (second Friday of March, June, September, December) of the nearest two contracts.</summary>
    Private Shared Function Contracts() As List(Of Date)
        Dim list As New List(Of Date)
        Dim month = New Date(Date.Today.Year, Date.Today.Month, 1)
        Do While list.Count < 2
            If month.Month Mod 3 = 0 Then
                Dim sq = month.AddDays((12 - CInt(month.DayOfWeek)) Mod 7 + 7)
                If sq >= Date.Today Then list.Add(sq)
            End If
            month = month.AddMonths(1)
        Loop
        Return list
    End Function

    Private Shared Function FuturesName(ByVal code As String, ByVal sq As Date) As String
        Return FuturesNames(code) & "-" & sq.ToString("MM") & "月限"
    End Function

    Private Shared Function Unit(ByVal code As String) As String
        Return If(code = "1009", "pt", "円")
    End Function

    Private Function FuturesPage(ByVal request As SiteRequest, ByVal route As String, ByVal mbId As String) As String
        If request.Session Is Nothing OrElse Not request.Session.Values.ContainsKey("MB_SessionID") OrElse (mbId IsNot Nothing AndAlso mbId <> request.Session.Values("MB_SessionID")) Then
            Return ErrorPage("セッションが切断されました。お手数ですが再度ログインしてください。")
        End If
        Dim s = request.Session
        Select Case route
            Case "/mb/ft/doSelectInit.do", "/mb/ft/doStopSelectInit.do", "/mb/ft/doWSelectInit.do"
                Return FuturesOrderPage(s, request.Value("product_code"), CInt(Val(request.Value("contract"))), Array.IndexOf(OrderEntries, route.Substring(7)))
            Case "/mb/ft/price.do"
                Return PricePage(s, request.Value("product_code"), CInt(Val(request.Value("contract"))))
            Case "/mb/ft/board.do"
                Return BoardPage(request.Value("product_code"))
            Case "/mb/ft/orderConfirm.do", "/mb/ft/stopOrderConfirm.do", "/mb/ft/wOrderConfirm.do", "/mb/ft/repayConfirm.do", "/mb/ft/cancelConfirm.do"
                Return FuturesConfirm(s, request, route)
            Case "/mb/ft/orderComplete.do"
                Return FuturesComplete(s, request)
            Case "/mb/ft/positionList.do"
                Return FuturesPositions(s)
            Case "/mb/ft/repay.do"
                Return FuturesRepayPage(s, Account.FindHolding(CInt(Val(request.Value("positionId")))))
            Case "/mb/ft/orderList.do"
                Return FuturesOrderList(s)
            Case "/mb/ft/orderDetail.do"
                Return FuturesOrderDetail(s, Account.FindOrder(CInt(Val(request.Value("orderNo")))))
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' An order entry of one kind (0 通常, 1 逆指値, 2 逆指値付通常): the menu of kinds (the others
    ''' linked), its fields, the contract months, the margin (受入証拠金) and the link to the price page.
    ''' </summary>
    Private Function FuturesOrderPage(ByVal s As Session, ByVal code As String, ByVal contract As Integer, ByVal kind As Integer) As String
        If Not FuturesNames.ContainsKey(code) Then Return ErrorPage("該当する銘柄はありません。")
        Dim lines = Head("楽天証券 先物新規注文 " & OrderKinds(kind))
        lines.Add("<div>" & String.Join("｜", Enumerable.Range(0, 3).Select(Function(i) If(i = kind, "<span>" & OrderKinds(i) & "</span>", "<a href=""/mb/ft/" & OrderEntries(i) & Mb(s) & "?product_code=" & code & """>" & OrderKinds(i) & "</a>"))) & "｜<span>追跡指値</span></div>")
        lines.Add("<form action=""/mb/ft/" & OrderActions(kind) & Mb(s) & """ method=""post"">")
        lines.Add(Hidden("product_code", code))
        lines.Add(Hidden("order_token", NextSequence(s)))
        lines.Add("<select name=""contract_month"">")
        For Each sq In Contracts()
            lines.Add("<option value=""" & sq.ToString("yyyyMM") & """>" & sq.ToString("yyyy/MM/dd") & "</option>")
        Next
        lines.Add("</select>")
        lines.Add("</form>")
        lines.Add("<div>受入証拠金:<br><div class=""v"">" & Account.BuyingPower.ToString("#,##0") & "円</div></div>")
        lines.Add("<div>証拠金情報</div>")
        lines.Add("<a href=""/mb/ft/price.do" & Mb(s) & "?product_code=" & code & "&amp;contract=" & contract & """>価格情報</a>")
        Return Finish(lines)
    End Function

    ''' <summary>The price page: 現 比 出 始 高 安 売 買, the last trading day and the price limits, then the board link.</summary>
    Private Function PricePage(ByVal s As Session, ByVal code As String, ByVal contract As Integer) As String
        Dim q = Site.Market.Find(code)
        If q Is Nothing OrElse Not FuturesNames.ContainsKey(code) Then Return ErrorPage("該当する銘柄はありません。")
        Dim sq = Contracts()(Math.Min(1, Math.Max(0, contract)))
        Dim u = Unit(code)
        Dim title = If(code = "1009", "東証マザーズ先物", FuturesNames(code))
        Return Finish(Head("楽天証券 先物OP価格情報"),
            "<div>先物OP価格情報</div>",
            title & "-" & sq.ToString("MM") & "<br>",
            "現:" & N(q.Price) & u & "<br>",
            "比:" & Signed(q.Change) & u & "<br>",
            "出:" & q.Volume & "枚<br>",
            "始:" & N(q.Open) & u & "<br>",
            "高:" & N(q.High) & u & "<br>",
            "安:" & N(q.Low) & u & "<br>",
            "売:" & If(q.Asks.Count > 0, N(q.Asks(0).Price), "-") & u & "<br>",
            "買:" & If(q.Bids.Count > 0, N(q.Bids(0).Price), "-") & u & "<br>",
            "取引最終日:" & sq.AddDays(-1).ToString("yyyy/MM/dd") & "<br>",
            "値幅制限:<br><span>" & N(q.LimitLow) & u & "～" & N(q.LimitHigh) & u & "</span><br>",
            "<a href=""/mb/ft/board.do" & Mb(s) & "?product_code=" & code & """>板情報</a>")
    End Function

    ''' <summary>The board: ten ask rows from the highest down, then ten bid rows, "price/quantity" each.</summary>
    Private Function BoardPage(ByVal code As String) As String
        Dim q = Site.Market.Find(code)
        If q Is Nothing Then Return ErrorPage("該当する銘柄はありません。")
        Dim asks = Enumerable.Repeat("-/-", Math.Max(0, 10 - q.Asks.Count)).Concat(Enumerable.Reverse(q.Asks).Take(10).Select(Function(a) N(a.Price) & "/" & a.Quantity))
        Dim bids = q.Bids.Take(10).Select(Function(b) N(b.Price) & "/" & b.Quantity).Concat(Enumerable.Repeat("-/-", Math.Max(0, 10 - q.Bids.Count)))
        Return Finish(Head("楽天証券 板情報"), "売:<br>" & String.Join("<br>", asks) & "<br>買:<br>" & String.Join("<br>", bids) & "<br>")
    End Function

    ''' <summary>
    ''' A confirm step: the order or cancel is kept in the session under a token, and the trading
    ''' password is asked. A stop order comes from the 逆指値 entry (pool_* fields, its price the
    ''' price after the trigger), a W-limit from the 逆指値付通常 entry or a repay with pool_cond_price.
    ''' </summary>
    Private Function FuturesConfirm(ByVal s As Session, ByVal request As SiteRequest, ByVal route As String) As String
        If request.Method <> "POST" Then Return ErrorPage("注文内容に誤りがあります。")
        Dim pending As String
        If route = "/mb/ft/cancelConfirm.do" Then
            ' The keys must be the ones the order's kind takes, and name the order.
            Dim o = Account.FindOrder(CInt(Val(If(request.Value("order_no") <> "", request.Value("order_no"), request.Value("pool_order_no")))))
            If o Is Nothing OrElse (request.Value("order_no") <> "") <> (KindOf(o) <> "逆指値注文") OrElse (request.Value("pool_order_no") <> "") <> (KindOf(o) <> "通常注文") OrElse
                {"order_no", "pool_order_no"}.Any(Function(name) request.Value(name) <> "" AndAlso request.Value(name) <> CStr(o.Id)) Then
                Return ErrorPage("該当する注文はありません。")
            End If
            pending = "cancel|" & o.Id
        Else
            Dim price = If(request.Value("price_type") = "1", request.Value("order_price"), "0")
            ' 注文区分, trigger price, trigger type (1 以上, 2 以下), price after the trigger.
            Dim condition = "通常注文|||"
            If route = "/mb/ft/stopOrderConfirm.do" Then
                price = If(request.Value("pool_price_type") = "1", request.Value("pool_order_price"), "0")
                condition = "逆指値注文|" & request.Value("pool_cond_price") & "|" & request.Value("pool_cond_type") & "|" & price
            ElseIf route = "/mb/ft/wOrderConfirm.do" OrElse (route = "/mb/ft/repayConfirm.do" AndAlso request.Value("pool_cond_price") <> "") Then
                If request.Value("price_type") <> "1" Then Return ErrorPage("注文内容に誤りがあります。")
                condition = "逆指値付通常注文|" & request.Value("pool_cond_price") & "|" & request.Value("pool_cond_type") & "|" & request.Value("pool_order_price")
            End If
            If route = "/mb/ft/repayConfirm.do" Then
                pending = "repay|" & request.Value("position_key") & "|" & request.Value("order_qty") & "|" & price & "|" & condition
            Else
                pending = "new|" & request.Value("product_code") & "|" & If(request.Value("side") = "3", "買", "売") & "|" & request.Value("order_qty") & "|" & price & "|" & condition
            End If
        End If
        Dim token = NextSequence(s)
        s.Values("ft" & token) = pending
        Return Finish(Head("楽天証券 先物注文確認"),
            "<p>内容をご確認の上、取引暗証番号を入力してください。</p>",
            "<form action=""/mb/ft/orderComplete.do" & Mb(s) & """ method=""post"">",
            Hidden("order_token", token),
            "<input type=""password"" name=""password"" value="""">",
            "</form>")
    End Function

    Private Function FuturesComplete(ByVal s As Session, ByVal request As SiteRequest) As String
        If request.Method <> "POST" Then Return ErrorPage("注文内容に誤りがあります。")
        If Not Site.CheckDealPassword(request.Value("password")) Then Return ErrorPage("取引暗証番号が正しくありません。")
        Dim key = "ft" & request.Value("order_token")
        If Not s.Values.ContainsKey(key) Then Return ErrorPage("注文内容に誤りがあります。")
        Dim f = s.Values(key).Split("|"c)
        s.Values.Remove(key)
        Try
            If f(0) = "cancel" Then
                Dim c = Account.FindOrder(CInt(Val(f(1))))
                If c Is Nothing Then Return ErrorPage("該当する注文はありません。")
                Account.Cancel(c)
                Return Finish(Head("楽天証券 取消受付"), "<p>ご注文の取消を受け付けました。</p>")
            End If
            Dim condition = f.Skip(f.Length - 4).ToArray()
            Dim trigger As String = Nothing
            If condition(0) <> "通常注文" Then
                Dim poolPrice = Decimal.Parse(condition(3), Globalization.CultureInfo.InvariantCulture)
                trigger = N(Decimal.Parse(condition(1), Globalization.CultureInfo.InvariantCulture)) & "円" & If(condition(2) = "1", "以上", "以下") & "で" & If(poolPrice = 0, "成行", N(poolPrice) & "円")
            End If
            Dim o As Order
            If f(0) = "new" Then
                o = Account.PlaceOrder(f(1), f(2), "先物新規", "", Long.Parse(f(3)), Decimal.Parse(f(4), Globalization.CultureInfo.InvariantCulture))
            Else
                Dim h = Account.FindHolding(CInt(Val(f(1))))
                If h Is Nothing Then Return ErrorPage("該当する建玉はありません。")
                o = Account.PlaceRepay(h, If(h.Kind = "先物買", "売", "買"), "先物返済", Long.Parse(f(2)), Decimal.Parse(f(3), Globalization.CultureInfo.InvariantCulture))
            End If
            If trigger IsNot Nothing Then
                Conditions(o.Id) = {condition(0), trigger}
                ' A stop order waits for its trigger.
                If condition(0) = "逆指値注文" Then o.Status = "待機中"
            End If
            Return Finish(Head("楽天証券 注文受付"), "<p>ご注文を受け付けました。</p>", "<p>注文番号:" & o.Id & "</p>")
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        Catch ex As FormatException
            Return ErrorPage("注文数量または単価が正しくありません。")
        End Try
    End Function

    ''' <summary>The positions, one block per contract and side: "[n]", the repay link, then labelled values.</summary>
    Private Function FuturesPositions(ByVal s As Session) As String
        Dim lines = Head("楽天証券 先物建玉一覧")
        Dim sq = Contracts()(0)
        Dim row = 0
        For Each g In Grouped({"先物買", "先物売"}, "")
            Dim q = Site.Market.Find(g(0).Code)
            Dim buy = g(0).Kind = "先物買"
            Dim quantity = g.Sum(Function(h) h.Quantity)
            Dim average = g.Sum(Function(h) h.Price * h.Quantity) / quantity
            Dim gain = (q.Price - average) * quantity * If(buy, 1, -1) * If(g(0).Code = "1006", 1000, 100)
            row += 1
            lines.Add("[" & row & "]<a href=""/mb/ft/repay.do" & Mb(s) & "?positionId=" & g(0).Id & "&amp;menu=ft"">返済</a><br>")
            lines.Add("銘柄名:" & FuturesName(g(0).Code, sq) & "<br>")
            lines.Add("売買:" & If(buy, "買建", "売建") & "<br>")
            lines.Add("建玉数量:<span>" & quantity & "枚</span><br>")
            lines.Add("転売･買戻可能数量:<span>" & g.Sum(Function(h) h.Free) & "枚</span><br>")
            lines.Add("平均建単価:<span>" & N(Math.Round(average, 2)) & "円</span><br>")
            lines.Add("現在値:<span>" & N(q.Price) & "円</span><br>")
            lines.Add("評価損益額:<span>" & Signed(gain) & "円</span><br>")
            lines.Add("評価損益率:<span>" & Signed(Math.Round((q.Price - average) / average * 100 * If(buy, 1, -1), 2)) & "%</span><br>")
        Next
        Return Finish(lines)
    End Function

    ''' <summary>
    ''' A contract's repay page: each 建玉 ("[n]", its 買戻可能数量 and a position_key hidden field),
    ''' the order form, and the price link as on the order entry.
    ''' </summary>
    Private Function FuturesRepayPage(ByVal s As Session, ByVal holding As Holding) As String
        If holding Is Nothing OrElse (holding.Kind <> "先物買" AndAlso holding.Kind <> "先物売") Then Return ErrorPage("該当する建玉はありません。")
        Dim rows = Account.Holdings.Where(Function(h) h.Code = holding.Code AndAlso h.Kind = holding.Kind).OrderBy(Function(h) h.OpenDate).ToList()
        Dim lines = Head("楽天証券 先物返済注文")
        lines.Add("<form action=""/mb/ft/repayConfirm.do" & Mb(s) & """ method=""post"">")
        lines.Add(Hidden("order_token", NextSequence(s)))
        For i = 0 To rows.Count - 1
            lines.Add("[" & (i + 1) & "]建日:" & rows(i).OpenDate.ToString("yyyy/MM/dd") & "<br>")
            lines.Add("建単価:" & N(rows(i).Price) & "円<br>")
            lines.Add("転売･買戻可能数量:<div class=""q"">" & rows(i).Free & "枚</div>")
            lines.Add(Hidden("position_key", rows(i).Id))
        Next
        lines.Add("</form>")
        lines.Add("<div>証拠金情報</div>")
        lines.Add("<a href=""/mb/ft/price.do" & Mb(s) & "?product_code=" & holding.Code & "&amp;contract=0"">価格情報</a>")
        Return Finish(lines)
    End Function

    ''' <summary>
    ''' The futures orders: "[n]" then the detail link with the order number and "/"-separated fields,
    ''' the last two the order's status and its stop's: a stop order shows its trigger, then its
    ''' status; a W-limit order its status, then its trigger; a plain order its status and "-".
    ''' </summary>
    Private Function FuturesOrderList(ByVal s As Session) As String
        Dim lines = Head("楽天証券 先物注文照会")
        Dim sq = Contracts()(0)
        Dim row = 0
        For Each o In Account.Orders.Where(Function(x) x.Kind = "先物新規" OrElse x.Kind = "先物返済").OrderByDescending(Function(x) x.Id)
            row += 1
            Dim side = If(o.Kind = "先物新規", If(o.Side = "買", "買建", "売建"), If(o.Side = "買", "買戻", "転売"))
            Dim kind = KindOf(o)
            Dim statuses = If(kind = "逆指値注文", Conditions(o.Id)(1) & "/" & o.Status, o.Status & "/" & If(kind = "通常注文", "-", Conditions(o.Id)(1)))
            lines.Add("[" & row & "]<a href=""/mb/ft/orderDetail.do" & Mb(s) & "?orderNo=" & o.Id & """>" & o.Id & "</a>/" & FuturesName(o.Code, sq) & "/日中/" & side & "/" & kind & "/" & statuses & "<br>")
        Next
        Return Finish(lines)
    End Function

    ''' <summary>
    ''' An order's detail: 受注日時, 発注数量, 注文単価, 注文区分 (and a stop's 逆指値条件) and the cancel
    ''' form, with order_no for a plain order, pool_order_no for a stop, both for a W-limit.
    ''' </summary>
    Private Function FuturesOrderDetail(ByVal s As Session, ByVal o As Order) As String
        If o Is Nothing Then Return ErrorPage("該当する注文はありません。")
        Dim kind = KindOf(o)
        Dim lines = Head("楽天証券 先物注文詳細")
        lines.Add("受注日時:<br><div>" & o.Placed.ToString("yy/MM/dd HH:mm") & "</div>")
        lines.Add("発注数量:" & o.Quantity & "枚<br>")
        lines.Add("注文単価:" & If(o.Price = 0, "成行", N(o.Price) & Unit(o.Code)) & "<br>")
        lines.Add("注文区分:" & kind & "<br>")
        If kind <> "通常注文" Then lines.Add("逆指値条件:" & Conditions(o.Id)(1) & "<br>")
        lines.Add("<form action=""/mb/ft/cancelConfirm.do" & Mb(s) & """ method=""post"">")
        If kind <> "逆指値注文" Then lines.Add(Hidden("order_no", o.Id))
        If kind <> "通常注文" Then lines.Add(Hidden("pool_order_no", o.Id))
        lines.Add("<input type=""submit"" value=""取消"">")
        lines.Add("</form>")
        Return Finish(lines)
    End Function
End Class
