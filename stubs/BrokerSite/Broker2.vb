''' <summary>
''' Company id 2's pages (松井証券), in Shift_JIS with upper-case tags, the shapes that its scrapers
''' parse. Links and form actions are paths below the broker's base (the program's basedir). After
''' the login every page wants the session cookie and the session's attrSrcKey (query or form);
''' without them it answers with the login page and no data. Orders, repays and cancels go
''' input → confirm (the trading password) → result; the order in progress is kept in the session.
''' </summary>
Public Class Broker2
    Inherits Broker

    Private Const PasswordField As String = "orderPwd"
    Private Const ErrorStart As String = "<FONT color=""#FF0000"">"
    ''' <summary>The contract month (yyyyMM) of each futures order, by order id.</summary>
    Private ReadOnly contractOf As New Dictionary(Of Integer, String)

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 2)
    End Sub

    Public Overrides ReadOnly Property Encoding As System.Text.Encoding
        Get
            Return System.Text.Encoding.GetEncoding("Shift_JIS")
        End Get
    End Property

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Select Case request.Path
            Case "/", "/login"
                If request.Method = "POST" Then Return Login(request)
                Return LoginPage("")
            Case "/logout"
                Site.EndSession(request.Session)
                Return Html("ログアウト", "<B>ログアウトしました。</B>")
        End Select
        If request.Session Is Nothing OrElse request.Value("attrSrcKey") <> request.Session.Values("key") Then
            Return LoginPage("セッションが切れました。再度ログインしてください。")
        End If
        Dim key = request.Session.Values("key")
        Select Case request.Path
            Case "/home"
                Return Home(key)
            Case "/yoryoku"
                Return Yoryoku()
            Case "/order/new"
                Return NewOrder(request.Value("dscrCD"), request.Value("tradeKind") = "1", key)
            Case "/order/confirm", "/position/confirm", "/future/confirm"
                Return Confirm(request, key)
            Case "/order/commit", "/position/commit", "/order/cancel/commit", "/future/commit"
                Return Commit(request)
            Case "/future/list"
                Return Contracts(key)
            Case "/future/new"
                Return FutureOrder(request.Value("code"), request.Value("month"), key)
            Case "/position"
                Return Positions(request.Value("kind"), request.Value("account"), key)
            Case "/position/repay"
                Return Repay(request.Value("kind"), request.Value("id"), key)
            Case "/orders"
                Return Orders(request.Value("status"), request.Value("sort"), request.Value("dscrCD"), request.Value("ft") = "1", key)
            Case "/order/cancel"
                Return CancelForm(request.Value("orderNo"), key)
        End Select
        Return Nothing
    End Function

    ' ---- login ----

    Private Function LoginPage(ByVal message As String) As String
        Return Html("ログイン",
            If(message = "", "", ErrorStart & message & "</FONT>" & vbLf) &
            "<FORM method=""post"" action=""/login"">" & vbLf &
            "ログインID<INPUT type=""text"" name=""clientCD"" value="""">" & vbLf &
            "パスワード<INPUT type=""password"" name=""passwd"" value="""">" & vbLf &
            "<INPUT type=""submit"" value=""ログイン"">" & vbLf &
            "</FORM>")
    End Function

    Private Function Login(ByVal request As SiteRequest) As String
        If Not Site.CheckLogin(request.Value("clientCD"), request.Value("passwd")) Then
            Return LoginPage("ログインIDまたはパスワードが正しくありません。")
        End If
        Dim session = request.StartSession(Site)
        session.Values("key") = Site.Token(12)
        Return Home(session.Values("key"))
    End Function

    ''' <summary>The page after the login: the business date and the menu, whose links carry attrSrcKey.</summary>
    Private Function Home(ByVal key As String) As String
        Dim sb As New StringBuilder()
        sb.Append("<time date-time=""" & Date.Now.ToString("yyyy/MM/dd HH:mm", Globalization.CultureInfo.InvariantCulture) & """>" & Date.Now.ToString("yyyy年M月d日", Globalization.CultureInfo.InvariantCulture) & "</time>" & vbLf)
        sb.Append("<TABLE>" & vbLf)
        For Each item In {"home|ホーム", "yoryoku|余力", "orders|注文照会", "position?kind=0&account=1|残高照会"}
            Dim parts = item.Split("|"c)
            sb.Append("<TR>" & vbLf & "<TD valign=""top""><A href=""/" & parts(0) & If(parts(0).Contains("?"), "&", "?") & "attrSrcKey=" & key & """>" & parts(1) & "</A></TD>" & vbLf & "</TR>" & vbLf)
        Next
        sb.Append("</TABLE>")
        Return Html("ホーム", sb.ToString())
    End Function

    ' ---- buying power ----

    Private Function Yoryoku() As String
        Return Html("余力",
            "<TABLE>" & vbLf &
            "<TR><TD><TABLE><TR><TD><FONT size=""-1"">現物買付余力</FONT></TD>" & vbLf &
            "<TD align=""right"">" & Money(Account.BuyingPower) & "円</TD></TR></TABLE></TD></TR>" & vbLf &
            "<TR><TD><TABLE><TR><TD><FONT size=""-1"">信用新規建余力</FONT></TD>" & vbLf &
            "<TD align=""right"">" & Money(Account.BuyingPower * 3D) & "円</TD></TR></TABLE></TD></TR>" & vbLf &
            "<TR><TD>証拠金余力</TD>" & vbLf &
            "<TD align=""right"">" & Money(Account.BuyingPower) & "円</TD></TR>" & vbLf &
            "</TABLE>")
    End Function

    ' ---- new order ----

    Private Function NewOrder(ByVal code As String, ByVal margin As Boolean, ByVal key As String) As String
        Dim quote = Site.Market.Find(code)
        If quote Is Nothing Then Return Html("株式注文", ErrorStart & "銘柄コードが正しくありません。</FONT>")
        Return Html("株式注文",
            "<FORM name=""form"" method=""post"" action=""/order/confirm?attrSrcKey=" & key & """>" & vbLf &
            Hidden("commitFlg", "0") & Hidden("dscrCD", quote.Code) & Hidden("conditionKbn", If(margin, "1", "0")) &
            Issue(quote) &
            "</FORM>")
    End Function

    ''' <summary>Name, markets and the quote block as subGetKabuka2 reads it (規制情報 last).</summary>
    Private Function Issue(ByVal quote As Quote) As String
        Dim sb As New StringBuilder()
        sb.Append("<TABLE>" & vbLf & "<TR>" & vbLf & "<TD><B><FONT size=""+2"">" & quote.Name & "</FONT></B></TD>" & vbLf & "</TR>" & vbLf & "</TABLE>" & vbLf)
        sb.Append("<SELECT name=""marketCDInfo"">" & vbLf)
        Dim first = True
        For Each m In quote.Markets
            sb.Append("<OPTION value=""" & MarketCd(m) & """" & If(first, " selected", "") & ">" & m & "</OPTION>" & vbLf)
            first = False
        Next
        sb.Append("</SELECT>" & vbLf & "<TABLE>" & vbLf)
        sb.Append(Label("現在値") & "<TD>" & Money(quote.Price) & "〔15:00〕<BR>" & Signed(quote.Change) & "</TD>" & vbLf)
        sb.Append(Label("始値") & Cell(Money(quote.Open) & "円"))
        sb.Append(Label("高値") & Cell(Money(quote.High) & "円"))
        sb.Append(Label("安値") & Cell(Money(quote.Low) & "円"))
        sb.Append(Label("出来高") & Cell(Money(quote.Volume) & "株"))
        Dim ask = quote.Asks.FirstOrDefault()
        Dim bid = quote.Bids.FirstOrDefault()
        sb.Append(Label("売気配値") & "<TD><FONT><B>" & If(ask Is Nothing, "", Money(ask.Price) & "円-" & Money(ask.Quantity) & "株") & "</B></FONT></TD>" & vbLf)
        sb.Append(Label("買気配値") & "<TD><FONT><B>" & If(bid Is Nothing, "", Money(bid.Price) & "円-" & Money(bid.Quantity) & "株") & "</B></FONT></TD>" & vbLf)
        sb.Append(Label("売買単位") & Cell(quote.Unit & "株"))
        sb.Append(Label("値幅上限") & Cell(Money(quote.LimitHigh) & "円"))
        sb.Append(Label("値幅下限") & Cell(Money(quote.LimitLow) & "円"))
        sb.Append("<TR><TH colspan=""2""><FONT size=""-1"">規制情報</FONT></TH></TR>" & vbLf & "<TR>" & vbLf & "<TD colspan=""2""></TD>" & vbLf & "</TR>" & vbLf)
        sb.Append("</TABLE>" & vbLf)
        Return sb.ToString()
    End Function

    ' ---- confirm and commit ----

    ''' <summary>
    ''' Checks the input, keeps it in the session and shows the confirm page: the same hidden fields
    ''' with commitFlg 1, and the trading password.
    ''' </summary>
    Private Function Confirm(ByVal request As SiteRequest, ByVal key As String) As String
        Dim f = request.Form
        Dim summary As String
        Dim names As String()
        If request.Path = "/order/confirm" Then
            Dim quote = Site.Market.Find(f("dscrCD"))
            If quote Is Nothing Then Return Html("注文確認", ErrorStart & "銘柄コードが正しくありません。</FONT>")
            summary = quote.Name & "　" & OrderKind(f) & "　" & f("orderNominal") & "株　" & If(f("orderNari") = "1", "成行", f("orderPrc") & "円")
            names = {"dscrCD", "conditionKbn"}
        ElseIf request.Path = "/future/confirm" Then
            Dim quote = Site.Market.Find(request.Query("code"))
            If quote Is Nothing Then Return Html("注文確認", ErrorStart & "銘柄が正しくありません。</FONT>")
            summary = quote.Name & "　" & request.Query("month") & "限　" & If(f("tradeKbn") = "123", "買", "売") & "　" & f("orderNominal") & "枚　" & If(f("orderNari") = "1", "成行", f("orderPrice"))
            names = {"conditionKbn"}
            f = New NameValueCollection(f)
            f("code") = request.Query("code")
            f("month") = request.Query("month")
        Else
            Dim holding = RepayHolding(f)
            If holding Is Nothing Then Return Html("返済注文確認", ErrorStart & "返済する建玉がありません。</FONT>")
            Try
                summary = holding.Code & "　" & holding.Kind & "　" & RepayQuantity(f) & "株"
            Catch ex As ArgumentException
                Return Html("返済注文確認", ErrorStart & ex.Message & "</FONT>")
            End Try
            names = {"dscrCD", "spAccKbn", "subGuarantyKbn", "conditionKbn", "refundKbn", "marketCD", "methodKbn", "optionType", "putCallKbn", "contractYear", "contractMonth", "exercisePrice", "secTypeKbn"}
        End If
        request.Session.Values("pending") = request.Path & "|" & ToQuery(f)
        Dim commit = request.Path.Replace("/confirm", "/commit")
        Dim sb As New StringBuilder()
        sb.Append("<FORM name=""form"" method=""post"" action=""" & commit & "?attrSrcKey=" & key & """>" & vbLf)
        sb.Append(Hidden("commitFlg", "1"))
        For Each n In names
            If f(n) IsNot Nothing Then sb.Append(Hidden(n, f(n)))
        Next
        sb.Append("<P>" & summary & "</P>" & vbLf)
        sb.Append("取引暗証番号<INPUT type=""password"" name=""" & PasswordField & """ value="""">" & vbLf & "</FORM>")
        Return Html("注文確認", sb.ToString())
    End Function

    ''' <summary>Places the order kept at the confirm step (or cancels), once the trading password is right.</summary>
    Private Function Commit(ByVal request As SiteRequest) As String
        If Not Site.CheckDealPassword(request.Value(PasswordField)) Then
            Return Html("注文結果", ErrorStart & "取引暗証番号が正しくありません。</FONT>")
        End If
        If request.Path = "/order/cancel/commit" Then
            Dim order As Order = Nothing
            Dim no As Integer
            If Integer.TryParse(request.Value("orderNo"), no) Then order = Account.FindOrder(no)
            If order Is Nothing Then Return Html("取消結果", ErrorStart & "該当する注文がありません。</FONT>")
            Account.Cancel(order)
            Return Html("取消結果", "<B>ご注文の取消を受け付けました。</B>" & vbLf & "<P>注文番号：" & order.Id & "</P>")
        End If
        Dim pending As String = Nothing
        request.Session.Values.TryGetValue("pending", pending)
        request.Session.Values.Remove("pending")
        If pending Is Nothing OrElse Not pending.StartsWith(request.Path.Replace("/commit", "/confirm") & "|") Then
            Return Html("注文結果", ErrorStart & "注文内容が確認されていません。</FONT>")
        End If
        Dim f = HttpUtility.ParseQueryString(pending.Substring(pending.IndexOf("|"c) + 1))
        Try
            Dim placed As Order
            If request.Path = "/future/commit" Then
                placed = Account.PlaceOrder(f("code"), If(f("tradeKbn") = "123", "買", "売"), "先物新規", "先物", Number(f("orderNominal")), Price(f))
                contractOf(placed.Id) = f("month")
            ElseIf request.Path = "/order/commit" Then
                Dim kind = OrderKind(f)
                placed = Account.PlaceOrder(f("dscrCD"), kind.Substring(kind.Length - 1), If(f("tradeKbn") Is Nothing, "現物", "信用新規"), AccountType(f("spAccKbn")), Number(f("orderNominal")), Price(f))
            Else
                Dim holding = RepayHolding(f)
                If holding Is Nothing Then Throw New ArgumentException("返済する建玉がありません。")
                Dim side As String = If(holding.Kind = "現物" OrElse holding.Kind.EndsWith("買"), "売", "買")
                Dim kind = "現物"
                If holding.Kind.StartsWith("先物") Then
                    kind = "先物返済"
                ElseIf holding.Kind <> "現物" Then
                    kind = If(f("orderGen") = "1", If(side = "売", "現引", "現渡"), "信用返済")
                End If
                placed = Account.PlaceRepay(holding, side, kind, RepayQuantity(f), If(f("orderGen") = "1", 0D, Price(f)))
            End If
            Return Html("注文結果", "<B>ご注文を受け付けました。</B>" & vbLf & "<P>注文番号：" & placed.Id & "</P>")
        Catch ex As ArgumentException
            Return Html("注文結果", ErrorStart & ex.Message & "</FONT>")
        End Try
    End Function

    Private Shared Function OrderKind(ByVal f As NameValueCollection) As String
        Select Case f("tradeKbn")
            Case Nothing
                Return "現物買"
            Case "23", "323"
                Return "信用新規買"
            Case Else
                Return "信用新規売"
        End Select
    End Function

    Private Shared Function AccountType(ByVal spAccKbn As String) As String
        Return If(spAccKbn = "2", "一般", "特定")
    End Function

    Private Shared Function Number(ByVal text As String) As Long
        Dim n As Long
        If Not Long.TryParse(If(text, "").Replace(",", ""), n) Then Throw New ArgumentException("数量が正しくありません。")
        Return n
    End Function

    Private Shared Function Price(ByVal f As NameValueCollection) As Decimal
        If f("orderNari") = "1" Then Return 0D
        Dim p As Decimal
        If Not Decimal.TryParse(If(If(f("orderPrc"), f("orderPrice")), "").Replace(",", ""), p) OrElse p <= 0 Then Throw New ArgumentException("注文単価が正しくありません。")
        Return p
    End Function

    ''' <summary>
    ''' The holding a repay form names: marginNo0 for margin, the id of orderNominal_id for futures,
    ''' else the cash holding of the code and account.
    ''' </summary>
    Private Function RepayHolding(ByVal f As NameValueCollection) As Holding
        Dim id As Integer
        If Integer.TryParse(f("marginNo0"), id) Then Return Account.FindHolding(id)
        Dim ft = FutureQuantityKey(f)
        If ft IsNot Nothing Then Return If(Integer.TryParse(ft.Substring("orderNominal_".Length), id), Account.FindHolding(id), Nothing)
        Return Account.Holdings.FirstOrDefault(Function(h) h.Kind = "現物" AndAlso h.Code = f("dscrCD") AndAlso h.AccountType = AccountType(f("spAccKbn")) AndAlso h.Free > 0)
    End Function

    Private Shared Function RepayQuantity(ByVal f As NameValueCollection) As Long
        Dim ft = FutureQuantityKey(f)
        Return Number(If(ft IsNot Nothing, f(ft), If(f("orderNominal"), f("nominal_0"))))
    End Function

    Private Shared Function FutureQuantityKey(ByVal f As NameValueCollection) As String
        Return f.AllKeys.FirstOrDefault(Function(k) k IsNot Nothing AndAlso k.StartsWith("orderNominal_"))
    End Function

    ' ---- holdings and repay ----

    ''' <summary>
    ''' The holdings list: kind 0 cash (9 cells a row), 1 and 2 margin (11 cells), 3 futures (9
    ''' cells); account 0 一般, 1 特定 (futures ignore it). Each row links to its repay page.
    ''' </summary>
    Private Function Positions(ByVal kind As String, ByVal account As String, ByVal key As String) As String
        Dim type = If(account = "0", "一般", "特定")
        Dim cash = kind = "0"
        Dim future = kind = "3"
        Dim sb As New StringBuilder()
        sb.Append("<TABLE border=""1"">" & vbLf & "<TR>" & vbLf)
        For Each h In If(cash, {"売却", "口座", "銘柄", "保有数", "取得単価", "現在値", "評価額", "評価損益", "注文中"}, {"返済", "口座", "銘柄", "売買", "建玉数", "建単価", "建日", "期日", "評価損益", "現在値", "注文中"})
            sb.Append("<TH>" & h & "</TH>" & vbLf)
        Next
        sb.Append("</TR>" & vbLf)
        For Each h In Me.Account.Holdings.Where(Function(x) If(future, x.Kind.StartsWith("先物"), x.AccountType = type AndAlso If(cash, x.Kind = "現物", x.Kind.StartsWith("信用"))))
            Dim quote = Site.Market.Find(h.Code)
            Dim now = If(quote Is Nothing, h.Price, quote.Price)
            Dim profit = (now - h.Price) * h.Quantity * If(h.Kind.EndsWith("売"), -1, 1) * If(future, Multiplier(h.Code), 1)
            sb.Append("<TR>" & vbLf)
            sb.Append(Td("center") & "<A href=""/position/repay?kind=" & kind & "&id=" & h.Id & "&attrSrcKey=" & key & """>" & If(cash, "売却", "返済") & "</A></TD>" & vbLf)
            If future Then
                sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & ProductName(h.Code) & "</B>" & Months()(0).Substring(2, 2) & "年" & Months()(0).Substring(4) & "月限</A></FONT></TD>" & vbLf)
                sb.Append(Td("center") & If(h.Kind = "先物買", "買建", "売建") & "</TD>" & vbLf)
                For Each v In {h.Quantity.ToString(), Plain(h.Price), h.OpenDate.ToString("yyyy/MM/dd"), Plain(profit), Plain(now), h.Ordered.ToString()}
                    sb.Append(Td("right") & v & "</TD>" & vbLf)
                Next
            ElseIf cash Then
                sb.Append(Td("center") & h.AccountType & "</TD>" & vbLf)
                sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & Name(h.Code) & "</B></A></FONT>" & vbLf & "<BR>" & h.Code & "</TD>" & vbLf)
                For Each v In {h.Quantity.ToString(), Plain(h.Price), Plain(now), Plain(now * h.Quantity), Plain(profit), h.Ordered.ToString()}
                    sb.Append(Td("right") & v & "</TD>" & vbLf)
                Next
            Else
                sb.Append(Td("center") & h.AccountType & "</TD>" & vbLf)
                sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & Name(h.Code) & "</B><BR>" & h.Code & "</A></FONT></TD>" & vbLf)
                sb.Append(Td("center") & If(h.Kind = "信用買", "買建", "売建") & "</TD>" & vbLf)
                For Each v In {h.Quantity.ToString(), Plain(h.Price), h.OpenDate.ToString("yyyy/MM/dd"), h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd"), Plain(profit), Plain(now), h.Ordered.ToString()}
                    sb.Append(Td("right") & v & "</TD>" & vbLf)
                Next
            End If
            sb.Append("</TR>" & vbLf)
        Next
        sb.Append("</TABLE>")
        Return Html("残高照会", sb.ToString())
    End Function

    ''' <summary>
    ''' A holding's repay page: the issue and the holding's figures; margin and futures add 返済数
    ''' and 建日, futures the per-lot quantity box (orderNominal_id, MAXDATA) that
    ''' fncGetFtPositionValueNumber reads.
    ''' </summary>
    Private Function Repay(ByVal kind As String, ByVal id As String, ByVal key As String) As String
        Dim n As Integer
        Dim h As Holding = Nothing
        If Integer.TryParse(id, n) Then h = Account.FindHolding(n)
        If h Is Nothing OrElse h.Free <= 0 Then Return Html("返済注文", ErrorStart & "返済可能な数量がありません。</FONT>")
        Dim quote = Site.Market.Find(h.Code)
        Dim spAcc = If(h.AccountType = "一般", "2", "1")
        Dim sb As New StringBuilder()
        sb.Append("<FORM name=""form"" method=""post"" action=""/position/confirm?attrSrcKey=" & key & """>" & vbLf)
        If h.Kind.StartsWith("先物") Then
            Dim month = Months()(0)
            sb.Append(Hidden("commitFlg", "0") & Hidden("optionType", "0") & Hidden("putCallKbn", "0") & Hidden("contractYear", month.Substring(0, 4)) & Hidden("contractMonth", month.Substring(4)) & Hidden("exercisePrice", "0") & Hidden("refundKbn", If(h.Kind = "先物買", "3", "1")) & Hidden("secTypeKbn", "1") & Hidden("conditionKbn", "0"))
            sb.Append(FutureIssue(quote, month, h.Kind))
            sb.Append("<A href=""javascript:btn_down('orderNominal_" & h.Id & "')"">▼</A><SCRIPT>var MAXDATA={value:""" & h.Free & """};</SCRIPT>" & vbLf)
            RepayCount(sb, h)
        ElseIf h.Kind = "現物" Then
            sb.Append(Hidden("commitFlg", "0") & Hidden("dscrCD", h.Code) & Hidden("spAccKbn", spAcc) & Hidden("subGuarantyKbn", "0") & Hidden("conditionKbn", "0"))
            sb.Append(Issue(quote))
            sb.Append("<TABLE>" & vbLf & "<TR>" & vbLf & "<TH>保有数</TH>" & vbLf & "<TH>注文中</TH>" & vbLf & "</TR>" & vbLf & "<TR>" & vbLf)
            sb.Append("<TD>" & h.AccountType & "</TD>" & vbLf & "<TD>" & h.Quantity & "株</TD>" & vbLf & "<TD>" & h.Ordered & "株</TD>" & vbLf & "</TR>" & vbLf & "</TABLE>" & vbLf)
        Else
            sb.Append(Hidden("commitFlg", "0") & Hidden("dscrCD", h.Code) & Hidden("spAccKbn", spAcc) & Hidden("subGuarantyKbn", "0") & Hidden("conditionKbn", "0"))
            sb.Append(Hidden("refundKbn", If(h.Kind = "信用買", "3", "1")) & Hidden("marketCD", MarketCd(quote.Markets(0))) & Hidden("methodKbn", "2"))
            sb.Append(Hidden("marginNo0", h.Id.ToString()) & Hidden(If(kind = "2", "quotOrderValue0", "repayValue0"), h.Free.ToString()) & Hidden("quotAccountCd0", spAcc) & Hidden(If(kind = "2", "chkOrder0", "chkRepay0"), "1"))
            sb.Append(Issue(quote))
            RepayCount(sb, h)
        End If
        sb.Append("</FORM>")
        Return Html("返済注文", sb.ToString())
    End Function

    ''' <summary>The 返済数 block: the free quantity 4 lines below the label, 建日<BR>期日 6 lines below.</summary>
    Private Shared Sub RepayCount(ByVal sb As StringBuilder, ByVal h As Holding)
        sb.Append("<TABLE>" & vbLf & "<TR><TH>返済数</TH>" & vbLf & "<TH>建玉数</TH>" & vbLf & "<TH>建日<BR>期日</TH>" & vbLf & "</TR><TR>" & vbLf)
        sb.Append("<TD>" & h.Free & "</TD>" & vbLf & "<TD>" & h.Quantity & "</TD>" & vbLf & "<TD>" & h.OpenDate.ToString("yyyy/MM/dd") & "<BR>" & h.OpenDate.AddMonths(6).ToString("yyyy/MM/dd") & "</TD>" & vbLf)
        sb.Append("</TR>" & vbLf & "</TABLE>" & vbLf)
    End Sub

    ' ---- futures ----

    ''' <summary>The two nearest quarterly contract months (yyyyMM) whose SQ day has not passed.</summary>
    Private Shared Function Months() As String()
        Dim list As New List(Of String)
        Dim m = New Date(Date.Today.Year, Date.Today.Month, 1)
        Do While list.Count < 2
            If m.Month Mod 3 = 0 AndAlso SqDay(m) >= Date.Today Then list.Add(m.ToString("yyyyMM"))
            m = m.AddMonths(1)
        Loop
        Return list.ToArray()
    End Function

    ''' <summary>The second Friday of a month.</summary>
    Private Shared Function SqDay(ByVal month As Date) As Date
        ' Japanese index futures settle (SQ) on the business day before the second Friday when
        ' that Friday is a holiday, but this stub always gives the calendar's second Friday, so
        ' Months, Contracts and FutureIssue use that date even in such a month.
        Dim d = New Date(month.Year, month.Month, 1)
        Do While d.DayOfWeek <> DayOfWeek.Friday
            d = d.AddDays(1)
        Loop
        Return d.AddDays(7)
    End Function

    Private Shared Function ProductName(ByVal code As String) As String
        Select Case code
            Case "1006"
                Return "日経２２５先物"
            Case "1007"
                Return "ＴＯＰＩＸ先物"
            Case "1008"
                Return "ミニＴＯＰＩＸ"
            Case "1009"
                Return "マザーズ指数先物"
            Case Else
                Return "日経２２５ｍｉｎｉ"
        End Select
    End Function

    Private Shared Function Multiplier(ByVal code As String) As Decimal
        Return If(code = "1006", 1000D, 100D)
    End Function

    ''' <summary>
    ''' The contracts: per product and month a row whose pieces fncGetNK225NewOrder reads (link in
    ''' piece 3, product in 5, SQ day in 6). Products without a quote have no link.
    ''' </summary>
    Private Function Contracts(ByVal key As String) As String
        Dim sb As New StringBuilder()
        sb.Append("<TABLE>" & vbLf)
        For Each code In {"1006", "1005", "1007", "1008", "1009"}
            For Each contract In Months()
                Dim sq = SqDay(Date.ParseExact(contract, "yyyyMM", Globalization.CultureInfo.InvariantCulture)).ToString("yyyy/MM/dd")
                Dim link = If(Site.Market.Find(code) Is Nothing, "<A>", "<A href=""/future/new?code=" & code & "&month=" & contract & "&attrSrcKey=" & key & """>")
                sb.Append("<TR><TD>" & link & "新規</A>" & ProductName(code) & "<BR>" & sq & "</TD></TR>" & vbLf)
            Next
        Next
        sb.Append("</TABLE>")
        Return Html("先物銘柄一覧", sb.ToString())
    End Function

    Private Function FutureOrder(ByVal code As String, ByVal month As String, ByVal key As String) As String
        Dim quote = Site.Market.Find(code)
        If quote Is Nothing OrElse Not Months().Contains(month) Then Return Html("先物注文", ErrorStart & "銘柄が正しくありません。</FONT>")
        Return Html("先物注文",
            "<FORM name=""form"" method=""post"" action=""/future/confirm?code=" & code & "&month=" & month & "&attrSrcKey=" & key & """>" & vbLf &
            Hidden("commitFlg", "0") & Hidden("conditionKbn", "0") &
            FutureIssue(quote, month, "") &
            "</FORM>")
    End Function

    ''' <summary>The futures quote block as subGetKabuka2f reads it: 買建/売建 first, ＳＱ日 last.</summary>
    Private Function FutureIssue(ByVal quote As Quote, ByVal month As String, ByVal kind As String) As String
        Dim held = Function(k As String) Account.Holdings.Where(Function(h) h.Code = quote.Code AndAlso h.Kind = k).Sum(Function(h) h.Quantity)
        Dim sb As New StringBuilder()
        sb.Append("<P>" & ProductName(quote.Code) & "</P>" & vbLf & "<TABLE>" & vbLf)
        sb.Append("<TH>買建</TH><TD>" & held("先物買") & "枚</TD>" & vbLf)
        sb.Append("<TH>売建</TH><TD>" & held("先物売") & "枚</TD>" & vbLf)
        sb.Append(Label("現在値") & "<TD>" & vbLf & "<FONT size=""+1""><B>" & Money(quote.Price) & vbLf & "</B>" & Signed(quote.Change) & "</FONT></TD>" & vbLf & "</TR>" & vbLf)
        sb.Append(Label("始値") & Cell(Money(quote.Open)))
        sb.Append(Label("高値") & Cell(Money(quote.High)))
        sb.Append(Label("安値") & Cell(Money(quote.Low)))
        sb.Append(Label("出来高") & Cell(Money(quote.Volume) & "枚"))
        Dim ask = quote.Asks.FirstOrDefault()
        Dim bid = quote.Bids.FirstOrDefault()
        sb.Append(Label("売気配値") & "<TD><FONT><B>" & If(ask Is Nothing, "", Money(ask.Price) & "-" & ask.Quantity & "枚") & "</B></FONT></TD>" & vbLf)
        sb.Append(Label("買気配値") & "<TD><FONT><B>" & If(bid Is Nothing, "", Money(bid.Price) & "-" & bid.Quantity & "枚") & "</B></FONT></TD>" & vbLf)
        sb.Append(Label("値幅上限") & Cell(Money(quote.LimitHigh)))
        sb.Append(Label("値幅下限") & Cell(Money(quote.LimitLow)))
        sb.Append(Label("売買単位") & Cell(quote.Unit & "枚"))
        sb.Append(Label("ＳＱ日") & Cell(SqDay(Date.ParseExact(month, "yyyyMM", Globalization.CultureInfo.InvariantCulture)).ToString("yyyy/MM/dd")))
        sb.Append("</TABLE>" & vbLf)
        Return sb.ToString()
    End Function

    ' ---- order list and cancel ----

    ''' <summary>
    ''' The order list (stock and margin, or futures with ft=1). Stock rows have 11 cells: cancel
    ''' link, account, name and code, 現物/新規/返済, side, quantity, price, date [time], expiry,
    ''' status, correction; futures rows 10: link, product and month, 新規/返済, side, quantity,
    ''' price, date [time], expiry, status, correction. Status 0 全状態, 1 有効, 4 取消可能 show the
    ''' account's orders; 2 無効 and 3 約定済 none (the stand-in keeps neither).
    ''' </summary>
    Private Function Orders(ByVal status As String, ByVal sort As String, ByVal code As String, ByVal future As Boolean, ByVal key As String) As String
        Dim list As IEnumerable(Of Order) = If(status = "2" OrElse status = "3", New List(Of Order)(), Account.Orders)
        list = list.Where(Function(o) o.Kind.StartsWith("先物") = future)
        If code <> "" Then list = list.Where(Function(o) o.Code = code)
        list = If(sort = "1", list.OrderBy(Function(o) o.Id), list.OrderByDescending(Function(o) o.Id))
        Dim sb As New StringBuilder()
        sb.Append("<TABLE border=""1"">" & vbLf)
        For Each o In list
            sb.Append("<TR>" & vbLf)
            sb.Append(Td("center") & "<A href=""/order/cancel?orderNo=" & o.Id & "&attrSrcKey=" & key & """>取消</A></TD>" & vbLf)
            If future Then
                Dim month As String = Nothing
                If Not contractOf.TryGetValue(o.Id, month) Then month = Months()(0)
                sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & ProductName(o.Code) & "</B>" & month.Substring(2, 2) & "年" & month.Substring(4) & "月限</A></FONT></TD>" & vbLf)
                sb.Append(Td("center") & If(o.Kind = "先物新規", "新規", "返済") & "</TD>" & vbLf)
            Else
                sb.Append(Td("center") & o.AccountType & "</TD>" & vbLf)
                sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & Name(o.Code) & "</B><BR>" & o.Code & "</A></FONT></TD>" & vbLf)
                sb.Append(Td("center") & If(o.Kind = "現物", "現物", If(o.Kind = "信用新規", "新規", "返済")) & "</TD>" & vbLf)
            End If
            sb.Append(Td("center") & "<FONT><B>" & If(o.Kind = "現引" OrElse o.Kind = "現渡", o.Kind, o.Side) & "</B></FONT></TD>" & vbLf)
            sb.Append(Td("right") & o.Quantity & "</TD>" & vbLf)
            sb.Append(Td("right") & If(o.Price = 0, "成行", Money(o.Price)) & "</TD>" & vbLf)
            sb.Append(Td("center") & o.Placed.ToString("yyyy/MM/dd") & "<BR>[" & o.Placed.ToString("HH:mm:ss") & "]</TD>" & vbLf)
            sb.Append(Td("center") & o.Placed.ToString("yyyy/MM/dd") & "</TD>" & vbLf)
            sb.Append(Td("center") & "<FONT size=""-1""><A href=""#""><B>" & o.Status & "</B></A></FONT></TD>" & vbLf)
            sb.Append(Td("center") & "-</TD>" & vbLf)
            sb.Append("</TR>" & vbLf)
        Next
        sb.Append("</TABLE>")
        Return Html("注文照会", sb.ToString())
    End Function

    Private Function CancelForm(ByVal orderNo As String, ByVal key As String) As String
        Dim no As Integer
        Dim order As Order = Nothing
        If Integer.TryParse(orderNo, no) Then order = Account.FindOrder(no)
        If order Is Nothing Then Return Html("注文取消", ErrorStart & "該当する注文がありません。</FONT>")
        Return Html("注文取消",
            "<FORM name=""form"" method=""post"" action=""/order/cancel/commit?attrSrcKey=" & key & """>" & vbLf &
            Hidden("orderNo", order.Id.ToString()) & Hidden("commitFlg", "1") &
            "<P>" & Name(order.Code) & "　" & order.Kind & order.Side & "　" & order.Quantity & "株</P>" & vbLf &
            "取引暗証番号<INPUT type=""password"" name=""" & PasswordField & """ value="""">" & vbLf &
            "</FORM>")
    End Function

    ' ---- markup ----

    ''' <summary>
    ''' A page: title first (the client guesses the charset from the first bytes), a menu that makes
    ''' every page longer than the 50 lines the holdings check wants, then the body.
    ''' </summary>
    Private Shared Function Html(ByVal title As String, ByVal body As String) As String
        Dim sb As New StringBuilder()
        sb.Append("<HTML>" & vbLf & "<HEAD>" & vbLf & "<TITLE>松井証券　" & title & "</TITLE>" & vbLf & "</HEAD>" & vbLf & "<BODY>" & vbLf)
        For Each m In {"株式取引", "信用取引", "先物・オプション", "注文照会", "残高照会", "余力照会", "入出金", "お知らせ", "各種設定", "ヘルプ"}
            sb.Append("<DIV>" & vbLf & "<SPAN>" & m & "</SPAN>" & vbLf & "</DIV>" & vbLf & "<HR>" & vbLf)
        Next
        sb.Append(body & vbLf & "</BODY>" & vbLf & "</HTML>" & vbLf)
        Return sb.ToString()
    End Function

    Private Shared Function Hidden(ByVal name As String, ByVal value As String) As String
        Return "<INPUT type=""hidden"" name=""" & name & """ value=""" & value & """>" & vbLf
    End Function

    Private Shared Function Label(ByVal text As String) As String
        Return "<TR>" & vbLf & "<TH>" & text & "</TH>" & vbLf
    End Function

    Private Shared Function Cell(ByVal text As String) As String
        Return "<TD>" & text & "</TD>" & vbLf & "</TR>" & vbLf
    End Function

    Private Shared Function Td(ByVal align As String) As String
        Return "<TD align=""" & align & """ valign=""middle"">"
    End Function

    Private Function Name(ByVal code As String) As String
        Dim quote = Site.Market.Find(code)
        Return If(quote Is Nothing, code, quote.Name)
    End Function

    Private Shared Function MarketCd(ByVal market As String) As String
        Select Case market
            Case "大証", "大阪"
                Return "2"
            Case "名証"
                Return "5"
            Case "JASDAQ", "ジャスダック"
                Return "9"
            Case Else
                Return "1"
        End Select
    End Function

    Private Shared Function Money(ByVal value As Decimal) As String
        Return value.ToString("#,0.##", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Plain(ByVal value As Decimal) As String
        Return value.ToString("0.##", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Signed(ByVal value As Decimal) As String
        Return value.ToString("+0.##;-0.##;0", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ToQuery(ByVal f As NameValueCollection) As String
        Return String.Join("&", f.AllKeys.Where(Function(k) k IsNot Nothing).Select(Function(k) HttpUtility.UrlEncode(k) & "=" & HttpUtility.UrlEncode(f(k))))
    End Function
End Class
