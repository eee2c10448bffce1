''' <summary>Issues 4-6 for 松井証券 (company id 2), through the tabs' controls against the brokers' stand-in.</summary>
Public Class Broker2Tests
    Private Const Id As Integer = 2

    Private Shared ReadOnly SuccessLog As String = Path.Combine(AppFolder, "AUTO_DEAL_SUCCESS_2_" & Date.Now.ToString("yyyyMMdd") & ".txt")
    Private Shared ReadOnly ErrorLog As String = Path.Combine(AppFolder, "AUTO_DEAL_ERROR_2_" & Date.Now.ToString("yyyyMMdd") & ".txt")

    ' ---- 新規注文 ----

    <Theory, InlineData(0, "10,000,000 円"), InlineData(1, "30,000,000 円")>
    Public Sub SearchShowsTheIssue(ByVal deal As Integer, ByVal power As String)
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "6501", deal)
            Ui.Run(Sub()
                       Assert.Equal("6501", form.meigara_code.Text)
                       Assert.Equal("日立製作所", form.meigaramei.Text)
                       Assert.True(form.marketCd_Option(0).Checked)
                       Assert.True(form.marketCd_Option(2).Enabled)
                       Assert.False(form.marketCd_Option(1).Enabled)
                       Assert.Equal({"4,000", "4,100", "3,950", "4,050", "+50", "1,234,500"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                       Assert.Equal({"300", "4,060", "4,050", "200"}, {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                       Assert.Equal("100 株", form.tangen_Label.Text)
                       Assert.Equal("3,350 円 ～　4,750 円", form.nehaba_Label.Text)
                       Assert.Equal(power, form.yoryoku_Label.Text)
                   End Sub)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub UnknownCodeIsRefused()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "9999", 0)
            Assert.Contains(Ui.TakeDialogs(), Function(d) d.Contains("銘柄コードが不正です。"))
            Ui.Run(Sub() Assert.Equal("", form.meigara_search_code_Text.Text))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub RefreshFetchesTheQuoteAgain()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "7203", 0)
            WithPrice("7203", "2530", Sub()
                                           Harness.Click(form.refresh_Command)
                                           Ui.Run(Sub() Assert.Equal("2,530", form.kakaku_Text(3).Text))
                                       End Sub)
        Finally
            Finish(form)
        End Try
    End Sub

    <Theory, InlineData(True), InlineData(False)>
    Public Sub OrderIsPlacedAndLogged(ByVal limit As Boolean)
        Dim form = Session.LoggedIn(Id)
        Dim quantity = If(limit, "200", "400")
        Try
            Search(form, "6501", 0)
            Ui.Run(Sub()
                       form.orderValue_Text.Text = quantity
                       form.marketOrderKbn_Option(If(limit, 0, 1)).Checked = True
                       form.marketOrderPrice_Text.Text = If(limit, "4,000", "")
                   End Sub)
            Ui.Reply(DialogResult.Yes)
            Harness.Click(form.oder_Command)
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("新規注文,") AndAlso l.Contains("6501"))
            Assert.Contains(ListOrders(form, "6501"), Function(r) r(5) = "現物:買" AndAlso r(7) = quantity AndAlso r(8) = If(limit, "4,000", "成行"))
        Finally
            Finish(form)
        End Try
    End Sub

    ' ---- 返済注文 ----

    <Theory, InlineData(0, 1, "現物売り", "6501", "特定口座_持ち株情報_現物_証券会社_2.txt"), InlineData(1, 0, "返済（売埋）", "7203", "一般口座_持ち株情報_信用買い_証券会社_2.txt")>
    Public Sub HoldingsAreListed(ByVal deal As Integer, ByVal account As Integer, ByVal tradeType As String, ByVal code As String, ByVal file As String)
        Dim form = Session.LoggedIn(Id)
        Try
            Holdings(form, deal, account)
            Ui.Run(Sub()
                       Assert.Equal({tradeType, code}, {Cell(form.MSFlexGrid2, 2, 1), Cell(form.MSFlexGrid2, 2, 2)})
                       Assert.StartsWith("https://localhost", Cell(form.MSFlexGrid2, 2, 0))
                   End Sub)
            Assert.True(IO.File.Exists(Path.Combine(AppFolder, file)))
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub HoldingOpensTheRepayPanel()
        Dim form = Session.LoggedIn(Id)
        Try
            Holdings(form, 1, 0)
            PressCell(form.MSFlexGrid2, 2)
            Ui.Run(Sub()
                       Assert.True(form.oder2_Command.Visible)
                       Assert.Equal({"7203", "トヨタ自動車", "返済（売埋）", "200"}, {form.meigara_code2.Text, form.meigaramei2.Text, form.tradeType2_Label.Text, form.orderValue2_Text.Text})
                       Assert.Equal({"2,520", "1,000", "2,521", "2,520", "1,200"}, {form.kakaku2_Text(3).Text, form.uri2_Text(7).Text, form.kehaine2_Text(7).Text, form.kehaine2_Text(8).Text, form.kai2_Text(8).Text})
                       Assert.Equal("2026/11/20", form.OderDay2_Combo.Text)
                       form.OderDay2_Combo.SelectedIndex = -1
                       form.OderDay2_Combo.SelectedIndex = 0
                       Assert.Equal("200 株", form.stockValue2_Label.Text)
                   End Sub)
            WithPrice("7203", "2540", Sub()
                                           Harness.Click(form.refresh2_Command)
                                           Ui.Run(Sub() Assert.Equal("2,540", form.kakaku2_Text(3).Text))
                                       End Sub)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub RepayIsPlacedThenNothingIsLeft()
        Dim form = Session.LoggedIn(Id)
        Try
            ' The 信用売 holding of 6501 in 特定 (data file, # broker 2): 100 shares, all repaid.
            Holdings(form, 1, 1)
            PressCell(form.MSFlexGrid2, 2)
            Ui.Run(Sub()
                       Assert.Equal("返済（買埋）", form.tradeType2_Label.Text)
                       form.marketOrderKbn2_Option(1).Checked = True
                   End Sub)
            Ui.Reply(DialogResult.Yes)
            Harness.Click(form.oder2_Command)
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("返済注文,") AndAlso l.Contains("6501"))
            Holdings(form, 1, 1)
            Ui.Run(Sub() Assert.Equal("100", Cell(form.MSFlexGrid2, 2, 5)))
            Ui.TakeDialogs()
            PressCell(form.MSFlexGrid2, 2)
            Assert.Contains(Ui.TakeDialogs(), Function(d) d.Contains("返済注文を依頼中です。"))
            Ui.Run(Sub() Assert.False(form.oder2_Command.Visible))
        Finally
            Finish(form)
        End Try
    End Sub

    ' ---- 注文照会・取消 ----

    <Fact>
    Public Sub OrderIsCancelledFromTheList()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "7203", 1)
            Ui.Run(Sub()
                       form.orderValue_Text.Text = "700"
                       form.marketOrderPrice_Text.Text = "2500"
                   End Sub)
            Harness.Click(form.oder_Command)
            Assert.Contains(ListOrders(form, "7203"), Function(r) r(5) = "信新:買" AndAlso r(7) = "700")
            ' The header and a row without a link do nothing.
            Ui.TakeDialogs()
            PressCell(form.MSFlexGrid1, 0)
            PressCell(form.MSFlexGrid1, 3)
            Assert.Empty(Ui.TakeDialogs())
            Ui.Reply(DialogResult.Yes)
            PressCell(form.MSFlexGrid1, 2)
            Assert.Contains(Ui.TakeDialogs(), Function(d) d.Contains("取り消しますか") AndAlso d.Contains("銘柄コード：7203"))
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("取消注文,") AndAlso l.Contains("7203"))
            Assert.DoesNotContain(ListOrders(form, "7203"), Function(r) r(7) = "700")
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub WrongTradingPasswordIsLogged()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "6501", 0)
            Ui.Run(Sub()
                       form.DealPassWord_Text(Id - 1).Text = "wrong"
                       form.orderValue_Text.Text = "100"
                       form.marketOrderPrice_Text.Text = "4000"
                   End Sub)
            Harness.Click(form.oder_Command)
            Assert.Contains(File.ReadAllLines(ErrorLog), Function(l) l.EndsWith("新規注文,取引暗証番号が正しくありません。"))
            Assert.False(IO.File.Exists(SuccessLog))
        Finally
            Finish(form)
        End Try
    End Sub

    ' ---- 先物 ----

    <Fact>
    Public Sub FuturesSearchShowsTheContract()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "1005", 2)
            Ui.Run(Sub()
                       Assert.Matches("^日経２２５ミニ（(03|06|09|12)月）$", form.meigaramei.Text)
                       Assert.Equal({"38,000", "38,200", "37,900", "38,100", "+100", "45,000"}, Enumerable.Range(0, 6).Select(Function(i) form.kakaku_Text(i).Text))
                       Assert.Equal({"12", "38,105", "38,100", "15"}, {form.uri_Text(7).Text, form.kehaine_Text(7).Text, form.kehaine_Text(8).Text, form.kai_Text(8).Text})
                       Assert.Equal({"1 枚", "34,300 円 ～　41,900 円", "10,000,000 円"}, {form.tangen_Label.Text, form.nehaba_Label.Text, form.yoryoku_Label.Text})
                   End Sub)
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub FuturesOrderIsListedAndCancelled()
        Dim form = Session.LoggedIn(Id)
        Try
            Search(form, "1006", 2)
            Ui.Run(Sub()
                       form.tradeType_Option(1).Checked = True
                       form.orderValue_Text.Text = "3"
                       form.marketOrderPrice_Text.Text = "38200"
                   End Sub)
            Harness.Click(form.oder_Command)
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("新規注文,"))
            Assert.Contains(ListOrders(form, "", True), Function(r) r(3) = "1006" AndAlso r(5) = "先新:売" AndAlso r(6) = "先物" AndAlso r(7) = "3")
            PressCell(form.MSFlexGrid1, 2)
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("取消注文,") AndAlso l.Contains("1006"))
            Assert.DoesNotContain(ListOrders(form, "", True), Function(r) r(3) = "1006")
        Finally
            Finish(form)
        End Try
    End Sub

    <Fact>
    Public Sub FuturesHoldingIsRepaid()
        Dim form = Session.LoggedIn(Id)
        Try
            ' The 先物買 holding of 1005 (data file, # broker 2): 2 contracts.
            Holdings(form, 3, 0)
            Ui.Run(Sub() Assert.Equal({"返済（売埋）", "1005", "2"}, {Cell(form.MSFlexGrid2, 2, 1), Cell(form.MSFlexGrid2, 2, 2), Cell(form.MSFlexGrid2, 2, 4)}))
            PressCell(form.MSFlexGrid2, 2)
            Ui.Run(Sub()
                       Assert.True(form.oder2_Command.Visible)
                       Assert.Equal({"1005", "返済（売埋）", "2", "38,100"}, {form.meigara_code2.Text, form.tradeType2_Label.Text, form.orderValue2_Text.Text, form.kakaku2_Text(3).Text})
                       form.marketOrderKbn2_Option(1).Checked = True
                   End Sub)
            Harness.Click(form.oder2_Command)
            Assert.Contains(File.ReadAllLines(SuccessLog), Function(l) l.Contains("返済注文,"))
            Assert.Contains(ListOrders(form, "", True), Function(r) r(5) = "先返:売" AndAlso r(7) = "2" AndAlso r(8) = "成行")
        Finally
            Finish(form)
        End Try
    End Sub

    ' ---- helpers ----

    Private Shared Sub Search(ByVal form As deal_Form, ByVal code As String, ByVal deal As Integer)
        Ui.Run(Sub()
                   form.Deal_Option(deal).Checked = True
                   form.meigara_search_code_Text.Text = code
               End Sub)
        Harness.Click(form.search_Command)
    End Sub

    Private Shared Sub Holdings(ByVal form As deal_Form, ByVal deal As Integer, ByVal account As Integer)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 1
                   form.Deal2_Option(deal).Checked = True
                   form.accountCd2_Combo.SelectedIndex = account
               End Sub)
        Harness.Click(form.search2_Command)
    End Sub

    ''' <summary>The order grid's filled rows (cells 0-8) after 検索 with a code, 全状態, newest first (futures: 先物取引 checked).</summary>
    Private Shared Function ListOrders(ByVal form As deal_Form, ByVal code As String, Optional ByVal futures As Boolean = False) As List(Of String())
        Ui.Run(Sub()
                   form.Ft_Check.Checked = futures
                   form.Status3_Combo.SelectedIndex = 0
                   form.Sort3_Combo.SelectedIndex = 0
                   form.meigara_search_code3_Text.Text = code
               End Sub)
        Harness.Click(form.search3_Command)
        Return Ui.Run(Function() Enumerable.Range(2, form.MSFlexGrid1.Rows - 2).Select(Function(r) Enumerable.Range(0, 9).Select(Function(c) Cell(form.MSFlexGrid1, r, c)).ToArray()).Where(Function(r) r(3) <> "").ToList())
    End Function

    Private Shared Function Cell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal col As Integer) As String
        grid.Row = row
        grid.Col = col
        Return grid.Text
    End Function

    ''' <summary>A left press in column 1 of a grid row, at its place on screen.</summary>
    Private Shared Sub PressCell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer)
        Dim x = 0, y = 0
        Ui.Run(Sub()
                   x = grid.get_ColWidth(0) \ 15 + 2
                   y = Enumerable.Range(0, row).Sum(Function(r) grid.get_RowHeight(r) \ 15) + 2
               End Sub)
        Harness.MouseDown(grid, MouseButtons.Left, x, y)
    End Sub

    ''' <summary>Runs an action while the data file gives a code another price, then puts the file back.</summary>
    Private Shared Sub WithPrice(ByVal code As String, ByVal price As String, ByVal action As Action)
        Dim original = IO.File.ReadAllText(DataFile)
        Dim lines = original.Split(CChar(vbLf)).Select(Function(l)
                                                            Dim f = l.Split(CChar(vbTab))
                                                            If f.Length > 7 AndAlso f(0) = "quote" AndAlso f(1) = code Then f(7) = price
                                                            Return String.Join(vbTab, f)
                                                        End Function)
        Try
            IO.File.WriteAllText(DataFile, String.Join(vbLf, lines))
            action()
        Finally
            IO.File.WriteAllText(DataFile, original)
        End Try
    End Sub

    ''' <summary>Closes the form and deletes the logs and holdings files that the program wrote.</summary>
    Private Shared Sub Finish(ByVal form As deal_Form)
        Harness.Close(form)
        For Each f In {SuccessLog, ErrorLog, Path.Combine(AppFolder, "AUTO_DEAL_SUCCESS_ALL_DATA.txt")}.Concat(Directory.GetFiles(AppFolder, "*持ち株情報*証券会社_2*.txt"))
            IO.File.Delete(f)
        Next
    End Sub
End Class
