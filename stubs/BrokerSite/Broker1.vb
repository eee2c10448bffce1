''' <summary>Company id 1's pages.</summary>
Public Class Broker1
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 1)
    End Sub

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        If request.Path.StartsWith("/oms/") Then Return ReportPage(request)
        Return Nothing
    End Function
End Class
