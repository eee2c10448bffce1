''' <summary>Issues 4, 5 and 6 for 野村ネット証券 (company id 3): the three trading tabs against the stand-in.</summary>
<Collection("Sequential")>
Public Class Broker3Tests
    Implements IDisposable

    Private ReadOnly form As deal_Form = Session.LoggedIn(3)

    Public Sub Dispose() Implements IDisposable.Dispose
        Harness.Close(form)
        For Each file In Directory.GetFiles(Harness.AppFolder, "AUTO_DEAL_*")
            IO.File.Delete(file)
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
End Class
