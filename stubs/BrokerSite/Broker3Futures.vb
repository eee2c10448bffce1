''' <summary>Company id 3's futures pages.</summary>
Partial Public Class Broker3
    Private Function MarketData(ByVal productCode As String) As String
        Return ""
    End Function
End Class
