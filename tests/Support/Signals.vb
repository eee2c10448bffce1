''' <summary>
''' The analysis program's stand-in (stubs/SignalSender): the stock table it keeps (ktec.sys and
''' ktec.fin, for the stand-in brokers' stocks) and the signal records it sends to the program.
''' </summary>
Module Signals
    ''' <summary>The analysis program's folder (setting DravatixSystemDir), with its stock table.</summary>
    Public ReadOnly Property KtecFolder As String = Path.Combine(AppFolder, "ktec") & Path.DirectorySeparatorChar

    ''' <summary>Writes the stock table once and saves the setting that points the program at it, before a form opens.</summary>
    Public Sub PointProgramAtKtec()
        If Not File.Exists(KtecFolder & "ktec.sys") Then
            Directory.CreateDirectory(KtecFolder)
            Assert.Equal(0, Run("ktec", KtecFolder, "6501:HITACHI:100", "7203:TOYOTA:100", "9432:NTT:100"))
        End If
        SaveSetting("DRAVATIX", "Addin", "DravatixSystemDir", KtecFolder)
    End Sub

    ''' <summary>
    ''' A form for broker 1 logged in by the administrator's tick-data simulation login (no broker
    ''' session): the signals' orders are simulated, with names and units from the stock table.
    ''' </summary>
    Public Function TickDataLoggedIn() As deal_Form
        Dim form = Session.Open(1)
        Harness.AdministratorCtrlShiftRightClick(form, form.login_Command)
        Return form
    End Function

    ''' <summary>Sends one record to the program's slot, e.g. Send("MsgId=3", "DscrCd=6501"); fields not given are 0.</summary>
    Public Sub Send(ByVal ParamArray fields() As String)
        Assert.Equal(0, Run("send", fields))
    End Sub

    ''' <summary>
    ''' Waits (Timer1 polls once a second; each logged order pauses 3 s) until the condition holds
    ''' and the form has finished the signal: Timer1 is off while one is processed, and its order
    ''' path lets other work run meanwhile.
    ''' </summary>
    Public Sub WaitUntilDone(ByVal form As deal_Form, ByVal condition As Func(Of Boolean))
        Assert.True(Ui.WaitFor(Function() condition() AndAlso form.Timer1.Enabled, 30000))
    End Sub

    Private Function Run(ByVal command As String, ByVal ParamArray args() As String) As Integer
        Dim info As New ProcessStartInfo("mono", Quote(Path.Combine(AppFolder, "SignalSender.exe")) & " " & command & " " & String.Join(" ", args.Select(AddressOf Quote))) With {.UseShellExecute = False}
        Using p = Process.Start(info)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Function Quote(ByVal text As String) As String
        Return """" & text & """"
    End Function
End Module
