Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>StatusBar1 shows the date and the time, each in its own panel.</summary>
    Private Sub statusbar_init()
        Dim datePanel As New ComctlLib.Panel
        Dim timePanel As New ComctlLib.Panel

        datePanel.Style = ComctlLib.PanelStyleConstants.sbrDate
        datePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        timePanel.Style = ComctlLib.PanelStyleConstants.sbrTime
        timePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        StatusBar1.Panels.Clear()
        StatusBar1.Panels.Add(datePanel)
        StatusBar1.Panels.Add(timePanel)
        StatusBar1.ShowPanels = True
    End Sub

    ''' <summary>
    ''' The vendor's look-up of the analysis password for an id: it answers "tag:password".
    ''' Like a licence server, its stand-in here always refuses: it returns no password, so
    ''' analysischeck never passes.
    ''' </summary>
    Private Function AnalysisPasswordGet(ByRef id As String) As String
        Return ""
    End Function

    Private Sub login_Command_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles login_Command.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        ' Only administrators can do this. Ctrl+Shift right-click chooses whether the login is a
        ' tick-data simulation login (no broker: orders are simulated) and then runs the login.
        If administratorpasscheck = True Then
            If Shift = 3 Then
                If Button = System.Windows.Forms.MouseButtons.Left \ &H100000 Then
                ElseIf Button = System.Windows.Forms.MouseButtons.Right \ &H100000 Then
                    If MsgBox("ティックデータのみのシミュレーションでログインしますか？", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "株てくおーと（ティックデータシミュレーション）") = MsgBoxResult.Yes Then
                        TickDataSimulationLogin = True
                    Else
                        TickDataSimulationLogin = False
                    End If
                    Call login_Command_Click(login_Command, New System.EventArgs())
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every second while logged in: reads the auto-trade signals, speaks the price notice, blinks
    ''' the changed quote boxes, corrects the clock every NTPInterval minutes and, once an hour,
    ''' searches the positions so that the broker does not log the session out. TimerAction marks
    ''' this work as the timer's.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Static NTPLastTime As Date = Now
        Static PriceNoticeMet As Boolean
        Dim watched As String
        Dim watchedname As String
        Dim target As String
        Dim met As Boolean

        TimerAction = True

        ' The timer is held while a signal is processed (the order path waits and calls
        ' DoEvents). A logout during it (a time-out logs out and in again) leaves the timer as the
        ' logout or the new login set it.
        If LoginSuccess = True Then
            Timer1.Enabled = False
            Call getmailslotkabuauto(10)
            If LoginSuccess = True Then
                Timer1.Enabled = True
            End If
        End If

        ' Price notice (設定 tab): the current price, or the exchange rate when ExchangekCheck is
        ' set, against 設定株価 by 判定条件. It speaks once when the condition comes to hold, and
        ' again only after it has stopped holding. Volume 0 is silent.
        If ExchangekCheck = True Then
            watchedname = "現在為替"
            watched = fncchardel(_uri_Text_8.Text, ",")
        Else
            watchedname = "現在株価"
            watched = fncchardel(_kakaku_Text_3.Text, ",")
        End If
        target = fncchardel(TargetPriceTextBox.Text, ",")
        met = False
        If IsNumeric(watched) And IsNumeric(target) Then
            Select Case OperatorComboBox.SelectedIndex
                Case 0
                    met = (CDec(watched) = CDec(target))
                Case 1
                    met = (CDec(watched) >= CDec(target))
                Case 2
                    met = (CDec(watched) <= CDec(target))
                Case 3
                    met = (CDec(watched) > CDec(target))
                Case 4
                    met = (CDec(watched) < CDec(target))
            End Select
        End If
        If met = True And PriceNoticeMet = False And TrackBar1.Value > 0 Then
            Agent_Speak(watchedname & " " & watched & " が 判定条件 " & OperatorComboBox.Text & " " & target & " を満たしました。")
        End If
        PriceNoticeMet = met

        Call Blinktable()

        ' As at the start, only administrators correct the clock; an interval of 0 means never.
        If NTPInterval <> 0 And administratorpasscheck = True Then
            If DateDiff(DateInterval.Minute, NTPLastTime, Now) >= NTPInterval Then
                NTPLastTime = Now
                getButton_Click(getButton, New System.EventArgs())
            End If
        End If

        ' Once an hour, at the minute randomtime picked at start, the position list is searched
        ' so that the broker does not log an idle session out. LogoutControlActionStop pauses it;
        ' a tick-data simulation login has no broker session.
        If LoginSuccess = True And TickDataSimulationLogin = False And LogoutControlActionStop = False Then
            If Now.Minute = randomtime And DateDiff(DateInterval.Minute, autologoutcntrollasttime, Now) >= 1 Then
                autologoutcntrollasttime = Now
                search2_Command_Click(search2_Command, New System.EventArgs())
            End If
        End If

        TimerAction = False
    End Sub
End Class
