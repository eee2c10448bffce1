''' <summary>The 注文照会・取消 tab of each broker (company ids 1-4) against the brokers' stand-in.</summary>
Public Class OrderListTests
    Inherits TradingTest

    ''' <summary>
    ''' Each case places a new margin sell of 400 shares of 6501 at 4500 for one company. It then
    ''' checks the row the order grid shows, and checks that each of that company's filters hides
    ''' the order.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub SearchListsTheOrderAndFollowsTheFilters(ByVal companyId As Integer)
        LogIn(companyId)
        Search("6501", deal:=1)
        ' Option 1 puts the order in the 特定 account. The row check still expects 一般 for company 3,
        ' as the comment above that check says.
        Ui.Run(Sub() form.accountCd_Option(1).Checked = True)
        Order(False, "400", "4500")
        Orders(margin:=True)
        ' OrderRow takes pairs of column and value: column 3 holds the code and column 7 the
        ' quantity. It gives -1 when no row matches, and the filter loop below relies on that.
        Dim row = OrderRow(3, "6501", 7, "400")
        ' The path array is indexed by company id, so entry 0 is a blank that is never used. For
        ' company 2, column 0 must start with Sites.Url(2) & "/order/cancel?orderNo=".
        Assert.StartsWith(Sites.Url(companyId) & {"", "/app/MgnCancel.do", "/order/cancel?orderNo=", "/gw/order/cancel?id=", "/Members/Trade/MarginEdit/ME01101.asp?OrderId="}(companyId), Cell(form.MSFlexGrid1, row, 0))
        ' Nomura's tab locks a margin order to its margin account, 一般.
        Assert.Equal({"執行待", "6501", "日立製作所", Deal("信新", "売"), If(companyId = 3, "一般", "特定"), "400", Yen(4500)}, Cells(form.MSFlexGrid1, row, 2, 3, 4, 5, 6, 7, 8))
        ' Company 3 gets an empty array from FiltersLeavingItOut, so its case checks only the
        ' listing.
        For Each hide In FiltersLeavingItOut()
            ' Each pass lists the orders again, sets one filter on the UI thread and searches
            ' through search3_Command. The order must then be missing from the grid.
            Orders(margin:=True)
            Ui.Run(hide)
            Harness.Click(form.search3_Command)
            Assert.Equal(-1, OrderRow(3, "6501", 7, "400"))
        Next
    End Sub

    ''' <summary>Filters of this broker's list that leave out a new margin order of 6501 in the 特定 account (Nomura's list has none).</summary>
    Private Function FiltersLeavingItOut() As Action()
        ' Each Action sets one control of the form and nothing else. The caller runs it through
        ' Ui.Run so that the change happens on the UI thread.
        Select Case companyId
            Case 1 : Return {Sub() form.accountCd3_Combo.SelectedIndex = 0, Sub() form.Deal3_Combo.SelectedIndex = 3}
            Case 2 : Return {Sub() form.meigara_search_code3_Text.Text = "7203", Sub() form.Status3_Combo.SelectedIndex = 3}
            Case 4 : Return {Sub() form.Deal34_Combo.SelectedIndex = 0, Sub() form.Status3_Combo.SelectedIndex = 3}
            Case Else : Return {}
        End Select
    End Function

    ''' <summary>
    ''' A cash buy of 500 at 3900 is placed in 特定, and its row is clicked. The confirmation is
    ''' answered yes, so the cancel must be logged and the order must leave the grid.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub ClickOnAnOrderCancelsItAfterConfirmation(ByVal companyId As Integer)
        LogIn(companyId)
        Search("6501")
        Ui.Run(Sub() form.accountCd_Option(1).Checked = True)
        Order(True, "500", "3900")
        Orders()
        Dim row = OrderRow(3, "6501", 7, "500")
        Assert.Equal({Deal("現物", "買"), "特定", Yen(3900)}, Cells(form.MSFlexGrid1, row, 5, 6, 8))
        ' Dialogs already raised are drained first, so Assert.Single below sees only the question
        ' that the row click raises.
        Ui.TakeDialogs()
        ' The yes answer is set before the click, because the question comes up while ClickRow
        ' runs.
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Dim confirmation = Assert.Single(Ui.TakeDialogs())
        ' Company 4 alone asks 注文を取り消しますか？, and the others ask 取り消しますか？.
        Assert.StartsWith(If(companyId = 4, "株てくおーと: 注文を取り消しますか？", "株てくおーと: 取り消しますか？"), confirmation)
        Assert.Contains("銘柄コード：6501", confirmation)
        ' The last logged line records every field of the cancelled order, with multi-system
        ' number 000, and it ends with the acceptance message.
        Dim log = Logged().Last()
        Assert.Contains(",取消注文,マルチシステム番号：000,取引種別：取消注文,銘柄コード：6501,銘柄名：日立製作所,取引：" & Deal("現物", "買") & ",口座：特定,注文数：500,注文値：3900,", log)
        Assert.EndsWith(",注文取り消しを受け付けました。", log)
        ' Gone from the stand-in and from the grid, which the program searched again.
        Assert.Equal(-1, OrderRow(3, "6501", 7, "500"))
    End Sub

    ''' <summary>
    ''' Row 0 is the header and row 21 the last of the 22 rows read. Clicks on them must raise no
    ''' dialog, change no code in column 3 and write nothing to either log.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub ClickOnTheHeaderOrAnEmptyRowDoesNothing(ByVal companyId As Integer)
        LogIn(companyId)
        Orders()
        Dim codes = Enumerable.Range(0, 22).Select(Function(r) Cell(form.MSFlexGrid1, r, 3)).ToList()
        Ui.TakeDialogs()
        ClickRow(form.MSFlexGrid1, 0)
        ClickRow(form.MSFlexGrid1, 21)
        Assert.Empty(Ui.TakeDialogs())
        Assert.Equal(codes, Enumerable.Range(0, 22).Select(Function(r) Cell(form.MSFlexGrid1, r, 3)))
        ' Both the default log and the ERROR log must stay empty.
        Assert.Empty(Logged().Concat(Logged("ERROR")))
    End Sub

    ''' <summary>
    ''' A futures new sell of 3 lots of 1006 at 38200 is placed. Company 3 lists it as 注文中 and the
    ''' others as 執行待, and the order is then cancelled like a stock order.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub FuturesOrderIsListedAndCancelled(ByVal companyId As Integer)
        LogIn(companyId)
        Search("1006", deal:=2)
        Order(False, "3", "38200")
        Orders(futures:=True)
        Dim row = OrderRow(3, "1006", 7, "3")
        Assert.Equal({If(companyId = 3, "注文中", "執行待"), "先新:売", "先物", Yen(38200)}, Cells(form.MSFlexGrid1, row, 2, 5, 6, 8))
        ' Column 4 names the contract month. If Month() gives "12", the cell must read exactly
        ' 225先物(12月).
        Assert.Matches("^225先物\(" & Month() & "月\)$", Cell(form.MSFlexGrid1, row, 4))
        Ui.TakeDialogs()
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Assert.StartsWith(If(companyId = 4, "株てくおーと: 注文を取り消しますか？", "株てくおーと: 取り消しますか？"), Assert.Single(Ui.TakeDialogs()))
        Assert.Contains(",取消注文,マルチシステム番号：000,取引種別：取消注文,銘柄コード：1006,", Logged().Last())
        Assert.EndsWith(",注文取り消しを受け付けました。", Logged().Last())
        Assert.Equal(-1, OrderRow(3, "1006", 7, "3"))
    End Sub

    ''' <summary>A futures stop order (逆指値注文), or a W-limit order (逆指値付通常注文), cancelled by the keys its kind takes.</summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub RakutenFuturesStopOrWLimitOrderIsCancelled(ByVal wLimit As Boolean)
        ' Only company 1 takes these two futures order kinds.
        LogIn(1)
        Search("1005", deal:=2)
        Dim lots = If(wLimit, "5", "4")
        If wLimit Then
            ' The W-limit kind is reached by answering No, Yes and No to PickPriceKind's
            ' questions, and the plain stop order by a single Yes. The W-limit case sets a trigger
            ' of 37500 and an order price of 38700.
            PickPriceKind(form._marketOrderKbn_Option_0, DialogResult.No, DialogResult.Yes, DialogResult.No)
            Ui.Run(Sub() form.wmarketOrderPrice_Text.Text = "37500")
            Order(False, lots, "38700")
        Else
            PickPriceKind(form._marketOrderKbn_Option_0, DialogResult.Yes)
            Order(False, lots, "37500")
        End If
        Orders(futures:=True)
        ' The match also uses column 5's 先新:売. Since the two cases use 5 and 4 lots, neither case
        ' can match the other's order.
        Dim row = OrderRow(3, "1005", 5, "先新:売", 7, lots)
        ' The stop order is listed as 待機中 and the W-limit order as 執行待.
        Assert.Equal(If(wLimit, "執行待", "待機中"), Cell(form.MSFlexGrid1, row, 2))
        Ui.TakeDialogs()
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Assert.EndsWith(",注文取り消しを受け付けました。", Logged().Last())
        Assert.Equal(-1, OrderRow(3, "1005", 5, "先新:売", 7, lots))
    End Sub

    ''' <summary>
    ''' When the cancel question is answered No, neither log may hold a 取消注文 line, and the order
    ''' must stay on the same row.
    ''' </summary>
    <Fact>
    Public Sub RakutenCancelAnsweredNoLeavesTheOrder()
        LogIn(1)
        Search("7203", deal:=1)
        Order(True, "600", "2450")
        Orders(margin:=True)
        Dim row = OrderRow(3, "7203", 7, "600", 8, "2450")
        ' Order rows start at 2 in this grid, so a missing order (-1) fails here before any click.
        Assert.True(row >= 2)
        Ui.Reply(DialogResult.No)
        ClickRow(form.MSFlexGrid1, row)
        Assert.DoesNotContain(Logged().Concat(Logged("ERROR")), Function(l) l.Contains("取消注文"))
        Assert.Equal(row, OrderRow(3, "7203", 7, "600", 8, "2450"))
    End Sub
End Class
