''' <summary>The start.</summary>
Public Class StartTests
    ''' <summary>
    ''' A first start with settings cleared shows an expired trial licence with its end date. Login
    ''' stays disabled, the tool group and the evaluation and report buttons stay hidden, and no
    ''' dialog comes up.
    ''' </summary>
    <Fact>
    Public Sub NewUserSeesExpiredTrialWithToolsHiddenAndLoginOff()
        Dim form = Harness.Open()
        Try
            Ui.Run(Sub()
                       Assert.Equal("ライセンス情報 (試用期限切れユーザ)", form.License_Frame.Text)
                       Assert.StartsWith("試用期限：", form.Limit_Label.Text)
                       Assert.EndsWith("まででした。", form.Limit_Label.Text)
                       Assert.False(form.login_Command.Enabled)
                       Assert.False(form.GroupBox3.Visible)
                       Assert.False(form.evaluation_Command.Visible)
                       Assert.False(form.CorporateReport_Button.Visible)
                   End Sub)
            Assert.Empty(Ui.TakeDialogs())
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
