
''' <summary>
''' Debian's chronyd serving this machine's time on 127.0.0.1:123 (hostBox's "localhost"), started
''' as root with tests/Data/chrony.conf unless an NTP server already answers there.
''' </summary>
Module NtpServer
    Public Sub Start()
        If Answers() Then Return
        Using p = Process.Start(New ProcessStartInfo("chronyd", "-x -f """ & Path.Combine(AppFolder, "Data", "chrony.conf") & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        Dim until = DateTime.Now.AddSeconds(10)
        Do Until Answers()
            If DateTime.Now > until Then Throw New TimeoutException("chronyd did not answer on 127.0.0.1:123")
            Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>Whether a client-mode NTP request to 127.0.0.1:123 gets a reply.</summary>
    Private Function Answers() As Boolean
        Using client As New UdpClient()
            client.Client.ReceiveTimeout = 500
            Dim request(47) As Byte
            request(0) = &H1B
            Try
                client.Send(request, request.Length, "127.0.0.1", 123)
                Dim from As New Net.IPEndPoint(Net.IPAddress.Any, 0)
                Return client.Receive(from).Length >= 48
            Catch ex As SocketException
                Return False
            End Try
        End Using
    End Function
End Module
