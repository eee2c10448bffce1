''' <summary>The 返済注文 tab of each broker (company ids 1-4) against the brokers' stand-in.</summary>
Public Class RepayTests
    Inherits TradingTest

    ''' <summary>
    ''' For each company, the cash holdings show 6501 on row 2 and 9432 on row 3, and row 4 is
    ''' empty. The holdings file gets one line for each of those two holdings.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub HoldingsAreListedAndWrittenToTheHoldingsFile(ByVal companyId As Integer)
        LogIn(companyId)
        Holdings(0, 1)
        Assert.Empty(Ui.TakeDialogs())
        ' Entry 0 is an unused blank, since the array is indexed by company id. Company 3's path
        ' ends at "id=", so the holding's id follows it.
        Dim page = {"", "/app/StkSell.do", "/position/repay?kind=0", "/gw/stock/sell?id=", "/Members/Trade/KabuSell/SK01101.asp?"}(companyId)
        Assert.StartsWith(Sites.Url(companyId) & page, Cell(form.MSFlexGrid2, 2, 0))
        ' Column 7 is the gain: (4050 − 3800) × 300 = 75000, where 3800 is the cost in the file
        ' line checked below. Company 1 writes it signed, as +75000.
        Assert.Equal({"現物売り", "6501", "日立製作所", "300", "4050", If(companyId = 1, "+75000", "75000")}, Cells(form.MSFlexGrid2, 2, 1, 2, 3, 4, 6, 7))
        Assert.Equal({"9432", "300"}, Cells(form.MSFlexGrid2, 3, 2, 4))
        Assert.Equal("", Cell(form.MSFlexGrid2, 4, 0))
        ' The file name ends with the company id, for example _証券会社_4.txt for company 4.
        Dim lines = File.ReadAllLines(Path.Combine(Harness.AppFolder, "特定口座_持ち株情報_現物_証券会社_" & companyId & ".txt"))
        Assert.Equal(2, lines.Length)
        Assert.StartsWith("6501,日立製作所,3800,300,", lines(0))
    End Sub

    ''' <summary>
    ''' Company 3: after entry 1 of the form's Positionlist gets a quantity of "0", the file is
    ''' written again through position_lst_output. Its last line must still be 9432's.
    ''' </summary>
    <Fact>
    Public Sub HoldingWithoutAQuantityLeavesTheOtherHoldingsInTheFile()
        LogIn(3)
        Holdings(0, 1)
        Dim list = Path.Combine(Harness.AppFolder, "特定口座_持ち株情報_現物_証券会社_3.txt")
        ' Assigning through the array index changes the element held in the form's own array,
        ' whether positionlisttype is a class or a structure.
        Ui.Run(Sub() DirectCast(Harness.Field(form, "Positionlist"), positionlisttype())(1).positionValue = "0")
        Harness.Invoke(form, "position_lst_output", list, "現物売り")
        Assert.StartsWith("9432,", File.ReadAllLines(list).Last())
    End Sub

    ''' <summary>
    ''' A click on the 6501 holding fills the sell panel, and a refresh reads a new quote. A repay
    ''' of 100 at 4100 is then logged, and the new listing shows those 100 as held.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub HoldingOpensThePanelAndItsSellIsPlaced(ByVal companyId As Integer)
        LogIn(companyId)
        Holdings(0, 1)
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Empty(Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal({"6501", "日立製作所", "現物売り", "300", "300 株"}, {form.meigara_code2.Text, form.meigaramei2.Text, form.tradeType2_Label.Text, form.orderValue2_Text.Text, form.stockValue2_Label.Text})
                   Assert.Equal({Yen(4050, True), "300", Yen(4060, True), Yen(4050, True), "200"}, {form.kakaku2_Text(3).Text, form.uri2_Text(7).Text, form.kehaine2_Text(7).Text, form.kehaine2_Text(8).Text, form.kai2_Text(8).Text})
                   ' The price range is 700 either side of 4050: 4050 − 700 = 3350 and 4050 + 700
                   ' = 4750.
                   Assert.Equal(Yen(3350) & " 円 ～　" & Yen(4750) & " 円", form.nehaba2_Label.Text)
               End Sub)
        ' The refresh runs inside WithQuote with 6501 at 4060, so the price box must then show
        ' 4060.
        WithQuote("6501", 4060, 60, Sub() Harness.Click(form.refresh2_Command))
        Assert.Equal(Yen(4060, True), Text(form.kakaku2_Text(3)))
        Repay("100", "4100")
        Dim log = Assert.Single(Logged())
        Assert.Contains(",返済注文,", log)
        Assert.Contains("銘柄コード：6501", log)
        Assert.EndsWith(",注文を受け付けました。", log)
        ' The stand-in holds 100 of the 300 for the order.
        Holdings(0, 1)
        ' Column 4 keeps the 300 owned, and column 5 shows the 100 tied to the repay order.
        Assert.Equal({"300", "100"}, Cells(form.MSFlexGrid2, 2, 4, 5))
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub MarginHoldingIsRepaidByOpenDate(ByVal companyId As Integer)
        LogIn(companyId)
        ' Matsui's case is its 信用売 of 6501 in 特定 (one open date); the others' the 信用買 of 7203 in
        ' 一般, on two dates at Rakuten and Nomura (Rakuten lists them as one row, Nomura as two), one at kabu.com.
        Dim shortSale = companyId = 2
        Dim code = If(shortSale, "6501", "7203")
        Dim price = If(shortSale, 4050, 2520)
        ' The listed quantity is indexed by company id. Company 1 shows 300 on one row that joins
        ' both open dates, and company 3 shows 200 on the first date's row.
        Dim listed = {"", "300", "100", "200", "200"}(companyId)
        Dim dates = If(shortSale, {"2026/11/10"}, If(companyId = 4, New String() {}, {"2026/11/20", "2026/12/01", "全建日"}))
        ' Quantities pair with dates by index: 200 and 100 for the two dates, and their sum of 300
        ' for 全建日. Company 4 has no dates, so the loop below does nothing for it.
        Dim quantities = If(shortSale, {"100"}, {"200", "100", "300"})
        Holdings(1, If(shortSale, 1, 0))
        Assert.Equal({If(shortSale, "返済（買埋）", "返済（売埋）"), code, listed}, Cells(form.MSFlexGrid2, 2, 1, 2, 4))
        Assert.True(File.Exists(Path.Combine(Harness.AppFolder, If(shortSale, "特定口座_持ち株情報_信用売り", "一般口座_持ち株情報_信用買い") & "_証券会社_" & companyId & ".txt")))
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal({code, If(shortSale, "日立製作所", "トヨタ自動車"), If(shortSale, "返済（買埋）", "返済（売埋）"), listed}, {form.meigara_code2.Text, form.meigaramei2.Text, form.tradeType2_Label.Text, form.orderValue2_Text.Text})
                   Assert.Equal({Yen(price, True), Yen(price + If(shortSale, 10, 1), True)}, {form.kakaku2_Text(3).Text, form.kehaine2_Text(7).Text})
                   Assert.Equal(dates, form.OderDay2_Combo.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                   ' Each date gives its quantity; the case repays 100 of 2026/11/20's 200 at Rakuten and
                   ' Nomura, part of one date (Matsui: its one date).
                   form.OderDay2_Combo.SelectedIndex = -1
                   For i = 0 To dates.Length - 1
                       form.OderDay2_Combo.SelectedIndex = i
                       Assert.Equal(quantities(i), form.orderValue2_Text.Text)
                   Next
                   ' The first date is left selected, and the refresh must keep it. Company 4 has
                   ' no dates and stays at -1.
                   If dates.Length > 0 Then form.OderDay2_Combo.SelectedIndex = 0
               End Sub)
        ' The quote rises by 10 for this refresh, for example to 2530 for 7203.
        WithQuote(code, price + 10, 0, Sub() Harness.Click(form.refresh2_Command))
        Ui.Run(Sub()
                   Assert.Equal({code, Yen(price + 10, True)}, {form.meigara_code2.Text, form.kakaku2_Text(3).Text})
                   Assert.Equal(If(dates.Length = 0, -1, 0), form.OderDay2_Combo.SelectedIndex)
               End Sub)
        ' Company 4 repays its whole 200, and the others repay 100.
        Dim repaid = If(companyId = 4, "200", "100")
        Repay(repaid, "")
        Assert.Contains(",返済注文,", Assert.Single(Logged()))
        Assert.EndsWith(",注文を受け付けました。", Logged()(0))
        ' The stand-in lists the typed quantity and holds it (Nomura: on 2026/11/20's row).
        Orders(margin:=True)
        Assert.NotEqual(-1, OrderRow(3, code, 7, repaid))
        Holdings(1, If(shortSale, 1, 0))
        ' Column 5 must now hold exactly the quantity repaid.
        Assert.Equal({listed, repaid}, Cells(form.MSFlexGrid2, 2, 4, 5))
        ' Company 3's second date is row 3, and nothing of it may be held.
        If companyId = 3 Then Assert.Equal("0", Cell(form.MSFlexGrid2, 3, 5))
        Ui.TakeDialogs()
        ClickRow(form.MSFlexGrid2, 2)
        ' Rakuten and Nomura keep the rest of 2026/11/20 free; elsewhere a click says nothing is left.
        If companyId = 1 OrElse companyId = 3 Then
            Ui.Run(Sub() form.OderDay2_Combo.SelectedIndex = 0)
            Assert.Equal("100", Text(form.orderValue2_Text))
            Return
        End If
        ' Companies 2 and 4 have nothing left after the repay, so the click only reports the
        ' pending repay and keeps the order button hidden.
        Assert.Equal({"株てくおーと: 返済注文を依頼中です。"}, Ui.TakeDialogs())
        Assert.False(Ui.Run(Function() form.oder2_Command.Visible))
    End Sub

    ''' <summary>
    ''' Company 4 holds 3 lots of 1005 and the others hold 2, none of them held by an order. The
    ''' repay takes every lot, so nothing is left to order afterwards.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub FuturesHoldingIsRepaidThenNothingIsLeft(ByVal companyId As Integer)
        LogIn(companyId)
        Dim lots = If(companyId = 4, "3", "2")
        Holdings(3, 0)
        Assert.Equal({"返済（売埋）", "1005", lots, "0"}, Cells(form.MSFlexGrid2, 2, 1, 2, 4, 5))
        Assert.Matches("^225ミニ\(" & Month() & "月\)$", Cell(form.MSFlexGrid2, 2, 3))
        ' Rakuten asks how many to repay.
        If companyId = 1 Then Ui.Reply(lots)
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal(If(companyId = 1, {"株てくおーと: 売却数量を入力して下さい。"}, New String() {}), Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal({"1005", "返済（売埋）", lots}, {form.meigara_code2.Text, form.tradeType2_Label.Text, form.orderValue2_Text.Text})
                   ' Company 3 shows the change without a sign and the quote without a separator.
                   Assert.Equal({Yen(38100, True), If(companyId = 3, "100", "+100"), If(companyId = 3, "38105", "38,105")}, {form.kakaku2_Text(3).Text, form.kakaku2_Text(4).Text, form.kehaine2_Text(7).Text})
               End Sub)
        Repay(Nothing, "")
        Assert.Contains(",返済注文,", Assert.Single(Logged()))
        Assert.EndsWith(",注文を受け付けました。", Logged()(0))
        Orders(futures:=True)
        ' The order is listed as 先返:売 with 成行 in column 8, as it was placed with an empty price.
        Assert.NotEqual(-1, OrderRow(3, "1005", 5, "先返:売", 7, lots, 8, "成行"))
        ' All lots are held by the order: a click says so (kabu.com's futures list has no held lots).
        If companyId = 4 Then Return
        Holdings(3, 0)
        ' All lots are now held, so both columns show the same count.
        Assert.Equal({lots, lots}, Cells(form.MSFlexGrid2, 2, 4, 5))
        Ui.TakeDialogs()
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal({"株てくおーと: 返済注文を依頼中です。"}, Ui.TakeDialogs())
        Assert.False(Ui.Run(Function() form.oder2_Command.Visible))
    End Sub

    ''' <summary>
    ''' Company 1 buys back the 1 lot of 1006 on row 3 with a W-limit: at 37800, or at 38600 once
    ''' the trigger is met.
    ''' </summary>
    <Fact>
    Public Sub RakutenFuturesWLimitRepayIsPlaced()
        LogIn(1)
        Holdings(3, 0)
        Assert.Equal({"返済（買埋）", "1006", "1"}, Cells(form.MSFlexGrid2, 3, 1, 2, 4))
        Ui.Reply("1")
        ClickRow(form.MSFlexGrid2, 3)
        PickPriceKind(form._marketOrderKbn2_Option_0, DialogResult.Yes, DialogResult.No)
        Assert.Equal("Ｗ指値", Text(form._marketOrderKbn2_Option_0))
        ' Bought back at 37800, or at 38600 once the price rises to it.
        Ui.Run(Sub() form.wmarketOrderPrice2_Text.Text = "38600")
        Repay(Nothing, "37800")
        Assert.Contains(",返済注文,マルチシステム番号：000,取引種別：返済（買埋）,価格：37800,枚数：1,", Assert.Single(Logged()))
        Orders(futures:=True)
        Dim row = OrderRow(3, "1006", 5, "先返:買", 7, "1", 8, "37800")
        ' The order's page, read from the URL in column 0, must state the 38600 trigger condition.
        Assert.Contains("逆指値条件:38600円以上で38600円<br>", Page(Cell(form.MSFlexGrid1, row, 0)))
    End Sub

    ''' <summary>
    ''' Company 4: compared as text, "10,500" sorts below "9,500", but as numbers 10500 is above
    ''' 9500. The parameter built must carry UnderOrOver=2.
    ''' </summary>
    <Fact>
    Public Sub KabuComFuturesWLimitRepayComparesThePricesAsNumbers()
        LogIn(4)
        Ui.Run(Sub()
                   form.marketOrderPrice2_Text.Text = "9,500"
                   form.wmarketOrderPrice2_Text.Text = "10,500"
               End Sub)
        Harness.Invoke(form, "subPositionOderFormSendParm4fw", "")
        Assert.Contains("&wSashineViewModel.UnderOrOver=2&", CStr(Harness.Field(form, "sendparm")))
    End Sub

    <Fact>
    Public Sub RakutenFuturesRepayPageWithoutPositionsSplitsNothing()
        LogIn(1)
        ' Arguments are passed as an array so that a ByRef parameter's new value can be read back
        ' from args(1) after Invoke.
        Dim args As Object() = {"<html><body>エラーが発生しました。</body></html>", "3"}
        ' A page without positions gives 0, leaves the second argument at "3" and leaves
        ' PaymentDivision False.
        Assert.Equal(0, Harness.Invoke(form, "fncGetRepaymentNo", args))
        Assert.Equal("3", args(1))
        Assert.False(Harness.Field(form, "PaymentDivision"))
    End Sub

    ''' <summary>
    ''' Company 2: an empty quantity still asks the confirmation question. The order is then
    ''' refused, so only the ERROR log gets a line.
    ''' </summary>
    <Fact>
    Public Sub MatsuiRepayWithoutAQuantityIsRefused()
        LogIn(2)
        Holdings(0, 1)
        ClickRow(form.MSFlexGrid2, 2)
        Ui.TakeDialogs()
        Repay("", "4100")
        Assert.Equal({"株てくおーと: 返済注文を発注しますか？"}, Ui.TakeDialogs())
        Assert.Empty(Logged())
        Assert.EndsWith(",返済注文,数量が正しくありません。", Assert.Single(Logged("ERROR")))
    End Sub

    <Fact>
    Public Sub KabuComClickOnAScrolledHoldingOpensThatHolding()
        LogIn(4)
        Holdings(0, 0)
        Ui.Run(Sub() form.VScroll2.Value = 1)
        ' Setting Value alone does not raise Scroll, so the handler is called directly with an
        ' EndScroll event at 1.
        Harness.Invoke(form, "VScroll2_Scroll", form.VScroll2, New ScrollEventArgs(ScrollEventType.EndScroll, 1))
        ' After the scroll, row 2 shows the next holding with 200, and the click must open that
        ' holding rather than the first one.
        Assert.Equal("200", Cell(form.MSFlexGrid2, 2, 4))
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal({"200", "200 株"}, {Text(form.orderValue2_Text), Text(form.stockValue2_Label)})
    End Sub

    ''' <summary>
    ''' Company 4: the 現引 of a 100-share margin holding of 6501 takes the whole quantity. It is
    ''' listed with 現引き in column 5 and can then be cancelled from the order grid.
    ''' </summary>
    <Fact>
    Public Sub KabuComReceiptOrderTakesTheWholeMarginHolding()
        LogIn(4)
        Holdings(2, 1)
        Assert.Equal({"返済（現引）", "6501", "100"}, Cells(form.MSFlexGrid2, 2, 1, 2, 4))
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal("返済（現引）", Text(form.tradeType2_Label))
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", Assert.Single(Logged()))
        Orders(margin:=True)
        Dim row = OrderRow(5, "現引き")
        Assert.Equal({"6501", "特定", "100"}, Cells(form.MSFlexGrid1, row, 3, 6, 7))
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Assert.Contains(",取消注文,", Logged().Last())
    End Sub
End Class
