Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub subLogin3()
    End Sub

    Private Sub subLogout3()
    End Sub

    Private Sub subSearch13(ByRef meigaracode As String)
    End Sub

    Private Sub subOder13()
    End Sub

    Private Sub subSearch23()
    End Sub

    Private Sub ShowPositionOrderForm3(ByRef https As String, ByRef Value As String, ByVal idx As Short)
    End Sub

    Private Sub subOoder23()
    End Sub

    Private Sub subSearch33()
    End Sub

    Private Sub subSearch33f()
    End Sub
End Class
Partial Friend Class deal_Form
    Private Sub subGetKehaine3(ByRef inputdata As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
    End Sub
    Private Sub ShowStkMgnCancelForm3(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
    End Sub
End Class
