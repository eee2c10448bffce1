''' <summary>時刻取得 against chronyd on localhost.</summary>
Public Class TimeTests
    <Fact>
    Public Sub TimeFromLocalhostIsReportedInTheMaintenancePane()
        NtpServer.Start()
        Dim form = Harness.Open()
        Try
            Harness.PassAdministrator(form)
            Ui.Run(Sub() form.hostBox.SelectedIndex = 0)
            Harness.Click(form.getButton)
            Dim report = Ui.Run(Function() form._oHttpResponse_RichTextBox_0.Text)
            Assert.StartsWith("---------------------------- localhost", report)
            Assert.Contains("・上位サーバーを参照中。（Stratum=10）", report)
            Assert.Contains("・参照した上位サーバーは [127.127.1.1] です。", report)
            ' The error and precision figures vary from run to run, so only their format is
            ' matched: digits, three decimals and the power of two.
            Assert.Matches("このサーバーの誤差は \d+\.\d{3}±\d+\.\d{3}秒です", report)
            Assert.Matches("（2の-\d+乗秒）", report)
            ' The button must be enabled again after the query, so another query is possible.
            Assert.True(Ui.Run(Function() form.getButton.Enabled))
        Finally
            ' Closed in Finally so a failed assertion doesn't leave the form open on the shared UI
            ' thread for the next test.
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub HostThatDoesNotAnswerIsReportedAsAnError()
        NtpServer.Start()
        Dim form = Harness.Open()
        Try
            Harness.PassAdministrator(form)
            ' A loopback address where no NTP server listens (chronyd binds 127.0.0.1 only).
            Ui.Run(Sub() form.hostBox.SelectedIndex = form.hostBox.Items.Add("127.0.0.2"))
            Harness.Click(form.getButton)
            Dim report = Ui.Run(Function() form._oHttpResponse_RichTextBox_0.Lines)
            ' A failed host gets a header of asterisks rather than dashes, followed by an error
            ' line whose wording isn't pinned.
            Assert.Equal("******************************* 127.0.0.2", report(0))
            Assert.NotEqual("", report(1))
            Assert.True(Ui.Run(Function() form.getButton.Enabled))
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
