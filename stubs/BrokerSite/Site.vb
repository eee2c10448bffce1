
''' <summary>One request as a broker's pages see it: the path below /n, its query and form fields.</summary>
Public Class SiteRequest
    Public Property Method As String
    ''' <summary>The path below the broker's prefix, starting with "/".</summary>
    Public Property Path As String
    Public Property Query As NameValueCollection
    Public Property Form As NameValueCollection
    Public Property Session As Session
    Friend Property NewSession As Session

    ''' <summary>A field from the form, else the query; "" when absent.</summary>
    Public Function Value(ByVal name As String) As String
        Dim v = If(Form(name), Query(name))
        Return If(v, "")
    End Function

    ''' <summary>Starts a logged-in session, sent to the client as a cookie.</summary>
    Public Function StartSession(ByVal site As Site) As Session
        NewSession = site.CreateSession()
        Session = NewSession
        Return NewSession
    End Function
End Class

Public Class Session
    Public Property Id As String
    ''' <summary>Whatever a broker keeps between a session's pages (tokens, the page in progress).</summary>
    Public ReadOnly Property Values As New Dictionary(Of String, String)
End Class

''' <summary>A broker's pages.</summary>
Public MustInherit Class Broker
    Public Sub New(ByVal site As Site, ByVal companyId As Integer)
        Me.Site = site
        Me.CompanyId = companyId
    End Sub

    Public ReadOnly Property Site As Site
    Public ReadOnly Property CompanyId As Integer

    ''' <summary>The account that this broker keeps.</summary>
    Public ReadOnly Property Account As Account
        Get
            Return Site.Accounts(CompanyId)
        End Get
    End Property

    ''' <summary>The character set its pages are sent in.</summary>
    Public Overridable ReadOnly Property Encoding As Encoding
        Get
            Return Encoding.UTF8
        End Get
    End Property

    ''' <summary>The page for a request, or Nothing for a path the broker doesn't have (404).</summary>
    Public MustOverride Function Page(ByVal request As SiteRequest) As String
End Class

Public Class Site
    Private ReadOnly brokers As New Dictionary(Of Integer, Broker)
    Private ReadOnly sessions As New Dictionary(Of String, Session)
    Private ReadOnly random As New Random()

    Public Sub New(ByVal dataFile As String, ByVal loginId As String, ByVal password As String, ByVal dealPassword As String)
        Me.LoginId = loginId
        Me.Password = password
        Me.DealPassword = dealPassword
        Market = New Market(dataFile)
        For id = 1 To 4
            Accounts(id) = New Account(Market, id)
        Next
        Market.Seed(Accounts)
        brokers(1) = New Broker1(Me)
        brokers(2) = New Broker2(Me)
        brokers(3) = New Broker3(Me)
        brokers(4) = New Broker4(Me)
    End Sub

    Public ReadOnly Property LoginId As String
    Public ReadOnly Property Password As String
    Public ReadOnly Property DealPassword As String
    Public ReadOnly Property Market As Market
    Public ReadOnly Property Accounts As New Dictionary(Of Integer, Account)

    Public Function CheckLogin(ByVal id As String, ByVal pass As String) As Boolean
        Return id = LoginId AndAlso pass = Password
    End Function

    Public Function CheckDealPassword(ByVal pass As String) As Boolean
        Return pass = DealPassword
    End Function

    Friend Function CreateSession() As Session
        Dim s As New Session With {.Id = Guid.NewGuid().ToString("N").ToUpperInvariant()}
        sessions(s.Id) = s
        Return s
    End Function

    ''' <summary>A random token of digits and capitals, for the ids that pages carry in their links.</summary>
    Public Function Token(ByVal length As Integer) As String
        Const chars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim sb As New StringBuilder()
        For i = 1 To length
            sb.Append(chars(random.Next(chars.Length)))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Ends a session; its pages then answer as logged out.</summary>
    Public Sub EndSession(ByVal session As Session)
        If session IsNot Nothing Then sessions.Remove(session.Id)
    End Sub

    Public Sub Serve(ByVal context As HttpListenerContext)
        Dim url = context.Request.Url
        Dim parts = url.AbsolutePath.Split(New Char() {"/"c}, 3)
        Dim id As Integer
        Dim broker As Broker = Nothing
        If parts.Length < 2 OrElse Not Integer.TryParse(parts(1), id) OrElse Not brokers.TryGetValue(id, broker) Then
            Reply(context, 404, "", Encoding.UTF8)
            Return
        End If
        Dim request As New SiteRequest With {
            .Method = context.Request.HttpMethod,
            .Path = "/" & If(parts.Length > 2, parts(2), ""),
            .Query = HttpUtility.ParseQueryString(url.Query, Encoding.GetEncoding("Shift_JIS")),
            .Form = New NameValueCollection()}
        If request.Method = "POST" Then
            Using reader As New StreamReader(context.Request.InputStream, Encoding.ASCII)
                request.Form = HttpUtility.ParseQueryString(reader.ReadToEnd(), Encoding.GetEncoding("Shift_JIS"))
            End Using
        End If
        Dim cookie = context.Request.Cookies("SITESESSION" & id)
        If cookie IsNot Nothing AndAlso sessions.ContainsKey(cookie.Value) Then request.Session = sessions(cookie.Value)
        Console.WriteLine(request.Method & " " & url.PathAndQuery)
        Dim html As String
        SyncLock Market
            Market.Refresh()
            html = broker.Page(request)
        End SyncLock
        If request.NewSession IsNot Nothing Then
            context.Response.Headers.Add("Set-Cookie", "SITESESSION" & id & "=" & request.NewSession.Id & "; path=/")
        End If
        If html Is Nothing Then
            Reply(context, 404, "<html><body>Not Found</body></html>", broker.Encoding)
        Else
            Reply(context, 200, html, broker.Encoding)
        End If
    End Sub

    Private Shared Sub Reply(ByVal context As HttpListenerContext, ByVal status As Integer, ByVal html As String, ByVal encoding As Encoding)
        Dim bytes = encoding.GetBytes(html.Replace(vbCrLf, vbLf))
        context.Response.StatusCode = status
        context.Response.ContentType = "text/html; charset=" & encoding.WebName
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Class
