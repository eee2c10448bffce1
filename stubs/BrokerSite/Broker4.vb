''' <summary>
''' Company id 4's pages (カブドットコム証券), in the shapes that the program's kabu.com scrapers
''' parse. The site keeps a page in progress in the session (the holding a repay form was opened
''' for, the orders waiting on a confirm page), as the real site's ASP pages do. A member page
''' asked for without a logged-in session answers with the login form, which the program
''' recognises by its SsLogonPassword input.
''' </summary>
Public Class Broker4
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 4)
    End Sub

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Dim path = request.Path.ToLowerInvariant()
        Select Case path
            Case "/_mem_bin/members/login.asp"
                Return LoginPage("")
            Case "/_mem_bin/members/verifpwd.asp"
                If Site.CheckLogin(request.Value("SsLogonUser"), request.Value("SsLogonPassword")) Then
                    request.StartSession(Site)
                    Return TopPage()
                End If
                Return LoginPage("ログインIDまたはパスワードが正しくありません。")
            Case "/_mem_bin/members/logout.asp"
                Site.EndSession(request.Session)
                Return Html("ログアウト", "<p>ログアウトしました。</p>" & vbLf & "<a href=""/_mem_bin/members/login.asp"">ログイン</a>")
        End Select
        If Not path.StartsWith("/members/") Then Return Nothing
        If request.Session Is Nothing Then Return LoginPage("ログインの有効期限が切れました。再度ログインしてください。")
        Try
            Return MemberPage(path, request)
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        End Try
    End Function

    Private Function MemberPage(ByVal path As String, ByVal request As SiteRequest) As String
        Select Case path
            Case "/members/account/ac01101.asp"
                Return PowerPage()
            Case "/members/trade/kabubuy/kb01101.asp"
                Return NewOrderForm(request, "KabuBuy", "KB", "KABUBUY", False)
            Case "/members/trade/marginnew/mn01101.asp"
                Return NewOrderForm(request, "MarginNew", "MN", "MARGINNEW", True)
            Case "/members/trade/kabubuy/kb01102.asp"
                Return ConfirmNew(request, "KabuBuy", "KB", "KABUBUY", False)
            Case "/members/trade/marginnew/mn01102.asp"
                Return ConfirmNew(request, "MarginNew", "MN", "MARGINNEW", True)
            Case "/members/trade/kabusell/sk00101.asp"
                Return StockHoldings(If(request.Value("Taxation") = "2", "一般", "特定"))
            Case "/members/position/margin/mg00101.asp"
                Return MarginHoldings()
            Case "/members/trade/kabusell/sk01101.asp"
                Return RepayForm(request, "KabuSell", "SK", "KABUSELL")
            Case "/members/trade/marginpayment/mp01101.asp"
                Return RepayForm(request, "MarginPayment", "MP", "MARGINPAYMENT")
            Case "/members/trade/marginreceipt/mr01101.asp"
                Return RepayForm(request, "MarginReceipt", "MR", "")
            Case "/members/trade/margindelivery/md01101.asp"
                Return RepayForm(request, "MarginDelivery", "MD", "")
            Case "/members/trade/kabusell/sk01102.asp"
                Return ConfirmRepay(request, "KabuSell", "SK", "KABUSELL")
            Case "/members/trade/marginpayment/mp01102.asp"
                Return ConfirmRepay(request, "MarginPayment", "MP", "MARGINPAYMENT")
            Case "/members/trade/marginreceipt/mr01102.asp"
                Return ConfirmRepay(request, "MarginReceipt", "MR", "")
            Case "/members/trade/margindelivery/md01102.asp"
                Return ConfirmRepay(request, "MarginDelivery", "MD", "")
            Case "/members/trade/kabubuy/kb01103.asp", "/members/trade/marginnew/mn01103.asp",
                 "/members/trade/kabusell/sk01103.asp", "/members/trade/marginpayment/mp01103.asp",
                 "/members/trade/marginreceipt/mr01103.asp", "/members/trade/margindelivery/md01103.asp"
                Return Execute(request)
            Case "/members/trade/orderlist/ol00101.asp"
                Return OrderList(request)
            Case "/members/trade/kabuedit/ke01101.asp"
                Return CancelForm(request, "KabuEdit", "KE", "KABUEDIT")
            Case "/members/trade/marginedit/me01101.asp"
                Return CancelForm(request, "MarginEdit", "ME", "MARGINEDIT")
            Case "/members/trade/kabuedit/ke01102.asp", "/members/trade/marginedit/me01102.asp"
                Return ExecuteCancel(request)
        End Select
        Return Nothing
    End Function

    ' ---- page frames -------------------------------------------------------------------

    Private Shared Function Html(ByVal title As String, ByVal body As String) As String
        Return "<html>" & vbLf & "<head>" & vbLf & "<title>" & title & "｜カブドットコム証券</title>" & vbLf &
               "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">" & vbLf & "</head>" & vbLf &
               "<body>" & vbLf & body & vbLf & "</body>" & vbLf & "</html>" & vbLf
    End Function

    Private Shared Function ErrorPage(ByVal message As String) As String
        Return Html("エラー", "<p class=""err"">" & message & "</p>")
    End Function

    Private Shared Function LoginPage(ByVal message As String) As String
        Dim sb As New StringBuilder()
        If message <> "" Then sb.Append("<p class=""err"">" & message & "</p>" & vbLf)
        sb.Append("<form name=""loginform"" action=""/_mem_bin/members/verifpwd.asp"" method=""post"">" & vbLf)
        sb.Append("<INPUT TYPE=""TEXT"" NAME=""SsLogonUser"" SIZE=""20"">" & vbLf)
        sb.Append("<INPUT TYPE=""PASSWORD"" NAME=""SsLogonPassword"" SIZE=""20"">" & vbLf)
        sb.Append("<input type=""submit"" value=""ログイン"">" & vbLf & "</form>")
        Return Html("ログイン", sb.ToString())
    End Function

    Private Function TopPage() As String
        Return Html("会員トップ", "<div class=""header"">" & vbLf &
                    "<div class=""date""><span>" & Date.Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture) & "</span></div>" & vbLf &
                    "<a href=""/_mem_bin/members/logout.asp"">ログアウト</a>" & vbLf & "</div>")
    End Function

    Private Function PowerPage() As String
        Return Html("余力", "<table class=""power"">" & vbLf & PowerBlock(False) & "</table>")
    End Function

    ''' <summary>The buying power, under the label of the cash or the margin page.</summary>
    Private Function PowerBlock(ByVal margin As Boolean) As String
        Dim amount = Account.BuyingPower.ToString("#,0", Globalization.CultureInfo.InvariantCulture)
        If margin Then
            Return "<tr>" & vbLf & "<th>信用新規建玉可能額</th>" & vbLf & amount & "円</td></tr>" & vbLf
        End If
        Return "<tr>" & vbLf & "<th>保証金代用買付可能額</th>" & vbLf & "</tr>" & vbLf & "<tr><td class=""r"">" & vbLf & amount & "円</td></tr>" & vbLf
    End Function

    ' ---- quotes --------------------------------------------------------------------------

    Private Shared Function N(ByVal value As Decimal) As String
        Return value.ToString("#,0.##", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function MarketCode(ByVal market As String) As String
        Select Case market
            Case "東証" : Return "1"
            Case "名証" : Return "2"
            Case "福証" : Return "4"
            Case "札証" : Return "16"
        End Select
        Return "1"
    End Function

    ''' <summary>The quote, the price limits, the unit and the order book of an issue.</summary>
    Private Function QuoteBlock(ByVal q As Quote) As String
        Dim change = If(q.Change > 0, "+" & N(q.Change), N(q.Change))
        Dim sb As New StringBuilder()
        sb.Append("<div class=""stock""><a href=""/TradeTool/StockDetail.asp?StockCode=" & q.Code & "&Market=" & MarketCode(q.Markets(0)) & """>" & q.Name & "（" & q.Code & "）</a></div>" & vbLf)
        sb.Append("<table class=""quote"">" & vbLf)
        sb.Append("<tr><td>現値</td>" & vbLf & "<td class=""price"">" & vbLf & N(q.Price) & vbLf & "</td>" & vbLf & "<td class=""time"">" & Date.Now.ToString("HH:mm") & "</td>" & vbLf & "</tr>" & vbLf)
        sb.Append("<tr><td>前日比</td>" & vbLf & "<td class=""change"">" & vbLf & "<div><span class=""chg"">" & change & "</span></div>" & vbLf & "</td></tr>" & vbLf)
        For Each item In {Tuple.Create("始値", N(q.Open)), Tuple.Create("高値", N(q.High)), Tuple.Create("安値", N(q.Low)), Tuple.Create("売買高", N(q.Volume))}
            sb.Append("<tr><td>" & item.Item1 & "</td>" & vbLf & "<td class=""r"">" & vbLf & item.Item2 & vbLf & "</td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf)
        sb.Append("<td class=""k"">制限値幅</td>：" & N(q.LimitLow) & "円～" & N(q.LimitHigh) & "円<br>" & vbLf)
        sb.Append("(単位：" & q.Unit & "株)<br>" & vbLf)
        sb.Append("<table class=""ita"">" & vbLf & "<tr><th>売数量</th><th>気配値</th><th>買数量</th></tr>" & vbLf)
        For Each a In q.Asks.OrderByDescending(Function(l) l.Price)
            sb.Append("<tr><td class=""ita_uri"">" & N(a.Quantity) & "</td><td class=""ita_ne"">" & N(a.Price) & "</td><td class=""ita_kai""></td></tr>" & vbLf)
        Next
        For Each b In q.Bids.OrderByDescending(Function(l) l.Price)
            sb.Append("<tr><td class=""ita_uri""></td><td class=""ita_ne"">" & N(b.Price) & "</td><td class=""ita_kai"">" & N(b.Quantity) & "</td></tr>" & vbLf)
        Next
        sb.Append("</table>" & vbLf)
        Return sb.ToString()
    End Function

    Private Shared Function Hidden(ByVal name As String, ByVal value As String) As String
        Return "<input type=""hidden"" name=""" & name & """ value=""" & value & """>" & vbLf
    End Function

    ''' <summary>The markets an issue trades on, the first selected, all options on the line after the select.</summary>
    Private Shared Function MarketSelect(ByVal q As Quote) As String
        Dim options = q.Markets.Select(Function(m, i) "<option value=""" & MarketCode(m) & ",0""" & If(i = 0, " selected", "") & ">" & m & "</option>")
        Return "<select name=""OrderMarket"">" & vbLf & String.Join("", options) & vbLf & "</select>" & vbLf
    End Function

    ''' <summary>The order's effective day: today and the next business days, all on one line.</summary>
    Private Shared Function LimitSelect() As String
        Dim sb As New StringBuilder("<select id=""effectiveDayViewModel_EffectiveEndDay_Specified"" name=""LimitDay"">")
        Dim d = Date.Today
        For i = 1 To 6
            While d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday
                d = d.AddDays(1)
            End While
            sb.Append("<option value=""" & d.ToString("yyyyMMdd") & """>" & d.ToString("MM/dd") & "</option>")
            d = d.AddDays(1)
        Next
        Return sb.Append("</select>" & vbLf).ToString()
    End Function

    Private Shared Function FormTag(ByVal folder As String, ByVal page As String) As String
        Return "<form name=""" & page & """ method=""post"" action=""/Members/Trade/" & folder & "/" & page & ".asp"">" & vbLf
    End Function

    ' ---- new orders ----------------------------------------------------------------------

    Private Function NewOrderForm(ByVal request As SiteRequest, ByVal folder As String, ByVal prefix As String, ByVal winId As String, ByVal margin As Boolean) As String
        Dim q = Market.Find(request.Value("StockCode"))
        If q Is Nothing OrElse q.Unit <> 100 Then Throw New ArgumentException("銘柄コードが正しくありません。")
        Dim sb As New StringBuilder()
        sb.Append(QuoteBlock(q))
        sb.Append("<table class=""power"">" & vbLf & PowerBlock(margin) & "</table>" & vbLf)
        sb.Append(FormTag(folder, prefix & "01102"))
        sb.Append(Hidden("WINID_MEMBERS_TRADE_" & winId, prefix & "01101"))
        sb.Append(Hidden("PriceCondition412", "0"))
        sb.Append(Hidden("StockCode", q.Code))
        sb.Append(Hidden("Market", MarketCode(q.Markets(0))))
        sb.Append(Hidden("AmountUnit", CStr(q.Unit)))
        sb.Append(Hidden("StockName", q.Name))
        sb.Append(Hidden(If(margin, "LastPrice", "PriceRefresh"), If(margin, N(q.Price), "0")))
        sb.Append(MarketSelect(q))
        sb.Append(LimitSelect())
        sb.Append("</form>")
        Return Html(If(margin, "信用新規", "現物買"), sb.ToString())
    End Function

    Private Shared Function Price(ByVal request As SiteRequest) As Decimal
        Select Case request.Value("TempPriceCondition")
            Case "11" : Return CDec(request.Value("Price11"))
            Case "99"
                If request.Value("Price99") <> "" Then Return CDec(request.Value("Price99"))
        End Select
        Return 0D
    End Function

    Private Shared Function AccountType(ByVal request As SiteRequest) As String
        Return If(request.Value("Taxation") = "2", "一般", "特定")
    End Function

    ''' <summary>An order waiting on its confirm page, kept in the session under its GUID.</summary>
    Private Function Pending(ByVal request As SiteRequest, ByVal code As String, ByVal side As String, ByVal kind As String, ByVal accountType As String, ByVal quantity As Long, ByVal price As Decimal, ByVal holdingId As Integer) As String
        Dim guid = Site.Token(16)
        request.Session.Values("GUID:" & guid) = String.Join(vbTab, {code, side, kind, accountType, CStr(quantity), price.ToString(Globalization.CultureInfo.InvariantCulture), CStr(holdingId)})
        Return guid
    End Function

    Private Function ConfirmPage(ByVal folder As String, ByVal prefix As String, ByVal winId As String, ByVal guid As String, ByVal q As Quote, ByVal side As String, ByVal kind As String, ByVal quantity As Long, ByVal price As Decimal, ByVal condition As String) As String
        Dim sb As New StringBuilder()
        sb.Append("<table class=""confirm"">" & vbLf)
        sb.Append("<tr><th>銘柄</th><td>" & q.Name & "（" & q.Code & "）</td></tr>" & vbLf)
        sb.Append("<tr><th>取引</th><td>" & kind & " " & side & "</td></tr>" & vbLf)
        sb.Append("<tr><th>数量</th><td>" & N(quantity) & "株</td></tr>" & vbLf)
        sb.Append("<tr><th>価格</th><td>" & If(price = 0, "成行", N(price) & "円") & "</td></tr>" & vbLf)
        sb.Append("</table>" & vbLf)
        sb.Append(FormTag(folder, prefix & "01103"))
        If winId <> "" Then sb.Append(Hidden("WINID_MEMBERS_TRADE_" & winId, prefix & "01102"))
        sb.Append(Hidden("Agree", "1"))
        sb.Append(Hidden("GUID", guid))
        sb.Append(Hidden("StockCode", q.Code))
        sb.Append(Hidden("Market", MarketCode(q.Markets(0))))
        sb.Append(Hidden("Amount", CStr(quantity)))
        sb.Append(Hidden("PriceCondition", condition))
        sb.Append("取引パスワード <input type=""password"" name=""Password"" size=""12"">" & vbLf)
        sb.Append("</form>")
        Return Html("注文確認", sb.ToString())
    End Function

    Private Function ConfirmNew(ByVal request As SiteRequest, ByVal folder As String, ByVal prefix As String, ByVal winId As String, ByVal margin As Boolean) As String
        Dim q = Market.Find(request.Value("StockCode"))
        If q Is Nothing Then Throw New ArgumentException("銘柄コードが正しくありません。")
        Dim quantity = CLng(Val(request.Value("Amount")))
        Dim p = Price(request)
        If quantity <= 0 OrElse quantity Mod q.Unit <> 0 Then Throw New ArgumentException("数量が正しくありません。")
        If p > 0 AndAlso (p < q.LimitLow OrElse p > q.LimitHigh) Then Throw New ArgumentException("注文単価が値幅制限の範囲外です。")
        Dim side = If(margin AndAlso request.Value("DealType") = "1", "売", "買")
        Dim kind = If(margin, "信用新規", "現物")
        Dim guid = Pending(request, q.Code, side, kind, AccountType(request), quantity, p, 0)
        Return ConfirmPage(folder, prefix, winId, guid, q, side, kind, quantity, p, request.Value("TempPriceCondition"))
    End Function

    ''' <summary>The confirmed order, with the trading password, placed in the account.</summary>
    Private Function Execute(ByVal request As SiteRequest) As String
        Dim key = "GUID:" & request.Value("GUID")
        If Not request.Session.Values.ContainsKey(key) Then Throw New ArgumentException("注文の有効期限が切れました。最初からやり直してください。")
        If Not Site.CheckDealPassword(request.Value("Password")) Then Throw New ArgumentException("取引パスワードが正しくありません。")
        Dim f = request.Session.Values(key).Split(CChar(vbTab))
        Dim price = Decimal.Parse(f(5), Globalization.CultureInfo.InvariantCulture)
        Dim order As Order
        If f(6) = "0" Then
            order = Account.PlaceOrder(f(0), f(1), f(2), f(3), CLng(f(4)), price)
        Else
            Dim holding = Account.FindHolding(CInt(f(6)))
            If holding Is Nothing Then Throw New ArgumentException("該当する建玉がありません。")
            order = Account.PlaceRepay(holding, f(1), f(2), CLng(f(4)), price)
        End If
        request.Session.Values.Remove(key)
        Return Html("注文完了", "<p class=""msg"">ご注文を受け付けました。</p>" & vbLf & "<p>注文番号：" & order.Id & "</p>")
    End Function

    ' ---- holdings and repay orders ---------------------------------------------------------

    ''' <summary>A table row, one line, from its pieces: each piece ends where the page has a '&gt;'.</summary>
    Private Shared Function Row(ByVal pieces As IEnumerable(Of String)) As String
        Return String.Join(">", pieces) & ">"
    End Function

    Private Function StockHoldings(ByVal accountType As String) As String
        Dim sb As New StringBuilder()
        Dim no = 0
        For Each h In Account.Holdings.Where(Function(x) x.Kind = "現物" AndAlso x.AccountType = accountType)
            Dim q = Market.Find(h.Code)
            no += 1
            Dim p As New List(Of String) From {"<tr", "<td class=""c""", no & "</td", "<td class=""c""", h.AccountType & "</td", "<td class=""l""",
                "<a href=""/TradeTool/StockDetail.asp?StockCode=" & h.Code & "&Market=" & MarketCode(q.Markets(0)) & """", "<span", q.Name & "</span", "(" & h.Code & ")</a", "</td", "<td class=""r"""}
            If h.Ordered > 0 Then
                p.AddRange({h.Quantity & "株<br", "(" & h.Ordered & ")株</td"})
            Else
                p.Add(h.Quantity & "株</td")
            End If
            Dim profit = (q.Price - h.Price) * h.Quantity
            p.AddRange({"<td class=""r""", "<span class=""now""", q.Price & "円</span", h.Price & "円</td", "<td class=""r""", q.Price * h.Quantity & "円</td",
                        "<td class=""r""", "<span class=""pl""", "<b", profit & "</b", "</span", "</td", "<td class=""r""", (profit / (h.Price * h.Quantity) * 100).ToString("0.00") & "%</td", "<td class=""c"""})
            If h.Free > 0 Then
                p.AddRange({"<a href=""../KabuSell/SK01101.asp?StockCode=" & h.Code & "&Id=" & h.Id & """", "売却</a", "</td"})
            Else
                p.Add("-</td")
            End If
            sb.Append(Row(p))
        Next
        Return Html("現物売", "<table class=""list"">" & vbLf &
                    "<tr><td class=""m"">No</td><td class=""m"">口座</td><td class=""m"">銘柄</td><td class=""m"">保有数</td><td class=""m"">現値/取得単価</td><td class=""m"">評価額</td><td class=""m"">評価損益</td><td class=""m"">損益率</td><td class=""m"">取引</td></tr>" & vbLf &
                    "</table>" & vbLf & "<table class=""data"">" & vbLf & sb.ToString() & vbLf & "</table>")
    End Function

    Private Function MarginHoldings() As String
        Dim sb As New StringBuilder()
        Dim no = 0
        For Each h In Account.Holdings.Where(Function(x) x.Kind = "信用買" OrElse x.Kind = "信用売")
            Dim q = Market.Find(h.Code)
            Dim side = Mid(h.Kind, 3, 1)
            no += 1
            Dim p As New List(Of String) From {"<tr", "<td class=""c""", no & "</td", "<td class=""l""",
                "<a href=""/TradeTool/StockDetail.asp?StockCode=" & h.Code & "&Market=" & MarketCode(q.Markets(0)) & """", q.Name & "</a", "<br", "(" & h.Code & ")</td",
                "<td class=""c""", "<span", side & "</span", "</td", "<td class=""c""", h.OpenDate.ToString("yyyy/MM/dd") & "</td",
                "<td class=""c""", h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd") & "<br", q.Markets(0) & "</td", "<td class=""r"""}
            If h.Ordered > 0 Then
                p.AddRange({h.Quantity & "株<br", "(" & h.Ordered & ")株</td"})
            Else
                p.Add(h.Quantity & "株</td")
            End If
            Dim profit = (q.Price - h.Price) * h.Quantity * If(side = "買", 1, -1)
            p.AddRange({"<td class=""r""", "<span", q.Price & "円</span", h.Price & "円</td", "<td class=""r""", "<span", profit & "</span", "</td",
                        "<td class=""c""", Left(h.AccountType, 1) & "</td", "<td class=""c""", "<span", "制</span", "</td", "<td class=""c"""})
            If h.Free > 0 Then
                p.AddRange({"<a href=""../../Trade/MarginPayment/MP01101.asp?Id=" & h.Id & """", "返済</a", "<br",
                            If(side = "買", "<a href=""../../Trade/MarginReceipt/MR01101.asp?Id=", "<a href=""../../Trade/MarginDelivery/MD01101.asp?Id=") & h.Id & """",
                            If(side = "買", "現引", "現渡") & "</a", "<br", "</td"})
            Else
                p.Add("-</td")
            End If
            p.AddRange({"<td class=""r""", q.Price * h.Quantity & "円<br", "</td", "</tr"})
            sb.Append(Row(p))
        Next
        Return Html("信用建玉一覧", "<table class=""list"">" & vbLf &
                    "<tr><th>No</th><th>銘柄</th><th>売<br>買</th><th>建日</th><th>期日/市場</th><th>建玉数</th><th>現値/建単価</th><th>評価損益</th><th>口座</th><th>信<br>用</th><th>取引</th></tr>" & vbLf &
                    "</table>" & vbLf & "<div class=""note"">" & vbLf & "</div>" & vbLf & "<table class=""data"">" & vbLf & sb.ToString() & vbLf & "</table>")
    End Function

    ''' <summary>The holding a repay form is for: the session remembers it for the form's post.</summary>
    Private Function RepayHolding(ByVal request As SiteRequest, ByVal kinds As String()) As Holding
        Dim holding = Account.FindHolding(CInt(Val(request.Value("Id"))))
        If holding Is Nothing OrElse Not kinds.Contains(holding.Kind) Then Throw New ArgumentException("該当する建玉がありません。")
        If holding.Free <= 0 Then Throw New ArgumentException("返済可能数量がありません。")
        Return holding
    End Function

    Private Shared Function RepayKinds(ByVal prefix As String) As String()
        Select Case prefix
            Case "SK" : Return {"現物"}
            Case "MR" : Return {"信用買"}
            Case "MD" : Return {"信用売"}
        End Select
        Return {"信用買", "信用売"}
    End Function

    Private Function RepayForm(ByVal request As SiteRequest, ByVal folder As String, ByVal prefix As String, ByVal winId As String) As String
        Dim holding = RepayHolding(request, RepayKinds(prefix))
        request.Session.Values("holding") = CStr(holding.Id)
        Dim q = Market.Find(holding.Code)
        Dim sb As New StringBuilder()
        sb.Append(QuoteBlock(q))
        sb.Append("<table class=""position""><tr><th>建日</th><td>" & holding.OpenDate.ToString("yyyy/MM/dd") & "</td></tr><tr><th>返済可能数量</th><td>" & holding.Free & "株</td></tr></table>" & vbLf)
        sb.Append(FormTag(folder, prefix & "01102"))
        If winId <> "" Then
            sb.Append(Hidden("WINID_MEMBERS_TRADE_" & winId, prefix & "01101"))
            sb.Append(Hidden("PriceCondition412", "0"))
        End If
        If prefix = "SK" Then sb.Append(Hidden("Payment", "1"))
        sb.Append(Hidden("StockCode", q.Code))
        sb.Append(Hidden("StockName", q.Name))
        sb.Append(Hidden(If(prefix = "SK", "PriceRefresh", "LastPrice"), If(prefix = "SK", "0", N(q.Price))))
        If prefix = "SK" Then sb.Append(MarketSelect(q))
        If prefix = "SK" OrElse prefix = "MP" Then sb.Append(LimitSelect())
        sb.Append("</form>")
        Return Html("返済注文", sb.ToString())
    End Function

    Private Function ConfirmRepay(ByVal request As SiteRequest, ByVal folder As String, ByVal prefix As String, ByVal winId As String) As String
        Dim id As String = Nothing
        If Not request.Session.Values.TryGetValue("holding", id) Then Throw New ArgumentException("注文の有効期限が切れました。最初からやり直してください。")
        Dim holding = Account.FindHolding(CInt(id))
        If holding Is Nothing OrElse Not RepayKinds(prefix).Contains(holding.Kind) Then Throw New ArgumentException("該当する建玉がありません。")
        Dim q = Market.Find(holding.Code)
        Dim quantity As Long
        Dim p As Decimal = 0D
        If prefix = "MR" OrElse prefix = "MD" Then
            quantity = holding.Free
        Else
            quantity = CLng(Val(request.Value("Amount")))
            p = Price(request)
        End If
        If quantity <= 0 OrElse quantity > holding.Free Then Throw New ArgumentException("返済可能数量を超えています。")
        If p > 0 AndAlso (p < q.LimitLow OrElse p > q.LimitHigh) Then Throw New ArgumentException("注文単価が値幅制限の範囲外です。")
        Dim side As String
        Dim kind As String
        Select Case prefix
            Case "SK" : side = "売" : kind = "現物"
            Case "MR" : side = "買" : kind = "現引"
            Case "MD" : side = "売" : kind = "現渡"
            Case Else : side = If(holding.Kind = "信用買", "売", "買") : kind = "信用返済"
        End Select
        Dim guid = Pending(request, q.Code, side, kind, holding.AccountType, quantity, p, holding.Id)
        Return ConfirmPage(folder, prefix, winId, guid, q, side, kind, quantity, p, request.Value("TempPriceCondition"))
    End Function

    ' ---- order list and cancels --------------------------------------------------------------

    ''' <summary>
    ''' The order list: Kind 1 cash orders, 2 margin orders; Status as the 注文照会 filter (0 all,
    ''' 1 valid, 2 invalid, 3 executed, 4 cancellable); Sort as its sort order.
    ''' </summary>
    Private Function OrderList(ByVal request As SiteRequest) As String
        Dim margin = request.Value("Kind") = "2"
        Dim status = request.Value("Status")
        Dim orders = Account.Orders.Where(Function(o) If(margin, o.Kind <> "現物" AndAlso Not o.Kind.StartsWith("先物"), o.Kind = "現物"))
        If status = "2" OrElse status = "3" Then orders = Enumerable.Empty(Of Order)()
        Select Case request.Value("Sort")
            Case "2" : orders = orders.OrderBy(Function(o) o.Placed)
            Case "4" : orders = orders.OrderBy(Function(o) o.Code)
            Case Else : orders = orders.OrderByDescending(Function(o) o.Id)
        End Select
        Dim sb As New StringBuilder()
        For Each o In orders
            Dim q = Market.Find(o.Code)
            Dim p As New List(Of String) From {"<tr", "<td class=""l""", "<a href=""/TradeTool/StockDetail.asp?StockCode=" & o.Code & "&Market=" & MarketCode(q.Markets(0)) & """", q.Name & "</a", "<br", "(" & o.Code & ")</td", "<td class=""c""", "<span"}
            If o.Kind = "現引" OrElse o.Kind = "現渡" Then
                p.AddRange({"</span", If(o.Kind = "現引", "品受", "品渡") & "</td"})
            ElseIf margin Then
                p.AddRange({o.Side & "</span", "</td", "<td class=""c""", "<span", If(o.Kind = "信用新規", "新規", "返済") & "</span", "</td"})
            Else
                p.AddRange({o.Side & "</span", "</td"})
            End If
            p.AddRange({"<td class=""r""", o.Quantity & "株</td", "<td class=""c""", "<span"})
            Dim placed = o.Placed.ToString("MM月dd日 HH:mm")
            If o.Price > 0 Then
                p.AddRange({"指値</span", N(o.Price) & "円<br", "<span", placed & "</span"})
            Else
                p.AddRange({"成行</span", "<br", placed & "</td"})
            End If
            p.AddRange({"<td class=""c""", o.AccountType & "</td", "<td class=""c""", o.Placed.ToString("MM/dd") & "</td", "<td class=""c""", o.Status & "</td",
                        "<td class=""c""", "<span class=""btn""",
                        "<a href=""../" & If(o.Kind = "現物", "KabuEdit/KE01101.asp", "MarginEdit/ME01101.asp") & "?OrderId=" & o.Id & """", "取消</a", "</span", "</td", "</tr"})
            sb.Append(Row(p) & vbLf)
        Next
        Return Html("注文照会", "<table class=""orders"">" & vbLf &
                    "<tr><th>銘柄</th><th>売買</th><th>数量</th><th>価格/発注日時</th><th>口座</th><th>期限</th><th>状態</th><th>取消</th></tr>" & vbLf &
                    sb.ToString() & "</table>")
    End Function

    Private Function CancelForm(ByVal request As SiteRequest, ByVal folder As String, ByVal prefix As String, ByVal winId As String) As String
        Dim order = Account.FindOrder(CInt(Val(request.Value("OrderId"))))
        If order Is Nothing Then Throw New ArgumentException("該当する注文がありません。")
        Dim guid = Site.Token(16)
        request.Session.Values("CANCEL:" & guid) = CStr(order.Id)
        Dim q = Market.Find(order.Code)
        Dim sb As New StringBuilder()
        sb.Append("<table class=""confirm"">" & vbLf)
        sb.Append("<tr><th>銘柄</th><td>" & q.Name & "（" & q.Code & "）</td></tr>" & vbLf)
        sb.Append("<tr><th>口座区分</th><td>" & order.AccountType & "</td></tr>" & vbLf)
        sb.Append("<tr><th>数量</th><td>" & N(order.Quantity) & "株</td></tr>" & vbLf)
        sb.Append("</table>" & vbLf)
        sb.Append(FormTag(folder, prefix & "01102"))
        sb.Append(Hidden("WINID_MEMBERS_TRADE_" & winId, prefix & "01101"))
        sb.Append(Hidden("GUID", guid))
        sb.Append("取引パスワード <input type=""password"" name=""Password"" size=""12"">" & vbLf)
        sb.Append("</form>")
        Return Html("注文取消", sb.ToString())
    End Function

    Private Function ExecuteCancel(ByVal request As SiteRequest) As String
        Dim key = "CANCEL:" & request.Value("GUID")
        If Not request.Session.Values.ContainsKey(key) Then Throw New ArgumentException("注文の有効期限が切れました。最初からやり直してください。")
        If Not Site.CheckDealPassword(request.Value("Password")) Then Throw New ArgumentException("取引パスワードが正しくありません。")
        Dim order = Account.FindOrder(CInt(request.Session.Values(key)))
        If order Is Nothing Then Throw New ArgumentException("該当する注文がありません。")
        Account.Cancel(order)
        request.Session.Values.Remove(key)
        Return Html("取消完了", "<p class=""msg"">取消を受け付けました。</p>")
    End Function

    Private ReadOnly Property Market As Market
        Get
            Return Site.Market
        End Get
    End Property
End Class
