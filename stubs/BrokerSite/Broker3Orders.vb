''' <summary>Company id 3's order list, order details and cancel pages.</summary>
Partial Public Class Broker3
    Private Function OrderListPage(ByVal request As SiteRequest) As String
        Return Nothing
    End Function
End Class
