' Stand-in for the four brokers' web sites that the program trades through (company ids 1-4:
' Rakuten, Matsui, Nomura, kabu.com), which can't be had here. It serves, over HTTPS on localhost,
' the pages the program requests, in the shapes its scrapers parse: broker n under
' https://localhost:PORT/n. It checks the login id and passwords it was started with, keeps each
' session, and keeps every account's holdings and orders in memory, with quotes from a data file.
'
'   mono BrokerSite.exe PORT DATAFILE LOGINID PASSWORD DEALPASSWORD
'
' HttpListener finds its certificate as PORT.cer and PORT.pvk in ~/.config/.mono/httplistener.

Module Program
    Function Main(ByVal args As String()) As Integer
        If args.Length < 5 Then
            Console.Error.WriteLine("usage: BrokerSite PORT DATAFILE LOGINID PASSWORD DEALPASSWORD")
            Return 2
        End If
        Dim site As New Site(args(1), args(2), args(3), args(4))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("https://localhost:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening on https://localhost:" & args(0) & "/")
        Do
            Dim context = listener.GetContext()
            Try
                site.Serve(context)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                Try
                    context.Response.StatusCode = 500
                    context.Response.Close()
                Catch closing As Exception
                End Try
            End Try
        Loop
    End Function
End Module
