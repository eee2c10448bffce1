
''' <summary>
''' Starts the brokers' stand-in (stubs/BrokerSite) once for the run, with a localhost certificate
''' that Mono trusts, and points the program's broker settings at it.
''' </summary>
Public Module Sites
    Public Const LoginId As String = "user0001"
    Public Const Password As String = "pass0001"
    Public Const DealPassword As String = "deal0001"
    ''' <summary>The stand-in's port: CALVAFEN_TEST_PORT, else 44321.</summary>
    Public ReadOnly Property Port As Integer = If(Environment.GetEnvironmentVariable("CALVAFEN_TEST_PORT") Is Nothing, 44321, CInt(Environment.GetEnvironmentVariable("CALVAFEN_TEST_PORT")))

    Private server As Process

    ''' <summary>The data file the stand-in serves: quotes and opening accounts (tests/Data/brokersite.txt).</summary>
    Public ReadOnly Property DataFile As String = Path.Combine(AppFolder, "Data", "brokersite.txt")

    ''' <summary>Broker n's base URL, the stand-in started if it isn't yet.</summary>
    Public Function Url(ByVal companyId As Integer) As String
        Start()
        Return "https://localhost:" & Port & "/" & companyId
    End Function

    ''' <summary>Saves the settings that point the program at the stand-in, before a form opens.</summary>
    Public Sub PointProgramAtSites()
        For id = 1 To 4
            SaveSetting("DRAVATIX", "Addin", "CalvaFenBrokerUrl" & id, Url(id))
        Next
    End Sub

    Private Sub Start()
        If server IsNot Nothing AndAlso Not server.HasExited Then Return
        MakeCertificate()
        server = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {Quote(Path.Combine(AppFolder, "BrokerSite.exe")), CStr(Port), Quote(DataFile), LoginId, Password, DealPassword})) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim log = TextWriter.Synchronized(New StreamWriter(Path.Combine(AppFolder, "brokersite.log")) With {.AutoFlush = True})
        AddHandler server.OutputDataReceived, Sub(s, e) log.WriteLine(e.Data)
        AddHandler server.ErrorDataReceived, Sub(s, e) log.WriteLine(e.Data)
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf StopServer
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf StopServer
        Dim until = DateTime.Now.AddSeconds(30)
        Do
            Try
                Using client As New TcpClient("localhost", Port)
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Loop While DateTime.Now < until
        Throw New TimeoutException("the brokers' stand-in did not start")
    End Sub

    Private Sub StopServer(ByVal sender As Object, ByVal e As EventArgs)
        If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
    End Sub

    Private Function Quote(ByVal text As String) As String
        Return """" & text & """"
    End Function

    ''' <summary>
    ''' A certificate for localhost, made with openssl: HttpListener finds it as PORT.cer and PORT.pvk,
    ''' and cert-sync makes this user's Mono trust it.
    ''' </summary>
    Private Sub MakeCertificate()
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener")
        Dim cer = Path.Combine(folder, Port & ".cer")
        If File.Exists(cer) Then Return
        Directory.CreateDirectory(folder)
        Dim pem = Path.Combine(folder, Port & ".pem")
        Dim key = Path.Combine(folder, Port & ".key")
        Dim pvk = Path.Combine(folder, Port & ".pvk")
        Do
            Run("openssl", "req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=localhost -addext subjectAltName=DNS:localhost -keyout " & Quote(key) & " -out " & Quote(pem))
            Run("openssl", "rsa -in " & Quote(key) & " -outform PVK -pvk-none -out " & Quote(pvk))
        Loop Until FullLengthKey(pvk)
        Run("openssl", "x509 -in " & Quote(pem) & " -outform der -out " & Quote(cer))
        Run("cert-sync", "--user " & Quote(pem))
    End Sub

    ''' <summary>
    ''' Mono's HttpListener fails every handshake with a key whose private numbers have a leading zero
    ''' byte, so such a key is made again. The PVK file holds the RSA numbers little-endian after
    ''' its 24-byte header, an 8-byte blob header and a 12-byte RSAPUBKEY (bit length at byte 36).
    ''' </summary>
    Private Function FullLengthKey(ByVal pvk As String) As Boolean
        Dim bytes = File.ReadAllBytes(pvk)
        Dim bits = BitConverter.ToInt32(bytes, 36)
        Dim position = 44
        For Each size In {bits \ 8, bits \ 16, bits \ 16, bits \ 16, bits \ 16, bits \ 16, bits \ 8}
            position += size
            If bytes(position - 1) = 0 Then Return False
        Next
        Return True
    End Function

    Private Sub Run(ByVal program As String, ByVal arguments As String)
        Using p = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            p.StandardOutput.ReadToEnd()
            Dim errors = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(program & " " & arguments & ": " & errors)
        End Using
    End Sub
End Module
