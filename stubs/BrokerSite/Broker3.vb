''' <summary>
''' Company id 3's pages (野村ネット証券): login, logout and the stock and margin order pages. The
''' trading pages live under /gw/; their links are written as "/gw/..." hrefs, which the program
''' joins to its basedir. Forms carry the broker's two kinds of hidden fields: single-quoted
''' WebBroker fields (_PageID ...) and double-quoted order fields. Without a logged-in session
''' every trading page answers with the session-ended page and no data.
''' </summary>
Partial Public Class Broker3
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 3)
    End Sub

    ''' <summary>The margin account's type, shown as 一般預り or 特定預り on the margin pages.</summary>
    Public Const MarginAccountType As String = "一般"

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Select Case request.Path
            Case "/login"
                Return LoginPage("")
            Case "/login/auth"
                If Not Site.CheckLogin(request.Value("loginId"), request.Value("passwd")) Then
                    Return LoginPage("ログインＩＤまたはパスワードが正しくありません。")
                End If
                Return TopPage(request.StartSession(Site))
            Case "/logout"
                Site.EndSession(request.Session)
                Return Html("ログアウト", "<p>ログアウトしました。</p>")
            Case "/fopwebpresen/json/MarketData.do"
                Return If(request.Session Is Nothing, "{}", MarketData(request.Value("productCode")))
        End Select
        If request.Session Is Nothing Then
            Return Html("セッション切断", "<p class=""error"">セッションが切断されました。再度ログインしてください。</p>")
        End If
        If request.Path = "/gw/fop/login" OrElse request.Path.StartsWith("/fopweb/") Then Return FuturesPage(request)
        Select Case request.Path
            Case "/gw/stock/buy"
                Return EntryPage(False, "")
            Case "/gw/margin/new"
                Return EntryPage(True, "")
            Case "/gw/stock/buy/input"
                Return OrderPage(request, False)
            Case "/gw/margin/new/input"
                Return OrderPage(request, True)
            Case "/gw/stock/buy/confirm"
                Return NewConfirmPage(request, False)
            Case "/gw/margin/new/confirm"
                Return NewConfirmPage(request, True)
            Case "/gw/stock/buy/execute", "/gw/margin/new/execute"
                Return NewExecute(request, request.Path.StartsWith("/gw/margin"))
            Case "/gw/account/power"
                Return PowerPage()
        End Select
        Return PositionPage(request)
    End Function

    Private Shared Function Html(ByVal title As String, ByVal ParamArray body() As String) As String
        Return "<html>" & vbLf & "<head><meta charset=""utf-8""><title>" & title & "</title></head>" & vbLf & "<body>" & vbLf &
            String.Join(vbLf, body) & vbLf & "</body>" & vbLf & "</html>" & vbLf
    End Function

    Private Shared Function ErrorPage(ByVal message As String) As String
        Return Html("エラー", "<p class=""error"">" & message & "</p>")
    End Function

    Private Shared Function Hidden(ByVal name As String, ByVal value As String) As String
        Return "<input type=""hidden"" name=""" & name & """ value=""" & value & """>"
    End Function

    ''' <summary>The WebBroker fields of a form, single-quoted; _PageID names the page the form is on.</summary>
    Private Function WebBrokerFields(ByVal pageId As String) As String
        Dim pairs = {"_PageID", pageId, "_DataStoreID", Site.Token(16), "_SeqNo", "1", "_ControlID", "WPLETM", "_WID", Site.Token(8),
                     "_ORGWID", "", "_WIDManager", "1", "_WBSessionID", Site.Token(12), "_preProcess", "", "_TimeOutControl", "0",
                     "_WIDMode", "0", "_WindowName", "", "_ReturnPageInfo", ""}
        Dim values As New List(Of String)
        For i = 0 To pairs.Length - 1 Step 2
            values.Add("<INPUT TYPE='hidden' NAME='" & pairs(i) & "' VALUE='" & pairs(i + 1) & "'>")
        Next
        Return String.Join(vbLf, values)
    End Function

    Private Shared Function Yen(ByVal value As Decimal) As String
        Return value.ToString("#,0")
    End Function

    Private Function LoginPage(ByVal message As String) As String
        Return Html("野村ネット証券 ログイン",
            If(message = "", "", "<p class=""error"">" & message & "</p>"),
            "<form name=""loginform"" action=""/login/auth"" method=""post"">",
            "<p>ログインＩＤ <input type=""text"" name=""loginId""></p>",
            "<p>パスワード <input type=""password"" name=""passwd""></p>",
            "</form>")
    End Function

    ''' <summary>The frameset after a login: the CT frame's src carries the session id, and the date is shown.</summary>
    Private Function TopPage(ByVal session As Session) As String
        Return "<html>" & vbLf & "<head><meta charset=""utf-8""><title>野村ネット証券</title></head>" & vbLf &
            "<frameset rows=""60,*"">" & vbLf &
            "<FRAME name=""CT"" src=""/gw/top;jgiwwwid=" & session.Id & """>" & vbLf &
            "</frameset>" & vbLf &
            "<noframes>" & vbLf &
            "<p><span>" & Date.Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture) & "</span></p>" & vbLf &
            "</noframes>" & vbLf & "</html>" & vbLf
    End Function

    ''' <summary>The buying power page, labels in the seventh tag of their line and the amount on the next.</summary>
    Private Function PowerPage() As String
        Return Html("余力",
            "<table><tr><td><div><span><b>現物買付余力</b></span></div></td>",
            "<td>" & Yen(Account.BuyingPower) & "円</td></tr>",
            "<tr><td><div><span><b>信用新規建余力</b></span></div></td>",
            "<td>" & Yen(MarginPower) & "円</td></tr></table>")
    End Function

    Private ReadOnly Property MarginPower As Decimal
        Get
            Return Account.BuyingPower * 3
        End Get
    End Property

    Private Shared Function Exchange(ByVal market As String) As String
        Select Case market
            Case "名証" : Return "NGY"
            Case "大証" : Return "OSK"
            Case Else : Return "TKY"
        End Select
    End Function

    ''' <summary>An issue's name block, as the program's txt-code scraper reads it.</summary>
    Private Shared Function NameBlock(ByVal quote As Quote) As String
        Return "<p class=""txt-code"">" & quote.Code & "<br>" & quote.Name & "</p>"
    End Function

    ''' <summary>The quote: each label on one line, its value on the next.</summary>
    Private Shared Function QuoteBlock(ByVal quote As Quote, ByVal unit As String) As String
        Dim lines As New List(Of String) From {"<table class=""quote"">"}
        For Each pair In {
                New String() {"始値", Yen(quote.Open)}, New String() {"高値", Yen(quote.High)}, New String() {"安値", Yen(quote.Low)},
                New String() {"現在値", Yen(quote.Price)}, New String() {"前日比", If(quote.Change > 0, "+", "") & Yen(quote.Change) & "(" & (quote.Change / (quote.Price - quote.Change) * 100).ToString("+0.00;-0.00;0.00") & "%)"},
                New String() {"出来高", Yen(quote.Volume)}, New String() {"売買単位：", quote.Unit & unit}}
            lines.Add("<tr><th>" & pair(0) & "</th>")
            lines.Add("<td>" & pair(1) & "</td></tr>")
        Next
        lines.Add("<tr><th>制限値幅：</th>")
        lines.Add("<td>""" & Yen(quote.LimitLow) & """円～</td>")
        lines.Add("<td>""" & Yen(quote.LimitHigh) & """円</td></tr>")
        lines.Add("</table>")
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>
    ''' The order book: the three headings on their own lines, then the asks (quantity, price) from
    ''' the highest, then the bids (price, quantity) from the best, one value a line.
    ''' </summary>
    Private Shared Function BoardBlock(ByVal quote As Quote) As String
        Dim lines As New List(Of String) From {"<table class=""board"">", "<tr><th>売気配数量</th>", "<th>気配値</th>", "<th>買気配数量</th></tr>"}
        For Each level In Enumerable.Reverse(quote.Asks)
            lines.Add("<tr><td>" & level.Quantity & "</td>")
            lines.Add("<td>" & level.Price & "</td>")
            lines.Add("<td></td></tr>")
        Next
        For Each level In quote.Bids
            lines.Add("<tr><td></td>")
            lines.Add("<td>" & level.Price & "</td>")
            lines.Add("<td>" & level.Quantity & "</td></tr>")
        Next
        lines.Add("</table>")
        Return String.Join(vbLf, lines)
    End Function

    ''' <summary>The expiry dates a period order may take, the fourth one the week's end.</summary>
    Private Shared Function LimitInBlock() As String
        Dim options = Enumerable.Range(1, 6).Select(Function(d) Date.Today.AddDays(d)).Select(Function(d) "<option value=""" & d.ToString("yyyyMMdd") & """>" & d.ToString("M/d") & "</option>")
        Return "<select name=""limit_in"">" & vbLf & String.Join("", options) & vbLf & "</select>"
    End Function

    ''' <summary>The code entry page of a cash or margin order, before an issue is chosen.</summary>
    Private Function EntryPage(ByVal margin As Boolean, ByVal message As String) As String
        Dim fields As New List(Of String) From {WebBrokerFields(If(margin, "WPLETmgR001", "WPLETstR001"))}
        If margin Then
            For Each name In {"BE_WSTM4080", "page_flag", "buy_sell", "hitokutei_trade_kbn", "stock_sec_code_mul", "quantity_unit_kbn", "market", "exchange_code", "specific_account_kbn"}
                fields.Add(Hidden(name, If(name = "buy_sell", "K", If(name = "specific_account_kbn", If(MarginAccountType = "特定", "1", "0"), ""))))
            Next
        Else
            For Each name In {"BE_WSTM4050", "BE_WSTM4080", "buy_sell", "random_key", "page_flag", "stock_sec_code_mul", "limit", "cg_tax_kbn", "ukew_hoho", "display_mode", "exchange_code_temp_2"}
                fields.Add(Hidden(name, If(name = "buy_sell", "K", If(name = "random_key", Site.Token(10), ""))))
            Next
        End If
        Return Html(If(margin, "信用新規注文", "現物注文"),
            If(message = "", "", "<p class=""error"">" & message & "</p>"),
            If(margin, "<table><tr><th>口座区分</th><td>" & MarginAccountType & "預り</td></tr></table>", ""),
            "<form name=""orderform"" action=""" & If(margin, "/gw/margin/new/input", "/gw/stock/buy/input") & """ method=""post"">",
            String.Join(vbLf, fields),
            "<p>銘柄コード <input type=""text"" name=""stock_sec_code"" value=""""></p>",
            "</form>")
    End Function

    ''' <summary>The order page of an issue (the entry form posted with a code), with its quote and book.</summary>
    Private Function OrderPage(ByVal request As SiteRequest, ByVal margin As Boolean) As String
        If request.Value("_PageID") <> If(margin, "WPLETmgR001", "WPLETstR001") Then Return ErrorPage("画面の遷移が正しくありません。")
        Dim quote = Site.Market.Find(request.Value("stock_sec_code"))
        If quote Is Nothing OrElse quote.Asks.Count = 0 Then Return EntryPage(margin, "銘柄コードが正しくありません。")
        Dim ticket = Site.Token(12)
        request.Session.Values("order") = ticket
        Dim body As New List(Of String) From {NameBlock(quote)}
        If margin Then
            body.Add("<table><tr><th>口座区分</th><td>" & MarginAccountType & "預り</td></tr>")
            body.Add("<tr><th>新規建可能額（総合）</th>")
            body.Add("<td>" & Yen(MarginPower) & "円</td></tr></table>")
        Else
            body.Add("<table><tr><th>買付可能額</th>")
            body.Add("<td>" & Yen(Account.BuyingPower) & "円</td></tr></table>")
        End If
        body.Add(QuoteBlock(quote, "株"))
        body.Add(BoardBlock(quote))
        body.Add("<form name=""orderform"" action=""" & If(margin, "/gw/margin/new/confirm", "/gw/stock/buy/confirm") & """ method=""post"">")
        body.Add(Hidden("WZX_ENV_LOGIN_TUSK_RYUSHU_ID", ticket))
        body.Add(Hidden("stock_sec_code", quote.Code))
        If margin Then
            body.Add(Hidden("exchange_code", Exchange(quote.Markets(0))))
        Else
            body.Add("<select name=""exchange_code"">")
            body.Add(String.Join("", quote.Markets.Select(Function(m, i) "<option value=""" & Exchange(m) & """" & If(i = 0, " selected", "") & ">" & m & "</option>")))
            body.Add("</select>")
        End If
        body.Add(LimitInBlock())
        body.Add("</form>")
        Return Html(If(margin, "信用新規注文", "現物注文"), body.ToArray())
    End Function

    ''' <summary>The confirmation of a new order: the entered values echoed as hidden fields, and the trading password box.</summary>
    Private Function NewConfirmPage(ByVal request As SiteRequest, ByVal margin As Boolean) As String
        Dim ticket As String = Nothing
        If Not request.Session.Values.TryGetValue("order", ticket) OrElse request.Value("WZX_ENV_LOGIN_TUSK_RYUSHU_ID") <> ticket Then Return ErrorPage("画面の遷移が正しくありません。")
        Dim quote = Site.Market.Find(request.Value("stock_sec_code"))
        If quote Is Nothing Then Return ErrorPage("銘柄コードが正しくありません。")
        request.Session.Values("confirm") = Site.Token(10)
        Dim names = If(margin,
            {"buy_sell", "hitokutei_trade_kbn", "stock_sec_code", "exchange_code", "in_sasinari_kbn", "sasinari_condition", "quantity", "input_price", "payment_limit"},
            {"exchange_code", "quantity", "buy_sell", "stock_sec_code", "in_sasinari_kbn", "input_price", "sasinari_condition", "hitokutei_trade_kbn"})
        Dim body As New List(Of String) From {"<p>以下の内容で注文します。</p>", NameBlock(quote),
            "<form name=""confirmform"" action=""" & If(margin, "/gw/margin/new/execute", "/gw/stock/buy/execute") & """ method=""post"">",
            WebBrokerFields(If(margin, "WPLETmgR002", "WPLETstR002"))}
        For Each name In names
            body.Add(Hidden(name, request.Value(name)))
        Next
        body.Add(Hidden("random_key", request.Session.Values("confirm")))
        body.Add(Hidden("page_flag", "2"))
        If margin Then body.Add(Hidden("specific_account_kbn", If(MarginAccountType = "特定", "1", "0")))
        body.Add("<p>取引暗証番号 <input type=""password"" name=""trade_pwd""></p>")
        body.Add("</form>")
        Return Html("注文確認", body.ToArray())
    End Function

    Private Function NewExecute(ByVal request As SiteRequest, ByVal margin As Boolean) As String
        Dim check = CheckConfirm(request, If(margin, "WPLETmgR002", "WPLETstR002"))
        If check IsNot Nothing Then Return check
        Try
            Dim order = Account.PlaceOrder(request.Value("stock_sec_code"), Side(request), If(margin, "信用新規", "現物"),
                If(margin, MarginAccountType, If(request.Value("hitokutei_trade_kbn") = "1", "一般", "特定")),
                Quantity(request.Value("quantity")), Price(request))
            Return Accepted(order)
        Catch ex As ArgumentException
            Return ErrorPage(ex.Message)
        End Try
    End Function

    ''' <summary>A confirm step's checks: the page it came from, its random key (unless not keyed) and the trading password; Nothing when they pass.</summary>
    Private Function CheckConfirm(ByVal request As SiteRequest, ByVal pageId As String, Optional ByVal keyed As Boolean = True) As String
        Dim key As String = Nothing
        If request.Value("_PageID") <> pageId OrElse Not request.Session.Values.TryGetValue("confirm", key) OrElse (keyed AndAlso request.Value("random_key") <> key) Then
            Return ErrorPage("画面の遷移が正しくありません。")
        End If
        If Not Site.CheckDealPassword(request.Value("trade_pwd")) Then Return ErrorPage("取引暗証番号が正しくありません。")
        request.Session.Values.Remove("confirm")
        Return Nothing
    End Function

    Private Shared Function Side(ByVal request As SiteRequest) As String
        Return If(request.Value("buy_sell") = "K", "買", "売")
    End Function

    Private Shared Function Quantity(ByVal text As String) As Long
        Dim value As Long
        Long.TryParse(text.Replace(",", ""), value)
        Return value
    End Function

    ''' <summary>The limit price, or 0 for a market order (in_sasinari_kbn N).</summary>
    Private Shared Function Price(ByVal request As SiteRequest) As Decimal
        If request.Value("in_sasinari_kbn") = "N" Then Return 0D
        Dim value As Decimal
        If Not Decimal.TryParse(request.Value("input_price").Replace(",", ""), value) OrElse value <= 0 Then Return -1D
        Return value
    End Function

    Private Shared Function Accepted(ByVal order As Order) As String
        Return Html("注文受付", "<p class=""msg"">ご注文を受け付けました。</p>", "<p>注文番号：" & order.Id & "</p>")
    End Function
End Class
