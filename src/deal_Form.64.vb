Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub statusbar_init()
    End Sub

    Private Function AnalysisPasswordGet(ByRef id As String) As String
        Return ""
    End Function
End Class
