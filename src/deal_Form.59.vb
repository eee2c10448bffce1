Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub subLogin1()
    End Sub

    Private Sub subLogout1()
    End Sub

    Private Sub subSearch11(ByRef meigaracode As String)
    End Sub

    Private Sub subOder11()
    End Sub

    Private Sub subSearch21()
    End Sub

    Private Sub ShowPositionOrderForm(ByRef https As String, ByRef Value As String, ByVal idx As Short)
    End Sub

    Private Sub subOoder21()
    End Sub

    Private Sub subSearch31()
    End Sub

    Private Sub subSearch31f()
    End Sub
End Class
Partial Friend Class deal_Form
    Private Sub subRefresh11()
    End Sub
    Private Sub subGetKehaine(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
    End Sub
    Private Sub ShowStkCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
    End Sub
    Private Sub ShowMgnCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
    End Sub
    Private Sub ShowFtCancelForm(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
    End Sub
End Class
