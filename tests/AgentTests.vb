''' <summary>
''' A notice spoken by the Agent character. The program uses MS Agent only when its server
''' (C:\Windows\Msagent\Agentsvr.exe) is installed, which this machine lacks, so the test sets the
''' state that Load and Agent_init leave when it is: the Agent object, the chosen character loaded.
''' </summary>
Public Class AgentTests
    <Fact>
    Public Sub NoticeIsSpokenByTheChosenCharacter()
        Dim character = Path.Combine(AppFolder, "merlin.acs")
        File.WriteAllText(character, "")
        Dim log = Path.Combine(AppFolder, "Agent_Speak_" & Format(Now, "yyyyMMdd") & ".txt")
        Dim form = Harness.Open()
        Try
            Harness.PassLicence(form)
            Dim agent As New AgentObjects.Agent With {.Connected = True}
            Ui.Run(Sub()
                       Harness.SetField(form, "auto_Agent", agent)
                       Harness.SetField(form, "calvafenagent", character)
                       agent.Characters.Load("Agentid", character)
                       Harness.SetField(form, "calvafenagentload", True)
                       form.testfile_Text.Text = "日立製作所を買いました。"
                   End Sub)
            ' Ctrl+Shift+right-click on 入力解析 speaks the text of the file box.
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            Harness.MouseDown(form.InputAnalysis_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Dim merlin = agent.Characters.Item("Agentid")
            Assert.Equal("日立製作所を買いました。", merlin.LastSpoken)
            Assert.Equal("Wave", merlin.Animation)
            Assert.EndsWith(",日立製作所を買いました。", File.ReadAllLines(log).Last())
        Finally
            Harness.Close(form)
            File.Delete(character)
            File.Delete(log)
        End Try
    End Sub
End Class
