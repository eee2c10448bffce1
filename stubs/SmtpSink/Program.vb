' Stand-in for the mail server (SMTP) that the program sends its order and 障害情報 notices to,
' which can't be had here. It takes SMTP on 127.0.0.1 and writes each message it receives, as
' sent, to FOLDER as a .eml file. Port 0 takes any free port; the port is printed on start.
'
'   mono SmtpSink.exe PORT FOLDER

Module Program
    Private count As Integer

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SmtpSink PORT FOLDER")
            Return 2
        End If
        Dim folder = args(1)
        Directory.CreateDirectory(folder)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on " & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim session As New Thread(Sub() Serve(client, folder)) With {.IsBackground = True}
            session.Start()
        Loop
    End Function

    ''' <summary>One SMTP session: any sender, recipients and login are accepted.</summary>
    Private Sub Serve(ByVal client As TcpClient, ByVal folder As String)
        Try
            Using stream = client.GetStream(), reader As New StreamReader(stream, Encoding.ASCII), writer As New StreamWriter(stream, Encoding.ASCII)
                writer.NewLine = vbCrLf
                writer.AutoFlush = True
                writer.WriteLine("220 localhost SmtpSink")
                Do
                    Dim line = reader.ReadLine()
                    If line Is Nothing Then Return
                    Dim verb = line.Split(" "c)(0).ToUpperInvariant()
                    Select Case verb
                        Case "EHLO"
                            writer.WriteLine("250-localhost")
                            writer.WriteLine("250 AUTH LOGIN PLAIN")
                        Case "HELO", "MAIL", "RCPT", "RSET", "NOOP"
                            writer.WriteLine("250 OK")
                        Case "AUTH"
                            ' The answers still to come: LOGIN asks for the user and the password,
                            ' PLAIN for one line, less what came with the command.
                            Dim words = line.Split(" "c)
                            Dim asks = If(words.Length > 1 AndAlso words(1).ToUpperInvariant() = "LOGIN", 2, 1) - (words.Length - 2)
                            For i = 1 To asks
                                writer.WriteLine("334 ")
                                reader.ReadLine()
                            Next
                            writer.WriteLine("235 Authentication succeeded")
                        Case "DATA"
                            writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim message As New StringBuilder()
                            Do
                                Dim dataLine = reader.ReadLine()
                                If dataLine Is Nothing OrElse dataLine = "." Then Exit Do
                                If dataLine.StartsWith("..") Then dataLine = dataLine.Substring(1)
                                message.Append(dataLine).Append(vbCrLf)
                            Loop
                            Dim name = Format(Now, "yyyyMMdd-HHmmss-fff") & "-" & Interlocked.Increment(count) & ".eml"
                            File.WriteAllText(Path.Combine(folder, name), message.ToString(), Encoding.ASCII)
                            writer.WriteLine("250 OK: queued as " & name)
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Return
                        Case Else
                            writer.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub
End Module
