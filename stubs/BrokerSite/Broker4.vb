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
        If Not path.StartsWith("/members/") AndAlso Not path.StartsWith("/ap/pc/") Then Return Nothing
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
            Case "/members/trade/kabuedit/ke01102.asp", "/members/trade/marginedit/me01102.asp", "/ap/pc/trade/orderderiv/cancelorderexecute"
                Return ExecuteCancel(request)
            Case "/ap/pc/trade/orderderiv/board"
                Return FutureBoard()
            Case "/ap/pc/trade/orderderiv/neworder"
                Return FutureOrderForm(request, Nothing)
            Case "/ap/pc/trade/orderderiv/paymentorder"
                Return FutureOrderForm(request, RepayHolding(request, {"先物買", "先物売"}, request.Value("PositionId")))
            Case "/ap/pc/trade/orderderiv/neworderconfirm", "/ap/pc/trade/orderderiv/paymentorderconfirm"
                Return FutureConfirm(request, path.Contains("payment"))
            Case "/ap/pc/trade/orderderiv/neworderexecute", "/ap/pc/trade/orderderiv/paymentorderexecute"
                Return Execute(request)
            Case "/ap/pc/trade/orderderiv/positionlist"
                Return FuturePositions()
            Case "/ap/pc/trade/orderderiv/orderlist"
                Return FutureOrderList()
            Case "/ap/pc/trade/orderderiv/cancelorder"
                Return FutureCancelForm(request)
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
    Private Function Pending(ByVal request As SiteRequest, ByVal code As String, ByVal side As String, ByVal kind As String, ByVal accountType As String, ByVal quantity As Long, ByVal price As Decimal, ByVal holdingId As Integer, Optional ByVal symbol As String = "") As String
        Dim guid = Site.Token(16)
        request.Session.Values("GUID:" & guid) = String.Join(vbTab, {code, side, kind, accountType, CStr(quantity), price.ToString(Globalization.CultureInfo.InvariantCulture), CStr(holdingId), symbol})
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
        If f(7) <> "" Then orderSymbols(order.Id) = f(7)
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
    Private Function RepayHolding(ByVal request As SiteRequest, ByVal kinds As String(), ByVal id As String) As Holding
        Dim holding = Account.FindHolding(CInt(Val(id)))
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
        Dim holding = RepayHolding(request, RepayKinds(prefix), request.Value("Id"))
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

    ' ---- futures (PC site) ----------------------------------------------------------------------

    ''' <summary>The contract month of each futures order (holdings from the data file are in the near month).</summary>
    Private ReadOnly orderSymbols As New Dictionary(Of Integer, String)

    ''' <summary>A futures contract: the issue, its month and its last trading day.</summary>
    Private Class Contract
        Public Code As String
        Public Month As Date
        Public ReadOnly Property Symbol As String
            Get
                Return "1" & Month.ToString("yyMM") & Product(Code)
            End Get
        End Property
        Public ReadOnly Property LastDay As Date
            Get
                Dim d = New Date(Month.Year, Month.Month, 1)
                While d.DayOfWeek <> DayOfWeek.Friday
                    d = d.AddDays(1)
                End While
                Return d.AddDays(6)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return FutureName(Code) & " " & Month.ToString("MM")
            End Get
        End Property
    End Class

    Private Shared Function Product(ByVal code As String) As String
        Select Case code
            Case "1006" : Return "0018"
            Case "1005" : Return "0019"
            Case "1009" : Return "0011"
        End Select
        Return "0000"
    End Function

    Private Shared Function FutureName(ByVal code As String) As String
        Select Case code
            Case "1006" : Return "日経平均先物"
            Case "1005" : Return "日経225mini"
            Case "1009" : Return "東証マザーズ先物"
        End Select
        Return code
    End Function

    ''' <summary>The near and the next quarterly months of each futures issue in the data file.</summary>
    Private Function Contracts() As List(Of Contract)
        Dim near = New Date(Date.Today.Year, Date.Today.Month, 1)
        While near.Month Mod 3 <> 0
            near = near.AddMonths(1)
        End While
        Dim list As New List(Of Contract)
        For Each code In {"1006", "1005", "1009"}
            If Market.Find(code) Is Nothing Then Continue For
            list.Add(New Contract With {.Code = code, .Month = near})
            list.Add(New Contract With {.Code = code, .Month = near.AddMonths(3)})
        Next
        Return list
    End Function

    Private Function FindContract(ByVal symbol As String) As Contract
        Dim c = Contracts().FirstOrDefault(Function(x) x.Symbol = symbol)
        If c Is Nothing Then Throw New ArgumentException("銘柄が正しくありません。")
        Return c
    End Function

    Private Function NearContract(ByVal code As String) As Contract
        Return Contracts().First(Function(x) x.Code = code)
    End Function

    Private Function OrderContract(ByVal o As Order) As Contract
        Dim symbol As String = Nothing
        If orderSymbols.TryGetValue(o.Id, symbol) Then Return FindContract(symbol)
        Return NearContract(o.Code)
    End Function

    Private Function FutureBoard() As String
        Dim sb As New StringBuilder("<table class=""board"">" & vbLf)
        For Each c In Contracts()
            sb.Append("<tr><td class=""s b2"" align=""center"">" & c.Month.ToString("yyyy/MM") & "月限</td><td>" & FutureName(c.Code) & "</td><td><a href='/ap/PC/Trade/OrderDeriv/NewOrder?Symbol=" & c.Symbol & "&Exchange=23'>新規</a></td></tr>" & vbLf)
        Next
        Return Html("先物・オプション", sb.Append("</table>").ToString())
    End Function

    ''' <summary>The new or repay order page of a contract: the quote (ids such as _CurrentPrice), best ask and bid, buying power.</summary>
    Private Function FutureOrderForm(ByVal request As SiteRequest, ByVal holding As Holding) As String
        Dim c = If(holding Is Nothing, FindContract(request.Value("Symbol")), NearContract(holding.Code))
        Dim q = Market.Find(c.Code)
        Dim unit = If(c.Code = "1009", "Ｐ", "円")
        Dim change = If(q.Change > 0, "+" & N(q.Change), N(q.Change))
        Dim sb As New StringBuilder()
        sb.Append("<h2>" & c.Name & "月限 (最終売買日 " & c.LastDay.ToString("yyyy/MM/dd") & ")</h2>" & vbLf)
        sb.Append("<div>単位：1枚</div>" & vbLf & "<table class=""quote"">" & vbLf)
        sb.Append("<tr><td>制限値幅</td><td>：" & N(q.LimitLow) & unit & "～" & N(q.LimitHigh) & unit & "</td></tr>" & vbLf)
        sb.Append("<tr><td>現値</td><td><span id=""Quote_CurrentPrice"">" & N(q.Price) & "</span> <span>[" & Date.Now.ToString("HH:mm") & "]</span></td></tr>" & vbLf)
        sb.Append("<tr><td>前日比</td><td><span id=""Quote_Change"">" & change & "</span></td></tr>" & vbLf)
        sb.Append("<tr><td>売買高</td><td><span id=""Quote_TradingVolume"">" & N(q.Volume) & "</span></td></tr>" & vbLf)
        sb.Append("<tr><td>始値</td><td><span id=""Quote_OpeningPrice"">" & N(q.Open) & "</span></td></tr>" & vbLf)
        sb.Append("<tr><td>高値</td><td><span id=""Quote_HighPrice"">" & N(q.High) & "</span></td></tr>" & vbLf)
        sb.Append("<tr><td>安値</td><td><span id=""Quote_LowPrice"">" & N(q.Low) & "</span></td></tr>" & vbLf)
        sb.Append("</table>" & vbLf & "<table class=""ita"">" & vbLf)
        sb.Append("<tr><td>売気</td><td id=""Quote_AskPrice"">" & N(q.Asks(0).Price) & "</td><td>[" & N(q.Asks(0).Quantity) & "]</td></tr>" & vbLf)
        sb.Append("<tr><td>買気</td><td id=""Quote_BitPrice"">" & N(q.Bids(0).Price) & "</td><td>[" & N(q.Bids(0).Quantity) & "]</td></tr>" & vbLf)
        sb.Append("</table>" & vbLf)
        sb.Append("<div>新規建玉可能額&nbsp;" & N(Account.BuyingPower) & "円</div>" & vbLf)
        sb.Append("<form name=""OrderDeriv"" method=""post"" action=""/ap/PC/Trade/OrderDeriv/" & If(holding Is Nothing, "NewOrderConfirm", "PaymentOrderConfirm") & """>" & vbLf)
        For Each name In {"__kott", "MarginRequirement", "OptionSellTradeLimit.Value", "OptionBuyTradeLimit.Value", "FutureTradeLimit.Value"}
            sb.Append(Hidden(name, "0"))
        Next
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.Symbol", c.Symbol))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.SymbolName", c.Name))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.SecurityType", "103"))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.TradeEnd", c.LastDay.ToString("yyyyMMdd")))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.Exchange", "23"))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.StandardTradeUnit", "1"))
        sb.Append(Hidden("InsAndQuote.InstrumentDeriv.PriceDecimalPointPosition", "0"))
        sb.Append(Hidden("NewOrPaymentFlag", If(holding Is Nothing, "NEW", "PAYMENT")))
        sb.Append(Hidden("KabuStationLogoutExecEnable", "0"))
        sb.Append(Hidden("PosSumSideCode", "0"))
        If holding IsNot Nothing Then
            sb.Append(Hidden("BaseDate", holding.OpenDate.ToString("yyyyMMdd")))
            sb.Append(Hidden("GroupDateType", "0"))
            sb.Append(Hidden("BuySell", If(holding.Kind = "先物買", "1", "2")))
            sb.Append(Hidden("PosSumRemainderQty", CStr(holding.Free)))
            sb.Append("<input id=""positionList_0__PositionId"" name=""positionList[0].PositionId"" type=""hidden"" value=""" & holding.Id & """>" & vbLf)
            sb.Append("<input id=""positionList_0__RemainderQty"" name=""positionList[0].RemainderQty"" type=""hidden"" value=""" & holding.Free & """>" & vbLf)
            sb.Append("<input id=""positionList_0__OrderQty"" name=""positionList[0].OrderQty"" type=""text"" value=""" & holding.Free & """>" & vbLf)
            sb.Append("<input id=""positionList_0__SelectFlag"" name=""positionList[0].SelectFlag"" type=""hidden"" value=""true"">" & vbLf)
        End If
        sb.Append(Hidden("effectiveDayViewModel.EffectiveStartDay", Date.Today.ToString("yyyyMMdd")))
        sb.Append(Hidden("effectiveDayViewModel.EffectiveEndDay_Today", Date.Today.ToString("yyyyMMdd")))
        sb.Append(LimitSelect())
        sb.Append("</form>")
        Return Html(If(holding Is Nothing, "先物新規注文", "先物返済注文"), sb.ToString())
    End Function

    Private Shared Function FuturePrice(ByVal request As SiteRequest) As Decimal
        Select Case request.Value("FrontOrderType")
            Case "20" : Return CDec(request.Value("sashineConditions.Price"))
            Case "40" : Return CDec(request.Value("wSashineViewModel.BeforeTriggerHitPrice"))
        End Select
        Return 0D
    End Function

    Private Function FutureConfirm(ByVal request As SiteRequest, ByVal repay As Boolean) As String
        Dim c = FindContract(request.Value("InsAndQuote.InstrumentDeriv.Symbol"))
        Dim q = Market.Find(c.Code)
        Dim quantity = CLng(Val(request.Value("Qty")))
        Dim p = FuturePrice(request)
        If quantity <= 0 Then Throw New ArgumentException("数量が正しくありません。")
        If p > 0 AndAlso (p < q.LimitLow OrElse p > q.LimitHigh) Then Throw New ArgumentException("注文単価が値幅制限の範囲外です。")
        Dim side As String
        Dim guid As String
        If repay Then
            Dim holding = RepayHolding(request, {"先物買", "先物売"}, request.Value("positionList[0].PositionId"))
            If quantity > holding.Free Then Throw New ArgumentException("返済可能数量を超えています。")
            side = If(holding.Kind = "先物買", "売", "買")
            guid = Pending(request, c.Code, side, "先物返済", holding.AccountType, quantity, p, holding.Id, c.Symbol)
        Else
            side = If(request.Value("BuySell") = "1", "売", "買")
            guid = Pending(request, c.Code, side, "先物新規", "一般", quantity, p, 0, c.Symbol)
        End If
        Dim sb As New StringBuilder()
        sb.Append("<table class=""confirm"">" & vbLf & "<tr><th>銘柄</th><td>" & c.Name & "月限</td></tr>" & vbLf)
        sb.Append("<tr><th>売買</th><td>" & side & "</td></tr>" & vbLf & "<tr><th>数量</th><td>" & quantity & "枚</td></tr>" & vbLf)
        sb.Append("<tr><th>価格</th><td>" & If(p = 0, "成行", N(p)) & "</td></tr>" & vbLf & "</table>" & vbLf)
        sb.Append("<form name=""OrderDeriv"" method=""post"" action=""/ap/PC/Trade/OrderDeriv/" & If(repay, "PaymentOrderExecute", "NewOrderExecute") & """>" & vbLf)
        sb.Append(Hidden("__kott", "0"))
        sb.Append(Hidden("SymbolName", c.Name))
        sb.Append(Hidden("BuySellName", side))
        sb.Append(Hidden("Quantity", CStr(quantity)))
        sb.Append(Hidden("submit_param.Symbol", c.Symbol))
        sb.Append(Hidden("submit_param.BuySell", If(side = "売", "1", "2")))
        sb.Append(Hidden("submit_param.Quantity", CStr(quantity)))
        sb.Append(Hidden("submit_param.Price", p.ToString(Globalization.CultureInfo.InvariantCulture)))
        sb.Append(Hidden("submit_param.FrontOrderType", request.Value("FrontOrderType")))
        sb.Append(Hidden("WINID_MEMBERS_TRADE_" & If(repay, "FUTURESPAYMENT", "FUTURESNEW"), "OD"))
        sb.Append(Hidden("GUID", guid))
        sb.Append("取引パスワード <input type=""password"" name=""Password"" size=""12"">" & vbLf & "</form>")
        Return Html("注文確認", sb.ToString())
    End Function

    ''' <summary>
    ''' The futures positions: one table line, 35 '&gt;' pieces a row, three lines below the header
    ''' that carries 返済; each row also reads as the detail-link pattern of the repay list.
    ''' </summary>
    Private Function FuturePositions() As String
        Dim sb As New StringBuilder()
        For Each h In Account.Holdings.Where(Function(x) x.Kind = "先物買" OrElse x.Kind = "先物売")
            Dim c = NearContract(h.Code)
            Dim q = Market.Find(h.Code)
            Dim side = Mid(h.Kind, 3, 1)
            Dim profit = (q.Price - h.Price) * h.Quantity * If(side = "買", 1, -1)
            Dim link = "<a href=""/ap/PC/Trade/OrderDeriv/PaymentOrder?Symbol=" & c.Symbol & "&PositionId=" & h.Id & """"
            sb.Append(Row({"<tr", "<td class=""m b2""", "<a href=""/ap/PC/Trade/OrderDeriv/FuturesDetail?Symbol=" & c.Symbol & "&SecurityType=103""", c.Name & "</a",
                           "<span class=""h""", c.Name & "</span", "先物</td", "<td class=""c""", "<div", "<span", "<FONT COLOR=""#FF0000""", side & "</FONT",
                           "</span", "</div", "</td", "<td class=""m b2""", c.LastDay.ToString("yyyy/MM/dd") & "</td", "<td class=""r""", "<div class=""m b2""",
                           h.Quantity & "枚</div", "</td", "<td class=""m b2""", N(q.Price) & "円<br", N(h.Price) & "円</td", "<td class=""r""",
                           "<FONT COLOR=""#FF0000""", profit & "</FONT", "</td", "<td class=""c""", link, "返済</a", "</td",
                           "<td class=""c""", h.OpenDate.ToString("yyyy/MM/dd") & "</td", "</tr"}))
        Next
        Return Html("先物建玉一覧", "<table class=""list"">" & vbLf &
                    "<tr><th>銘柄</th><th>売買</th><th>限月</th><th>建玉数</th><th>現値/建単価</th><th>評価損益</th><th>返済</th><th>建日</th></tr>" & vbLf &
                    "</table>" & vbLf & "<table class=""data"">" & vbLf & sb.ToString() & vbLf & "</table>")
    End Function

    Private Function FutureOrderList() As String
        Dim sb As New StringBuilder("<table class=""orders"">" & vbLf)
        For Each o In Account.Orders.Where(Function(x) x.Kind.StartsWith("先物")).OrderByDescending(Function(x) x.Id)
            Dim c = OrderContract(o)
            sb.Append("<TR class=""m""><TD><a href=""FuturesDetail?SecurityType=103&Market=23"">" & c.Name & "</a></TD>" &
                      "<TD><FONT COLOR=""#FF0000"">" & o.Side & "</FONT></TD><TD><FONT COLOR=""#000000"">" & If(o.Kind = "先物新規", "新規", "返済") & "</FONT></TD>" &
                      "<TD ALIGN=""right"">" & o.Quantity & "枚</TD><TD ALIGN=""right"">" & If(o.Price > 0, "指値<br>" & N(o.Price) & "円", "成行") & "</TD>" &
                      "<TD ALIGN=""center"">" & o.Placed.ToString("MM月dd日 HH:mm") & "</TD><TD><a href=""OrderDetail?OrderId=" & o.Id & """>" & o.Status & "</a></TD>" &
                      "<TD><A HREF=""CancelOrder?OrderId=" & o.Id & """>取消</A></TD></TR>" & vbLf)
        Next
        Return Html("先物注文照会", sb.Append("</table>").ToString())
    End Function

    Private Function FutureCancelForm(ByVal request As SiteRequest) As String
        Dim order = Account.FindOrder(CInt(Val(request.Value("OrderId"))))
        If order Is Nothing OrElse Not order.Kind.StartsWith("先物") Then Throw New ArgumentException("該当する注文がありません。")
        Dim guid = Site.Token(16)
        request.Session.Values("CANCEL:" & guid) = CStr(order.Id)
        Dim c = OrderContract(order)
        Dim sb As New StringBuilder()
        sb.Append("<table class=""confirm"">" & vbLf & "<tr><th>銘柄</th><td>" & c.Name & "月限</td></tr>" & vbLf & "<tr><th>数量</th><td>" & order.Quantity & "枚</td></tr>" & vbLf & "</table>" & vbLf)
        sb.Append("<form name=""OrderDeriv"" method=""post"" action=""/ap/PC/Trade/OrderDeriv/CancelOrderExecute"">" & vbLf)
        sb.Append(Hidden("OrderID", CStr(order.Id)))
        sb.Append(Hidden("Instrument.Symbol", c.Symbol))
        sb.Append(Hidden("OrderQty", CStr(order.Quantity)))
        sb.Append(Hidden("Side", If(order.Side = "売", "1", "2")))
        sb.Append(Hidden("WINID_MEMBERS_TRADE_FUTURESEDIT", "OD"))
        sb.Append(Hidden("GUID", guid))
        sb.Append("取引パスワード <input type=""password"" name=""Password"" size=""12"">" & vbLf & "</form>")
        Return Html("先物注文取消", sb.ToString())
    End Function

    Private ReadOnly Property Market As Market
        Get
            Return Site.Market
        End Get
    End Property
End Class
