''' <summary>Company id 3's holdings pages and repay forms.</summary>
Partial Public Class Broker3
    Private Function PositionPage(ByVal request As SiteRequest) As String
        Return Nothing
    End Function
End Class
