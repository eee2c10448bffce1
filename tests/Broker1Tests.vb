''' <summary>Issues 4-6 for 楽天証券 (company id 1): the three trading tabs against the brokers' stand-in.</summary>
Public Class Broker1Tests
    Implements IDisposable

    Private ReadOnly form As deal_Form

    Public Sub New()
        DeleteLogs()
        form = Session.LoggedIn(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Harness.Close(form)
        DeleteLogs()
    End Sub

    Private Shared Function LogFile(ByVal kind As String) As String
        Return Path.Combine(Harness.AppFolder, "AUTO_DEAL_" & kind & "_1_" & Date.Today.ToString("yyyyMMdd") & ".txt")
    End Function

    Private Shared Function LogText(ByVal kind As String) As String
        Return If(File.Exists(LogFile(kind)), File.ReadAllText(LogFile(kind)), "")
    End Function

    Private Shared Sub DeleteLogs()
        For Each pattern In {"AUTO_DEAL_*_1_*", "AUTO_DEAL_SUCCESS_ALL_DATA.txt", "*持ち株情報*証券会社_1*"}
            For Each f In Directory.GetFiles(Harness.AppFolder, pattern)
                File.Delete(f)
            Next
        Next
    End Sub

    ''' <summary>Types a code on the 新規注文 tab, with 現物 (0) or 信用 (1), and clicks 検索.</summary>
    Private Sub Search(ByVal code As String, Optional ByVal deal As Integer = 0)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 0
                   form.Deal_Option(deal).Checked = True
                   form.meigara_search_code_Text.Text = code
               End Sub)
        Harness.Click(form.search_Command)
    End Sub

    <Fact>
    Public Sub SearchShowsQuoteBookUnitLimitsAndPower()
        Search("6501")
        Ui.Run(Sub()
                   Assert.Equal("6501", form.meigara_code.Text)
                   Assert.Equal("日立製作所", form.meigaramei.Text)
                   Assert.Equal({"4000", "4100", "3950", "4050", "+50", "1,234,500"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text).ToArray())
                   Assert.True(form.marketCd_Option(0).Checked)
                   Assert.True(form.marketCd_Option(0).Enabled And form.marketCd_Option(2).Enabled)
                   Assert.False(form.marketCd_Option(1).Enabled)
                   ' Asks from the highest down to row 7, bids from row 8.
                   Assert.Equal("4130", form.kehaine_Text(0).Text)
                   Assert.Equal("700", form.uri_Text(0).Text)
                   Assert.Equal("4060", form.kehaine_Text(7).Text)
                   Assert.Equal("4050", form.kehaine_Text(8).Text)
                   Assert.Equal("200", form.kai_Text(8).Text)
                   Assert.Equal("3980", form.kehaine_Text(15).Text)
                   Assert.Equal("100 株", form.tangen_Label.Text)
                   Assert.Equal("3350 円 ～　4750 円", form.nehaba_Label.Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub RefreshFetchesTheQuoteAgain()
        Search("6501")
        Dim data = File.ReadAllText(Sites.DataFile)
        Try
            File.WriteAllText(Sites.DataFile, data.Replace("3950" & vbTab & "4050" & vbTab & "50" & vbTab, "3950" & vbTab & "4070" & vbTab & "70" & vbTab))
            Harness.Click(form.refresh_Command)
            Ui.Run(Sub()
                       Assert.Equal("4070", form.kakaku_Text(3).Text)
                       Assert.Equal("+70", form.kakaku_Text(4).Text)
                   End Sub)
        Finally
            File.WriteAllText(Sites.DataFile, data)
        End Try
    End Sub

    <Fact>
    Public Sub LimitAndMarketOrdersArePlacedAndLogged()
        Search("7203")
        Ui.Run(Sub()
                   form.orderValue_Text.Text = "300"
                   form.marketOrderKbn_Option(0).Checked = True
                   form.marketOrderPrice_Text.Text = "2500"
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
        Ui.Run(Sub()
                   form.orderValue_Text.Text = "200"
                   form.marketOrderKbn_Option(1).Checked = True
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
        Dim log = LogText("SUCCESS")
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：現物買い,価格：2500,株数：300,市場区分：東証,銘柄コード：7203,", log)
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：現物買い,参考価格：2521,株数：200,", log)
        Assert.Equal("", LogText("ERROR"))
        ' The stand-in holds both: the order list shows them, newest first.
        SearchOrders(6, "7203")
        Assert.Equal({"7203", "現物　買", "200", "成行"}, GridRow(form.MSFlexGrid1, 2, 3, 5, 7, 8))
        Assert.Equal({"7203", "現物　買", "300", "2500"}, GridRow(form.MSFlexGrid1, 3, 3, 5, 7, 8))
    End Sub

    ''' <summary>The 注文照会 tab's search: a Deal3 entry, all accounts, today, newest first, a code.</summary>
    Private Sub SearchOrders(ByVal deal As Integer, ByVal code As String)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 2
                   form.Deal3_Combo.SelectedIndex = deal
                   form.accountCd3_Combo.SelectedIndex = 2
                   form.Period3_Combo.SelectedIndex = 0
                   form.Sort3_Combo.SelectedIndex = 0
                   form.meigara_search_code3_Text.Text = code
               End Sub)
        Harness.Click(form.search3_Command)
    End Sub

    Private Shared Function GridRow(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal ParamArray cols() As Integer) As String()
        Return Ui.Run(Function()
                          grid.Row = row
                          Return cols.Select(Function(c)
                                                 grid.Col = c
                                                 Return grid.Text
                                             End Function).ToArray()
                      End Function)
    End Function

    ''' <summary>The 返済注文 tab's search: Deal2 option (0 現物売, 1 信用返, 2 現引渡) and account (0 一般, 1 特定).</summary>
    Private Sub SearchHoldings(ByVal deal As Integer, ByVal account As Integer)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 1
                   form.Deal2_Option(deal).Checked = True
                   form.accountCd2_Combo.SelectedIndex = account
               End Sub)
        Harness.Click(form.search2_Command)
    End Sub

    ''' <summary>A real left press on a grid row, in its first visible column.</summary>
    Private Shared Sub ClickRow(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer)
        Dim y = Ui.Run(Function() Enumerable.Range(0, row).Sum(Function(r) grid.get_RowHeight(r)) \ 15 + 2)
        Harness.MouseDown(grid, MouseButtons.Left, 2, y)
    End Sub

    <Fact>
    Public Sub HoldingsListedAndWrittenToTheHoldingsFile()
        SearchHoldings(0, 1)
        Assert.Equal({"現物売り", "6501", "日立製作所", "300", "4050", "+75000"}, GridRow(form.MSFlexGrid2, 2, 1, 2, 3, 4, 6, 7))
        Assert.StartsWith("https://localhost:", GridRow(form.MSFlexGrid2, 2, 0)(0))
        Assert.Equal("", GridRow(form.MSFlexGrid2, 3, 2)(0))
        Assert.Contains("6501", File.ReadAllText(Path.Combine(Harness.AppFolder, "特定口座_持ち株情報_現物_証券会社_1.txt")))
    End Sub

    <Fact>
    Public Sub CashHoldingOpensThePanelAndItsSellIsPlaced()
        SearchHoldings(0, 1)
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal("6501", form.meigara_code2.Text)
                   Assert.Equal("日立製作所", form.meigaramei2.Text)
                   Assert.Equal("現物売り", form.tradeType2_Label.Text)
                   Assert.Equal("300", form.orderValue2_Text.Text)
                   Assert.Equal("4050", form.kakaku2_Text(3).Text)
                   Assert.Equal("4060", form.kehaine2_Text(7).Text)
                   Assert.Equal("200", form.kai2_Text(8).Text)
                   Assert.Equal("300 株", form.stockValue2_Label.Text)
                   form.orderValue2_Text.Text = "100"
                   form.marketOrderKbn2_Option(0).Checked = True
                   form.marketOrderPrice2_Text.Text = "4100"
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogText("SUCCESS"))
        Assert.Contains("銘柄コード：6501", LogText("SUCCESS"))
        ' The stand-in holds 100 of the 300 for the order.
        SearchHoldings(0, 1)
        Assert.Equal({"300", "100"}, GridRow(form.MSFlexGrid2, 2, 4, 5))
    End Sub

    <Fact>
    Public Sub MarginRepayByDateRefreshAndOrder()
        SearchHoldings(1, 0)
        Assert.Equal({"返済（売埋）", "7203", "300"}, GridRow(form.MSFlexGrid2, 2, 1, 2, 4))
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   Assert.Equal("返済（売埋）", form.tradeType2_Label.Text)
                   Assert.Equal({"2026/11/20", "2026/12/01", "全建日"}, form.OderDay2_Combo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
                   Assert.Equal("300", form.orderValue2_Text.Text)
                   form.OderDay2_Combo.SelectedIndex = 1
                   Assert.Equal("100", form.orderValue2_Text.Text)
               End Sub)
        Harness.Click(form.refresh2_Command)
        Ui.Run(Sub()
                   Assert.Equal(1, form.OderDay2_Combo.SelectedIndex)
                   Assert.Equal("7203", form.meigara_code2.Text)
                   form.OderDay2_Combo.SelectedIndex = 2
                   form.OderDay2_Combo.SelectedIndex = 1
                   Assert.Equal("100", form.orderValue2_Text.Text)
                   form.marketOrderKbn2_Option(1).Checked = True
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogText("SUCCESS"))
        SearchHoldings(1, 0)
        Assert.Equal({"300", "100"}, GridRow(form.MSFlexGrid2, 2, 4, 5))
    End Sub

    ''' <summary>A limit order from the 新規注文 tab: deal 0 現物 / 1 信用, side 0 買 / 1 売, account 0 一般 / 1 特定.</summary>
    Private Sub PlaceOrder(ByVal code As String, ByVal deal As Integer, ByVal side As Integer, ByVal account As Integer, ByVal quantity As String, ByVal price As String)
        Search(code, deal)
        Ui.Run(Sub()
                   form.tradeType_Option(side).Checked = True
                   form.accountCd_Option(account).Checked = True
                   form.orderValue_Text.Text = quantity
                   form.marketOrderKbn_Option(0).Checked = True
                   form.marketOrderPrice_Text.Text = price
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
    End Sub

    <Fact>
    Public Sub OrderListFollowsTheFilters()
        PlaceOrder("6501", 1, 1, 1, "400", "4500")
        SearchOrders(2, "6501")
        Assert.Equal({"執行待", "6501", "日立製作所", "信新　売", "特定", "400", "4500"}, GridRow(form.MSFlexGrid1, 2, 2, 3, 4, 5, 6, 7, 8))
        ' 一般 only: the order is in the 特定 account.
        Ui.Run(Sub() form.accountCd3_Combo.SelectedIndex = 0)
        Harness.Click(form.search3_Command)
        Assert.Equal("", GridRow(form.MSFlexGrid1, 2, 3)(0))
        ' 信用返済 only.
        Ui.Run(Sub()
                   form.accountCd3_Combo.SelectedIndex = 2
                   form.Deal3_Combo.SelectedIndex = 3
               End Sub)
        Harness.Click(form.search3_Command)
        Assert.NotEqual("400", GridRow(form.MSFlexGrid1, 2, 7)(0))
    End Sub

    <Fact>
    Public Sub ClickOnAnOrderCancelsItAfterConfirmation()
        PlaceOrder("6501", 0, 0, 0, "500", "3900")
        SearchOrders(6, "6501")
        Assert.Equal({"6501", "500", "3900"}, GridRow(form.MSFlexGrid1, 2, 3, 7, 8))
        Ui.TakeDialogs()
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.Contains(Ui.TakeDialogs(), Function(d) d.StartsWith("株てくおーと: 取り消しますか？"))
        Assert.Contains(",取消注文,マルチシステム番号：000,取引種別：取消注文,銘柄コード：6501,銘柄名：日立製作所,取引：現物　買,口座：一般,注文数：500,注文値：3900,", LogText("SUCCESS"))
        ' Gone from the stand-in and from the grid, which was searched again.
        Assert.NotEqual("500", GridRow(form.MSFlexGrid1, 2, 7)(0))
    End Sub

    <Fact>
    Public Sub ClickOnTheHeaderOrAnEmptyRowDoesNothing()
        SearchOrders(6, "0000")
        Ui.TakeDialogs()
        ClickRow(form.MSFlexGrid1, 0)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.Empty(Ui.TakeDialogs())
        Assert.Equal("", LogText("SUCCESS") & LogText("ERROR"))
    End Sub

    <Fact>
    Public Sub FuturesSearchShowsTheContractAndItsOrderIsPlaced()
        Search("1005", 2)
        Dim month = Ui.Run(Function() form.meigaramei.Text)
        Ui.Run(Sub()
                   Assert.Matches("^日経２２５ミニ（(03|06|09|12)月）$", form.meigaramei.Text)
                   Assert.Equal({"38000", "38200", "37900", "38100", "+100", "45000"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text).ToArray())
                   Assert.Equal("38,105", form.kehaine_Text(7).Text)
                   Assert.Equal("12", form.uri_Text(7).Text)
                   Assert.Equal("38,100", form.kehaine_Text(8).Text)
                   Assert.Equal("15", form.kai_Text(8).Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
                   Assert.Equal("34,300 円 ～　41,900 円", form.nehaba_Label.Text)
                   form.tradeType_Option(0).Checked = True
                   form.orderValue_Text.Text = "1"
                   form.marketOrderKbn_Option(0).Checked = True
                   form.marketOrderPrice_Text.Text = "38000"
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
        Assert.Contains(",新規注文,", LogText("SUCCESS"))
        Assert.Equal("", LogText("ERROR"))
    End Sub

    <Fact>
    Public Sub FuturesRepayThenNothingLeftToRepay()
        SearchHoldings(3, 0)
        Assert.Equal({"返済（売埋）", "1005", "2", "0"}, GridRow(form.MSFlexGrid2, 2, 1, 2, 4, 5))
        Ui.Reply("2")
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   Assert.Equal("1005", form.meigara_code2.Text)
                   Assert.Equal("返済（売埋）", form.tradeType2_Label.Text)
                   Assert.Equal("2", form.orderValue2_Text.Text)
                   Assert.Equal("38100", form.kakaku2_Text(3).Text)
                   Assert.Equal("38,105", form.kehaine2_Text(7).Text)
                   form.marketOrderKbn2_Option(1).Checked = True
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogText("SUCCESS"))
        ' Both lots are now held by the order: a click says so.
        SearchHoldings(3, 0)
        Assert.Equal({"2", "2"}, GridRow(form.MSFlexGrid2, 2, 4, 5))
        Ui.TakeDialogs()
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal({"株てくおーと: 返済注文を依頼中です。"}, Ui.TakeDialogs())
    End Sub

    <Fact>
    Public Sub FuturesOrderListedAndCancelled()
        Search("1006", 2)
        Ui.Run(Sub()
                   form.tradeType_Option(1).Checked = True
                   form.orderValue_Text.Text = "3"
                   form.marketOrderKbn_Option(0).Checked = True
                   form.marketOrderPrice_Text.Text = "38500"
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
        Harness.Click(form.search3_Command)
        Dim row = GridRow(form.MSFlexGrid1, 2, 2, 3, 4, 5, 6, 7, 8)
        Assert.Equal({"執行待", "1006", "先新:売", "先物", "3", "38500"}, {row(0), row(1), row(3), row(4), row(5), row(6)})
        Assert.StartsWith("225先物(", row(2))
        Ui.TakeDialogs()
        Ui.Reply(DialogResult.Yes)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.Contains(Ui.TakeDialogs(), Function(d) d.StartsWith("株てくおーと: 取り消しますか？"))
        Assert.Contains(",取消注文,マルチシステム番号：000,取引種別：取消注文,銘柄コード：1006,", LogText("SUCCESS"))
        Assert.NotEqual("38500", GridRow(form.MSFlexGrid1, 2, 8)(0))
    End Sub

    <Fact>
    Public Sub WrongTradingPasswordLogsTheOrderAsRefused()
        Ui.Run(Sub() form.DealPassWord_Text(0).Text = "wrong")
        PlaceOrder("7203", 0, 0, 0, "700", "2400")
        Assert.Equal("", LogText("SUCCESS"))
        Assert.Contains(",新規注文,注文が受け付けられませんでした。", LogText("ERROR"))
        SearchOrders(6, "7203")
        Assert.DoesNotContain("700", Enumerable.Range(2, 20).Select(Function(r) GridRow(form.MSFlexGrid1, r, 7)(0)))
    End Sub

    <Fact>
    Public Sub CancelAnsweredNoLeavesTheOrder()
        PlaceOrder("7203", 1, 0, 0, "600", "2450")
        SearchOrders(7, "7203")
        Assert.Equal({"600", "2450"}, GridRow(form.MSFlexGrid1, 2, 7, 8))
        Ui.Reply(DialogResult.No)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.DoesNotContain("取消注文", LogText("SUCCESS") & LogText("ERROR"))
        Assert.Equal({"600", "2450"}, GridRow(form.MSFlexGrid1, 2, 7, 8))
    End Sub

    <Fact>
    Public Sub UnknownCodeIsRefusedAndTheBoxEmptied()
        Search("9999")
        Assert.Contains("株てくおーと: 銘柄コードが不正です。", Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.Equal("", form.meigara_search_code_Text.Text)
                   Assert.Equal("", form.meigara_code.Text)
               End Sub)
    End Sub
End Class
