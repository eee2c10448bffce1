
''' <summary>
''' Starts the mail server's stand-in (stubs/SmtpSink) once for the run on a free port and points
''' the program's mail settings at it; the messages it receives are read from its folder.
''' </summary>
Module MailSink
    Public Const Sender As String = "calvafen@localhost"
    Public Const Receiver As String = "owner@localhost"
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), "calvafen-mail-" & Process.GetCurrentProcess().Id)

    Private server As Process
    Private serverPort As Integer

    ''' <summary>The stand-in's port, the stand-in started if it isn't yet.</summary>
    Public Function Port() As Integer
        If server IsNot Nothing AndAlso Not server.HasExited Then Return serverPort
        server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppFolder, "SmtpSink.exe") & """ 0 """ & Folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        serverPort = CInt(server.StandardOutput.ReadLine().Split(" "c).Last())
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer
        Return serverPort
    End Function

    Private Sub StopServer(ByVal sender As Object, ByVal e As EventArgs)
        If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Saves the mail settings (server, port, login, addresses) before a form opens.</summary>
    Public Sub PointProgramAt(ByVal server As String, ByVal smtpPort As Integer)
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailServer", server)
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailPort", CStr(smtpPort))
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailSend", Sender)
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailReceive", Receiver)
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailLogin", "calvafen")
        SaveSetting("DRAVATIX", "Addin", "CalvaFenMailPass", "mailpass")
    End Sub

    ''' <summary>The messages received so far, oldest first, as their header lines (unfolded) and body; forgets them.</summary>
    Public Function TakeMessages() As List(Of String)
        Dim messages As New List(Of String)
        If Not Directory.Exists(Folder) Then Return messages
        For Each file In Directory.GetFiles(Folder, "*.eml").OrderBy(Function(f) f)
            messages.Add(IO.File.ReadAllText(file).Replace(vbCrLf & " ", " ").Replace(vbCrLf & vbTab, " "))
            IO.File.Delete(file)
        Next
        Return messages
    End Function

    ''' <summary>A mail's text: the body as SmtpClient sends it here, base64 of UTF-8.</summary>
    Public Function Body(ByVal mail As String) As String
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(mail.IndexOf(vbCrLf & vbCrLf) + 4).Replace(vbCrLf, "")))
    End Function

    ''' <summary>A header's value with its encoded words (=?charset?B?...?=) decoded.</summary>
    Public Function Header(ByVal message As String, ByVal name As String) As String
        Dim line = message.Split({vbCrLf}, StringSplitOptions.None).First(Function(l) l.StartsWith(name & ": ", StringComparison.OrdinalIgnoreCase))
        Dim value = line.Substring(name.Length + 2)
        value = Text.RegularExpressions.Regex.Replace(value, "\?=\s+=\?", "?==?")
        Return Text.RegularExpressions.Regex.Replace(value, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=", Function(m) Text.Encoding.GetEncoding(m.Groups(1).Value).GetString(Decode(m.Groups(2).Value.ToUpperInvariant(), m.Groups(3).Value)))
    End Function

    Private Function Decode(ByVal kind As String, ByVal text As String) As Byte()
        If kind = "B" Then Return Convert.FromBase64String(text)
        Dim bytes As New List(Of Byte)
        Dim i = 0
        Do While i < text.Length
            If text(i) = "="c Then
                bytes.Add(Convert.ToByte(text.Substring(i + 1, 2), 16))
                i += 3
            Else
                bytes.Add(CByte(AscW(If(text(i) = "_"c, " "c, text(i)))))
                i += 1
            End If
        Loop
        Return bytes.ToArray()
    End Function
End Module
