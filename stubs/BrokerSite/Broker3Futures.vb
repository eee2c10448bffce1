''' <summary>
''' Company id 3's futures site (/fopweb/), reached through a second login from the stock site
''' (/gw/fop/login posts its terminal fields to /fopweb/login), and its market data JSON. Product
''' codes are N2F (日経225先物, 1006) or M2F (mini, 1005) followed by the month and year, e.g.
''' M2F0327; a position's key is its product code, "_" and its id.
''' </summary>
Partial Public Class Broker3
    Private Function FuturesPage(ByVal request As SiteRequest) As String
        If request.Path = "/gw/fop/login" Then
            Dim stamp = Date.Now.ToString("yyyyMMddHHmmss")
            request.Session.Values("fophash") = Site.Token(16)
            ' The terminal fields carry a fixed branch code and account code whatever the session.
            ' A real login page would give the logged-in account's own codes.
            Return Html("先物・オプション", "<form name=""foplogin"" action=""/fopweb/login"" method=""post"">",
                Hidden("dateTime", stamp), Hidden("branchCode", "101"), Hidden("accountCode", "1234567"), Hidden("channel", "PC"),
                Hidden("hash", request.Session.Values("fophash")), "</form>")
        End If
        If request.Path = "/fopweb/login" Then
            Dim hash As String = Nothing
            If Not request.Session.Values.TryGetValue("fophash", hash) OrElse request.Value("hash") <> hash Then Return ErrorPage("端末認証に失敗しました。")
            request.Session.Values("fop") = "1"
            Return Html("先物・オプション", "<p>ログインしました。</p>")
        End If
        If Not request.Session.Values.ContainsKey("fop") Then Return ErrorPage("先物・オプションにログインしてください。")
        Dim token = Site.Token(12)
        Select Case request.Path
            Case "/fopweb/order/new"
                request.Session.Values("foptoken") = token
                Return Html("先物新規注文",
                    "<table><tr><th>余力</th><th>必要証拠金</th></tr>", "<tr>", "<td>建余力</td>", "<td>" & Yen(Account.BuyingPower) & "</td>", "<td>-</td></tr></table>",
                    "<form name=""orderForm"" action=""/fopweb/order/confirm"" method=""post"">",
                    Hidden("actionMethod", "confirm"), Hidden("token", token),
                    ProductSelect("N2F"), ProductSelect("M2F"), "</form>")
            Case "/fopweb/order/confirm", "/fopweb/repay/confirm"
                If request.Value("token") <> request.Session.Values("foptoken") Then Return ErrorPage("画面の遷移が正しくありません。")
                request.Session.Values("foptoken") = token
                Dim lines As New List(Of String) From {"<p>以下の内容で注文します。</p>",
                    "<form name=""confirmForm"" action=""" & request.Path.Replace("/confirm", "/execute") & """ method=""post"">",
                    Hidden("actionMethod", "execute"), Hidden("token", token)}
                For Each name In {"productCategory", "productCode", "buySellType", "targetContractKey", "quantity", "executionType", "priceType", "orderPrice", "orderType", "triggerPrice", "expirationType"}
                    If request.Form(name) IsNot Nothing Then lines.Add(Hidden(name, request.Value(name)))
                Next
                lines.Add("<p>取引暗証番号 <input type=""password"" name=""trade_pwd""></p>")
                lines.Add("</form>")
                Return Html("先物注文確認", lines.ToArray())
            Case "/fopweb/order/execute", "/fopweb/repay/execute", "/fopweb/order/cancel/execute"
                If request.Value("token") <> request.Session.Values("foptoken") OrElse request.Value("actionMethod") <> "execute" Then Return ErrorPage("画面の遷移が正しくありません。")
                If Not Site.CheckDealPassword(request.Value("trade_pwd")) Then Return ErrorPage("取引暗証番号が正しくありません。")
                request.Session.Values.Remove("foptoken")
                Return FuturesExecute(request)
            Case "/fopweb/position/list"
                request.Session.Values("foptoken") = token
                Return FuturesPositions(token)
            Case "/fopweb/repay/input"
                If request.Value("token") <> request.Session.Values("foptoken") Then Return ErrorPage("画面の遷移が正しくありません。")
                Dim holding = FuturesHolding(request.Value("targetContractKey"))
                If holding Is Nothing OrElse holding.Free <= 0 Then Return ErrorPage("返済可能な建玉がありません。")
                request.Session.Values("foptoken") = token
                Return Html("先物返済注文", "<form name=""closeForm"" action=""/fopweb/repay/confirm"" method=""post"">",
                    Hidden("actionMethod", "confirm"), Hidden("token", token),
                    Hidden("targetContractKey", request.Value("targetContractKey")), Hidden("productCode", request.Value("targetContractKey").Split("_"c)(0)), "</form>")
            Case "/fopweb/order/list"
                request.Session.Values("foptoken") = token
                Return FuturesOrders(token)
            Case "/fopweb/order/cancel"
                If request.Value("actionMethod") <> "cancelConfirm" Then Return ErrorPage("画面の遷移が正しくありません。")
                Dim order = Account.FindOrder(CInt(Quantity(request.Value("orderIds"))))
                If order Is Nothing Then Return ErrorPage("該当する注文がありません。")
                request.Session.Values("foptoken") = token
                Return Html("先物注文取消", "<p>以下の注文を取り消します。</p>",
                    "<form name=""cancelForm"" action=""/fopweb/order/cancel/execute"" method=""post"">",
                    Hidden("actionMethod", "execute"), Hidden("token", token), Hidden("orderIds", CStr(order.Id)), Hidden("versionsByOrderId", "1"),
                    "<p>取引暗証番号 <input type=""password"" name=""trade_pwd""></p>", "</form>")
        End Select
        Return Nothing
    End Function

    ''' <summary>The months a product trades, from this month, each with its last trading day (the day before the second Friday).</summary>
    Private Shared Function ContractMonths() As IEnumerable(Of Date)
        Return Enumerable.Range(0, 7).Select(Function(m)
                                                 Dim first = New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(m)
                                                 Return first.AddDays((12 - CInt(first.DayOfWeek)) Mod 7 + 6)
                                             End Function).Where(Function(d) d >= Date.Today).Take(6)
    End Function

    Private Shared Function ProductCode(ByVal category As String, ByVal lastDay As Date) As String
        Return category & lastDay.ToString("MMyy")
    End Function

    ''' <summary>A product's contract months: the select and the first option on one line, one option a line after it.</summary>
    Private Shared Function ProductSelect(ByVal category As String) As String
        Dim options = ContractMonths().Select(Function(d) "<option value=""" & ProductCode(category, d) & """>" & d.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "限</option>").ToList()
        Return "<select name=""productCode"" id=""productCode" & category & """>" & options(0) & vbLf & String.Join(vbLf, options.Skip(1)) & vbLf & "</select>"
    End Function

    Private Shared Function FuturesCode(ByVal productCode As String) As String
        Return If(productCode.StartsWith("N2F"), "1006", "1005")
    End Function

    Private Function FuturesHolding(ByVal key As String) As Holding
        Dim id As Integer
        If key.Contains("_") AndAlso Integer.TryParse(key.Split("_"c)(1), id) Then Return Account.FindHolding(id)
        Return Nothing
    End Function

    ''' <summary>The market data of a product as JSON, every value quoted.</summary>
    Private Function MarketData(ByVal productCode As String) As String
        Dim quote = Site.Market.Find(FuturesCode(If(productCode, "")))
        If quote Is Nothing Then Return "{}"
        ' The time fields are fixed strings here, not the times the quoted current, high, low and
        ' open prices occurred, as live market data would give.
        Dim pairs = {"currentPrice", quote.Price, "currentPriceTime", "15:15", "volume", quote.Volume, "bidPrice", quote.Bids(0).Price, "askPrice", quote.Asks(0).Price,
                     "highPrice", quote.High, "highPriceTime", "10:00", "lowPrice", quote.Low, "lowPriceTime", "13:00", "openPrice", quote.Open, "openPriceTime", "08:45",
                     "previousClose", quote.Price - quote.Change}
        Dim items As New List(Of String)
        For i = 0 To pairs.Length - 1 Step 2
            items.Add("""" & CStr(pairs(i)) & """:""" & CStr(pairs(i + 1)) & """")
        Next
        Return "{" & String.Join(",", items) & "}"
    End Function

    ''' <summary>The futures positions, each row led by its doCloseOrder link; the form that link submits.</summary>
    Private Function FuturesPositions(ByVal token As String) As String
        Dim lines As New List(Of String) From {"<form name=""closeList"" action=""/fopweb/repay/input"" method=""post"">", Hidden("actionMethod", "closeInput"), Hidden("token", token), "</form>", "<table>"}
        ' Every position is listed under the nearest quarter-end contract month, not the month of
        ' the contract it was opened in. The key in each doCloseOrder link carries that same
        ' month, and the row's product name shows it too.
        Dim lastDay = ContractMonths().First(Function(d) d.Month Mod 3 = 0)
        For Each h In Account.Holdings.Where(Function(x) x.Kind.StartsWith("先物"))
            Dim quote = Site.Market.Find(h.Code)
            Dim category = If(h.Code = "1006", "N2F", "M2F")
            lines.Add("<tr>")
            lines.Add("<td><a href=""javascript:doCloseOrder('" & ProductCode(category, lastDay) & "_" & h.Id & "')"">決済</a></td>")
            lines.Add("<td class=""name"">" & If(h.Code = "1006", "日経225先物", "日経225mini") & "/" & lastDay.ToString("MM") & "</td>")
            lines.Add("<td><span>" & If(h.Kind = "先物買", "買", "売") & "</span></td>")
            lines.Add("<td class=""number"">" & h.Quantity & "</td>")
            lines.Add("<td class=""number"">" & h.Free & "</td>")
            lines.Add("<td class=""number""><span>" & h.Price & "</span></td>")
            lines.Add("<td class=""date"">" & h.OpenDate.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "</td>")
            lines.Add("<td class=""number""><span>" & (quote.Price - h.Price) * h.Quantity * If(h.Code = "1006", 1000, 100) * If(h.Kind = "先物買", 1, -1) & "</span></td>")
            lines.Add("</tr>")
        Next
        lines.Add("</table>")
        Return Html("先物建玉一覧", lines.ToArray())
    End Function

    ''' <summary>The futures orders: the heading on one line, then one text line a field, 14 fields an order.</summary>
    Private Function FuturesOrders(ByVal token As String) As String
        Dim lines As New List(Of String) From {"<form name=""orderList"" action=""/fopweb/order/cancel"" method=""post"">", Hidden("actionMethod", "cancelConfirm"), Hidden("token", token), "</form>",
            "<table>", "<tr><th>訂正</th><th>銘柄</th><th>区分</th><th>売買</th><th>数量</th><th>価格</th><th>期限</th><th>条件</th><th>約定数量</th><th>約定価格</th><th>注文日時</th><th>状況</th><th>注文番号</th></tr>"}
        Dim orders = Account.Orders.Where(Function(x) x.Kind.StartsWith("先物")).ToList()
        For Each o In orders
            Dim month = ContractMonths().First(Function(d) d.Month Mod 3 = 0)
            ' Each order shows the nearest quarter-end month, the status 注文中 and an executed
            ' quantity of 0, whatever the order's own contract or state. A real order list would
            ' report these from each order.
            For Each cell In {"<a href=""#"">訂正</a>", If(o.Code = "1006", "日経225先物", "日経225mini") & " " & month.ToString("yy/MM", Globalization.CultureInfo.InvariantCulture),
                              If(o.Kind = "先物新規", "新規", "返済"), o.Side, CStr(o.Quantity), If(o.Price = 0, "成行", Yen(o.Price)), "当日", "通常", "0", "-",
                              o.Placed.ToString("MM/dd/yy HH:mm", Globalization.CultureInfo.InvariantCulture), "注文中", "-", CStr(o.Id)}
                lines.Add("<td>" & cell & "</td>")
            Next
            lines.Add("</tr><tr>")
        Next
        lines.Add("</table>")
        lines.Add(If(orders.Count = 0, "<p>該当するデータがありません</p>", "<p>取消確認へ進む</p>"))
        Return Html("先物注文照会", lines.ToArray())
    End Function

    Private Function FuturesExecute(ByVal request As SiteRequest) As String
        Try
            Dim order As Order
            Dim price As Decimal = 0D
            If request.Value("priceType") = "LIMIT" AndAlso Not Decimal.TryParse(request.Value("orderPrice"), price) Then price = -1D
            Select Case request.Path
                Case "/fopweb/order/execute"
                    order = Account.PlaceOrder(FuturesCode(request.Value("productCode")), If(request.Value("buySellType") = "BUY", "買", "売"), "先物新規", "一般", Quantity(request.Value("quantity")), price)
                Case "/fopweb/repay/execute"
                    Dim holding = FuturesHolding(request.Value("targetContractKey"))
                    If holding Is Nothing Then Return ErrorPage("該当する建玉がありません。")
                    order = Account.PlaceRepay(holding, If(holding.Kind = "先物買", "売", "買"), "先物返済", Quantity(request.Value("quantity")), price)
                Case Else
                    order = Account.FindOrder(CInt(Quantity(request.Value("orderIds"))))
                    If order Is Nothing Then Return ErrorPage("該当する注文がありません。")
                    Account.Cancel(order)
                    Return Html("先物注文取消", "<p class=""msg"">取消を受け付けました。</p>")
            End Select
            Return Accepted(order)
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        End Try
    End Function
End Class
