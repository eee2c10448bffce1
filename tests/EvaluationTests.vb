''' <summary>The evaluation jobs on the 保守 tab, on auto-trade logs in the program's folder.</summary>
Public Class EvaluationTests
    Implements IDisposable

    ''' <summary>The day the evaluation names its files for: yesterday until 07:00, else today (deal_Form.EvaluationCommand.vb).</summary>
    Private ReadOnly Ymd As String = If(Now.ToString("HH:mm") <= "07:00", Today.AddDays(-1), Today).ToString("yyyyMMdd")

    ''' <summary>
    ''' xUnit builds a new instance for every test and disposes it afterwards, so Logs.Clean runs
    ''' after each test, whether it passed or failed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Logs.Clean()
    End Sub

    <Fact>
    Public Sub EvaluationWritesSystemEvaluationAndBuySellDays()
        ' The _1_ in this log name and in every output name matches the 1 passed to Session.Open.
        ' The log is named for today while the outputs are named for Ymd, which is yesterday
        ' before 07:00.
        Logs.Put("evaluation_log.txt", "AUTO_DEAL_SUCCESS_SIMULATION_1_" & Today.ToString("yyyyMMdd") & ".txt")
        Logs.Put("リアルタイム自動売買システム.txt", "リアルタイム自動売買システム.txt")
        Dim form = Session.Open(1)
        Try
            Harness.Click(form.evaluation_Command)
            Dim prefix = "AUTO_DEAL_SUCCESS_SIMULATION_"
            ' Ymd in yyyyMMdd form becomes yyyy/MM/dd by inserting a slash at index 6 first and
            ' then at index 4; inserting at 4 first would shift the month-day boundary to index 7.
            ' CDate and Format then give the day as the file must list it.
            Assert.Equal({Format(CDate(Ymd.Insert(6, "/").Insert(4, "/")), "yyyy/MM/dd")}, Logs.Read(prefix & "BUY_SELL_DAY_1_" & Ymd & ".txt"))
            Dim history = Logs.Read(prefix & "SYSTEM_EVALUATION_売買履歴（全システム）_1_" & Ymd & ".csv")
            Assert.Equal(4, history.Length)
            Assert.EndsWith(",6501,新規買い,4050,4100,100,50,007,005,005,寄付買い引け売り,寄付で買い引けで売る", history(1))
            Dim summary = Logs.Read(prefix & "SYSTEM_EVALUATION_システム評価（全システム）_1_" & Ymd & ".txt")
            Assert.Contains("売買回数：3", summary)
            ' 15000 is consistent with the trades the per-system line reports: 300 per share over
            ' three trades of 100 shares, 50 + 100 + 150 per share on the three lines of history.
            Assert.Contains("総利益：15000", summary)
            Assert.Equal("7,寄付買い引け売り,300,300,0,0,100,150,0,150,9999,寄付で買い引けで売る", Logs.Read(prefix & "SYSTEM_EVALUATION_システム名毎の評価（全システム）_1_" & Ymd & ".csv")(1))
            ' The detail and period files are only checked to exist; their contents are not
            ' compared.
            Assert.True(File.Exists(Path.Combine(AppFolder, prefix & "SYSTEM_EVALUATION_売買履歴詳細（全システム）_1_" & Ymd & ".txt")))
            Assert.True(File.Exists(Path.Combine(AppFolder, prefix & "SYSTEM_EVALUATION_期間別評価（全システム）_1_" & Ymd & ".csv")))

            ' A second run the same day reads the merged log again; its lines keep one day in front.
            Harness.Click(form.evaluation_Command)
            ' The first line of the day's log starts with today's date and 10:00:00.
            Assert.StartsWith(Today.ToString("yyyy/MM/dd") & " 10:00:00,", Logs.Read(prefix & "1_" & Ymd & ".txt")(0))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub CustomRangeWritesEvaluationDaysAndEvaluatesThem()
        ' Sunday to Wednesday of last week: the day list leaves the Sunday out, whatever the culture.
        Dim first = Today.AddDays(-7 - (Today.DayOfWeek + 6) Mod 7)
        ' Logs exist only for Monday and Wednesday; Tuesday has none.
        For Each day In {first, first.AddDays(2)}
            Logs.Put("evaluation_log.txt", "AUTO_DEAL_SUCCESS_SIMULATION_1_" & day.ToString("yyyyMMdd") & ".txt")
        Next
        Dim form = Session.Open(1)
        Try
            Harness.HoldKeys(Keys.Control Or Keys.Shift)
            ' The first handler presses OK on whatever form it receives; the last fills the range
            ' form, Wednesday in DateTimePicker1 and the Sunday before in DateTimePicker2, and
            ' presses Command2.
            Ui.Reply(New Action(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()), "範囲評価",
                     New Action(Of Form)(Sub(f)
                                             Dim range = DirectCast(f, analysisday_Form)
                                             range.DateTimePicker1.Value = first.AddDays(2)
                                             range.DateTimePicker2.Value = first.AddDays(-1)
                                             range.Command2.PerformClick()
                                         End Sub))
            Harness.MouseDown(form.evaluation_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Assert.Contains("を作成しました。", Ui.TakeDialogs().Last())
            Dim days = {first, first.AddDays(1), first.AddDays(2)}.Select(Function(d) d.ToString("yyyy/MM/dd")).ToArray()
            ' The day list has Monday to Wednesday, Tuesday included although it has no log and
            ' the Sunday left out.
            Assert.Equal(days, Logs.Read("evaluation_day.txt"))

            Harness.Click(form.evaluation_Command)
            Dim prefix = "AUTO_DEAL_SUCCESS_SIMULATION_"
            Dim ymd = Today.ToString("yyyyMMdd")
            ' The BUY_SELL_DAY file, named for today and not for Ymd, keeps only the two days that
            ' have logs.
            Assert.Equal({days(0), days(2)}, Logs.Read(prefix & "BUY_SELL_DAY_1_" & ymd & ".txt"))
            Dim summary = Logs.Read(prefix & "SYSTEM_EVALUATION_システム評価（範囲評価）_1_" & ymd & ".txt")
            Assert.Equal("評価期間：" & first.ToString("yyyy年MM月dd日") & "　－　" & first.AddDays(2).ToString("yyyy年MM月dd日"), summary(0))
            ' Six trades: the same sample log yields three trades, as the single-day test shows,
            ' and two days carry it.
            Assert.Contains("売買回数：6", summary)
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub PresetWeekGathersItsLogsAndEvaluatesThem()
        Dim monday = Today.AddDays(-7 - (Today.DayOfWeek + 6) Mod 7)
        Dim archive = Path.Combine(AppFolder, "old", monday.ToString("yyyyMM"))
        Directory.CreateDirectory(archive)
        ' Monday's log sits in old\yyyyMM under the program folder and Wednesday's log in the
        ' folder itself. Both must be gathered into the Evaluation folder, which is why two
        ' matching files are expected there.
        Logs.Put("evaluation_log.txt", Path.Combine(archive, "AUTO_DEAL_SUCCESS_SIMULATION_1_" & monday.ToString("yyyyMMdd") & ".txt"))
        Logs.Put("evaluation_log.txt", "AUTO_DEAL_SUCCESS_SIMULATION_1_" & monday.AddDays(2).ToString("yyyyMMdd") & ".txt")
        Dim form = Session.Open(1)
        Try
            ' The picker holds Wednesday, yet the day list is expected to start on Monday, so
            ' preset 1 widens the picked day to its whole week.
            Ui.Run(Sub() form.DateTimePicker1.Value = monday.AddDays(2))
            Harness.HoldKeys(Keys.Control Or Keys.Alt)
            Ui.Reply("1")
            Harness.MouseDown(form.evaluation_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Assert.Contains("を作成しました。", Ui.TakeDialogs().Last())
            Dim evaluation = Path.Combine(AppFolder, "Evaluation")
            Assert.Equal(monday.ToString("yyyy/MM/dd"), File.ReadAllLines(Path.Combine(evaluation, "evaluation_day.txt"))(0))
            Assert.Equal(2, Directory.GetFiles(evaluation, "AUTO_DEAL_SUCCESS_SIMULATION_1_*.txt").Length)

            Harness.Click(form.evaluation_Command)
            ' The summary name embeds the week's Monday in 年月日 form and today's yyyyMMdd; six
            ' trades come from the two logs of three trades each.
            Dim name = "AUTO_DEAL_SUCCESS_SIMULATION_SYSTEM_EVALUATION_システム評価（" & monday.ToString("yyyy年MM月dd日") & "の週の全システム評価）_1_" & Today.ToString("yyyyMMdd") & ".txt"
            Assert.Contains("売買回数：6", File.ReadAllLines(Path.Combine(evaluation, name)))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub PresetFromADayRunsToToday()
        Dim form = Session.Open(1)
        Try
            ' The picker holds a time of day, as after the user picks a date.
            Ui.Run(Sub() form.DateTimePicker1.Value = Today.AddDays(-3).AddHours(14))
            Harness.HoldKeys(Keys.Control Or Keys.Alt)
            Ui.Reply("5")
            Harness.MouseDown(form.evaluation_Command, MouseButtons.Right)
            Harness.HoldKeys(Keys.None)
            Ui.TakeDialogs()
            ' The list runs up to today, except on a Sunday, when its last day is the Saturday
            ' before.
            Dim lastDay = If(Today.DayOfWeek = DayOfWeek.Sunday, Today.AddDays(-1), Today)
            Assert.Equal(lastDay.ToString("yyyy/MM/dd"), File.ReadAllLines(Path.Combine(AppFolder, "Evaluation", "evaluation_day.txt")).Last())
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub InputAnalysisReadsASavedPositionPage()
        Dim page = Path.Combine(AppFolder, "Data", "ft_position.html")
        Dim form = Session.Open(1)
        Try
            ' The handler types the page path into the dialog's editable combo box and presses
            ' Open, which is how the double-click on testfile_Text receives its path.
            Ui.Reply(New Action(Of Form)(Sub(f)
                                             f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = page
                                             f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                         End Sub))
            Harness.DoubleClick(form.testfile_Text)
            Assert.Equal(page, Ui.Run(Function() form.testfile_Text.Text))
            Harness.Click(form.InputAnalysis_Command)
            ' Requestlistcount is compared as a Short (1S), and Positionlist is read at index 1
            ' for the only position.
            Assert.Equal(1S, Harness.Field(form, "Requestlistcount"))
            Dim position = Harness.Field(form, "Positionlist")(1)
            Assert.Equal({"1006", "225先物(03月)", "返済（売埋）", "2", "200000", "0.3", "38100", "0"},
                         {position.meigaracode, position.meigara, position.tradeType, position.positionValue, position.Profit, position.Profitrate, position.nowPrice, position.waitValue})
            ' After the analysis, Timer1 is expected to be running.
            Assert.True(Ui.Run(Function() form.Timer1.Enabled))
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
