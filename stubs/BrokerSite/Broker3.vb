''' <summary>Company id 3's pages.</summary>
Public Class Broker3
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 3)
    End Sub

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Return Nothing
    End Function
End Class
