Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    Private Sub CorporateReport()
    End Sub

    ''' <summary>
    ''' Double-clicking the notice price box copies the watched price into it with CR, LF and Tab
    ''' removed: the rate (_uri_Text_8) when the notice watches the exchange rate, else the current
    ''' price (_kakaku_Text_3).
    ''' </summary>
    Private Sub TargetPriceTextBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TargetPriceTextBox.DoubleClick
        Dim tmptext As String
        Dim tmptext2 As String

        If ExchangekCheck = True Then
            tmptext = fncchardel(_uri_Text_8.Text, vbCr)
        Else
            tmptext = fncchardel(_kakaku_Text_3.Text, vbCr)
        End If
        tmptext2 = fncchardel(tmptext, vbLf)
        TargetPriceTextBox.Text = fncchardel(tmptext2, vbTab)
    End Sub

    ''' <summary>
    ''' Administrator Ctrl+Shift right click on ＦＸ（ＭＴ４）: asks for the MT4 symbols of the second
    ''' instrument (dollar, euro, Dow futures). An empty answer or Cancel keeps the old symbol.
    ''' </summary>
    Private Sub DDE_RadioButton2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DDE_RadioButton2.MouseDown
        Dim symble As String
        If administratorpasscheck Then
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then
                If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
                ElseIf eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
                    symble = InputBox("ＭＴ４のドル円のシンボルを入力して下さい。", "株てくおーと", fxsimbleusd)
                    If symble <> "" Then fxsimbleusd = symble
                    symble = InputBox("ＭＴ４のユーロ円のシンボルを入力して下さい。", "株てくおーと", fxsimbleeur)
                    If symble <> "" Then fxsimbleeur = symble
                    symble = InputBox("ＭＴ４のダウ先物のシンボルを入力して下さい。", "株てくおーと", fxsimbledj30m)
                    If symble <> "" Then fxsimbledj30m = symble
                End If
            End If
        Else
        End If
    End Sub
End Class
