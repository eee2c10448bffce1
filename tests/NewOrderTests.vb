''' <summary>The 新規注文 tab of each broker (company ids 1-4) against the brokers' stand-in.</summary>
Public Class NewOrderTests
    Inherits TradingTest

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub SearchFillsTheTab(ByVal companyId As Integer)
        LogIn(companyId)
        Search("6501")
        Assert.Empty(Ui.TakeDialogs())
        ' The other exchange of 東証,名証: 名証 at Rakuten and Matsui is option 2, elsewhere option 1.
        Dim other = If(companyId <= 2, 2, 1)
        Ui.Run(Sub()
                   Assert.Equal({"6501", "日立製作所"}, {form.meigara_code.Text, form.meigaramei.Text})
                   Assert.True(form.marketCd_Option(0).Checked)
                   Assert.True(form.marketCd_Option(0).Enabled And form.marketCd_Option(other).Enabled)
                   Assert.False(form.marketCd_Option(3 - other).Enabled)
                   ' The six kakaku boxes, rows 0 to 5, are checked in index order, ending with
                   ' the change +50 and the 1,234,500 in row 5.
                   Assert.Equal({Yen(4000), Yen(4100), Yen(3950), Yen(4050, True), "+50", "1,234,500"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   ' Asks from the highest down to row 7, bids from row 8; Matsui's page has five levels of each.
                   Assert.Equal(If(companyId = 2, {"", "", ""}, {"700", Yen(4130, True), ""}), {form.uri_Text(0).Text, form.kehaine_Text(0).Text, form.kai_Text(0).Text})
                   ' Rows 7 and 8 hold the best ask and best bid at every broker, whatever the
                   ' depth of the page.
                   Assert.Equal({"300", Yen(4060, True), ""}, {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kai_Text(7).Text})
                   Assert.Equal({"", Yen(4050, True), "200"}, {form.uri_Text(8).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                   Assert.Equal(If(companyId = 2, {"", "", ""}, {"", Yen(3980, True), "600"}), {form.uri_Text(15).Text, form.kehaine_Text(15).Text, form.kai_Text(15).Text})
                   Assert.Equal("100 株", form.tangen_Label.Text)
                   Assert.Equal(Yen(3350) & " 円 ～　" & Yen(4750) & " 円", form.nehaba_Label.Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
               End Sub)
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub UnknownCodeIsRefusedAndTheBoxEmptied(ByVal companyId As Integer)
        LogIn(companyId)
        Search("9999")
        ' Company 4 names the broker in the dialog title and words the refusal differently from
        ' the others.
        Assert.Equal({If(companyId = 4, "株てくおーと（カブドットコム証券）: 銘柄コードが正しくありません。", "株てくおーと: 銘柄コードが不正です。")}, Ui.TakeDialogs())
        ' The refusal empties both the search box and the code box.
        Assert.Equal({"", ""}, {Text(form.meigara_search_code_Text), Text(form.meigara_code)})
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub RefreshFetchesTheQuoteAgain(ByVal companyId As Integer)
        LogIn(companyId)
        Search("6501")
        WithQuote("6501", 4070, 70, Sub() Harness.Click(form.refresh_Command))
        ' After the refresh, the code stays 6501 while row 3 shows 4,070 and row 4 the change +70.
        Assert.Equal({"6501", Yen(4070, True), "+70"}, {Text(form.meigara_code), Text(form.kakaku_Text(3)), Text(form.kakaku_Text(4))})
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub LimitAndMarketOrdersArePlacedAndLogged(ByVal companyId As Integer)
        LogIn(companyId)
        Search("6501")
        ' A price of 4000 makes the first order a limit order; the empty price for 7203 below
        ' makes the second a market order, logged with 参考価格 instead of 価格.
        Order(True, "100", "4000")
        Search("7203", deal:=1)
        Ui.Run(Sub()
                   Assert.Equal("トヨタ自動車", form.meigaramei.Text)
                   ' After the search with deal 1, the buying power shown is 30,000,000 円 at
                   ' companies 2 and 3 and 10,000,000 円 at 1 and 4; at company 3, accountCd option
                   ' 0 must also be checked.
                   Assert.Equal(If(companyId = 2 Or companyId = 3, "30,000,000 円", "10,000,000 円"), form.yoryoku_Label.Text)
                   If companyId = 3 Then Assert.True(form.accountCd_Option(0).Checked)
               End Sub)
        Order(False, "200", "")
        ' One confirmation per order, both with the same text.
        Assert.Equal({"株てくおーと: 新規注文を発注しますか？", "株てくおーと: 新規注文を発注しますか？"}, Ui.TakeDialogs())
        Dim log = Logged()
        ' Log lines follow the order of placement: the 6501 buy first, the 7203 margin sell
        ' second.
        Assert.Equal(2, log.Length)
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：現物買い,価格：4000,株数：100,市場区分：東証,銘柄コード：6501,", log(0))
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：信用売り,参考価格：2520,株数：200,", log(1))
        Assert.All(log, Sub(l) Assert.EndsWith(",注文を受け付けました。", l))
        Assert.Empty(Logged("ERROR"))
        ' The stand-in holds both.
        Orders()
        ' Each OrderRow call gives column and value pairs; the test treats -1 as no matching row,
        ' so NotEqual(-1) means the broker's list holds the order.
        Assert.NotEqual(-1, OrderRow(3, "6501", 5, Deal("現物", "買"), 7, "100", 8, Yen(4000)))
        Orders(margin:=True)
        Assert.NotEqual(-1, OrderRow(3, "7203", 5, Deal("信新", "売"), 7, "200", 8, "成行"))
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub WrongTradingPasswordIsLoggedAsAnError(ByVal companyId As Integer)
        LogIn(companyId)
        ' DealPassWord_Text is indexed from 0, so company id n uses box n - 1.
        Ui.Run(Sub() form.DealPassWord_Text(companyId - 1).Text = "wrong")
        Search("6501")
        Order(True, "700", "3900")
        Assert.Empty(Logged())
        ' The array is indexed by companyId itself, so entries 1 to 4 hold each broker's message
        ' for the refused order.
        Dim message = {"", "注文が受け付けられませんでした。", "取引暗証番号が正しくありません。", "取引暗証番号が正しくありません。", "取引パスワードが正しくありません。"}(companyId)
        Assert.EndsWith(",新規注文," & message, Assert.Single(Logged("ERROR")))
        Orders()
        ' No row with 6501 and 700 may exist: the refused order must not reach the broker's list.
        Assert.Equal(-1, OrderRow(3, "6501", 7, "700"))
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub FuturesSearchFillsTheTabAndAnOrderIsPlaced(ByVal companyId As Integer)
        LogIn(companyId)
        Search("1005", deal:=2)
        Assert.Empty(Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.Matches("^日経２２５ミニ（" & Month() & "月）$", form.meigaramei.Text)
                   ' Nomura (id 3) shows the change 100 without a plus sign.
                   Assert.Equal({Yen(38000, True), Yen(38200, True), Yen(37900, True), Yen(38100, True), If(companyId = 3, "100", "+100"), Yen(45000, True)}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   ' Nomura's futures board has prices without quantities.
                   Assert.Equal(If(companyId = 3, {"", "38105", "38100", ""}, {"12", "38,105", "38,100", "15"}), {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                   Assert.Equal({"1 枚", "10,000,000 円"}, {form.tangen_Label.Text, form.yoryoku_Label.Text})
                   ' The price range is not checked at Nomura, and only company 4 fills deal_Frame
                   ' with the build and sell counts.
                   If companyId <> 3 Then Assert.Equal("34,300 円 ～　41,900 円", form.nehaba_Label.Text)
                   If companyId = 4 Then Assert.StartsWith("売買条件　　【　買建：1枚　売建：0枚　最終日：", form.deal_Frame.Text)
               End Sub)
        Order(True, "1", "38000")
        ' Futures are logged with 枚数 where stocks use 株数.
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：先物買い,価格：38000,枚数：1,", Assert.Single(Logged()))
        Assert.Empty(Logged("ERROR"))
    End Sub

    <Fact>
    Public Sub RakutenFuturesStopOrderIsPlaced()
        LogIn(1)
        Search("1005", deal:=2)
        ' Answering Yes to the stop question relabels option 0 as 逆指値, as the next assertion
        ' shows.
        PickPriceKind(form._marketOrderKbn_Option_0, DialogResult.Yes)
        Assert.Equal("逆指値", Text(form._marketOrderKbn_Option_0))
        ' A buy stop above the last price (38100), a market order once it is reached.
        Order(True, "1", "38500")
        Assert.Equal({"株てくおーと: 逆指値の指定をしますか？", "株てくおーと: 新規注文を発注しますか？"}, Ui.TakeDialogs())
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：先物買い,価格：38500,枚数：1,", Assert.Single(Logged()))
        Orders(futures:=True)
        ' The stop order is listed as a market order, 成行, with status 待機中, and its detail page,
        ' opened from column 0, gives the 38500 trigger.
        Dim row = OrderRow(3, "1005", 5, "先新:買", 7, "1", 8, "成行")
        Assert.Equal("待機中", Cell(form.MSFlexGrid1, row, 2))
        Assert.Contains("逆指値条件:38500円以上で成行<br>", Page(Cell(form.MSFlexGrid1, row, 0)))
    End Sub

    <Fact>
    Public Sub RakutenFuturesWLimitOrderIsPlaced()
        LogIn(1)
        Search("1006", deal:=2)
        ' Not a stop; a W-limit; no market order after the target.
        PickPriceKind(form._marketOrderKbn_Option_0, DialogResult.No, DialogResult.Yes, DialogResult.No)
        Assert.Equal("Ｗ指値", Text(form._marketOrderKbn_Option_0))
        ' A buy limit below the last price, replaced by a buy at 38500 once the price reaches it.
        Ui.Run(Sub() form.wmarketOrderPrice_Text.Text = "38500")
        Order(True, "2", "37900")
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：先物買い,価格：37900,枚数：2,", Assert.Single(Logged()))
        Orders(futures:=True)
        Dim row = OrderRow(3, "1006", 5, "先新:買", 7, "2", 8, "37900")
        Assert.Equal("執行待", Cell(form.MSFlexGrid1, row, 2))
        Dim detail = Page(Cell(form.MSFlexGrid1, row, 0))
        Assert.Contains("注文区分:逆指値付通常注文<br>", detail)
        ' The detail gives the order kind 逆指値付通常注文 and the condition that at 38500 or above the
        ' order becomes a buy at 38500.
        Assert.Contains("逆指値条件:38500円以上で38500円<br>", detail)
    End Sub

    <Fact>
    Public Sub KabuComExpiredSessionShowsTheSiteMessage()
        LogIn(4)
        ' subLogout4 is called by reflection so the site's session ends while the form still holds
        ' its login.
        Harness.Invoke(form, "subLogout4")
        Search("6501")
        Assert.Equal({"株てくおーと（カブドットコム証券）: ログインの有効期限が切れました。再度ログインしてください。"}, Ui.TakeDialogs())
        ' The expired session shows the site's own message and empties the search box.
        Assert.Equal("", Text(form.meigara_search_code_Text))
    End Sub

    <Fact>
    Public Sub KabuComExpiredSessionLogsInAgainDuringAutoTrading()
        LogIn(4)
        Harness.Invoke(form, "subLogout4")
        Ui.Run(Sub()
                   ' Both fields are set on the form's thread before the search; with them True
                   ' the expired session logs in again without any dialog.
                   Harness.SetField(form, "TimerAction", True)
                   Harness.SetField(form, "AutoDealMsgControl", True)
               End Sub)
        Search("6501")
        Assert.Empty(Ui.TakeDialogs())
        Assert.True(CBool(Harness.Field(form, "LoginSuccess")))
        ' A second search then works on the renewed session and fills the name.
        Search("6501")
        Assert.Equal("日立製作所", Text(form.meigaramei))
    End Sub
End Class
