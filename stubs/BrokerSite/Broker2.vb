''' <summary>Company id 2's pages.</summary>
Public Class Broker2
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 2)
    End Sub

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Return Nothing
    End Function
End Class
