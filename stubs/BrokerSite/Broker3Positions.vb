''' <summary>
''' Company id 3's holdings pages and repay forms: cash holdings (一般預り and 特定預り sections),
''' margin holdings with their 返済 and 現引/現渡 links, and for each the repay page, its
''' confirmation with the trading password and the result. The repay page's holding is kept in
''' the session ("repay") until its order is placed.
''' </summary>
Partial Public Class Broker3
    Private Function PositionPage(ByVal request As SiteRequest) As String
        Select Case request.Path
            Case "/gw/stock/position"
                Return StockPositions()
            Case "/gw/margin/position"
                Return MarginPositions()
            Case "/gw/stock/sell", "/gw/margin/repay", "/gw/margin/receipt", "/gw/margin/delivery"
                Dim id As Integer
                Integer.TryParse(request.Value("id"), id)
                Dim holding = Account.FindHolding(id)
                If holding Is Nothing Then Return ErrorPage("該当する建玉がありません。")
                If holding.Free <= 0 Then Return ErrorPage("返済可能な数量がありません。")
                request.Session.Values("repay") = CStr(holding.Id)
                Return RepayPage(holding, request.Path.Substring("/gw/".Length))
            Case "/gw/stock/sell/confirm", "/gw/margin/repay/confirm", "/gw/margin/receipt/confirm", "/gw/margin/delivery/confirm"
                Return RepayConfirmPage(request, request.Path.Substring("/gw/".Length, request.Path.Length - "/gw/".Length - "/confirm".Length))
            Case "/gw/stock/sell/execute", "/gw/margin/repay/execute", "/gw/margin/receipt/execute", "/gw/margin/delivery/execute"
                Return RepayExecute(request, request.Path.Substring("/gw/".Length, request.Path.Length - "/gw/".Length - "/execute".Length))
        End Select
        Return OrderListPage(request)
    End Function

    ''' <summary>The WebBroker page id of a repay kind's page (step 1) or its confirmation (step 2).</summary>
    Private Shared Function RepayPageId(ByVal kind As String, ByVal [step] As Integer) As String
        Return "WPLETrp_" & kind.Replace("/", "_") & "_" & [step]
    End Function

    Private Function Profit(ByVal holding As Holding, ByVal quote As Quote) As Decimal
        Return (quote.Price - holding.Price) * holding.Quantity * If(holding.Kind = "信用売", -1, 1)
    End Function

    ''' <summary>The cash holdings, one section per account type: 11 cells a holding, the 注文 link last.</summary>
    Private Function StockPositions() As String
        Dim lines As New List(Of String)
        For Each accountType In {"一般", "特定"}
            lines.Add("<div><img src=""/img/azukari.gif"" alt=""" & accountType & "預り""></div>")
            lines.Add("<table>")
            lines.Add("<tr><td class=""h"">銘柄</td>")
            lines.Add("<td class=""h"">保有数量</td><td class=""h"">注文中</td><td class=""h"">取得単価</td><td class=""h"">取得金額</td><td class=""h"">現在値</td><td class=""h"">評価額</td><td class=""h"">評価損益</td><td class=""h"">損益率</td><td class=""h"">市場</td>")
            lines.Add("<td class=""h"">注文</td></tr>")
            For Each h In Account.Holdings.Where(Function(x) x.Kind = "現物" AndAlso x.AccountType = accountType)
                Dim quote = Site.Market.Find(h.Code)
                lines.Add("<tr>")
                lines.Add("<td class=""l""><a href=""#"">" & quote.Name & "</a>")
                lines.Add("<br>[" & h.Code & "]</td>")
                lines.Add("<td class=""r"">" & h.Quantity & "</td>")
                lines.Add("<td class=""r"">" & h.Ordered & "</td>")
                lines.Add("<td class=""r"">" & h.Price & "</td>")
                lines.Add("<td class=""r"">" & h.Price * h.Quantity & "</td>")
                lines.Add("<td class=""r"">" & quote.Price & "</td>")
                lines.Add("<td class=""r"">" & quote.Price * h.Quantity & "</td>")
                lines.Add("<td class=""r""><span>" & Profit(h, quote) & "</span></td>")
                lines.Add("<td class=""r"">" & (Profit(h, quote) / (h.Price * h.Quantity) * 100).ToString("0.00") & "</td>")
                lines.Add("<td class=""c"">" & quote.Markets(0) & "</td>")
                lines.Add("<td class=""c""><a href=""/gw/stock/sell?id=" & h.Id & """>注文</a></td>")
                lines.Add("</tr>")
            Next
            lines.Add("<tr><td class=""c_ts3"" colspan=""11"">合計</td></tr>")
            lines.Add("</table>")
        Next
        Return Html("現物保有一覧", lines.ToArray())
    End Function

    ''' <summary>The margin holdings: each holding's two links (返済 and 現引/現渡), then its 15 cells.</summary>
    Private Function MarginPositions() As String
        Dim lines As New List(Of String) From {"<table>", "<tr><td class=""h"">銘柄</td>", "<td class=""h"">建数量</td><td class=""h"">建単価</td>", "<td class=""h"">評価金額</td></tr>"}
        For Each h In Account.Holdings.Where(Function(x) x.Kind = "信用買" OrElse x.Kind = "信用売")
            Dim quote = Site.Market.Find(h.Code)
            Dim buy = h.Kind = "信用買"
            lines.Add("<tr>")
            lines.Add("<td><a href=""/gw/margin/repay?id=" & h.Id & """><img src=""/img/btn.gif"" alt=""" & If(buy, "売り返済", "買い返済") & """></a></td>")
            lines.Add("<td><a href=""/gw/margin/" & If(buy, "receipt", "delivery") & "?id=" & h.Id & """><img src=""/img/btn.gif"" alt=""" & If(buy, "現引", "現渡") & """></a></td>")
            lines.Add("<td class=""l"" rowspan=""2""><a href=""#"">" & quote.Name & "</a><br>[" & h.Code & "]</td>")
            For Each cell In {CStr(h.Id), "-", h.AccountType, quote.Markets(0), CStr(h.Quantity), CStr(h.Price), CStr(quote.Price), CStr(quote.Price * h.Quantity)}
                lines.Add("<td class=""r"">" & cell & "</td>")
            Next
            lines.Add("<td class=""r""><span>" & Profit(h, quote) & "</span></td>")
            lines.Add("<td class=""c"">制度</td>")
            lines.Add("<td class=""c"">" & h.OpenDate.ToString("yyyy/MM/dd") & "</td>")
            lines.Add("<td class=""r"">" & h.Ordered & "</td>")
            lines.Add("<td class=""r"">" & quote.Price & "</td>")
            lines.Add("<td class=""c"">" & h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd") & "</td>")
            lines.Add("</tr>")
        Next
        lines.Add("<tr><td class=""c_ts3"" colspan=""15"">合計</td></tr>")
        lines.Add("</table>")
        Return Html("信用建玉一覧", lines.ToArray())
    End Function

    ''' <summary>
    ''' The repay page of a holding: the trade block (its eighth line after the first c2_h cell
    ''' names the trade), the quote and book, the form, and for margin the table of 建日 after the
    ''' 返済注文中数量 heading (12 cells a row for a repay, 8 for 現引/現渡).
    ''' </summary>
    Private Function RepayPage(ByVal holding As Holding, ByVal kind As String) As String
        Dim quote = Site.Market.Find(holding.Code)
        Dim trade = If(kind = "stock/sell", "売却", If(kind = "margin/repay", If(holding.Kind = "信用買", "売り返済", "買い返済"), If(kind = "margin/receipt", "現引", "現渡")))
        Dim lines As New List(Of String) From {
            "<table class=""info"">", "<tr><td class=""c2_h"">銘柄</td>", "<td class=""c2_h"">市場</td>", "<td class=""c2_h"">取引</td></tr>",
            "<tr>", "<td class=""c"">", NameBlock(quote), "</td>", "<td class=""c"">" & quote.Markets(0) & "</td>", "<td class=""c"">" & trade & "</td></tr>", "</table>",
            QuoteBlock(quote, "株"), BoardBlock(quote)}
        If kind = "stock/sell" Then
            lines.Add("<table><tr><td width=""131"" class=""t01p"">現在の評価額</td>")
            lines.Add("<td width=""10"" class=""t01p"">&nbsp;</td>")
            lines.Add("<td width=""147"">" & holding.Quantity & "<span class=""t01s"">株</span></td>")
            lines.Add("</tr><tr>")
            lines.Add("<td class=""t01p"">&nbsp;</td>")
            lines.Add("<td class=""t01p"">注文中株数</td>")
            lines.Add("<td class=""t01p"">&nbsp;</td>")
            lines.Add("<td width=""147"">" & If(holding.Ordered = 0, "--", CStr(holding.Ordered)) & "<span class=""t01s"">株</span></td>")
            lines.Add("<td>&nbsp;</td>")
            lines.Add("<td>&nbsp;</td>")
            lines.Add("</tr></table>")
        End If
        lines.Add("<form name=""repayform"" action=""/gw/" & kind & "/confirm"" method=""post"">")
        lines.Add(WebBrokerFields(RepayPageId(kind, 1)))
        lines.Add(Hidden("stock_sec_code", quote.Code))
        lines.Add(Hidden("stock_sec_code_mul", quote.Code))
        lines.Add(Hidden("random_key", Site.Token(10)))
        If kind = "stock/sell" Then
            lines.Add(Hidden("buy_sell", "U"))
            lines.Add("<select name=""exchange_code"">")
            lines.Add(String.Join("", quote.Markets.Select(Function(m, i) "<option value=""" & Exchange(m) & """" & If(i = 0, " selected", "") & ">" & m & "</option>")))
            lines.Add("</select>")
        Else
            lines.Add(Hidden("exchange_code", Exchange(quote.Markets(0))))
            lines.Add(Hidden("payment_limit", "6"))
            lines.Add(Hidden("open_contract_key", CStr(holding.Id)))
            lines.Add("<div>")
            lines.Add("<table>")
            lines.Add("<tr><td class=""h"">建日</td>")
            lines.Add("<td class=""h"">返済注文中数量</td></tr>")
            ' A margin repay lists every 建玉 of the issue, kind and account; 現引/現渡 the one chosen.
            For Each h In If(kind = "margin/repay", Account.Holdings.Where(Function(x) x.Code = holding.Code AndAlso x.Kind = holding.Kind AndAlso x.AccountType = holding.AccountType), {holding})
                lines.Add("<tr>")
                Dim cells = {h.OpenDate.ToString("yyyy/MM/dd"), CStr(h.Price), CStr(h.Quantity), CStr(h.Free), CStr(h.Ordered), CStr(quote.Price), CStr(Profit(h, quote)), "制度"}
                If kind = "margin/repay" Then
                    cells = cells.Concat({"6ヶ月", quote.Markets(0), h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd"), "-"}).ToArray()
                Else
                    cells = {cells(0), cells(1), cells(2), cells(3), cells(4), cells(5), h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd"), "-"}
                End If
                For Each cell In cells
                    lines.Add("<td class=""c"">" & cell & "</td>")
                Next
                lines.Add("</tr>")
                If kind = "margin/repay" Then
                    Dim values = {"tmp_open_contract_key", CStr(h.Id), "tmp_open_trade_date", h.OpenDate.ToString("yyyyMMdd"), "tmp_open_price", CStr(h.Price),
                                  "tmp_cont_position", CStr(h.Quantity), "tmp_unactual_quantity", CStr(h.Free), "tmp_org_new_trade_date", h.OpenDate.ToString("yyyyMMdd")}
                    For i = 0 To values.Length - 1 Step 2
                        lines.Add(Hidden(values(i), values(i + 1)))
                    Next
                End If
            Next
            lines.Add("</table>")
            lines.Add("</div>")
        End If
        lines.Add(LimitInBlock())
        lines.Add("</form>")
        Return Html("返済注文", lines.ToArray())
    End Function

    ''' <summary>The repay confirmation: the order's values echoed as hidden fields (a margin repay's quantity per 建玉), and the trading password box.</summary>
    Private Function RepayConfirmPage(ByVal request As SiteRequest, ByVal kind As String) As String
        Dim id As String = Nothing
        If Not request.Session.Values.TryGetValue("repay", id) OrElse request.Value("_PageID") <> RepayPageId(kind, 1) Then Return ErrorPage("画面の遷移が正しくありません。")
        Dim holding = Account.FindHolding(CInt(id))
        request.Session.Values("confirm") = Site.Token(10)
        Dim lines As New List(Of String) From {"<p>以下の内容で注文します。</p>", NameBlock(Site.Market.Find(holding.Code)),
            "<form name=""confirmform"" action=""/gw/" & kind & "/execute"" method=""post"">", WebBrokerFields(RepayPageId(kind, 2))}
        For Each name In {"stock_sec_code", "in_sasinari_kbn", "input_price", "sasinari_condition", "selected_limit_in", "hitokutei_trade_kbn", "quantity"}
            If request.Form(name) IsNot Nothing Then lines.Add(Hidden(name, request.Value(name)))
        Next
        If kind = "margin/repay" Then
            Dim keys = If(request.Form.GetValues("tmp_open_contract_key"), New String() {})
            Dim quantities = If(request.Form.GetValues("tmp_quantity"), New String() {})
            Dim total = Quantity(request.Value("tmp_quantity_total"))
            lines.Add(Hidden("quantity_total", CStr(total)))
            For i = 0 To keys.Length - 1
                Dim rowHolding = Account.FindHolding(CInt(keys(i)))
                ' The total is taken from the chosen 建玉 in turn (no tmp_quantity at all: every 建玉,
                ' 全建日), none beyond a 建玉's free quantity.
                Dim chosen = quantities.Length = 0 OrElse Quantity(If(i < quantities.Length, quantities(i), "")) > 0
                Dim q = If(chosen, Math.Min(total, If(rowHolding Is Nothing, 0, rowHolding.Free)), 0)
                total -= q
                lines.Add(Hidden("tmp_open_contract_key", keys(i)))
                lines.Add(Hidden("tmp_quantity", CStr(q)))
            Next
            If total > 0 Then Return ErrorPage("返済可能数量を超えています。")
        End If
        lines.Add(Hidden("random_key", request.Session.Values("confirm")))
        lines.Add("<p>取引暗証番号 <input type=""password"" name=""trade_pwd""></p>")
        lines.Add("</form>")
        Return Html("注文確認", lines.ToArray())
    End Function

    Private Function RepayExecute(ByVal request As SiteRequest, ByVal kind As String) As String
        Dim check = CheckConfirm(request, RepayPageId(kind, 2))
        If check IsNot Nothing Then Return check
        Dim holding = Account.FindHolding(CInt(request.Session.Values("repay")))
        Try
            Dim order As Order = Nothing
            Select Case kind
                Case "stock/sell"
                    order = Account.PlaceRepay(holding, "売", "現物", Quantity(request.Value("quantity")), Price(request))
                Case "margin/repay"
                    Dim keys = request.Form.GetValues("tmp_open_contract_key")
                    Dim quantities = request.Form.GetValues("tmp_quantity")
                    For i = 0 To keys.Length - 1
                        Dim rowHolding = Account.FindHolding(CInt(keys(i)))
                        If Quantity(quantities(i)) > 0 Then order = Account.PlaceRepay(rowHolding, If(rowHolding.Kind = "信用買", "売", "買"), "信用返済", Quantity(quantities(i)), Price(request))
                    Next
                    If order Is Nothing Then Return ErrorPage("数量が正しくありません。")
                Case Else
                    order = Account.PlaceRepay(holding, If(kind = "margin/receipt", "買", "売"), If(kind = "margin/receipt", "現引", "現渡"), Quantity(request.Value("quantity")), 0D)
            End Select
            request.Session.Values.Remove("repay")
            Return Accepted(order)
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        End Try
    End Function
End Class
