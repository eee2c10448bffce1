Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub subLogin2()
    End Sub

    Private Sub subLogout2()
    End Sub

    Private Sub subSearch12(ByRef meigaracode As String)
    End Sub

    Private Sub subOder12()
    End Sub

    Private Sub subSearch22()
    End Sub

    Private Sub ShowPositionOrderForm2(ByRef https As String, ByRef Value As String, ByRef meigaracode As String, ByVal idx As Short)
    End Sub

    Private Sub subOoder22()
    End Sub

    Private Sub subSearch32()
    End Sub

    Private Sub subSearch32f()
    End Sub
End Class
Partial Friend Class deal_Form
    Private Sub subRefresh12()
    End Sub
    Private Sub ShowStkMgnCancelForm2(ByRef https As String, ByRef Infomation As String, ByRef AccountCd As String, ByRef TradeValue As String)
    End Sub
End Class
