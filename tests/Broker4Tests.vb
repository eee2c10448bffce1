''' <summary>Issues 4-6 for カブドットコム証券 (company id 4): the trading tabs against the stand-in.</summary>
Public Class Broker4Tests
    Implements IDisposable

    Private ReadOnly form As deal_Form

    Public Sub New()
        form = Session.LoggedIn(4)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Harness.Close(form)
        For Each pattern In {"AUTO_DEAL_*4_*.txt", "AUTO_DEAL_SUCCESS_ALL_DATA.txt", "*持ち株情報*_4*.txt", "カブドットコム証券_*.txt"}
            For Each f In Directory.GetFiles(Harness.AppFolder, pattern)
                File.Delete(f)
            Next
        Next
    End Sub

    ' ---- helpers --------------------------------------------------------------------------

    Private Function Search(ByVal code As String, Optional ByVal deal As Integer = 0) As List(Of String)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 0
                   form.Deal_Option(deal).Checked = True
                   form.meigara_search_code_Text.Text = code
               End Sub)
        Harness.Click(form.search_Command)
        Return Ui.TakeDialogs()
    End Function

    Private Function Text(ByVal control As Control) As String
        Return Ui.Run(Function() control.Text)
    End Function

    Private Function Cell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal col As Integer) As String
        Return Ui.Run(Function()
                          grid.Row = row
                          grid.Col = col
                          Return grid.Text
                      End Function)
    End Function

    ''' <summary>A left press in a cell of column 1, through the grid's OnMouseDown.</summary>
    Private Sub ClickRow(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer)
        Dim y = Ui.Run(Function() Enumerable.Range(0, row).Sum(Function(r) grid.get_RowHeight(r) \ 15) + 2)
        Dim x = Ui.Run(Function() grid.get_ColWidth(0) \ 15 + 2)
        Harness.MouseDown(grid, MouseButtons.Left, x, y)
    End Sub

    Private Function LogLines(ByVal kind As String) As String()
        Dim path = IO.Path.Combine(Harness.AppFolder, "AUTO_DEAL_" & kind & "_4_" & Date.Now.ToString("yyyyMMdd") & ".txt")
        Return If(File.Exists(path), File.ReadAllLines(path), New String() {})
    End Function

    ''' <summary>Runs an action with one quote's last price changed in the stand-in's data file.</summary>
    Private Sub WithPrice(ByVal code As String, ByVal price As String, ByVal action As Action)
        Dim original = File.ReadAllText(Sites.DataFile)
        Dim changed = String.Join(vbLf, original.Split(CChar(vbLf)).Select(Function(l)
                                                                               Dim f = l.Split(CChar(vbTab))
                                                                               If f.Length > 7 AndAlso f(0) = "quote" AndAlso f(1) = code Then f(7) = price
                                                                               Return String.Join(vbTab, f)
                                                                           End Function))
        Try
            File.WriteAllText(Sites.DataFile, changed)
            action()
        Finally
            File.WriteAllText(Sites.DataFile, original)
        End Try
    End Sub

    Private Sub OrderFromTab(ByVal quantity As String, ByVal limit As String)
        Ui.Run(Sub()
                   form.orderValue_Text.Text = quantity
                   If limit = "" Then
                       form.marketOrderKbn_Option(1).Checked = True
                   Else
                       form.marketOrderKbn_Option(0).Checked = True
                       form.marketOrderPrice_Text.Text = limit
                   End If
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(MsgBoxResult.Yes)
        Harness.Click(form.oder_Command)
    End Sub

    Private Function SearchHoldings(ByVal deal As Integer, ByVal account As Integer) As List(Of String)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 1
                   form.Deal2_Option(deal).Checked = True
                   form.accountCd2_Combo.SelectedIndex = account
               End Sub)
        Harness.Click(form.search2_Command)
        Return Ui.TakeDialogs()
    End Function

    Private Sub SearchOrders(ByVal deal As Integer)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 2
                   form.Deal34_Combo.SelectedIndex = deal
                   form.Status3_Combo.SelectedIndex = 4
                   form.Sort34_Combo.SelectedIndex = 0
               End Sub)
        Harness.Click(form.search3_Command)
    End Sub

    Private Function GridRows(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal col As Integer) As List(Of String)
        Return Enumerable.Range(2, 20).Select(Function(r) Cell(grid, r, col)).ToList()
    End Function

    ' ---- 新規注文 ---------------------------------------------------------------------------

    <Fact>
    Public Sub SearchFillsTheNewOrderTab()
        Assert.Empty(Search("6501"))
        Ui.Run(Sub()
                   Assert.Equal("6501", form.meigara_code.Text)
                   Assert.Equal("日立製作所", form.meigaramei.Text)
                   Assert.True(form.marketCd_Option(0).Enabled AndAlso form.marketCd_Option(1).Enabled)
                   Assert.False(form.marketCd_Option(2).Enabled)
                   Assert.True(form.marketCd_Option(0).Checked)
                   Assert.Equal({"4,000", "4,100", "3,950", "4,050", "+50", "1,234,500"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   Assert.Equal("4,130", form.kehaine_Text(0).Text)
                   Assert.Equal("300", form.uri_Text(7).Text)
                   Assert.Equal("4,060", form.kehaine_Text(7).Text)
                   Assert.Equal("4,050", form.kehaine_Text(8).Text)
                   Assert.Equal("200", form.kai_Text(8).Text)
                   Assert.Equal("100 株", form.tangen_Label.Text)
                   Assert.Equal("3,350 円 ～　4,750 円", form.nehaba_Label.Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub UnknownCodeShowsTheSiteMessageAndEmptiesTheBox()
        Dim dialogs = Search("9999")
        Assert.Equal({"株てくおーと（カブドットコム証券）: 銘柄コードが正しくありません。"}, dialogs)
        Assert.Equal("", Text(form.meigara_search_code_Text))
        Assert.Equal("", Text(form.meigara_code))
    End Sub

    <Fact>
    Public Sub RefreshFetchesTheShownCodeAgain()
        Search("7203", deal:=1)
        Assert.Equal("2,520", Text(form.kakaku_Text(3)))
        WithPrice("7203", "2530", Sub() Harness.Click(form.refresh_Command))
        Assert.Equal("2,530", Text(form.kakaku_Text(3)))
        Assert.Equal("7203", Text(form.meigara_code))
    End Sub

    <Fact>
    Public Sub LimitAndMarketOrdersArePlacedAndLogged()
        Search("6501")
        OrderFromTab("100", "4,000")
        Search("7203", deal:=1)
        Ui.Run(Sub() form.tradeType_Option(1).Checked = True)
        OrderFromTab("200", "")
        Dim logged = LogLines("SUCCESS")
        Assert.Equal(2, logged.Length)
        Assert.Contains(",新規注文,マルチシステム番号：000,取引種別：現物買い,価格：4000,株数：100,", logged(0))
        Assert.Contains(",取引種別：信用売り,参考価格：2520,株数：200,", logged(1))
        SearchOrders(0)
        Assert.Contains("6501", GridRows(form.MSFlexGrid1, 3))
        SearchOrders(1)
        Assert.Contains("信新:売", GridRows(form.MSFlexGrid1, 5))
    End Sub

    <Fact>
    Public Sub WrongTradingPasswordIsLoggedAsAnError()
        Search("6501")
        Ui.Run(Sub() form.DealPassWord_Text(3).Text = "wrong")
        OrderFromTab("100", "4,000")
        Assert.Empty(LogLines("SUCCESS"))
        Assert.Single(LogLines("ERROR"))
        Assert.EndsWith(",新規注文,取引パスワードが正しくありません。", LogLines("ERROR")(0))
    End Sub

    <Fact>
    Public Sub ExpiredSessionShowsTheSiteMessage()
        Harness.Invoke(form, "subLogout4")
        Assert.Equal({"株てくおーと（カブドットコム証券）: ログインの有効期限が切れました。再度ログインしてください。"}, Search("6501"))
        Assert.Equal("", Text(form.meigara_search_code_Text))
    End Sub

    <Fact>
    Public Sub ExpiredSessionLogsInAgainDuringAutoTrading()
        Harness.Invoke(form, "subLogout4")
        Ui.Run(Sub()
                   Harness.SetField(form, "TimerAction", True)
                   Harness.SetField(form, "AutoDealMsgControl", True)
               End Sub)
        Assert.Empty(Search("6501"))
        Assert.True(CBool(Harness.Field(form, "LoginSuccess")))
        Search("6501")
        Assert.Equal("日立製作所", Text(form.meigaramei))
    End Sub

    ' ---- 返済注文 ---------------------------------------------------------------------------

    <Fact>
    Public Sub HoldingsSearchFillsTheGridAndTheFiles()
        Assert.Empty(SearchHoldings(0, 1))
        Assert.Equal({"現物売り", "6501", "日立製作所", "300"}, {1, 2, 3, 4}.Select(Function(c) Cell(form.MSFlexGrid2, 2, c)))
        StartsWithHttps(Cell(form.MSFlexGrid2, 2, 0))
        Assert.Equal("", Cell(form.MSFlexGrid2, 3, 2))
        Dim file = IO.Path.Combine(Harness.AppFolder, "特定口座_持ち株情報_現物_証券会社_4.txt")
        Assert.StartsWith("6501,", IO.File.ReadAllLines(file)(0))
    End Sub

    Private Shared Sub StartsWithHttps(ByVal text As String)
        Assert.StartsWith("https://localhost:", text)
    End Sub

    <Fact>
    Public Sub HoldingClickOpensTheRepayPanelAndRefreshFetchesItAgain()
        SearchHoldings(0, 1)
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Empty(Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.True(form.oder2_Command.Visible)
                   Assert.Equal("6501", form.meigara_code2.Text)
                   Assert.Equal("日立製作所", form.meigaramei2.Text)
                   Assert.Equal("300", form.orderValue2_Text.Text)
                   Assert.Equal("4,050", form.kakaku2_Text(3).Text)
                   Assert.Equal("4,060", form.kehaine2_Text(7).Text)
                   Assert.Equal("4,050", form.kehaine2_Text(8).Text)
                   Assert.Equal("300 株", form.stockValue2_Label.Text)
               End Sub)
        WithPrice("6501", "4060", Sub() Harness.Click(form.refresh2_Command))
        Assert.Equal("4,060", Text(form.kakaku2_Text(3)))
    End Sub

    <Fact>
    Public Sub RepayOrderHoldsTheHoldingAndNothingIsLeftToRepay()
        SearchHoldings(1, 0)
        Assert.Equal("7203", Cell(form.MSFlexGrid2, 2, 2))
        Assert.Equal("返済（売埋）", Cell(form.MSFlexGrid2, 2, 1))
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   form.marketOrderKbn2_Option(1).Checked = True
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(MsgBoxResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogLines("SUCCESS").Single())
        SearchHoldings(1, 0)
        Assert.Equal("200", Cell(form.MSFlexGrid2, 2, 5))
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal({"株てくおーと: 返済注文を依頼中です。"}, Ui.TakeDialogs())
        Assert.False(Ui.Run(Function() form.oder2_Command.Visible))
    End Sub

    <Fact>
    Public Sub ClickOnAScrolledHoldingOpensThatHolding()
        SearchHoldings(0, 0)
        Ui.Run(Sub() form.VScroll2.Value = 1)
        Harness.Invoke(form, "VScroll2_Scroll", form.VScroll2, New ScrollEventArgs(ScrollEventType.EndScroll, 1))
        Assert.Equal("200", Cell(form.MSFlexGrid2, 2, 4))
        ClickRow(form.MSFlexGrid2, 2)
        Ui.Run(Sub()
                   Assert.Equal("200", form.orderValue2_Text.Text)
                   Assert.Equal("200 株", form.stockValue2_Label.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ReceiptOrderTakesTheWholeMarginHolding()
        SearchHoldings(2, 1)
        Assert.Equal({"返済（現引）", "6501", "100"}, {1, 2, 4}.Select(Function(c) Cell(form.MSFlexGrid2, 2, c)))
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Equal("返済（現引）", Text(form.tradeType2_Label))
        Ui.Reply(MsgBoxResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogLines("SUCCESS").Single())
        SearchOrders(1)
        Dim row = GridRows(form.MSFlexGrid1, 5).IndexOf("現引き") + 2
        Assert.Equal({"6501", "特定", "100"}, {3, 6, 7}.Select(Function(c) Cell(form.MSFlexGrid1, row, c)))
        Ui.Reply(MsgBoxResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Assert.Contains(",取消注文,", LogLines("SUCCESS").Last())
    End Sub

    ' ---- 注文照会・取消 -------------------------------------------------------------------------

    <Fact>
    Public Sub OrderClickCancelsTheOrder()
        Search("6501")
        OrderFromTab("100", "3,900")
        SearchOrders(0)
        Dim row = GridRows(form.MSFlexGrid1, 8).IndexOf("3,900") + 2
        Assert.True(row >= 2)
        Assert.Equal("特定", Cell(form.MSFlexGrid1, row, 6))
        Dim before = GridRows(form.MSFlexGrid1, 3).Where(Function(c) c <> "").Count()
        Ui.TakeDialogs()
        Ui.Reply(MsgBoxResult.Yes)
        ClickRow(form.MSFlexGrid1, row)
        Assert.StartsWith("株てくおーと: 注文を取り消しますか？", Ui.TakeDialogs().Single())
        Assert.Equal(before - 1, GridRows(form.MSFlexGrid1, 3).Where(Function(c) c <> "").Count())
        Assert.Contains(",取消注文,マルチシステム番号：000,取引種別：取消注文,銘柄コード：6501,", LogLines("SUCCESS").Last())
    End Sub

    <Fact>
    Public Sub ClickOnTheHeaderOrAnEmptyRowDoesNothing()
        SearchOrders(1)
        Dim rows = GridRows(form.MSFlexGrid1, 3)
        ClickRow(form.MSFlexGrid1, 0)
        ClickRow(form.MSFlexGrid1, 21)
        Assert.Empty(Ui.TakeDialogs())
        Assert.Equal(rows, GridRows(form.MSFlexGrid1, 3))
        Assert.Empty(LogLines("SUCCESS"))
    End Sub

    ' ---- 先物 -----------------------------------------------------------------------------------

    ''' <summary>The near quarterly contract month, as the futures board lists it first.</summary>
    Private Shared Function NearMonth() As String
        Dim m = Date.Today.Month
        While m Mod 3 <> 0
            m += 1
        End While
        Return m.ToString("00")
    End Function

    <Fact>
    Public Sub FuturesSearchFillsTheTabAndAnOrderIsPlaced()
        Ui.Run(Sub() form.Futures_Option(0).Checked = True)
        Assert.Empty(Search("1005", deal:=2))
        Ui.Run(Sub()
                   Assert.Equal("日経２２５ミニ（" & NearMonth() & "月）", form.meigaramei.Text)
                   Assert.Equal({"38,000", "38,200", "37,900", "38,100", "+100", "45,000"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                   Assert.Equal({"12", "38,105", "38,100", "15"}, {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                   Assert.Equal("34,300 円 ～　41,900 円", form.nehaba_Label.Text)
                   Assert.Equal("10,000,000 円", form.yoryoku_Label.Text)
                   Assert.StartsWith("売買条件　　【　買建：1枚　売建：0枚　最終日：", form.deal_Frame.Text)
               End Sub)
        OrderFromTab("1", "38,000")
        Assert.Contains(",新規注文,", LogLines("SUCCESS").Single())
        Ui.Run(Sub() form.Ft_Check.Checked = True)
        SearchOrders(0)
        Assert.Equal({"225ミニ(" & NearMonth() & "月)", "先新:買", "先物", "1", "38,000"}, {4, 5, 6, 7, 8}.Select(Function(c) Cell(form.MSFlexGrid1, 2, c)))
        Ui.Reply(MsgBoxResult.Yes)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.Contains(",取消注文,", LogLines("SUCCESS").Last())
        Assert.Equal("", Cell(form.MSFlexGrid1, 2, 3))
    End Sub

    <Fact>
    Public Sub FuturesPositionIsRepaid()
        Assert.Empty(SearchHoldings(3, 0))
        Assert.Equal({"返済（売埋）", "1005", "225ミニ(" & NearMonth() & "月)", "3"}, {1, 2, 3, 4}.Select(Function(c) Cell(form.MSFlexGrid2, 2, c)))
        ClickRow(form.MSFlexGrid2, 2)
        Assert.Empty(Ui.TakeDialogs())
        Ui.Run(Sub()
                   Assert.Equal("1005", form.meigara_code2.Text)
                   Assert.Equal("3", form.orderValue2_Text.Text)
                   Assert.Equal("38,100", form.kakaku2_Text(3).Text)
                   form.orderValue2_Text.Text = "1"
                   form.marketOrderKbn2_Option(1).Checked = True
               End Sub)
        Ui.Reply(MsgBoxResult.Yes)
        Harness.Click(form.oder2_Command)
        Assert.Contains(",返済注文,", LogLines("SUCCESS").Single())
        Ui.Run(Sub() form.Ft_Check.Checked = True)
        SearchOrders(0)
        Assert.Equal("先返:売", Cell(form.MSFlexGrid1, 2, 5))
        Ui.Reply(MsgBoxResult.Yes)
        ClickRow(form.MSFlexGrid1, 2)
        Assert.Contains(",取消注文,", LogLines("SUCCESS").Last())
    End Sub
End Class
