
''' <summary>Opens the program's main form as a start does and reaches its private state and handlers.</summary>
Module Harness
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>The program's folder (apppath), where it writes its logs and reads its files.</summary>
    Public ReadOnly Property AppFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>A new user's start: settings cleared, then the form shown so that Load runs.</summary>
    Public Function Open(Optional ByVal keepSettings As Boolean = False) As deal_Form
        If Not keepSettings Then
            Try
                DeleteSetting("DRAVATIX")
            Catch ex As ArgumentException
            End Try
        End If
        Ui.TakeDialogs()
        Return Ui.Run(Function()
                          Dim form As New deal_Form()
                          form.Show()
                          Return form
                      End Function)
    End Function

    ''' <summary>
    ''' The state that a passed auto-trade licence check leaves on the form (calvafenpasscheck), with
    ''' the login button as a start with that licence leaves it.
    ''' </summary>
    Public Sub PassLicence(ByVal form As deal_Form)
        Ui.Run(Sub()
                   SetField(form, "calvafenpasscheck", True)
                   form.login_Command.Enabled = True
               End Sub)
    End Sub

    ''' <summary>The state that a passed administrator check leaves (administratorpasscheck).</summary>
    Public Sub PassAdministrator(ByVal form As deal_Form)
        Ui.Run(Sub()
                   SetField(form, "administratorpasscheck", True)
                   form.login_Command.Enabled = True
               End Sub)
    End Sub

    ''' <summary>The administrator's Ctrl+Shift right click on a control, its question answered yes.</summary>
    Public Sub AdministratorCtrlShiftRightClick(ByVal form As deal_Form, ByVal control As Control)
        PassAdministrator(form)
        HoldKeys(Keys.Control Or Keys.Shift)
        Ui.Reply(DialogResult.Yes)
        MouseDown(control, MouseButtons.Right)
        HoldKeys(Keys.None)
        Ui.TakeDialogs()
    End Sub

    Public Function Field(ByVal form As Object, ByVal name As String) As Object
        Return Ui.Run(Function() FieldInfo(form, name).GetValue(form))
    End Function

    Public Sub SetField(ByVal form As Object, ByVal name As String, ByVal value As Object)
        Dim info = FieldInfo(form, name)
        info.SetValue(form, Convert.ChangeType(value, info.FieldType))
    End Sub

    Private Function FieldInfo(ByVal form As Object, ByVal name As String) As FieldInfo
        Dim info = form.GetType().GetField(name, Flags)
        If info Is Nothing Then Throw New MissingFieldException(form.GetType().Name, name)
        Return info
    End Function

    ''' <summary>Calls one of the form's own procedures (a handler, for a click the program handles) on the UI thread.</summary>
    Public Function Invoke(ByVal form As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return Ui.Run(Function()
                          Dim method = form.GetType().GetMethod(name, Flags)
                          If method Is Nothing Then Throw New MissingMethodException(form.GetType().Name, name)
                          Try
                              Return method.Invoke(form, args)
                          Catch ex As TargetInvocationException
                              Throw ex.InnerException
                          End Try
                      End Function)
    End Function

    ''' <summary>A click on a control, through the handlers the form attached to it.</summary>
    Public Sub Click(ByVal control As Control)
        Ui.Run(Sub() GetType(Control).GetMethod("OnClick", Flags).Invoke(control, New Object() {EventArgs.Empty}))
    End Sub

    ''' <summary>A double click on a control, through the handlers the form attached to it.</summary>
    Public Sub DoubleClick(ByVal control As Control)
        Ui.Run(Sub() GetType(Control).GetMethod("OnDoubleClick", Flags).Invoke(control, New Object() {EventArgs.Empty}))
    End Sub

    ''' <summary>A mouse press on a control with modifier keys held, through its MouseDown handlers.</summary>
    Public Sub MouseDown(ByVal control As Control, ByVal button As MouseButtons, Optional ByVal x As Integer = 1, Optional ByVal y As Integer = 1)
        Ui.Run(Sub() GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(control, New Object() {New MouseEventArgs(button, 1, x, y, 0)}))
    End Sub

    ''' <summary>
    ''' Holds modifier keys down (or releases them with Keys.None) as the program reads them through
    ''' Control.ModifierKeys: Mono's X11 driver keeps the key state in a table.
    ''' </summary>
    Public Sub HoldKeys(ByVal keys As Keys)
        Ui.Run(Sub()
                   Dim xplat = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
                   Dim driver = xplat.GetField("driver", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
                   Dim keyboardField = driver.GetType().GetField("Keyboard", BindingFlags.Static Or Flags)
                   Dim keyboard = keyboardField.GetValue(If(keyboardField.IsStatic, Nothing, driver))
                   Dim table = DirectCast(keyboard.GetType().GetField("key_state_table", Flags).GetValue(keyboard), Byte())
                   table(&H10) = If((keys And Keys.Shift) <> 0, CByte(&H80), CByte(0))
                   table(&H11) = If((keys And Keys.Control) <> 0, CByte(&H80), CByte(0))
                   table(&H12) = If((keys And Keys.Alt) <> 0, CByte(&H80), CByte(0))
               End Sub)
    End Sub

    Public Sub Close(ByVal form As deal_Form)
        HoldKeys(Keys.None)
        Ui.Run(Sub() form.Dispose())
        Ui.TakeDialogs()
    End Sub
End Module
