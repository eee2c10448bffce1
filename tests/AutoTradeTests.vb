''' <summary>Auto-trade signals from the analysis program's stand-in, read by Timer1 after login.</summary>
Public Class AutoTradeTests
    Implements IDisposable

    ''' <summary>
    ''' This is fixed when the test instance is built. It names the dated AUTO_DEAL_SUCCESS logs
    ''' that most tests wait for, while the tick test names its log by the tick's own date.
    ''' </summary>
    Private ReadOnly Ymd As String = Today.ToString("yyyyMMdd")

    ''' <summary>
    ''' xUnit disposes the instance after each test, so Logs.Clean runs once per test, after the
    ''' test's Finally has closed the form.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Logs.Clean()
    End Sub

    ''' <summary>The line of a file in the program's folder that contains the text, once the signal is done.</summary>
    Private Function WaitForLine(ByVal form As deal_Form, ByVal name As String, ByVal text As String) As String
        ' The lambda fills found, and WaitUntilDone re-runs it. Each pass rereads the whole file
        ' and keeps the first line containing the text, so a later matching line is never
        ' returned.
        Dim found As String = Nothing
        Signals.WaitUntilDone(form, Function()
                                        Dim file = Path.Combine(AppFolder, name)
                                        ' The file may not exist yet on the first polls, because
                                        ' the program creates it only when it handles the signal.
                                        If IO.File.Exists(file) Then found = IO.File.ReadAllLines(file).FirstOrDefault(Function(l) l.Contains(text))
                                        Return found IsNot Nothing
                                    End Function)
        Return found
    End Function

    <Fact>
    Public Sub TestSignalFillsTheOrderTabAndPlacesNothing()
        Dim form = Signals.TickDataLoggedIn()
        Try
            ' OrderValue counts units of 100 shares: 2 shows as 200 here, and below 3 becomes 300
            ' shares held and 500 becomes 50000.
            Signals.Send("MsgId=1", "DscrCd=7203", "DealType=3", "OrderValue=2", "OrderPriceId=9", "TickPrice=2520", "AccountCd=1")
            ' meigara_code changing to the signal's code marks the signal as applied, so the
            ' asserts below read a settled form.
            Signals.WaitUntilDone(form, Function() form.meigara_code.Text = "7203")
            Ui.Run(Sub()
                       Assert.Equal(0, form.SSTab1.SelectedIndex)
                       Assert.True(form.Deal_Option(1).Checked)
                       Assert.True(form.tradeType_Option(1).Checked)
                       Assert.True(form.accountCd_Option(1).Checked)
                       Assert.Equal("TOYOTA", form.meigaramei.Text)
                       Assert.Equal("200", form.orderValue_Text.Text)
                       Assert.Equal("2520", form.marketOrderPrice_Text.Text)
                   End Sub)
            ' A MsgId 1 signal only fills the tab, so neither a success log nor a holdings file
            ' may appear.
            Assert.Empty(Directory.GetFiles(AppFolder, "AUTO_DEAL_SUCCESS_*"))
            Assert.Empty(Directory.GetFiles(AppFolder, "*持ち株情報*"))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub SimulationSignalsLogTheOrdersAndKeepTheHolding()
        Dim form = Signals.TickDataLoggedIn()
        Dim holdings = "一般口座_持ち株情報_信用買い_証券会社_1.txt"
        Dim log = "AUTO_DEAL_SUCCESS_SIMULATION_1_" & Ymd & ".txt"
        Try
            Signals.Send("MsgId=3", "DscrCd=6501", "DealType=2", "OrderValue=3", "OrderPriceId=9", "TickPrice=4050")
            ' DealType 2 is recorded as a 信用買い holding. With no AccountCd in the signal, it lands
            ' in the 一般口座 file, while the MsgId 5 test sends AccountCd=1 and gets the 特定口座 file.
            Assert.Matches("^6501,HITACHI,4050,300,\d\d:\d\d:\d\d," & Today.ToString("yyyy/MM/dd") & ",1,1$", WaitForLine(form, holdings, "6501,"))
            Assert.Contains(",新規注文シミュレーション,マルチシステム番号：000,取引種別：信用買い,価格：4050,株数：300,", WaitForLine(form, log, "新規注文"))

            Signals.Send("MsgId=3", "DscrCd=6501", "OderType=1", "DealType=3", "OrderValue=3", "OrderPriceId=9", "TickPrice=4100")
            Assert.Contains(",返済注文シミュレーション,マルチシステム番号：000,取引種別：返済（売埋）,価格：4100,株数：300,", WaitForLine(form, log, "返済注文"))
            ' All 300 shares were repaid, so the holdings file must become empty.
            Assert.True(Ui.WaitFor(Function() Logs.Read(holdings).Length = 0, 10000))

            ' A holding above 32767 shares is reduced by a part repay.
            Signals.Send("MsgId=3", "DscrCd=6501", "DealType=2", "OrderValue=500", "OrderPriceId=9", "TickPrice=4050")
            ' 500 units is 50000 shares, beyond the Short range the comment above refers to.
            Assert.Matches("^6501,HITACHI,4050,50000,", WaitForLine(form, holdings, "6501,"))
            Signals.Send("MsgId=3", "DscrCd=6501", "OderType=1", "DealType=3", "OrderValue=200", "OrderPriceId=9", "TickPrice=4100")
            ' A repay of 200 units is 20000 shares, so 50000 − 20000 leaves 30000 on the row.
            Assert.True(Ui.WaitFor(Function() Logs.Read(holdings).Any(Function(l) l.StartsWith("6501,HITACHI,4050,30000,")), 10000))

            ' With two rows for the code, a repay is taken from the first row only.
            Signals.Send("MsgId=3", "DscrCd=6501", "DealType=2", "OrderValue=3", "OrderPriceId=9", "TickPrice=4060")
            ' Matching on "4060," picks the new row rather than the 4050 row already in the file.
            Assert.Matches("^6501,HITACHI,4060,300,", WaitForLine(form, holdings, "4060,"))
            Signals.Send("MsgId=3", "DscrCd=6501", "OderType=1", "DealType=3", "OrderValue=1", "OrderPriceId=9", "TickPrice=4100")
            ' One unit is 100 shares, taken from the first (4050) row only: 30000 − 100 = 29900.
            ' The 4060 row keeps its 300.
            Assert.True(Ui.WaitFor(Function() Logs.Read(holdings).Any(Function(l) l.StartsWith("6501,HITACHI,4050,29900,")), 10000))
            Assert.Contains(Logs.Read(holdings), Function(l) l.StartsWith("6501,HITACHI,4060,300,"))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub TickSignalIsReplayedAtItsOwnTimeAndPrice()
        Dim form = Signals.TickDataLoggedIn()
        ' The tick is set to yesterday at 10:15, so the time, date and log name checked below can
        ' only have come from TickDateTime, not from the clock.
        Dim tick = Today.AddDays(-1).AddHours(10).AddMinutes(15)
        Try
            Signals.Send("MsgId=4", "DscrCd=6501", "DealType=2", "OrderValue=1", "TickPrice=4060", "TickDateTime=" & tick.ToString("yyyy/MM/dd HH:mm:ss"))
            Assert.Equal("6501,HITACHI,4060,100,10:15:00," & tick.ToString("yyyy/MM/dd") & ",1,1", WaitForLine(form, "一般口座_持ち株情報_信用買い_証券会社_1.txt", "6501,"))
            Assert.StartsWith("10:15:00,新規注文シミュレーション,", WaitForLine(form, "AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_1_" & tick.ToString("yyyyMMdd") & ".txt", "価格：4060"))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    <Fact>
    Public Sub DummySimulationSignalIsLoggedAsTheDummyLogins()
        Dim form = Signals.TickDataLoggedIn()
        Try
            Signals.Send("MsgId=5", "DscrCd=6501", "DealType=2", "OrderValue=1", "OrderPriceId=9", "TickPrice=4070", "AccountCd=1")
            ' Here the line ends ",2,1", where the MsgId 3 holding ended ",1,1".
            Assert.Matches("^6501,HITACHI,4070,100,\d\d:\d\d:\d\d," & Today.ToString("yyyy/MM/dd") & ",2,1$", WaitForLine(form, "特定口座_持ち株情報_信用買い_証券会社_1.txt", "6501,"))
            ' One MsgId 5 signal writes both the CALVAFENDUMMY log and the plain simulation log.
            Assert.Contains("価格：4070", WaitForLine(form, "AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_1_" & Ymd & ".txt", "新規注文シミュレーション"))
            Assert.Contains("価格：4070", WaitForLine(form, "AUTO_DEAL_SUCCESS_SIMULATION_1_" & Ymd & ".txt", "新規注文シミュレーション"))
        Finally
            Harness.Close(form)
        End Try
    End Sub

    ' ---- notices (MsgId 10-13) to the mail server's stand-in ----

    <Theory>
    <InlineData(10, "株てくてくの簡易シミュレーション（寄付買い引け売り[007]）が ", "簡易シミュレーション開始日時：")>
    <InlineData(11, "返済注文条件通知ファイル（ ANALYSIS_PAYMENT_INFORMATION_007.txt ）：松井証券[", "6501,日立製作所,利確 4100,損切 4000")>
    <InlineData(12, "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（松井証券：", "株てくてくを再起動する必要があります。")>
    <InlineData(13, "リアルタイム株価情報の取得処理が ", "に完了しました。")>
    Public Sub NoticeSignalIsMailed(ByVal msgId As Integer, ByVal subject As String, ByVal body As String)
        Logs.Put("リアルタイム自動売買システム.txt", "リアルタイム自動売買システム.txt")
        Logs.Put("ANALYSIS_PAYMENT_INFORMATION_007.txt", "ANALYSIS_PAYMENT_INFORMATION_007.txt")
        Dim form = Session.LoggedIn(2)
        Try
            ' The mail settings as typed on the 設定 tab.
            Ui.Run(Sub()
                       form.Mail_Server_TextBox.Text = "localhost"
                       form.Mail_Port_TextBox.Text = CStr(MailSink.Port())
                       form.Mail_Send_TextBox.Text = MailSink.Sender
                       form.Mail_Receive_TextBox.Text = MailSink.Receiver
                   End Sub)
            ' This discards mail already in the sink, so only mail caused by this signal is
            ' counted.
            MailSink.TakeMessages()
            ' 5007: analysis 5, system 7.
            Signals.Send("MsgId=" & msgId, "MultisystemId=5007", "TickDateTime=" & Now.AddMinutes(-30).ToString("yyyy/MM/dd HH:mm:ss"))
            Dim mails As New List(Of String)
            ' TakeMessages hands each mail over once, so mails are gathered across polls. Single
            ' below then fails if the signal produced more than one mail.
            Assert.True(Ui.WaitFor(Function()
                                       mails.AddRange(MailSink.TakeMessages())
                                       Return mails.Count > 0 AndAlso form.Timer1.Enabled
                                   End Function, 20000))
            ' The 007 expected in the subjects of MsgId 10 and 11 matches the system part of
            ' MultisystemId 5007.
            Assert.Contains(subject, MailSink.Header(mails.Single(), "Subject"))
            Assert.Contains(body, MailSink.Body(mails.Single()))
        Finally
            Harness.Close(form)
        End Try
    End Sub
End Class
