''' <summary>Company id 4's pages.</summary>
Public Class Broker4
    Inherits Broker

    Public Sub New(ByVal site As Site)
        MyBase.New(site, 4)
    End Sub

    Public Overrides Function Page(ByVal request As SiteRequest) As String
        Return Nothing
    End Function
End Class
