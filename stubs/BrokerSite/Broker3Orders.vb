''' <summary>
''' Company id 3's order list (stock and margin), order details and cancel pages. The list is a
''' table whose rows the program counts line by line after the 詳細 heading: 29 non-empty lines
''' an order (20 for 現引/現渡, which have no detail link), the cancel link on line 23 (19).
''' </summary>
Partial Public Class Broker3
    Private Function OrderListPage(ByVal request As SiteRequest) As String
        Dim id As Integer
        Integer.TryParse(request.Value("id"), id)
        Select Case request.Path
            Case "/gw/order/list"
                Return OrderList()
            Case "/gw/order/detail"
                Dim order = Account.FindOrder(id)
                If order Is Nothing Then Return ErrorPage("該当する注文がありません。")
                Return Html("注文詳細", "<table>", "<tr><th>注文番号</th><td>" & order.Id & "</td></tr>", "<tr><th>預り区分</th><td>" & order.AccountType & "預り</td></tr>", "</table>")
            Case "/gw/order/cancel"
                Dim order = Account.FindOrder(id)
                If order Is Nothing OrElse order.Kind.StartsWith("先物") Then Return ErrorPage("該当する注文がありません。")
                request.Session.Values("confirm") = Site.Token(10)
                Return Html("注文取消",
                    "<p>以下の注文を取り消します。</p>", NameBlock(Site.Market.Find(order.Code)),
                    "<form name=""cancelform"" action=""/gw/order/cancel/execute"" method=""post"">",
                    WebBrokerFields("WPLETcn001"),
                    Hidden("ec_order_no", CStr(order.Id)),
                    Hidden("torihiki_kbn", If(order.Kind = "現物", "1", "2")),
                    Hidden("stock_sec_code_mul", order.Code),
                    "<p>取引暗証番号 <input type=""password"" name=""trade_pwd""></p>",
                    "</form>")
            Case "/gw/order/cancel/execute"
                Dim check = CheckConfirm(request, "WPLETcn001", keyed:=False)
                If check IsNot Nothing Then Return check
                Dim order = Account.FindOrder(CInt(Quantity(request.Value("ec_order_no"))))
                If order Is Nothing Then Return ErrorPage("該当する注文がありません。")
                Account.Cancel(order)
                Return Html("取消受付", "<p class=""msg"">取消を受け付けました。</p>", "<p>注文番号：" & order.Id & "</p>")
        End Select
        Return Nothing
    End Function

    Private Function OrderList() As String
        Dim lines As New List(Of String) From {"<table class=""list"">", "<TR>"}
        For Each heading In {"注文番号", "注文日時", "銘柄", "取引", "数量", "価格", "期限", "状況", "訂正", "取消", "詳細"}
            lines.Add("<TD ALIGN=""CENTER"" CLASS=""BG_T1GRD"">" & heading & "</TD>")
        Next
        lines.Add("</TR>")
        For Each o In Account.Orders.Where(Function(x) Not x.Kind.StartsWith("先物"))
            Dim quote = Site.Market.Find(o.Code)
            Dim delivery = o.Kind = "現引" OrElse o.Kind = "現渡"
            Dim trade As String
            Select Case o.Kind
                Case "現物" : trade = If(o.Side = "買", "買付", "売却")
                Case "信用新規" : trade = "信用<br>" & If(o.Side = "買", "新規買い", "新規売り")
                Case "信用返済" : trade = "信用<br>" & If(o.Side = "買", "買い返済", "売り返済")
                Case Else : trade = "信用<br>" & o.Kind
            End Select
            lines.Add("<tr>")
            lines.Add("<td class=""c"">" & o.Id & "</td>")
            lines.Add("<td class=""c"">" & o.Placed.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture) & "<br>" & o.Placed.ToString("HH:mm:ss") & "</td>")
            lines.Add("<td class=""l"">")
            lines.Add("<div>" & quote.Name & "</div>")
            lines.Add("<div>[" & o.Code & "]" & quote.Markets(0) & "</div>")
            lines.Add("</td>")
            lines.Add("<td class=""c"">" & trade & "</td>")
            lines.Add("<td class=""r"">")
            lines.Add(CStr(o.Quantity))
            lines.Add("</td>")
            lines.Add("<td class=""r"">")
            lines.Add(If(delivery, "--", If(o.Price = 0, "成行", "指値&nbsp;" & Yen(o.Price))) & "</td>")
            lines.Add("<td class=""c"">当日中</td>")
            lines.Add("<td class=""c"">")
            If delivery Then
                lines.Add("<span class=""st"" title=""" & o.Status & """>" & o.Status & "</span>")
                lines.Add("</td>")
                lines.Add("<td class=""c"">")
                lines.Add("<a href=""/gw/order/cancel?id=" & o.Id & """>取消</a>")
                lines.Add("</td></tr>")
                Continue For
            End If
            lines.Add("<span>-</span>")
            lines.Add("<span class=""st"" title=""" & o.Status & """>" & o.Status & "</span>")
            lines.Add("</td>")
            lines.Add("<td class=""c"">")
            lines.Add("<a href=""/gw/order/correct?id=" & o.Id & """>訂正</a>")
            lines.Add("</td>")
            lines.Add("<td class=""c"">")
            lines.Add("<a href=""/gw/order/cancel?id=" & o.Id & """>取消</a>")
            lines.Add("</td>")
            lines.Add("</tr>")
            lines.Add("<tr><td colspan=""11"">")
            lines.Add("<a href=""/gw/order/detail?id=" & o.Id & """>詳細</a>")
            lines.Add("</td>")
            lines.Add("</tr>")
        Next
        lines.Add("</table>")
        lines.Add("</div>")
        lines.Add("<p>以上</p>")
        Return Html("注文照会", "<div>", String.Join(vbLf, lines))
    End Function
End Class
