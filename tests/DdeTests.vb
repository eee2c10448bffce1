''' <summary>
''' ＤＤＥ quotes on the new-order and repay boards, and the second instrument, from the
''' NDde stand-in's data file. The issue is shown as a search leaves it (code and name labels).
''' </summary>
Public Class DdeTests
    ''' <summary>
    ''' Returns a form whose new-order pair (meigara_code, meigaramei) and repay pair
    ''' (meigara_code2, meigaramei2) both hold 6501 and its name, so either board can be started
    ''' without a search. DdeData.Reset comes before Harness.Open, so the form opens against the
    ''' reset quote data.
    ''' </summary>
    Private Function OpenWithIssue(ByVal repay As Boolean) As deal_Form
        DdeData.Reset()
        Dim form = Harness.Open()
        Harness.PassLicence(form)
        Ui.Run(Sub()
                   form.meigara_code.Text = "6501" : form.meigaramei.Text = "日立製作所"
                   form.meigara_code2.Text = "6501" : form.meigaramei2.Text = "日立製作所"
               End Sub)
        Return form
    End Function

    ''' <summary>
    ''' Control.Find with searchAllChildren True looks through every nested container for the name.
    ''' Indexing (0) throws IndexOutOfRangeException when no control has that name, so a misspelt
    ''' box name fails the test at once rather than reading an empty string.
    ''' </summary>
    Private Function Box(ByVal form As deal_Form, ByVal name As String) As String
        Return Ui.Run(Function() form.Controls.Find(name, True)(0).Text)
    End Function

    ''' <summary>
    ''' The answer is given before the click because the click raises the confirmation.
    ''' Assert.Single then requires exactly one dialog for each press, so a press that shows none or
    ''' two fails here.
    ''' </summary>
    Private Sub Dde(ByVal form As deal_Form, ByVal button As Control, ByVal answer As DialogResult)
        Ui.Reply(answer)
        Harness.Click(button)
        Assert.Single(Ui.TakeDialogs())
    End Sub

    ''' <summary>
    ''' Runs once per board: False drives dde_Command and the boxes without a suffix, True drives
    ''' dde2_Command and the boxes whose names carry "2", for example "_kakaku2_Text_3" instead of
    ''' "_kakaku_Text_3".
    ''' </summary>
    <Theory, InlineData(False), InlineData(True)>
    Public Sub BoardFollowsTheQuotesUntilStopped(ByVal repay As Boolean)
        Dim form = OpenWithIssue(repay)
        Dim suffix = If(repay, "2", "")
        Dim button As Control = If(repay, form.dde2_Command, form.dde_Command)
        Try
            ' Answering Yes starts the feed. The expected boxes are the last price 4,050 in kakaku
            ' row 3, 1,234,500 in row 5, the ask 4,060 with 300 in row 7 and the bid 4,050 with
            ' 200 in row 8, each shown with thousands separators.
            Dde(form, button, DialogResult.Yes)
            Assert.Equal("4,050", Box(form, "_kakaku" & suffix & "_Text_3"))
            Assert.Equal("1,234,500", Box(form, "_kakaku" & suffix & "_Text_5"))
            Assert.Equal("4,060", Box(form, "_kehaine" & suffix & "_Text_7"))
            Assert.Equal("300", Box(form, "_uri" & suffix & "_Text_7"))
            Assert.Equal("4,050", Box(form, "_kehaine" & suffix & "_Text_8"))
            Assert.Equal("200", Box(form, "_kai" & suffix & "_Text_8"))

            ' The raw value 4060 is expected back as 4,060, so the board reformats each change
            ' while the feed runs.
            DdeData.SetValue("RSS", "6501.T", "現在値", "4060")
            Assert.True(Ui.WaitFor(Function() Box(form, "_kakaku" & suffix & "_Text_3") = "4,060"))

            ' Answering No stops the feed, and stopping blanks both the price boxes and the quote
            ' rows.
            Dde(form, button, DialogResult.No)
            Assert.Equal("", Box(form, "_kakaku" & suffix & "_Text_3"))
            Assert.Equal("", Box(form, "_kehaine" & suffix & "_Text_7"))
            ' Stopped: a later change no longer reaches the board.
            DdeData.SetValue("RSS", "6501.T", "現在値", "4070")
            ' The False assertion holds only if the box stays empty for the whole wait, so a
            ' stopped board must not be refilled by the 4070 change.
            Assert.False(Ui.WaitFor(Function() Box(form, "_kakaku" & suffix & "_Text_3") <> "", 1500))
        Finally
            ' Runs even after a failed assertion, so the next test does not find this test's form
            ' or quote data.
            Harness.Close(form)
            DdeData.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub SecondInstrumentIsTheDollarFromRss()
        Dim form = OpenWithIssue(False)
        Try
            ' The administrator Ctrl+Shift right-click on dde_Command comes before the press;
            ' after it, the RSS USD/JPY.R bid feeds _uri_Text_8 instead of a stock quantity.
            Harness.AdministratorCtrlShiftRightClick(form, form.dde_Command)
            Dde(form, form.dde_Command, DialogResult.Yes)
            DdeData.SetValue("RSS", "USD/JPY.R", "買気配値", "151.3")
            ' The bid 151.3 is expected as 151.300, three decimals.
            Assert.True(Ui.WaitFor(Function() Box(form, "_uri_Text_8") = "151.300"))

            Dde(form, form.dde_Command, DialogResult.No)
            DdeData.SetValue("RSS", "USD/JPY.R", "買気配値", "151.4")
            ' After No, the 151.4 change must never appear; the box keeps its last value 151.300.
            Assert.False(Ui.WaitFor(Function() Box(form, "_uri_Text_8") <> "151.300", 1500))
        Finally
            Harness.Close(form)
            DdeData.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub BoardShowsTheStockWhenTheSecondInstrumentsServerIsAbsent()
        Dim form = OpenWithIssue(False)
        Try
            ' Rewrites the quote file without the lines that start with RSS, a tab and USD/JPY.R,
            ' so the second instrument has no data at all; the stock price must still reach row 3.
            File.WriteAllLines(DdeData.QuoteFile, File.ReadAllLines(DdeData.QuoteFile).Where(Function(l) Not l.StartsWith("RSS" & vbTab & "USD/JPY.R")))
            Harness.AdministratorCtrlShiftRightClick(form, form.dde_Command)
            Dde(form, form.dde_Command, DialogResult.Yes)
            Assert.Equal("4,050", Box(form, "_kakaku_Text_3"))
        Finally
            Harness.Close(form)
            DdeData.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub SecondInstrumentFromMt4UsesTheSymbolTheAdministratorSets()
        Dim form = OpenWithIssue(False)
        Try
            Harness.PassAdministrator(form)
            Harness.Click(form.DDE_RadioButton2)
            ' After the second radio button is clicked, the private field fxddeserverid is
            ' expected to be 1.
            Assert.Equal(1, Harness.Field(form, "fxddeserverid"))
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            ' Three replies for the three symbol prompts: USDJPY, a cancel and an empty string.
            ' The assertion after the right-click shows only the first prompt changed its symbol;
            ' the other two end as EURJPY_ and DJ30m.
            Ui.Reply("USDJPY", Ui.Cancel, "")
            Harness.MouseDown(form.DDE_RadioButton2, MouseButtons.Right)
            Assert.Equal({"USDJPY", "EURJPY_", "DJ30m"}, {Harness.Field(form, "fxsimbleusd"), Harness.Field(form, "fxsimbleeur"), Harness.Field(form, "fxsimbledj30m")})
            Ui.Reply(DialogResult.Yes, DialogResult.Yes)
            Harness.MouseDown(form.dde_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            ' The dialogs raised by the right-click are collected and dropped here, so the Single
            ' assertion inside Dde counts only the confirmation of its own press.
            Ui.TakeDialogs()
            Dde(form, form.dde_Command, DialogResult.Yes)
            ' Both USDJPY_ and USDJPY receive a bid, and only 151.400 is expected, so the board
            ' follows the symbol set above and not the suffixed one.
            DdeData.SetValue("MT4", "BID", "USDJPY_", "151.3")
            DdeData.SetValue("MT4", "BID", "USDJPY", "151.4")
            Assert.True(Ui.WaitFor(Function() Box(form, "_uri_Text_8") = "151.400"))
        Finally
            Harness.Close(form)
            DdeData.Remove()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheNoticePriceCopiesTheWatchedPrice()
        Dim form = OpenWithIssue(False)
        Try
            Dde(form, form.dde_Command, DialogResult.Yes)
            ' OnDoubleClick is protected, so it is found by reflection with NonPublic and invoked
            ' on the form's thread; this raises DoubleClick without a mouse, after which the box
            ' holds the watched price 4,050.
            Ui.Run(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form.TargetPriceTextBox, New Object() {EventArgs.Empty}))
            Assert.Equal("4,050", Box(form, "TargetPriceTextBox"))
        Finally
            Harness.Close(form)
            DdeData.Remove()
        End Try
    End Sub
End Class
