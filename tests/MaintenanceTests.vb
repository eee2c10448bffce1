''' <summary>The 保守 tab's response panes and ヘルプ.</summary>
Public Class MaintenanceTests
    ''' <summary>
    ''' Invokes a non-public instance method by name with EventArgs.Empty on the form's thread,
    ''' which reaches protected On* handlers such as OnOpened without the real event.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String)
        Ui.Run(Sub() target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {EventArgs.Empty}))
    End Sub

    <Fact>
    Public Sub ResponsePanesShowTheLastPageAndClear()
        Dim form = Harness.Open()
        Try
            Dim url = Sites.Url(1) & "/oms/stock?code=6501"
            ' GetoHttp is called by reflection with the page URL and 保守, and the three panes are
            ' then checked on the 保守 tab, index 4.
            Harness.Invoke(form, "GetoHttp", url, "保守")
            Ui.Run(Sub() form.SSTab1.SelectedIndex = 4)
            ' Pane 0 gets the raw HTML, pane 1 the text with its tags removed, pane 2 the URL.
            Dim panes = {form._oHttpResponse_RichTextBox_0, form._oHttpResponse_RichTextBox_1, form._oHttpResponse_RichTextBox_2}
            Ui.Run(Sub()
                       Assert.Contains("<h1>日立製作所（6501）</h1>", panes(0).Text)
                       Assert.Contains("日立製作所（6501）", panes(1).Text)
                       Assert.DoesNotContain("<h1>", panes(1).Text)
                       Assert.Equal(url, panes(2).Text)
                   End Sub)
            ' HTML, TEXT and PARM each show their own pane.
            For Each shown In {2, 1, 0}
                Harness.Click({form._oHttpResponse_Option_0, form._oHttpResponse_Option_1, form._oHttpResponse_Option_2}(shown))
                ' For shown = 1 the expected array is {False, True, False}: only the chosen
                ' option's pane is visible. Starting from 2 makes each click change the pane.
                Assert.Equal({shown = 0, shown = 1, shown = 2}, Ui.Run(Function() panes.Select(Function(p) p.Visible).ToArray()))
            Next
            ' The context menu acts on the shown pane: select all, then delete.
            Harness.Click(form._oHttpResponse_Option_2)
            Ui.Run(Sub() form.SelectAll.PerformClick())
            ' Raising OnOpened makes the menu work out its items from the selection in the shown
            ' pane; with text selected, Delete and Copy are enabled.
            Raise(form.AutoVerbMenu, "OnOpened")
            Assert.True(Ui.Run(Function() form.Delete.Enabled AndAlso form.Copy.Enabled))
            Ui.Run(Sub() form.Delete.PerformClick())
            Assert.Equal("", Ui.Run(Function() panes(2).Text))
            Raise(form.AutoVerbMenu, "OnOpened")
            ' Once the pane is empty, opening the menu again leaves Delete disabled.
            Assert.False(Ui.Run(Function() form.Delete.Enabled))
            Harness.Click(form.oHttpResponse_Command)
            ' oHttpResponse_Command empties all three panes, not only the shown one.
            Assert.Equal({"", "", ""}, Ui.Run(Function() panes.Select(Function(p) p.Text).ToArray()))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub HelpShowsTheHelpFile()
        Dim form = Harness.Open()
        Try
            Harness.Click(form.help_Command)
            ' Single fails if no visible window or more than one is titled calvafenhelp.hlp; its
            ' first control holds the help text.
            Dim help = Ui.Run(Function() Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "calvafenhelp.hlp" AndAlso f.Visible))
            Ui.Run(Sub()
                       Assert.Contains("■ 新規注文", help.Controls(0).Text)
                       Assert.Contains("■ 保守", help.Controls(0).Text)
                       help.Close()
                   End Sub)
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
