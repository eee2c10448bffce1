''' <summary>Log in and log out against the brokers' stand-in.</summary>
Public Class LoginTests
    ''' <summary>
    ''' One run for each company id from 1 to 4.
    ''' </summary>
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub LogInThenOut(ByVal companyId As Integer)
        Dim form = Session.Open(companyId)
        Try
            Harness.Click(form.login_Command)
            Assert.True(CBool(Harness.Field(form, "LoginSuccess")))
            ' After a successful login, login is disabled while logout, search, search3 and Timer1
            ' are enabled; the checks run on the form's thread.
            Ui.Run(Sub()
                       Assert.False(form.login_Command.Enabled)
                       Assert.True(form.logout_Command.Enabled)
                       Assert.True(form.search_Command.Enabled)
                       Assert.True(form.search3_Command.Enabled)
                       Assert.True(form.Timer1.Enabled)
                   End Sub)
            Harness.Click(form.logout_Command)
            Assert.False(CBool(Harness.Field(form, "LoginSuccess")))
            ' Logout reverses login and stops Timer1; the search buttons are not checked here.
            Ui.Run(Sub()
                       Assert.True(form.login_Command.Enabled)
                       Assert.False(form.logout_Command.Enabled)
                       Assert.False(form.Timer1.Enabled)
                   End Sub)
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub WrongPasswordIsRefused(ByVal companyId As Integer)
        ' With the wrong password, LoginSuccess stays False and search stays disabled.
        Dim form = Session.Open(companyId, password:="wrong")
        Try
            Harness.Click(form.login_Command)
            Assert.False(CBool(Harness.Field(form, "LoginSuccess")))
            Ui.Run(Sub()
                       Assert.True(form.login_Command.Enabled)
                       Assert.False(form.search_Command.Enabled)
                   End Sub)
        Finally
            Harness.Close(form)
        End Try
    End Sub

    ''' <summary>
    ''' Each company id is paired with the broker name that must appear in the mail subject.
    ''' </summary>
    <Theory, InlineData(1, "楽天証券"), InlineData(2, "松井証券"), InlineData(3, "野村ネット証券"), InlineData(4, "カブドットコム証券")>
    Public Sub AdministratorsLogoutMailsTheBuyingPower(ByVal companyId As Integer, ByVal broker As String)
        ' The earlier messages are taken and dropped first, so the Single() below sees only this
        ' test's mail.
        MailSink.TakeMessages()
        Dim form = Session.Open(companyId)
        Try
            Harness.PassAdministrator(form)
            ' The mail boxes point the form at localhost and the port MailSink reports.
            Ui.Run(Sub()
                       form.Mail_Server_TextBox.Text = "localhost"
                       form.Mail_Port_TextBox.Text = CStr(MailSink.Port())
                       form.Mail_Send_TextBox.Text = MailSink.Sender
                       form.Mail_Receive_TextBox.Text = MailSink.Receiver
                   End Sub)
            Harness.Click(form.login_Command)
            ' Ctrl+Shift+right-click on ログアウト, answered Yes: the report is mailed, then the logout.
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            Ui.Reply(MsgBoxResult.Yes)
            Harness.MouseDown(form.logout_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            ' The answer Yes still ends with LoginSuccess False, so the mail goes out and the
            ' logout follows it.
            Assert.False(CBool(Harness.Field(form, "LoginSuccess")))
            Dim mail = MailSink.TakeMessages().Single()
            Assert.Equal("ログアウト情報（" & broker & "： " & My.Computer.Name & "）", MailSink.Header(mail, "Subject"))
            ' The body must hold an amount of digits and commas, with an optional space before 円.
            Assert.Matches("：[0-9,]+ ?円", MailSink.Body(mail))
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
