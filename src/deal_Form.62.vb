Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub subLogin4()
    End Sub

    Private Sub subLogout4()
    End Sub

    Private Sub subSearch14(ByRef meigaracode As String)
    End Sub

    Private Sub subOder14()
    End Sub

    Private Sub subSearch24()
    End Sub

    Private Sub ShowPositionOrderForm4(ByRef https As String, ByRef Value As String, ByRef meigaracode As String, ByVal idx As Short)
    End Sub

    Private Sub subOoder24()
    End Sub

    Private Sub subSearch34()
    End Sub

    Private Sub subSearch34f()
    End Sub
End Class
Partial Friend Class deal_Form
    Private Sub subGetKehaine4(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
    End Sub
    Private Function fncGetMarketCd4(ByRef inputdata As String, ByRef MarketCd4 As String) As String
        Return ""
    End Function
    Private Function fncGetDscrNm4(ByRef inputdata As String) As String
        Return ""
    End Function
    Private Function fncGetErrInfomation4(ByRef inputdata As String, ByRef title As String) As String
        Return ""
    End Function
    Private Sub ShowStkMgnCancelForm4(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String, ByRef meigaracode As String)
    End Sub
End Class
