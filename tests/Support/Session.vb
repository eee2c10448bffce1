''' <summary>A form for one broker, behind the licence check, and its login against the stand-in.</summary>
Module Session
    ''' <summary>Opens the form pointed at the stand-in, with a passed licence, broker chosen and credentials typed.</summary>
    Public Function Open(ByVal companyId As Integer, Optional ByVal password As String = Sites.Password) As deal_Form
        Try
            DeleteSetting("DRAVATIX")
        Catch ex As ArgumentException
        End Try
        Sites.PointProgramAtSites()
        Signals.PointProgramAtKtec()
        Dim form = Harness.Open(keepSettings:=True)
        Harness.PassLicence(form)
        Ui.Run(Sub()
                   form.Company_Option(companyId - 1).Checked = True
                   form.LoginId_Text(companyId - 1).Text = Sites.LoginId
                   form.LoginPassWord_Text(companyId - 1).Text = password
                   form.DealPassWord_Text(companyId - 1).Text = Sites.DealPassword
               End Sub)
        Return form
    End Function

    ''' <summary>Opens the form for a broker and clicks ログイン.</summary>
    Public Function LoggedIn(ByVal companyId As Integer) As deal_Form
        Dim form = Open(companyId)
        Harness.Click(form.login_Command)
        Ui.TakeDialogs()
        Return form
    End Function
End Module
