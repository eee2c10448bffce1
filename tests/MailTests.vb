''' <summary>The order notice and 障害情報 mails, through the mail server's stand-in.</summary>
Public Class MailTests
    ''' <summary>
    ''' Returns an administrator form whose mail settings come from PointProgramAt, after any mail
    ''' already taken.
    ''' </summary>
    Private Function OpenWithMail(ByVal server As String, ByVal port As Integer) As deal_Form
        MailSink.TakeMessages()
        Try
            ' DeleteSetting raises ArgumentException when the DRAVATIX section does not exist, so
            ' a first run with no saved settings carries on.
            DeleteSetting("DRAVATIX")
        Catch ex As ArgumentException
        End Try
        MailSink.PointProgramAt(server, port)
        Dim form = Harness.Open(keepSettings:=True)
        Harness.PassAdministrator(form)
        Return form
    End Function

    ''' <summary>
    ''' The loop variable file hides the File class inside the loop, since VB names are
    ''' case-insensitive, hence IO.File.Delete.
    ''' </summary>
    Private Sub DeleteAppFiles(ByVal pattern As String)
        For Each file In Directory.GetFiles(AppFolder, pattern)
            IO.File.Delete(file)
        Next
    End Sub

    <Fact>
    Public Sub OrderNoticeIsMailed()
        Dim form = OpenWithMail("localhost", MailSink.Port())
        Try
            Ui.Run(Sub()
                       form.meigara_code.Text = "6501" : form.meigaramei.Text = "日立製作所"
                       form.orderValue_Text.Text = "100" : form.marketOrderPrice_Text.Text = "4,060"
                       form.marketOrderKbn_Option(0).Checked = True
                   End Sub)
            ' What a new order's success passes on (deal_Form.NewOrderParamsKabuComAndSimulation.vb).
            Dim record = "新規注文シミュレーション," & CStr(Harness.Invoke(form, "fncNewOderFormInfomation"))
            Harness.Invoke(form, "OutPrintSuccessInfomation", record, "注文を受け付けました。")
            ' One mail: a sent mail is not retried.
            Dim mail = MailSink.TakeMessages().Single()
            Assert.EndsWith("<" & MailSink.Receiver & ">", MailSink.Header(mail, "To"))
            Dim subject = MailSink.Header(mail, "Subject")
            Assert.StartsWith("新規注文シミュレーション 現物買いの注文を受け付けました。（", subject)
            ' The price box's 4,060 appears in the subject without the comma as 4060円, and the
            ' quantity of 100 as 100枚.
            Assert.Contains(" 4060円 100枚 マルチシステム番号：000 MailNo:001 ", subject)
        Finally
            Harness.Close(form)
            DeleteAppFiles("AUTO_DEAL_SUCCESS_*")
        End Try
    End Sub

    <Fact>
    Public Sub FaultNoticeIsMailed()
        Dim form = OpenWithMail("localhost", MailSink.Port())
        Try
            ' Index 1 is the notice whose subject reads 自動売買システムの準備が完了しました。
            Ui.Run(Sub() form.ErrorComboBox.SelectedIndex = 1)
            Harness.Click(form.Mail_Send_Button)
            Dim mail = MailSink.TakeMessages().Single()
            Assert.Equal("自動売買システムの準備が完了しました。 （" & My.Computer.Name & "）", MailSink.Header(mail, "Subject"))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub MailPasswordIsSavedEncryptedAndReadBack()
        Dim form = OpenWithMail("localhost", MailSink.Port())
        ' Closing the form on its own thread comes before Harness.Close, and the assertions then
        ' expect the mail password saved under Addin, CalvaFenMailPass: not empty and not holding
        ' mailpass as plain text.
        Ui.Run(Sub() form.Close())
        Harness.Close(form)
        Dim saved = GetSetting("DRAVATIX", "Addin", "CalvaFenMailPass", "")
        Assert.NotEqual("", saved)
        Assert.DoesNotContain("mailpass", saved)
        ' A new form opened with the same settings must show mailpass again in its password box.
        form = Harness.Open(keepSettings:=True)
        Try
            Assert.Equal("mailpass", Ui.Run(Function() form.Mail_Pass_TextBox.Text))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub MailToAServerThatDoesNotAnswerIsLoggedAsTheProgramsError()
        ' Port 0 makes the system pick a free port; once the listener stops, nothing answers on
        ' it, so every send attempt fails to connect.
        Dim closed As New TcpListener(Net.IPAddress.Loopback, 0)
        closed.Start()
        Dim port = CType(closed.LocalEndpoint, Net.IPEndPoint).Port
        closed.Stop()
        Dim form = OpenWithMail("localhost", port)
        ' The error log is named with Now in yyyyMMdd form, so the send and this path must fall on
        ' the same day.
        Dim log = Path.Combine(AppFolder, "株てくおーとメール送信エラー情報_" & Format(Now, "yyyyMMdd") & ".txt")
        Try
            Ui.Run(Sub() form.ErrorComboBox.SelectedIndex = 1)
            Harness.Click(form.Mail_Send_Button)
            ' Five tries, each logged.
            Dim logged = IO.File.ReadAllText(log)
            ' Five entries are expected, one per attempt, and the log also holds the subject of
            ' the mail that failed.
            Assert.Equal(5, Text.RegularExpressions.Regex.Matches(logged, "メール送信エラー日時：").Count)
            Assert.Contains("自動売買システムの準備が完了しました。", logged)
        Finally
            Harness.Close(form)
            IO.File.Delete(log)
        End Try
    End Sub
End Class
