''' <summary>Issue 3: log in and log out against the brokers' stand-in.</summary>
Public Class LoginTests
    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub LogInThenOut(ByVal companyId As Integer)
        Dim form = Session.Open(companyId)
        Try
            Harness.Click(form.login_Command)
            Assert.True(CBool(Harness.Field(form, "LoginSuccess")))
            Ui.Run(Sub()
                       Assert.False(form.login_Command.Enabled)
                       Assert.True(form.logout_Command.Enabled)
                       Assert.True(form.search_Command.Enabled)
                       Assert.True(form.search3_Command.Enabled)
                       Assert.True(form.Timer1.Enabled)
                   End Sub)
            Harness.Click(form.logout_Command)
            Assert.False(CBool(Harness.Field(form, "LoginSuccess")))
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
End Class
