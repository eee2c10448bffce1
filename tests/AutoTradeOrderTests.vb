''' <summary>Live order signals (MsgId 2) placed, repaid and cancelled through the trading tabs at the brokers' stand-in.</summary>
Public Class AutoTradeOrderTests
    Inherits TradingTest

    ''' <summary>
    ''' Logged in as the analysis program's user: the auto-trade licence and the analysis password
    ''' passed (the checks find neither here), so units come from the analysis program's table.
    ''' </summary>
    Private Sub LogInLicensed(ByVal id As Integer)
        LogIn(id)
        Harness.PassLicence(form)
        Ui.Run(Sub() Harness.SetField(form, "analysispasscheck", True))
    End Sub

    Private Function Done(ByVal kind As String) As String
        Signals.WaitUntilDone(form, Function() Logged().Any(Function(l) l.Contains("," & kind & ",")))
        Return Logged().Last(Function(l) l.Contains("," & kind & ","))
    End Function

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub SignalsPlaceAnOrderThenCancelIt(ByVal id As Integer)
        LogInLicensed(id)
        Signals.Send("MsgId=2", "DscrCd=9432", "DealType=0", "OrderValue=3")
        Assert.Contains(",取引種別：現物買い,価格：151,株数：300,", Done("新規注文"))
        Orders()
        Assert.NotEqual(-1, OrderRow(3, "9432", 5, Deal("現物", "買"), 7, "300", 8, Yen(151)))

        Signals.Send("MsgId=2", "DscrCd=9432", "OderType=2", "DealType=0")
        Assert.Contains("銘柄コード：9432", Done("取消注文"))
        Orders()
        Assert.Equal(-1, OrderRow(3, "9432", 5, Deal("現物", "買"), 7, "300"))
    End Sub

    <Theory, InlineData(1), InlineData(2), InlineData(3), InlineData(4)>
    Public Sub SignalRepaysAHoldingThenCancelsIt(ByVal id As Integer)
        LogInLicensed(id)
        ' The 現物 holding of 9432 in 特定 (300 shares): 100 of it sold.
        Signals.Send("MsgId=2", "DscrCd=9432", "OderType=1", "DealType=1", "OrderValue=1", "AccountCd=1")
        Assert.Contains(",取引種別：現物売り,", Done("返済注文"))
        Orders()
        Assert.NotEqual(-1, OrderRow(3, "9432", 5, Deal("現物", "売"), 7, "100"))

        Signals.Send("MsgId=2", "DscrCd=9432", "OderType=2", "DealType=1", "AccountCd=1")
        Done("取消注文")
        Orders()
        Assert.Equal(-1, OrderRow(3, "9432", 5, Deal("現物", "売"), 7, "100"))
    End Sub

    <Fact>
    Public Sub SignalWithoutAPassIsCutToATest()
        ' The licence check at login finds no licence here, so no pass is left.
        LogIn(2)
        Signals.Send("MsgId=2", "DscrCd=9432", "DealType=0", "OrderValue=1")
        Signals.WaitUntilDone(form, Function() form.meigara_code.Text = "9432")
        Assert.Equal(1, Harness.Field(form, "autodealdata").MsgId)
        Assert.Equal("100", Text(form.orderValue_Text))
        Orders()
        Assert.Equal(-1, OrderRow(3, "9432", 5, Deal("現物", "買"), 7, "100"))
        Assert.Empty(Logged())
    End Sub
End Class
