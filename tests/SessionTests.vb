''' <summary>Timer1's work, the administrator's tick-data login and the analysis-password check.</summary>
Public Class SessionTests
    ''' <summary>
    ''' With operator index 1 and a target of 1200, a tick at 1,195 says nothing. The next tick at
    ''' 1,205 speaks the met condition once, and a later tick at the same price stays silent.
    ''' </summary>
    <Fact>
    Public Sub PriceNoticeSpeaksOnceWhenThePriceComesToMeetTheCondition()
        Dim form = Harness.Open()
        ' The speech log is named by today's date, and the Finally block deletes it.
        Dim speech = Path.Combine(AppFolder, "Agent_Speak_" & Format(Now, "yyyyMMdd") & ".txt")
        Dim character As AgentObjects.AgentCharacter = Nothing
        Try
            Ui.Run(Sub()
                       Dim agent As New AgentObjects.Agent
                       ' An empty character file is written so that Characters.Load has a file at
                       ' that path.
                       File.WriteAllText(Path.Combine(AppFolder, "notice.acs"), "")
                       agent.Characters.Load("Agentid", Path.Combine(AppFolder, "notice.acs"))
                       character = agent.Characters("Agentid")
                       SetField(form, "auto_Agent", agent)
                       SetField(form, "calvafenagentload", True)
                       form.OperatorComboBox.SelectedIndex = 1
                       form.TargetPriceTextBox.Text = "1200"
                       ' The price box holds a thousands separator, but the spoken text gives the
                       ' price as 1205 without one.
                       form.kakaku_Text(3).Text = "1,195"
                   End Sub)
            Harness.Invoke(form, "Timer1_Tick", form.Timer1, EventArgs.Empty)
            Assert.Equal("", character.LastSpoken)

            Ui.Run(Sub() form.kakaku_Text(3).Text = "1,205")
            Harness.Invoke(form, "Timer1_Tick", form.Timer1, EventArgs.Empty)
            Assert.Equal("現在株価 1205 が 判定条件 ＞＝（以上） 1200 を満たしました。", character.LastSpoken)

            ' Speaking "" resets LastSpoken, so the third tick's silence can be seen.
            Ui.Run(Sub() character.Speak(""))
            Harness.Invoke(form, "Timer1_Tick", form.Timer1, EventArgs.Empty)
            Assert.Equal("", character.LastSpoken)
        Finally
            Harness.Close(form)
            File.Delete(Path.Combine(AppFolder, "notice.acs"))
            File.Delete(speech)
        End Try
    End Sub

    <Fact>
    Public Sub AdministratorsCtrlShiftRightClickLogsInOnTickDataAndLogoutRemovesItsHoldings()
        Dim form = Harness.Open()
        ' The holdings file name carries the company id read from the form.
        Dim holdings = Path.Combine(AppFolder, "一般口座_持ち株情報_現物_証券会社_" & CStr(Harness.Field(form, "calvafencompanyid")) & ".txt")
        Try
            Harness.PassAdministrator(form)
            ' The keys are held only around the right press and are released right after it, so
            ' later steps read no modifier.
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            ' The login question is answered yes, and exactly one dialog is expected.
            Ui.Reply(MsgBoxResult.Yes)
            Harness.MouseDown(form.login_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Assert.Single(Ui.TakeDialogs())
            Assert.True(CBool(Harness.Field(form, "TickDataSimulationLogin")))
            Assert.True(CBool(Harness.Field(form, "LoginSuccess")))
            Ui.Run(Sub() Assert.True(form.Timer1.Enabled))

            ' An empty holdings file is written, and logout must delete it.
            File.WriteAllText(holdings, "")
            Harness.Click(form.logout_Command)
            Assert.False(File.Exists(holdings))
            Assert.False(CBool(Harness.Field(form, "TickDataSimulationLogin")))
            Assert.False(CBool(Harness.Field(form, "LoginSuccess")))
        Finally
            Harness.Close(form)
            File.Delete(holdings)
        End Try
    End Sub

    ''' <summary>
    ''' Settings are cleared, and then a pass key and a password are saved. keepSettings makes Open
    ''' keep them, and the form's load must still leave analysispasscheck False.
    ''' </summary>
    <Fact>
    Public Sub AnalysisPasswordIsRefused()
        Try
            ' DeleteSetting throws ArgumentException when the section does not exist, for example
            ' on the first run.
            DeleteSetting("DRAVATIX")
        Catch ex As ArgumentException
        End Try
        SaveSetting("DRAVATIX", "Common", "AnalysisPassKey", "analysis:0001")
        SaveSetting("DRAVATIX", "Common", "AnalysisPassWord", "password")
        Dim form = Harness.Open(keepSettings:=True)
        Try
            Assert.False(CBool(Harness.Field(form, "analysispasscheck")))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub TimerSearchesThePositionsOnceAnHourToKeepTheSessionAlive()
        Dim form = Session.LoggedIn(2)
        Try
            ' Clear of a minute's end, so that the tick falls in the minute set as randomtime.
            If Now.Second > 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
            Ui.Run(Sub()
                       ' The timer is turned off so that only the ticks invoked here run.
                       form.Timer1.Enabled = False
                       form.accountCd2_Combo.SelectedIndex = 1
                       SetField(form, "randomtime", Now.Minute)
                       ' The last time is set 60 minutes back, so an hour has passed when the tick
                       ' checks it.
                       SetField(form, "autologoutcntrollasttime", Now.AddMinutes(-60))
                   End Sub)
            Harness.Invoke(form, "Timer1_Tick", form.Timer1, EventArgs.Empty)
            ' The search fills the holdings grid, so row 2, column 0 must start with company 2's
            ' site URL.
            Assert.StartsWith(Sites.Url(2), Ui.Run(Function()
                                                      form.MSFlexGrid2.Row = 2
                                                      form.MSFlexGrid2.Col = 0
                                                      Return form.MSFlexGrid2.Text
                                                  End Function))
            ' The next tick in the same minute doesn't search again.
            Ui.Run(Sub() form.MSFlexGrid2.Text = "")
            Harness.Invoke(form, "Timer1_Tick", form.Timer1, EventArgs.Empty)
            Assert.Equal("", Ui.Run(Function() form.MSFlexGrid2.Text))
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
