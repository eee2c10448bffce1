''' <summary>Issue 7: the evaluation jobs on the 保守 tab, on auto-trade logs in the program's folder.</summary>
Public Class EvaluationTests
    Implements IDisposable

    ''' <summary>The day the evaluation names its files for: yesterday until 07:00, else today (54:131).</summary>
    Private ReadOnly Ymd As String = If(Now.ToString("HH:mm") <= "07:00", Today.AddDays(-1), Today).ToString("yyyyMMdd")

    Public Sub Dispose() Implements IDisposable.Dispose
        Logs.Clean()
    End Sub

    <Fact>
    Public Sub EvaluationWritesSystemEvaluationAndBuySellDays()
        Logs.Put("evaluation_log.txt", "AUTO_DEAL_SUCCESS_SIMULATION_1_" & Today.ToString("yyyyMMdd") & ".txt")
        Logs.Put("リアルタイム自動売買システム.txt", "リアルタイム自動売買システム.txt")
        Dim form = Session.Open(1)
        Try
            Harness.Click(form.evaluation_Command)
            Dim prefix = "AUTO_DEAL_SUCCESS_SIMULATION_"
            Assert.Equal({Format(CDate(Ymd.Insert(6, "/").Insert(4, "/")), "yyyy/MM/dd")}, Logs.Read(prefix & "BUY_SELL_DAY_1_" & Ymd & ".txt"))
            Dim history = Logs.Read(prefix & "SYSTEM_EVALUATION_売買履歴（全システム）_1_" & Ymd & ".csv")
            Assert.Equal(4, history.Length)
            Assert.EndsWith(",6501,新規買い,4050,4100,100,50,007,005,005,寄付買い引け売り,寄付で買い引けで売る", history(1))
            Dim summary = Logs.Read(prefix & "SYSTEM_EVALUATION_システム評価（全システム）_1_" & Ymd & ".txt")
            Assert.Contains("売買回数：3", summary)
            Assert.Contains("総利益：15000", summary)
            Assert.Equal("7,寄付買い引け売り,300,300,0,0,100,150,0,150,9999,寄付で買い引けで売る", Logs.Read(prefix & "SYSTEM_EVALUATION_システム名毎の評価（全システム）_1_" & Ymd & ".csv")(1))
            Assert.True(File.Exists(Path.Combine(AppFolder, prefix & "SYSTEM_EVALUATION_売買履歴詳細（全システム）_1_" & Ymd & ".txt")))
            Assert.True(File.Exists(Path.Combine(AppFolder, prefix & "SYSTEM_EVALUATION_期間別評価（全システム）_1_" & Ymd & ".csv")))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub CustomRangeWritesEvaluationDaysAndEvaluatesThem()
        ' Monday to Wednesday of last week: no Sunday, which the day list leaves out.
        Dim first = Today.AddDays(-7 - (Today.DayOfWeek + 6) Mod 7)
        For Each day In {first, first.AddDays(2)}
            Logs.Put("evaluation_log.txt", "AUTO_DEAL_SUCCESS_SIMULATION_1_" & day.ToString("yyyyMMdd") & ".txt")
        Next
        Dim form = Session.Open(1)
        Try
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            Ui.Reply(New Action(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()), "範囲評価",
                     New Action(Of Form)(Sub(f)
                                             Dim range = DirectCast(f, analysisday_Form)
                                             range.DateTimePicker1.Value = first.AddDays(2)
                                             range.DateTimePicker2.Value = first
                                             range.Command2.PerformClick()
                                         End Sub))
            Harness.MouseDown(form.evaluation_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Assert.Contains("を作成しました。", Ui.TakeDialogs().Last())
            Dim days = {first, first.AddDays(1), first.AddDays(2)}.Select(Function(d) d.ToString("yyyy/MM/dd")).ToArray()
            Assert.Equal(days, Logs.Read("evaluation_day.txt"))

            Harness.Click(form.evaluation_Command)
            Dim prefix = "AUTO_DEAL_SUCCESS_SIMULATION_"
            Dim ymd = Today.ToString("yyyyMMdd")
            Assert.Equal({days(0), days(2)}, Logs.Read(prefix & "BUY_SELL_DAY_1_" & ymd & ".txt"))
            Dim summary = Logs.Read(prefix & "SYSTEM_EVALUATION_システム評価（範囲評価）_1_" & ymd & ".txt")
            Assert.Equal("評価期間：" & first.ToString("yyyy年MM月dd日") & "　－　" & first.AddDays(2).ToString("yyyy年MM月dd日"), summary(0))
            Assert.Contains("売買回数：6", summary)
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
