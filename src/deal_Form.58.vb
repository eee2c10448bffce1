Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub statusbar_init()
    End Sub

    Private Function AnalysisPasswordGet(ByRef id As String) As String
        Return ""
    End Function

    Private Sub login_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles login_Command.Click
    End Sub

    Private Sub logout_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles logout_Command.Click
    End Sub
End Class
