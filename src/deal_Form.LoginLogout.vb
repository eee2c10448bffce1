Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>Each broker's site by company id (1-4), from the CalvaFenBrokerUrl settings.</summary>
    Private BrokerUrl(4) As String

    ''' <summary>The mailslot that the analysis program sends its auto-trade signals to.</summary>
    Private Const AutoDealMailslotName As String = "\\.\mailslot\calvafen\autodeal"

    ''' <summary>
    ''' Logs in to the chosen broker (subLogin1-4 do its pages and set LoginSuccess, the session
    ''' tokens, basedir and the date), then checks the licence against the broker's date, opens the
    ''' auto-trade mailslot and starts Timer1.
    ''' </summary>
    Private Sub login_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles login_Command.Click
        ' A tick-data simulation login (login_Command_MouseDown) reaches no broker: its orders are
        ' simulated and its prices come from the tick data, so there is no broker's date either.
        If TickDataSimulationLogin = True Then
            LoginSuccess = True
        Else
            LoginSuccess = False
            Module1.Cookie = New System.Net.CookieContainer
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Select Case calvafencompanyid
                Case 1
                    subLogin1()
                Case 2
                    subLogin2()
                Case 3
                    subLogin3()
                Case 4
                    subLogin4()
            End Select
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If LoginSuccess = False Then
                Exit Sub
            End If

            ' With a non-zero id the licence is checked against the broker's date (nowdate).
            Call subPassCheck(calvafencompanyid)
        End If

        MailslotAutoDealSlotOpen(AutoDealMailslotName)

        autologoutcntrollasttime = Now()
        Timer1.Enabled = True
        login_Command.Enabled = False
        Login_Button2.Enabled = False
        logout_Command.Enabled = True
        search_Command.Enabled = True
        search2_Command.Enabled = True
        search3_Command.Enabled = True
        Ft_Check.Enabled = True
    End Sub

    ''' <summary>
    ''' Logs out of the broker (subLogout1-4 mail the buying-power report when YoryokuMailSend is
    ''' set and request the logout page, not failing on a session that is already gone), then
    ''' resets the session and the buttons.
    ''' </summary>
    Private Sub logout_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles logout_Command.Click
        Timer1.Enabled = False
        ' A tick-data simulation login has no broker session; its simulated holdings are removed.
        If TickDataSimulationLogin = True Then
            SubPositionFileDelete()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Select Case calvafencompanyid
                Case 1
                    subLogout1()
                Case 2
                    subLogout2()
                Case 3
                    subLogout3()
                Case 4
                    subLogout4()
            End Select
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        YoryokuMailSend = False
        LoginSuccess = False
        TickDataSimulationLogin = False
        JoinvestFtLogin = False
        Login1mobile = False
        Login4mobile = False
        SessionID = ""
        basedir = ""
        Module1.Cookie = New System.Net.CookieContainer

        login_Command.Enabled = True
        Login_Button2.Enabled = True
        logout_Command.Enabled = False
        search_Command.Enabled = False
        search2_Command.Enabled = False
        search3_Command.Enabled = False
        Ft_Check.Enabled = False
        CorporateReport_Button.Enabled = False
    End Sub
    ''' <summary>
    ''' A left click on an order with a cancel link (column 0 starts with "https") opens the
    ''' broker's cancel screen for it, which asks for confirmation (the grid's row 2 is
    ''' Requestlist(VScroll1.Value + 1)), then searches the list again. Rows without a link and
    ''' the header do nothing.
    ''' </summary>
    Private Sub MSFlexGrid1_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSFlexGridLib.DMSFlexGridEvents_MouseDownEvent) Handles MSFlexGrid1.MouseDownEvent
        Dim id As Short
        If eventArgs.Button = 1 Then
            If MSFlexGrid1.Row >= 2 Then
                id = VScroll1.Value + MSFlexGrid1.Row - 1
                MSFlexGrid1.Col = 0
                If Mid(MSFlexGrid1.Text, 1, 5) = "https" Then
                    ' Manual cancels run under system ID 0, as manual orders do.
                    autodealdata.MultisystemId = 0
                    LockWindowUpdate(GetActiveWindow())
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    SubCancelExec(id)
                    LockWindowUpdate(0)
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    search3_Command_Click(search3_Command, New System.EventArgs())
                End If
            End If
        End If
    End Sub
End Class
