''' <summary>Issues 4, 5 and 6 for 野村ネット証券 (company id 3): the three trading tabs against the stand-in.</summary>
<Collection("Sequential")>
Public Class Broker3Tests
    Implements IDisposable

    Private ReadOnly form As deal_Form = Session.LoggedIn(3)

    Public Sub Dispose() Implements IDisposable.Dispose
        Harness.Close(form)
        For Each pattern In {"AUTO_DEAL_*", "*持ち株情報*"}
            For Each file In Directory.GetFiles(Harness.AppFolder, pattern)
                IO.File.Delete(file)
            Next
        Next
    End Sub

    ''' <summary>Searches a code on the 新規注文 tab: deal 0 cash, 1 margin, 2 futures.</summary>
    Private Sub Search(ByVal code As String, Optional ByVal deal As Integer = 0)
        Ui.Run(Sub()
                   form.Deal_Option(deal).Checked = True
                   form.meigara_search_code_Text.Text = code
               End Sub)
        Harness.Click(form.search_Command)
    End Sub

    ''' <summary>The lines the program logged today in its AUTO_DEAL_SUCCESS file.</summary>
    Private Function Logged() As String()
        Dim path = IO.Path.Combine(Harness.AppFolder, "AUTO_DEAL_SUCCESS_3_" & Date.Now.ToString("yyyyMMdd") & ".txt")
        Return If(IO.File.Exists(path), IO.File.ReadAllLines(path), New String() {})
    End Function

    <Fact>
    Public Sub CashSearchFillsTheTab()
        Search("6501")
        Ui.Run(Sub()
                   Assert.Equal("6501", form.meigara_code.Text)
                   Assert.Equal("日立製作所", form.meigaramei.Text)
                   Assert.True(form.marketCd_Option(0).Checked)
                   Assert.True(form.marketCd_Option(1).Enabled)
                   Assert.False(form.marketCd_Option(2).Enabled)
                   Assert.Equal({"4,000", "4,100", "3,950", "4050", "+50", "1,234,500"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   Assert.Equal({"700", "4130", ""}, {form.uri_Text(0).Text, form.kehaine_Text(0).Text, form.kai_Text(0).Text})
                   Assert.Equal({"300", "4060", ""}, {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kai_Text(7).Text})
                   Assert.Equal({"", "4050", "200"}, {form.uri_Text(8).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                   Assert.Equal({"", "3980", "600"}, {form.uri_Text(15).Text, form.kehaine_Text(15).Text, form.kai_Text(15).Text})
                   Assert.Equal("100 株", form.tangen_Label.Text)
                   Assert.Equal("3,350 円 ～　4,750 円", form.nehaba_Label.Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
               End Sub)
        Assert.Empty(Ui.TakeDialogs())
    End Sub

    <Fact>
    Public Sub UnknownCodeIsRefusedAndEmptiesTheBox()
        Search("9999")
        Assert.Equal({"株てくおーと: 銘柄コードが不正です。"}, Ui.TakeDialogs())
        Ui.Run(Sub() Assert.Equal("", form.meigara_search_code_Text.Text))
    End Sub
    <Fact>
    Public Sub RefreshShowsTheChangedQuote()
        Search("6501")
        Dim original = IO.File.ReadAllText(Sites.DataFile)
        Try
            IO.File.WriteAllText(Sites.DataFile, original.Replace(vbTab & "4050" & vbTab & "50" & vbTab, vbTab & "4070" & vbTab & "70" & vbTab))
            Harness.Click(form.refresh_Command)
            Ui.Run(Sub() Assert.Equal({"4070", "+70"}, {form.kakaku_Text(3).Text, form.kakaku_Text(4).Text}))
        Finally
            IO.File.WriteAllText(Sites.DataFile, original)
        End Try
    End Sub

    ''' <summary>Enters an order on the searched issue (price "" for a market order) and clicks 注文, answering Yes.</summary>
    Private Sub Order(ByVal buy As Boolean, ByVal quantity As String, ByVal price As String)
        Ui.Run(Sub()
                   form.tradeType_Option(If(buy, 0, 1)).Checked = True
                   form.orderValue_Text.Text = quantity
                   form.marketOrderKbn_Option(If(price = "", 1, 0)).Checked = True
                   form.marketOrderPrice_Text.Text = price
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
    End Sub

    <Fact>
    Public Sub CashLimitOrderIsPlacedAndLogged()
        Search("6501")
        Order(True, "200", "4010")
        Assert.Equal({"株てくおーと: 新規注文を発注しますか？"}, Ui.TakeDialogs())
        Dim line = Assert.Single(Logged())
        Assert.Contains(",新規注文,", line)
        Assert.Contains("6501", line)
        Assert.EndsWith(",注文を受け付けました。", line)
    End Sub

    <Fact>
    Public Sub MarginMarketOrderIsPlacedAndLogged()
        Search("7203", deal:=1)
        Ui.Run(Sub()
                   Assert.Equal("トヨタ自動車", form.meigaramei.Text)
                   Assert.True(form.accountCd_Option(0).Checked)
                   Assert.Equal("30,000,000 円", form.yoryoku_Label.Text)
               End Sub)
        Order(False, "300", "")
        Dim line = Assert.Single(Logged())
        Assert.Contains("信用売り", line)
        Assert.EndsWith(",注文を受け付けました。", line)
    End Sub

    <Fact>
    Public Sub WrongTradingPasswordIsLoggedAsAnError()
        Ui.Run(Sub() form.DealPassWord_Text(2).Text = "wrong")
        Search("6501")
        Order(True, "100", "4000")
        Assert.Empty(Logged())
        Dim errors = IO.File.ReadAllLines(IO.Path.Combine(Harness.AppFolder, "AUTO_DEAL_ERROR_3_" & Date.Now.ToString("yyyyMMdd") & ".txt"))
        Assert.EndsWith(",新規注文,取引暗証番号が正しくありません。", Assert.Single(errors))
    End Sub

    ''' <summary>The text of a grid cell.</summary>
    Private Function Cell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal col As Integer) As String
        Return Ui.Run(Function()
                          grid.Row = row
                          grid.Col = col
                          Return grid.Text
                      End Function)
    End Function

    ''' <summary>A left mouse press in the middle of a grid cell.</summary>
    Private Sub ClickCell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal col As Integer)
        Dim p = Ui.Run(Function() New Drawing.Point(
            Enumerable.Range(0, col).Sum(Function(i) grid.get_ColWidth(i) \ 15) + grid.get_ColWidth(col) \ 30,
            Enumerable.Range(0, row).Sum(Function(i) grid.get_RowHeight(i) \ 15) + grid.get_RowHeight(row) \ 30))
        Harness.MouseDown(grid, MouseButtons.Left, p.X, p.Y)
    End Sub

    ''' <summary>Searches the 返済注文 tab: deal 0 cash, 1 margin repay, 2 現引/現渡, 3 futures; account 0 一般, 1 特定.</summary>
    Private Sub SearchHoldings(ByVal deal As Integer, Optional ByVal account As Integer = 0)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 1
                   form.Deal2_Option(deal).Checked = True
                   form.accountCd2_Combo.SelectedIndex = account
               End Sub)
        Harness.Click(form.search2_Command)
    End Sub

    ''' <summary>Enters a repay order on the open panel (price "" for a market order) and clicks 注文, answering Yes.</summary>
    Private Sub Repay(ByVal quantity As String, ByVal price As String)
        Ui.Run(Sub()
                   form.orderValue2_Text.Text = quantity
                   form.marketOrderKbn2_Option(If(price = "", 1, 0)).Checked = True
                   form.marketOrderPrice2_Text.Text = price
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
    End Sub

    <Fact>
    Public Sub HoldingsSearchFillsTheGridAndFiles()
        SearchHoldings(0, account:=1)
        Assert.StartsWith(Sites.Url(3) & "/gw/stock/sell?id=", Cell(form.MSFlexGrid2, 2, 0))
        Assert.Equal({"現物売り", "6501", "日立製作所", "300"}, Enumerable.Range(1, 4).Select(Function(c) Cell(form.MSFlexGrid2, 2, c)))
        Assert.Equal("", Cell(form.MSFlexGrid2, 3, 0))
        Dim lines = IO.File.ReadAllLines(IO.Path.Combine(Harness.AppFolder, "特定口座_持ち株情報_現物_証券会社_3.txt"))
        Assert.StartsWith("6501,日立製作所,3800,300,", Assert.Single(lines))
    End Sub

    <Fact>
    Public Sub CashHoldingClickOpensPanelAndLimitSellIsPlaced()
        SearchHoldings(0, account:=1)
        ClickCell(form.MSFlexGrid2, 2, 2)
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal({"6501", "日立製作所", "300", "4050"}, {form.meigara_code2.Text, form.meigaramei2.Text, form.orderValue2_Text.Text, form.kakaku2_Text(3).Text})
                   Assert.Equal({"300", "4060", ""}, {form.uri2_Text(7).Text, form.kehaine2_Text(7).Text, form.kai2_Text(7).Text})
                   Assert.Equal("3,350 円 ～　4,750 円", form.nehaba2_Label.Text)
               End Sub)
        Repay("100", "4100")
        Assert.EndsWith(",注文を受け付けました。", Assert.Single(Logged()))
        SearchHoldings(0, account:=1)
        Assert.Equal({"300", "100"}, {Cell(form.MSFlexGrid2, 2, 4), Cell(form.MSFlexGrid2, 2, 5)})
    End Sub

    <Fact>
    Public Sub MarginRepayByOpenDateAfterRefresh()
        SearchHoldings(1)
        Assert.Equal({"返済（売埋）", "7203", "200"}, {Cell(form.MSFlexGrid2, 2, 1), Cell(form.MSFlexGrid2, 2, 2), Cell(form.MSFlexGrid2, 2, 4)})
        ClickCell(form.MSFlexGrid2, 2, 2)
        Ui.Run(Sub()
                   Assert.Equal({"2026/11/20", "2026/12/01", "全建日"}, form.OderDay2_Combo.Items.Cast(Of Object).Select(Function(o) CStr(o)))
                   Assert.Equal("200", form.orderValue2_Text.Text)
                   form.OderDay2_Combo.SelectedIndex = 0
                   Assert.Equal("200", form.orderValue2_Text.Text)
                   form.OderDay2_Combo.SelectedIndex = 2
                   Assert.Equal("300", form.orderValue2_Text.Text)
                   form.OderDay2_Combo.SelectedIndex = 1
                   Assert.Equal("100", form.orderValue2_Text.Text)
                   Assert.Equal("返済（売埋）", form.tradeType2_Label.Text)
               End Sub)
        Dim original = IO.File.ReadAllText(Sites.DataFile)
        Try
            IO.File.WriteAllText(Sites.DataFile, original.Replace(vbTab & "2520" & vbTab & "-10" & vbTab, vbTab & "2530" & vbTab & "0" & vbTab))
            Harness.Click(form.refresh2_Command)
            Ui.Run(Sub() Assert.Equal({"2530", "1"}, {form.kakaku2_Text(3).Text, CStr(form.OderDay2_Combo.SelectedIndex)}))
        Finally
            IO.File.WriteAllText(Sites.DataFile, original)
        End Try
        Repay("100", "")
        Assert.EndsWith(",注文を受け付けました。", Assert.Single(Logged()))
        SearchHoldings(1)
        Assert.Equal({"100", "0"}, {Cell(form.MSFlexGrid2, 3, 4), Cell(form.MSFlexGrid2, 2, 5)})
        Assert.Equal("100", Cell(form.MSFlexGrid2, 3, 5))
    End Sub

    <Fact>
    Public Sub HoldingWithNothingLeftToRepayShowsTheMessage()
        SearchHoldings(0)
        ClickCell(form.MSFlexGrid2, 2, 2)
        Repay("100", "")
        SearchHoldings(0)
        Ui.TakeDialogs()
        ClickCell(form.MSFlexGrid2, 2, 2)
        Assert.Equal({"株てくおーと: 返済注文を依頼中です。"}, Ui.TakeDialogs())
        Ui.Run(Sub() Assert.False(form.oder2_Command.Visible))
    End Sub

    ''' <summary>Searches the 注文照会・取消 tab and returns the grid row (2-21) of an order by code, quantity and price, or -1.</summary>
    Private Function SearchOrders(ByVal code As String, ByVal quantity As String, ByVal price As String) As Integer
        Ui.Run(Sub() form.SSTab1.SelectedIndex = 2)
        Harness.Click(form.search3_Command)
        For row = 2 To 21
            If Cell(form.MSFlexGrid1, row, 3) = code AndAlso Cell(form.MSFlexGrid1, row, 7) = quantity AndAlso Cell(form.MSFlexGrid1, row, 8) = price Then Return row
        Next
        Return -1
    End Function

    <Fact>
    Public Sub OrderListShowsThePlacedOrderWithItsAccount()
        Search("6501")
        Ui.Run(Sub() form.accountCd_Option(1).Checked = True)
        Order(True, "300", "3990")
        Dim row = SearchOrders("6501", "300", "3,990")
        Assert.NotEqual(-1, row)
        Assert.StartsWith(Sites.Url(3) & "/gw/order/cancel?id=", Cell(form.MSFlexGrid1, row, 0))
        Assert.Equal({"執行待", "6501", "日立製作所", "現物:買", "特定"}, Enumerable.Range(2, 5).Select(Function(c) Cell(form.MSFlexGrid1, row, c)))
    End Sub

    <Fact>
    Public Sub ClickOnAnOrderCancelsItAfterConfirmation()
        Search("6501")
        Order(True, "100", "3980")
        Dim row = SearchOrders("6501", "100", "3,980")
        Ui.TakeDialogs()
        ClickCell(form.MSFlexGrid1, 0, 3)
        ClickCell(form.MSFlexGrid1, 21, 3)
        Assert.Empty(Ui.TakeDialogs())
        Ui.Reply(DialogResult.Yes)
        ClickCell(form.MSFlexGrid1, row, 3)
        Assert.StartsWith("株てくおーと: 取り消しますか？", Assert.Single(Ui.TakeDialogs()))
        Assert.EndsWith(",注文取り消しを受け付けました。", Logged().Last())
        Assert.Contains(",取消注文,", Logged().Last())
        Assert.Equal(-1, SearchOrders("6501", "100", "3,980"))
    End Sub

    <Fact>
    Public Sub FuturesSearchShowsTheContractsMarketData()
        Search("1005", deal:=2)
        Ui.Run(Sub()
                   Assert.Matches("^日経２２５ミニ（(03|06|09|12)月）$", form.meigaramei.Text)
                   Assert.Equal({"38000", "38200", "37900", "38100", "100", "45000"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   Assert.Equal({"38105", "38100"}, {form.kehaine_Text(7).Text, form.kehaine_Text(8).Text})
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub FuturesOrderIsListedAndCancelled()
        Search("1005", deal:=2)
        Order(False, "3", "38300")
        Assert.Contains(",新規注文,", Assert.Single(Logged()))
        Ui.Run(Sub() form.Ft_Check.Checked = True)
        Dim row = SearchOrders("1005", "3", "38,300")
        Assert.NotEqual(-1, row)
        Assert.Equal({"注文中", "先新:売", "先物"}, {Cell(form.MSFlexGrid1, row, 2), Cell(form.MSFlexGrid1, row, 5), Cell(form.MSFlexGrid1, row, 6)})
        Ui.TakeDialogs()
        Ui.Reply(DialogResult.Yes)
        ClickCell(form.MSFlexGrid1, row, 3)
        Assert.StartsWith("株てくおーと: 取り消しますか？", Assert.Single(Ui.TakeDialogs()))
        Assert.EndsWith(",注文取り消しを受け付けました。", Logged().Last())
        Assert.Equal(-1, SearchOrders("1005", "3", "38,300"))
    End Sub

    <Fact>
    Public Sub FuturesPositionRepayIsPlaced()
        SearchHoldings(3)
        Assert.Equal({"返済（売埋）", "1005", "2"}, {Cell(form.MSFlexGrid2, 2, 1), Cell(form.MSFlexGrid2, 2, 2), Cell(form.MSFlexGrid2, 2, 4)})
        ClickCell(form.MSFlexGrid2, 2, 2)
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal({"1005", "2", "38100", "100"}, {form.meigara_code2.Text, form.orderValue2_Text.Text, form.kakaku2_Text(3).Text, form.kakaku2_Text(4).Text})
               End Sub)
        Repay("1", "38200")
        Assert.EndsWith(",注文を受け付けました。", Assert.Single(Logged()))
        SearchHoldings(3)
        Assert.Equal("1", Cell(form.MSFlexGrid2, 2, 5))
    End Sub
End Class
