' Scores a batch of paired entry and exit records held in class-level arrays (EvaluationCode,
' EvaluationNew, EvaluationRepayment), writes report files from them and mails a digest. Entry i
' of a code is matched with exit i and scored as a win, loss or tie. Each result feeds class-level
' counters for streaks, profit, loss and a running balance with drawdown tracking, and one CSV row
' is written per trade. After the loop, a text summary is written from those counters, the CSV
' goes to SubProfitEvaluation, and a list file is written from AUTO_DEAL_LIST. The summary, the
' CSV and the file from PutSystemEvaluationIndividual are then read back into one message body and
' sent through Contract_Mail_Send2 with retries, so the CSV must be closed before any of these
' later steps open it.
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every output name is built by appending text directly to file, so file must already end with
    ''' a path separator or a name prefix. Both arguments are ByRef, but neither is assigned here.
    ''' SystemEvaluationDay goes into each output name after CalvafencompanyidCharacter.
    ''' </summary>
    Private Sub PutSystemEvaluation(ByRef file As String, ByRef SystemEvaluationDay As String)
        Dim AutoDealEnvFileName As String
        Dim AutoDealEnvFileNumber As Integer
        Dim SystemEvaluationFileName As String
        Dim SystemEvaluationFileNumber As Integer
        Dim SystemEvaluationSubFileName As String
        Dim SystemEvaluationSubFileNumber As Integer
        Dim SystemMultipleEvaluationFileName As String
        Dim SystemMultipleEvaluationFileNumber As Integer
        Dim SubSystemEvaluationFileName As String
        Dim SubProfitEvaluationFileName As String
        ' Starts as Nothing and no line in this method assigns it. The file opened near the end
        ' uses whatever name the PutSystemEvaluationIndividual call leaves here.
        Dim SystemEvaluationIndividualFileName As String = Nothing
        Dim SubSystemEvaluationFileNumber As Integer
        Dim TickSystemName As String
        Dim TickSectorName As String
        Dim Disp As String
        Dim SystemEvalutionErrorDisp As String
        Dim EvaluationDisp As String
        Dim TickErrorDisp As String
        Dim EvaluationCodeLoop As Integer
        Dim LoopCount As Integer
        Dim LoopCount2 As Integer
        ' Only the same-date scans in the non-overnight branches assign SaveSellNo. Every other
        ' trade reads whatever index the last such scan left, starting from 0.
        Dim SaveSellNo As Integer = Nothing
        Dim TradesCount As Integer
        Dim CalvafenCall_Contract_Mail_Send As Integer
        Dim WinCount As Short
        Dim DefeateCount As Short
        Dim EvaluationCodeTotalLoopCount As Integer
        ' The token routine fills these from index 1 and puts the field count in the matching
        ' Short. The path split near the end reads the last field through that count.
        Dim TokenAutoBuyOrder(100) As String
        Dim TokenAutoBuyOrderCount As Short
        ' Reused both for each settings line and for re-splitting each written CSV row. Any value
        ' taken from it must be copied out before the next split.
        Dim TokenAutoSellOrder(100) As String
        Dim TokenAutoSellOrderCount As Short
        Dim RealSystemName As String
        Dim RealMultipleSystemName As String
        Dim AutoDealEnvFile As String
        ' These are the times printed in the CSV. They start as the raw entry and exit times and
        ' may be moved back one or two days by the adjustment blocks.
        Dim StartDate As Date
        Dim EndDate As Date
        ' Reset before each same-date scan. They only steer the date adjustment, never the win,
        ' loss or tie counts.
        Dim WinFlag As Boolean
        Dim DefeatFlag As Boolean
        Dim Judge As Integer
        Dim SaveStartDate As Date = Nothing
        ' Holds each trade's money result as text for fncStandardDeviation. It starts with 5001
        ' slots and grows on demand.
        Dim WinTradeDayCount() As String = New String(5000) {}

        'バッチ起動後、3秒間スリープ
        Threading.Thread.Sleep(3000)

        ' Apart from TradesCount, WinCount and DefeateCount, these are class-level fields, so they
        ' are reset on every call and read later by the summary section. TradesCount ends equal to
        ' WinTrade + DefeatTrade + TieTrade, because each trade increments it and exactly one of
        ' the other three.
        TradesCount = 0    'トレードの回数
        WinTrade = 0    '勝ちトレードの回数
        DefeatTrade = 0    '負けトレードの回数
        TieTrade = 0    '引き分けトレード

        ' These are the current streak lengths. A win zeroes the loss streak and a loss zeroes the
        ' win streak, but a tie touches neither, so win, tie, win leaves WinCount at 2.
        WinCount = 0
        DefeateCount = 0
        MaxWinTrade = 0     '連続勝ちトレードの回数
        MaxDefeatTrade = 0  '連続負けトレードの回数
        MaxProfit = 0   '最大利益
        ' Losses are stored as negative amounts, so MaxLoss keeps the most negative one. It starts
        ' at a large positive sentinel that any loss beats, and the summary prints the untouched
        ' sentinel as 0.
        MaxLoss = 999999999   '最大損失
        AllProfit = 0    '利益
        AllLoss = 0  '損失
        ' The balance starts at its peak, so drawdown is measured from the starting value. For
        ' example, a first loss of 300000 gives NowProperty 99700000 and a drawdown of 300000.
        MaxProperty = 100000000
        NowProperty = 100000000
        MaxDrawDown = 0

        ' 1900/01/01 is the not-set marker. StartMaxSisanDate holds it whenever no maximum
        ' drawdown is waiting for a new peak, and the summary tests it to decide whether an end
        ' date and flat period can be printed.
        MaxSisanDate = "1900/01/01"
        StartMaxSisanDate = "1900/01/01"

        ' The substitute label is stored back into the class-level EvaluationSystemName, so code
        ' running later sees it too. It also appears in all five output names built below.
        If EvaluationSystemName = "" Then
            EvaluationSystemName = "全システム"
        Else
        End If
        ' The summary is later opened in Append mode, so a leftover file with the same name is
        ' deleted first and the file holds only this run.
        SystemEvaluationFileName = file & "SYSTEM_EVALUATION_システム評価（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".txt"
        If Dir(SystemEvaluationFileName) <> "" Then
            Kill(SystemEvaluationFileName)
        Else
        End If

        ' The trade CSV is also deleted first, because every row, including the header, is
        ' appended.
        SystemEvaluationSubFileName = file & "SYSTEM_EVALUATION_売買履歴（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
        If Dir(SystemEvaluationSubFileName) <> "" Then
            Kill(SystemEvaluationSubFileName)
        Else
        End If
        ' Deleted even though it is later opened in Output mode. When AUTO_DEAL_LIST_COUNT is 0
        ' nothing rewrites it, so no old list remains.
        SystemMultipleEvaluationFileName = file & "SYSTEM_EVALUATION_売買履歴詳細（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".txt"
        If Dir(SystemMultipleEvaluationFileName) <> "" Then
            Kill(SystemMultipleEvaluationFileName)
        Else
        End If
        ' This name is only passed to SubProfitEvaluation and is not deleted here.
        SubSystemEvaluationFileName = file & "SYSTEM_EVALUATION_期間別評価（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"

        SubProfitEvaluationFileName = file & "SYSTEM_EVALUATION_値幅確率（" & EvaluationSystemName & "）_" & CalvafencompanyidCharacter & SystemEvaluationDay & ".csv"
        ' Opened before the Try so the Catch can always close it. It stays open through the trade
        ' loop and the summary section and is closed before anything else reads it.
        SystemEvaluationSubFileNumber = FreeFile()    ' ファイル番号を取得する。
        FileOpen(SystemEvaluationSubFileNumber, SystemEvaluationSubFileName, OpenMode.Append, OpenAccess.Write)    ' ファイルをオープンする(追加書き込み)。
        Try
        ' Every data row below follows this thirteen-field order. The two settings names come
        ' last, so a comma inside a name adds fields after the result column without shifting it.
        Disp = "新規注文日,返済注文日,銘柄コード,売買タイプ,新規注文価格,返済注文価格,売買数量,損益,マルチシステム番号,新規分析番号,返済分析番号,システム名,システム概要"

        PrintLine(SystemEvaluationSubFileNumber, Disp)    ' ファイルに書き込む。

        ' Codes are indexed from 1. When EvaluationCodeCount is 0 the loop is skipped, no summary
        ' is written, the CSV is deleted and no mail goes out.
        For EvaluationCodeLoop = 1 To EvaluationCodeCount

            ' Only pairs with both an entry and an exit are scored: the loop runs to the smaller
            ' of NewCount and RepaymentCount. For example, 5 entries and 3 exits give 3 trades,
            ' and the last 2 entries are ignored.
            If EvaluationCode(EvaluationCodeLoop).NewCount < EvaluationCode(EvaluationCodeLoop).RepaymentCount Then
                EvaluationCodeTotalLoopCount = EvaluationCode(EvaluationCodeLoop).NewCount
            Else
                EvaluationCodeTotalLoopCount = EvaluationCode(EvaluationCodeLoop).RepaymentCount
            End If

            For LoopCount = 1 To EvaluationCodeTotalLoopCount
                ' At each code's first pair, the last-peak date restarts at that entry date. A
                ' drawdown found later in this code therefore dates from this point unless a new
                ' peak moves it.
                If LoopCount = 1 Then
                    MaxSisanDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                Else
                End If

                ' DealType 0 counts a rise from entry price to exit price as a win, and its rows
                ' are labelled 新規買い. Any other value goes to the Else branch, which scores the
                ' opposite direction.
                If EvaluationNew(EvaluationCodeLoop).DealType(LoopCount) = 0 Then
                    '利確判断
                    If EvaluationNew(EvaluationCodeLoop).Price(LoopCount) < EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) Then
                        ' MaxWinTrade keeps the longest win streak across all codes, because the
                        ' streak counters are not reset between codes.
                        WinTrade = WinTrade + 1
                        WinCount = WinCount + 1
                        DefeateCount = 0
                        If MaxWinTrade < WinCount Then
                            MaxWinTrade = WinCount
                        Else
                        End If
                        ' The money result is (exit price - entry price) * Value. For example,
                        ' entry 1000, exit 1010 and Value 100 give 1000, which is added to
                        ' AllProfit.
                        AllProfit = AllProfit + (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        If MaxProfit < (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount) Then
                            MaxProfit = (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        Else
                        End If
                        ' Only the win branches test for a new peak. When one is set, the current
                        ' drawdown becomes 0 and MaxSisanDate moves to this entry date. If a
                        ' maximum drawdown was waiting, MaxFlatDay becomes the day count from its
                        ' start to this entry date and the marker is cleared; for example, 12 days
                        ' apart gives MaxFlatDay 12.
                        NowProperty = NowProperty + (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        NowDrawDown = MaxProperty - NowProperty
                        If MaxProperty < NowProperty Then
                            MaxProperty = NowProperty
                            MaxSisanDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                            NowDrawDown = 0
                            If StartMaxSisanDate <> "1900/01/01" Then
                                MaxFlatDay = DateDiff(DateInterval.Day, StartMaxSisanDate, EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount))
                                StartMaxSisanDate = "1900/01/01"
                            Else
                            End If
                        Else
                        End If
                    ElseIf EvaluationNew(EvaluationCodeLoop).Price(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) Then
                        '損切り判断
                        DefeatTrade = DefeatTrade + 1
                        ' A loss mirrors a win: the loss count and loss streak rise, the win
                        ' streak resets, and MaxDefeatTrade keeps the longest loss streak.
                        DefeateCount = DefeateCount + 1
                        WinCount = 0
                        If MaxDefeatTrade < DefeateCount Then
                            MaxDefeatTrade = DefeateCount
                        Else
                        End If
                        ' The amount added here is negative, so AllLoss is zero or below. This is
                        ' why the profit factor and payoff ratio in the summary are multiplied by
                        ' -1.
                        AllLoss = AllLoss + (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        If MaxLoss > (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount) Then
                            MaxLoss = (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        Else
                        End If
                        ' After a loss, drawdown is peak minus balance. If it is the deepest so
                        ' far, the last-peak date goes into both StartMaxSisanDate and
                        ' SaveMaxSisanDate, and this exit date becomes MaxDrawDownDate. A later
                        ' peak clears only StartMaxSisanDate, so the summary can still print the
                        ' start. For example, two losses of 300000 from a 100000000 peak raise
                        ' MaxDrawDown from 300000 to 600000.
                        NowProperty = NowProperty + (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        NowDrawDown = MaxProperty - NowProperty
                        If MaxDrawDown < MaxProperty - NowProperty Then
                            MaxDrawDown = MaxProperty - NowProperty
                            StartMaxSisanDate = MaxSisanDate   '最大ドローダウン（スタート）残高
                            SaveMaxSisanDate = MaxSisanDate   '最大ドローダウン（スタート）残高
                            MaxDrawDownDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount)
                        Else
                        End If
                    Else
                        ' Equal entry and exit prices count as a tie. No amount, streak, balance
                        ' or drawdown changes.
                        TieTrade = TieTrade + 1
                    End If

                    ' The settings file under apppath is reopened and scanned for every trade. If
                    ' the file is absent or no line matches, both name columns are written empty.
                    AutoDealEnvFileName = apppath & "リアルタイム自動売買システム.txt"
                    RealMultipleSystemName = ""
                    RealSystemName = ""

                    If Dir(AutoDealEnvFileName) <> "" Then
                        AutoDealEnvFileNumber = FreeFile()    ' ファイル番号を取得
                        FileOpen(AutoDealEnvFileNumber, AutoDealEnvFileName, OpenMode.Input, OpenAccess.Read)    ' ファイルをオープンする。
                        Do Until EOF(AutoDealEnvFileNumber)
                            '売買パターン数分ループ
                            AutoDealEnvFile = LineInput(AutoDealEnvFileNumber)
                            'ラインをカンマで分割する。
                            token(AutoDealEnvFile, ",", TokenAutoSellOrder, TokenAutoSellOrderCount)
                            ' A line matches when its first field is numeric and equals MultiNo
                            ' formatted as three digits; for example, MultiNo 7 matches 007. The
                            ' second and fifth fields become the names, and the scan stops at the
                            ' first match.
                            If IsNumeric(TokenAutoSellOrder(1)) Then
                                If Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") = TokenAutoSellOrder(1) Then
                                    RealMultipleSystemName = TokenAutoSellOrder(2)
                                    RealSystemName = TokenAutoSellOrder(5)
                                    Exit Do
                                Else
                                End If
                            Else
                            End If
                        Loop
                        ' This close follows the loop, so it runs after an early Exit Do as well.
                        FileClose(AutoDealEnvFileNumber)    'ファイルをクローズする。
                    Else
                    End If

                    ' By default the printed times are the raw entry and exit times. The block
                    ' below may move them back one or two days.
                    StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                    EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount)
                    '
                    ' 注文 寄付 引け　を考慮
                    '
                    If EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount) Then
                        ' This case is an entry recorded later than its exit, and the start moves
                        ' back one day. The scan then walks entries from this one while their date
                        ' equals this exit's date. Judge drops by 1 each time a run of exits with
                        ' hour 00-08 begins, and an exit with hour 09-23 ends the run. Hours are
                        ' compared as two-digit text, which orders like numbers; for example, exit
                        ' hours 07, 10, 06 give Judge -2.
                        StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                        WinFlag = False
                        DefeatFlag = False
                        Judge = 0
                        ' The scan stops at the first entry whose date differs from this trade's
                        ' exit date, so it only covers a contiguous run starting at LoopCount.
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                Exit For
                            Else
                            End If

                            If Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "00" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "08" Then
                                If DefeatFlag = True Then
                                Else
                                    DefeatFlag = True
                                    Judge = Judge - 1
                                    If Judge = -2 Then
                                        ' Records this entry time when the second run is found. It
                                        ' is not reset between trades, so a later trade with the
                                        ' same entry time takes the extra-day shift even when its
                                        ' own Judge is not -2.
                                        SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                                    Else
                                    End If
                                End If
                            ElseIf Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "09" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "23" Then
                                DefeatFlag = False
                            Else
                            End If
                        Next
                        ' When this holds, both times move back one more day, so the start ends up
                        ' two days before the entry and the end one day before the exit. DealType
                        ' is read at SaveSellNo, the index left by the last same-date scan.
                        If EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 0 And (Judge = -2 Or SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)) Then
                            StartDate = StartDate.AddDays(-1)
                            EndDate = EndDate.AddDays(-1)
                        Else
                        End If
                    Else
                        ' SaveSellNo becomes the last index of the run of entries that share this
                        ' entry's calendar date, or the loop limit if the run reaches it. For
                        ' example, with LoopCount 4, entries 4 to 6 on one date and entry 7 on the
                        ' next give SaveSellNo 6.
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                SaveSellNo = LoopCount2 - 1
                                Exit For
                            Else
                                SaveSellNo = LoopCount2
                            End If
                        Next
                        ' Unlike the overnight scan, an exit with hour 00-08 counts only after an
                        ' exit with hour 09-23 has been seen, and each such pair lowers Judge by 1
                        ' and clears WinFlag. For example, hours 10, 07, 11, 06 reach Judge -2,
                        ' while 07 followed by 10 sets no DefeatFlag.
                        WinFlag = False
                        DefeatFlag = False
                        Judge = 0
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                Exit For
                            End If
                            If Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "09" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "23" Then
                                WinFlag = True
                            ElseIf WinFlag = True And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "00" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "08" Then
                                DefeatFlag = True
                                WinFlag = False
                                Judge = Judge - 1
                                If Judge = -2 Then
                                    SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                                Else
                                End If
                            Else
                            End If
                        Next
                        ' If the run's last entry is of this branch's type and a pair was found,
                        ' both times move back one day, plus one more if Judge reached -2 or
                        ' SaveStartDate equals this entry time. Otherwise, if this entry is later
                        ' than the exit at SaveSellNo, both move back one day.
                        If EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 0 And DefeatFlag = True Then
                            StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            If Judge = -2 Or SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) Then
                                StartDate = StartDate.AddDays(-1)
                                EndDate = EndDate.AddDays(-1)
                            Else
                            End If
                        ElseIf EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 0 And EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).DealDate(SaveSellNo) Then
                            StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                        Else
                        End If
                    End If

                    ' For codes 1006 and 1007 the quantity column shows Value divided by 1000, and
                    ' for code 1005 Value divided by 100. Other codes show Value unchanged. The
                    ' money result stored below always uses the undivided Value.
                    If EvaluationCode(EvaluationCodeLoop).Code = 1006 Or EvaluationCode(EvaluationCodeLoop).Code = 1007 Then
                        '  編集した文字をセット
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規買い" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & (EvaluationNew(EvaluationCodeLoop).Value(LoopCount) / 1000) & "," & (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    ElseIf EvaluationCode(EvaluationCodeLoop).Code = 1005 Then
                        '  編集した文字をセット
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規買い" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & (EvaluationNew(EvaluationCodeLoop).Value(LoopCount) / 100) & "," & (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    Else
                        ' The result column is exit price minus entry price per unit, without
                        ' Value, so a positive figure is a gain in this branch.
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規買い" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationNew(EvaluationCodeLoop).Value(LoopCount) & "," & (EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) - EvaluationNew(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    End If

                    ' TradesCount is raised only here and in the matching Else-branch lines, once
                    ' per written row.
                    PrintLine(SystemEvaluationSubFileNumber, Disp)    ' ファイルに書き込む。
                    TradesCount = TradesCount + 1
                    ' Re-splitting the row overwrites the settings fields, which is safe only
                    ' because RealMultipleSystemName and RealSystemName were already copied out
                    ' and used in Disp.
                    token(Disp, ",", TokenAutoSellOrder, TokenAutoSellOrderCount)
                    ' Column 8 of the row just written is the per-unit price difference, and
                    ' multiplying it by Value gives this trade's money result for the standard
                    ' deviation. This depends on the column order in the header and on the date
                    ' columns containing no comma. TradesCount is incremented before use, so slots
                    ' from 1 are filled, the array grows as needed, and slot 0 is never used.
                    If TradesCount > UBound(WinTradeDayCount) Then
                        ' For example, trade 5001 finds UBound 5000 and grows the array to 10001
                        ' slots.
                        ReDim Preserve WinTradeDayCount(UBound(WinTradeDayCount) * 2)
                    End If
                    ' The field is text, so the product relies on implicit numeric conversion, and
                    ' the result is stored back as text.
                    WinTradeDayCount(TradesCount) = TokenAutoSellOrder(8) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)

                Else
                    ' The opposite direction: a win when the exit price is below the entry price,
                    ' with money = (entry - exit) * Value, and rows labelled 新規売り. Counters, peak
                    ' and drawdown are shared with the DealType 0 branch, so both directions feed
                    ' one balance.
                    If EvaluationNew(EvaluationCodeLoop).Price(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) Then
                        '利確判断
                        WinTrade = WinTrade + 1
                        ' Streaks carry across directions, because both branches update the same
                        ' WinCount and DefeateCount.
                        WinCount = WinCount + 1
                        DefeateCount = 0
                        If MaxWinTrade < WinCount Then
                            MaxWinTrade = WinCount
                        Else
                        End If
                        ' For example, entry 1010, exit 1000 and Value 100 add 1000 to AllProfit.
                        AllProfit = AllProfit + (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        If MaxProfit < (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount) Then
                            MaxProfit = (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        Else
                        End If
                        ' Peak and flat-period handling is identical to the DealType 0 win path.
                        NowProperty = NowProperty + (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        NowDrawDown = MaxProperty - NowProperty
                        If MaxProperty < NowProperty Then
                            MaxProperty = NowProperty
                            MaxSisanDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                            NowDrawDown = 0
                            If StartMaxSisanDate <> "1900/01/01" Then
                                MaxFlatDay = DateDiff(DateInterval.Day, StartMaxSisanDate, EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount))
                                StartMaxSisanDate = "1900/01/01"
                            Else
                            End If
                        Else
                        End If
                    ElseIf EvaluationNew(EvaluationCodeLoop).Price(LoopCount) < EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) Then
                        '損切り判断
                        DefeatTrade = DefeatTrade + 1
                        ' For example, entry 1000, exit 1010 and Value 100 add -1000 to AllLoss.
                        DefeateCount = DefeateCount + 1
                        WinCount = 0
                        If MaxDefeatTrade < DefeateCount Then
                            MaxDefeatTrade = DefeateCount
                        Else
                        End If
                        AllLoss = AllLoss + (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        If MaxLoss > (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount) Then
                            MaxLoss = (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        Else
                        End If
                        ' Drawdown and maximum-drawdown dates are tracked exactly as in the
                        ' DealType 0 loss path.
                        NowProperty = NowProperty + (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                        NowDrawDown = MaxProperty - NowProperty
                        If MaxDrawDown < MaxProperty - NowProperty Then
                            MaxDrawDown = MaxProperty - NowProperty
                            StartMaxSisanDate = MaxSisanDate   '最大ドローダウン（スタート）残高
                            SaveMaxSisanDate = MaxSisanDate   '最大ドローダウン（スタート）残高
                            MaxDrawDownDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount)
                        Else
                        End If
                    Else
                        ' Equal prices again count as a tie with no other effect.
                        TieTrade = TieTrade + 1
                    End If

                    ' The same per-trade settings lookup as in the DealType 0 branch, with the
                    ' same empty-name fallback.
                    AutoDealEnvFileName = apppath & "リアルタイム自動売買システム.txt"
                    RealMultipleSystemName = ""
                    RealSystemName = ""

                    If Dir(AutoDealEnvFileName) <> "" Then
                        AutoDealEnvFileNumber = FreeFile()    ' ファイル番号を取得
                        FileOpen(AutoDealEnvFileNumber, AutoDealEnvFileName, OpenMode.Input, OpenAccess.Read)    ' ファイルをオープンする。
                        Do Until EOF(AutoDealEnvFileNumber)
                            '売買パターン数分ループ
                            AutoDealEnvFile = LineInput(AutoDealEnvFileNumber)
                            'ラインをカンマで分割する。
                            token(AutoDealEnvFile, ",", TokenAutoSellOrder, TokenAutoSellOrderCount)
                            ' Same match rule: a numeric first field equal to MultiNo as three
                            ' digits.
                            If IsNumeric(TokenAutoSellOrder(1)) Then
                                If Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") = TokenAutoSellOrder(1) Then
                                    RealMultipleSystemName = TokenAutoSellOrder(2)
                                    RealSystemName = TokenAutoSellOrder(5)
                                    Exit Do
                                Else
                                End If
                            Else
                            End If
                        Loop
                        FileClose(AutoDealEnvFileNumber)    'ファイルをクローズする。
                    Else
                    End If

                    ' As before, the printed times default to the raw entry and exit times.
                    StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                    EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount)
                    '
                    ' 注文 寄付 引け　を考慮
                    '
                    If EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount) Then
                        ' Same overnight scan as the DealType 0 branch. It differs only in the
                        ' final type test, which requires DealType 1 at SaveSellNo.
                        StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                        WinFlag = False
                        DefeatFlag = False
                        Judge = 0
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                Exit For
                            End If
                            If Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "00" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "08" Then
                                If DefeatFlag = True Then
                                Else
                                    DefeatFlag = True
                                    Judge = Judge - 1
                                    If Judge = -2 Then
                                        SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                                    Else
                                    End If
                                End If
                            ElseIf Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "09" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "23" Then
                                DefeatFlag = False
                            Else
                            End If
                        Next
                        ' The extra day applies only when the entry at SaveSellNo has DealType 1,
                        ' matching this branch.
                        If EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 1 And (Judge = -2 Or SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)) Then
                            StartDate = StartDate.AddDays(-1)
                            EndDate = EndDate.AddDays(-1)
                        Else
                        End If
                    Else
                        ' Same run-of-same-date scan that sets SaveSellNo.
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                SaveSellNo = LoopCount2 - 1
                                Exit For
                            Else
                                SaveSellNo = LoopCount2
                            End If
                        Next
                        WinFlag = False
                        DefeatFlag = False
                        Judge = 0
                        ' Same paired 09-23 then 00-08 scan as the non-overnight DealType 0 case.
                        For LoopCount2 = LoopCount To EvaluationCodeTotalLoopCount
                            If EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).Date <> EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount2).Date Then
                                Exit For
                            End If
                            If Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "09" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "23" Then
                                WinFlag = True
                            ElseIf WinFlag = True And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") >= "00" And Format(EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount2), "HH") <= "08" Then
                                DefeatFlag = True
                                WinFlag = False
                                Judge = Judge - 1
                                If Judge = -2 Then
                                    SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount)
                                Else
                                End If
                            Else
                            End If
                        Next
                        ' Same one-day and two-day shift rules as the DealType 0 branch, keyed on
                        ' DealType 1.
                        If EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 1 And DefeatFlag = True Then
                            StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            If Judge = -2 Or SaveStartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) Then
                                StartDate = StartDate.AddDays(-1)
                                EndDate = EndDate.AddDays(-1)
                            Else
                            End If
                        ElseIf EvaluationNew(EvaluationCodeLoop).DealType(SaveSellNo) = 1 And EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount) > EvaluationRepayment(EvaluationCodeLoop).DealDate(SaveSellNo) Then
                            StartDate = EvaluationNew(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                            EndDate = EvaluationRepayment(EvaluationCodeLoop).DealDate(LoopCount).AddDays(-1)
                        Else
                        End If
                    End If

                    ' Quantity scaling by code is the same as in the DealType 0 rows.
                    If EvaluationCode(EvaluationCodeLoop).Code = 1006 Or EvaluationCode(EvaluationCodeLoop).Code = 1007 Then
                        '  編集した文字をセット
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規売り" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & (EvaluationNew(EvaluationCodeLoop).Value(LoopCount) / 1000) & "," & (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    ElseIf EvaluationCode(EvaluationCodeLoop).Code = 1005 Then
                        '  編集した文字をセット
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規売り" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & (EvaluationNew(EvaluationCodeLoop).Value(LoopCount) / 100) & "," & (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    Else
                        ' Here the result column is entry minus exit, so a positive figure still
                        ' means a gain. This is the field multiplied by Value below.
                        Disp = Format(StartDate, "yyyy年MM月dd日 HH:mm:ss") & "," & Format(EndDate, "yyyy年MM月dd日 HH:mm:ss") & "," & EvaluationCode(EvaluationCodeLoop).Code & "," & "新規売り" & "," & EvaluationNew(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount) & "," & EvaluationNew(EvaluationCodeLoop).Value(LoopCount) & "," & (EvaluationNew(EvaluationCodeLoop).Price(LoopCount) - EvaluationRepayment(EvaluationCodeLoop).Price(LoopCount)) & "," & Format(EvaluationNew(EvaluationCodeLoop).MultiNo(LoopCount), "000") & "," & Format(EvaluationNew(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & Format(EvaluationRepayment(EvaluationCodeLoop).AnalysisNo(LoopCount), "000") & "," & RealMultipleSystemName & "," & RealSystemName
                    End If

                    PrintLine(SystemEvaluationSubFileNumber, Disp)    ' ファイルに書き込む。
                    TradesCount = TradesCount + 1
                    token(Disp, ",", TokenAutoSellOrder, TokenAutoSellOrderCount)
                    If TradesCount > UBound(WinTradeDayCount) Then
                        ReDim Preserve WinTradeDayCount(UBound(WinTradeDayCount) * 2)
                    End If
                    ' Because the eighth field is entry minus exit here, the stored amount equals
                    ' what this trade added to AllProfit or AllLoss.
                    WinTradeDayCount(TradesCount) = TokenAutoSellOrder(8) * EvaluationNew(EvaluationCodeLoop).Value(LoopCount)
                End If
            Next
        Next

        ' TickSectorName begins with the label for calvafencompanyid. It then gathers a one-line
        ' digest that is written as the summary's last line.
        If calvafencompanyid = 1 Then
            ' Ids 1 to 4 each select a fixed label, and any other id a placeholder label. The same
            ' mapping is repeated for the mail subject later.
            TickSectorName = "楽天証券："
        ElseIf calvafencompanyid = 2 Then
            TickSectorName = "松井証券："
        ElseIf calvafencompanyid = 3 Then
            TickSectorName = "野村ネット証券："
        ElseIf calvafencompanyid = 4 Then
            TickSectorName = "カブドットコム証券："
        Else
            TickSectorName = "ＸＸＸ証券："
        End If

        ' Requires at least one code and one scored trade. This guard also keeps every per-trade
        ' division below away from zero.
        If EvaluationCodeCount <> 0 And (WinTrade + DefeatTrade + TieTrade) <> 0 Then
            SystemEvaluationFileNumber = FreeFile()    ' ファイル番号を取得する。
            ' Append mode on a name deleted at the start, so the file holds only this run.
            FileOpen(SystemEvaluationFileNumber, SystemEvaluationFileName, OpenMode.Append, OpenAccess.Write)    ' ファイルをオープンする(追加書き込み)。

            Disp = "評価期間：" & Format(EvaluationStartdate, "yyyy年MM月dd日") & "　－　" & Format(EvaluationEnddate, "yyyy年MM月dd日")
            ' The digest line takes only the start date, while the printed period shows both start
            ' and end.
            TickSectorName = TickSectorName & "　評価日：" & Format(EvaluationStartdate, "yyyy年MM月dd日")
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。

            ' The trade count includes ties.
            Disp = "売買回数：" & CStr(WinTrade + DefeatTrade + TieTrade)
            TickSectorName = TickSectorName & "　" & Disp
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "勝ちトレード数：" & CStr(WinTrade)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "負けトレード数：" & CStr(DefeatTrade)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "分けトレード数：" & CStr(TieTrade)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "連続勝ちトレード数：" & CStr(MaxWinTrade)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "連続負けトレード数：" & CStr(MaxDefeatTrade)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' The win rate ignores ties: WinTrade / (WinTrade + DefeatTrade) * 100. For example, 6
            ' wins, 3 losses and 1 tie give 66.666..., which is passed to fncFourdownFiveup with
            ' 3. If every trade is a tie, 0 is printed.
            If WinTrade + DefeatTrade = 0 Then
                Disp = "勝率：" & CStr(0)
            Else
                Disp = "勝率：" & CStr(fncFourdownFiveup(WinTrade / (WinTrade + DefeatTrade) * 100, 3))
            End If
            TickSectorName = TickSectorName & "　" & Disp
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "最大利益：" & CStr(MaxProfit)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' A MaxLoss still at its sentinel means no loss was recorded, so 0 is printed.
            If MaxLoss = 999999999 Then
                MaxLoss = 0
            Else
            End If
            Disp = "最大損失：" & CStr(MaxLoss)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' The current drawdown dates from the last peak, or from the first entry of the last
            ' code if no later peak occurred. Its amount is printed negated, so 300000 shows as
            ' -300000.
            Disp = "現在ドローダウン開始日：" & Format(MaxSisanDate, "yyyy年MM月dd日")
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "現在ドローダウン：" & CStr(NowDrawDown * -1)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "最大ドローダウン開始日：" & Format(SaveMaxSisanDate, "yyyy年MM月dd日")
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "最大ドローダウン発生日：" & Format(MaxDrawDownDate, "yyyy年MM月dd日")
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。

            ' The end date and flat period are printed only when a maximum drawdown exists and a
            ' later peak cleared the marker. The end date is SaveMaxSisanDate plus MaxFlatDay
            ' days, which falls on the calendar date of the entry that set that peak. Otherwise,
            ' fixed text says no new peak followed.
            If StartMaxSisanDate = "1900/01/01" And MaxDrawDown <> 0 Then
                Disp = "最大ドローダウン終了日：" & Format(SaveMaxSisanDate.AddDays(MaxFlatDay), "yyyy年MM月dd日")
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
                Disp = "最大フラット期間（最大ドローダウン開始から最高益を更新するまでにかかった期間）：" & CStr(MaxFlatDay) & "日"
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Else
                Disp = "最大ドローダウン終了日：最大ドローダウン発生後、最高益を更新していない。"
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
                Disp = "最大フラット期間（最大ドローダウン開始から最高益を更新するまでにかかった期間）：最大ドローダウン発生後、最高益を更新していない。"
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。

            End If


            ' Printed negated, like the current drawdown.
            Disp = "最大ドローダウン：" & CStr(MaxDrawDown * -1)

            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "総利益：" & CStr(AllProfit)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Disp = "総損失：" & CStr(AllLoss)
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' Net result is AllProfit + AllLoss, because AllLoss is negative; for example, 400000
            ' + (-150000) = 250000. The read-back below picks this line by its 損益： prefix.
            Disp = "損益：" & CStr(fncFourdownFiveup(AllProfit + AllLoss, 3))
            TickSectorName = TickSectorName & "　" & Disp
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' Divides the net by all trades, ties included; for example, 250000 over 10 trades
            ' gives 25000.
            Disp = "１トレードあたりの損益：" & CStr(fncFourdownFiveup(fncFourdownFiveup(AllProfit + AllLoss, 3) / (WinTrade + DefeatTrade + TieTrade), 3))
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' fncStandardDeviation receives slots 1 to TradesCount of the per-trade amounts and
            ' the same per-trade mean as the line above. TradesCount equals the denominator used
            ' here.
            Disp = "損益の標準偏差：" & CStr(fncFourdownFiveup(fncStandardDeviation(WinTradeDayCount, TradesCount, fncFourdownFiveup(AllProfit + AllLoss, 3) / (WinTrade + DefeatTrade + TieTrade)), 3))
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' A zero AllLoss leaves the value blank. Otherwise AllProfit / AllLoss is negative and
            ' gets negated; for example, 400000 / -200000 = -2 prints as 2.
            If AllLoss = 0 Then
                Disp = "プロフィットファクター："
            Else
                Disp = "プロフィットファクター：" & CStr(fncFourdownFiveup(AllProfit / AllLoss, 3) * -1)
            End If
            TickSectorName = TickSectorName & "　" & Disp
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。

            ' Adjusted profit is (W - sqrt W) * AllProfit / W. For example, 4 wins totalling
            ' 400000 give (4 - 2) * 100000 = 200000.
            If WinTrade = 0 Then
                Disp = "調整総利益：" & CStr(0)
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Else
                ApfAllProfit = (WinTrade - System.Math.Sqrt(WinTrade)) * (AllProfit / WinTrade)
                Disp = "調整総利益：" & CStr(fncFourdownFiveup(ApfAllProfit, 3))
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            End If

            ' Adjusted loss is (D + sqrt D) * AllLoss / D. For example, 4 losses totalling -200000
            ' give (4 + 2) * -50000 = -300000.
            If DefeatTrade = 0 Then
                Disp = "調整総損失：" & CStr(0)
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Else
                ApfAllLoss = (DefeatTrade + System.Math.Sqrt(DefeatTrade)) * (AllLoss / DefeatTrade)
                Disp = "調整総損失：" & CStr(fncFourdownFiveup(ApfAllLoss, 3))
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            End If
            ' Reads the class-level ApfAllProfit and ApfAllLoss. With the examples above, this
            ' prints -100000, and the adjusted factor below is 200000 / -300000, passed to
            ' fncFourdownFiveup and negated.
            Disp = "調整損益：" & CStr(fncFourdownFiveup(ApfAllProfit + ApfAllLoss, 3))
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' A zero adjusted loss leaves the factor blank.
            If ApfAllLoss = 0 Then
                Disp = "調整プロフィットファクター："
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Else
                Disp = "調整プロフィットファクター：" & CStr(fncFourdownFiveup(ApfAllProfit / ApfAllLoss, 3) * -1)
                PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。

            End If
            ' Average win is AllProfit / WinTrade, or 0 when there are no wins.
            If WinTrade = 0 Then
                Disp = "勝ちトレードの平均利益：" & CStr(0)
            Else
                Disp = "勝ちトレードの平均利益：" & CStr(fncFourdownFiveup(AllProfit / WinTrade, 3))
            End If
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' Average loss is AllLoss / DefeatTrade and is negative, or 0 when there are no
            ' losses.
            If DefeatTrade = 0 Then
                Disp = "負けトレードの平均損失：" & CStr(0)
            Else
                Disp = "負けトレードの平均損失：" & CStr(fncFourdownFiveup(AllLoss / DefeatTrade, 3))
            End If
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' The payoff ratio is average win over average loss, negated; for example, 100000 over
            ' -50000 gives 2. Wins without losses leave it blank, and no wins print 0.
            If WinTrade = 0 Or DefeatTrade = 0 Or AllLoss = 0 Then
                If WinTrade > 0 Then
                    Disp = "ペイオフレシオ："
                Else
                    Disp = "ペイオフレシオ：" & CStr(0)
                End If
            Else
                Disp = "ペイオフレシオ：" & CStr(fncFourdownFiveup((AllProfit / WinTrade) / (AllLoss / DefeatTrade), 3) * -1)
            End If
            TickSectorName = TickSectorName & "　" & Disp
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' A blank line separates the digest from the figures above.
            Disp = ""
            PrintLine(SystemEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            ' The digest holds the label, start date, trade count, win rate, net result, profit
            ' factor and payoff ratio, separated by full-width spaces.
            PrintLine(SystemEvaluationFileNumber, TickSectorName)    ' ファイルに書き込む。

            ' Closed here so the read-back below can reopen it.
            FileClose(SystemEvaluationFileNumber)    ' ファイルをクローズする。
        Else
        End If
        Catch
            ' Only the CSV is closed before rethrowing, so the caller receives the original
            ' exception.
            FileClose(SystemEvaluationSubFileNumber)    ' ファイルをクローズする。
            Throw
        End Try
        ' The CSV must be closed before SubProfitEvaluation and the read-back open it.
        FileClose(SystemEvaluationSubFileNumber)    ' ファイルをクローズする。

        '月別、曜日別、時間別等の評価をする
        If EvaluationCodeCount <> 0 And (WinTrade + DefeatTrade + TieTrade) <> 0 Then
            ' The arguments 2 and 8 are passed as they stand. With no trades the CSV holds only
            ' its header and is deleted, which also blocks the mail step, since that step needs
            ' the CSV.
            SubProfitEvaluation(SystemEvaluationSubFileName, SubSystemEvaluationFileName, 2, 8)
        Else
            Kill(SystemEvaluationSubFileName)
        End If

        ' Output mode replaces any earlier content. One line is written per AUTO_DEAL_LIST entry,
        ' starting at index 1.
        If AUTO_DEAL_LIST_COUNT <> 0 Then
            SystemMultipleEvaluationFileNumber = FreeFile()
            FileOpen(SystemMultipleEvaluationFileNumber, SystemMultipleEvaluationFileName, OpenMode.Output, OpenAccess.Write)
            For EvaluationCodeLoop = 1 To AUTO_DEAL_LIST_COUNT
                Disp = AUTO_DEAL_LIST(EvaluationCodeLoop)
                PrintLine(SystemMultipleEvaluationFileNumber, Disp)    ' ファイルに書き込む。
            Next
            FileClose(SystemMultipleEvaluationFileNumber)    ' ファイルをクローズする。
        Else
        End If
        ' Both files exist only when trades were scored, so otherwise no mail is sent.
        If Dir(SystemEvaluationFileName) <> "" And Dir(SystemEvaluationSubFileName) <> "" Then
            ' Splitting the full path on backslashes leaves the bare file name in the last slot.
            ' The subject pairs that name with the id's label and the My.Computer.Name value.
            token(SystemEvaluationFileName, "\", TokenAutoBuyOrder, TokenAutoBuyOrderCount)

            If calvafencompanyid = 1 Then
                TickSystemName = "システム評価ファイル（ " & TokenAutoBuyOrder(TokenAutoBuyOrderCount) & " ）：楽天証券[" & My.Computer.Name & "]"
            ElseIf calvafencompanyid = 2 Then
                TickSystemName = "システム評価ファイル（ " & TokenAutoBuyOrder(TokenAutoBuyOrderCount) & " ）：松井証券[" & My.Computer.Name & "]"
            ElseIf calvafencompanyid = 3 Then
                TickSystemName = "システム評価ファイル（ " & TokenAutoBuyOrder(TokenAutoBuyOrderCount) & " ）：野村ネット証券[" & My.Computer.Name & "]"
            ElseIf calvafencompanyid = 4 Then
                TickSystemName = "システム評価ファイル（ " & TokenAutoBuyOrder(TokenAutoBuyOrderCount) & " ）：カブドットコム証券[" & My.Computer.Name & "]"
            Else
                TickSystemName = "システム評価ファイル（ " & TokenAutoBuyOrder(TokenAutoBuyOrderCount) & " ）：ＸＸＸ証券[" & My.Computer.Name & "]"
            End If

            ' These replacements turn known name prefixes into readable labels marked OK or NG
            ' according to EvaluationNgCheck. They match only if the file argument ended with one
            ' of these prefixes; a name matching none stays unchanged.
            If EvaluationNgCheck = False Then
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SYSTEM_EVALUATION_システム評価（", "バックテスト_システム評価_ＯＫ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_SIMULATION_SYSTEM_EVALUATION_システム評価（", "シミュレーション_システム評価_ＯＫ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_SYSTEM_EVALUATION_システム評価（", "ダミーログイン_システム評価_ＯＫ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_SYSTEM_EVALUATION_システム評価（", "実売買_システム評価_ＯＫ（")
            Else
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_TICKDATA_SIMULATION_SYSTEM_EVALUATION_システム評価（", "バックテスト_システム評価_ＮＧ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_SIMULATION_SYSTEM_EVALUATION_システム評価（", "シミュレーション_システム評価_ＮＧ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_CALVAFENDUMMY_SIMULATION_SYSTEM_EVALUATION_システム評価（", "ダミーログイン_システム評価_ＮＧ（")
                TickSystemName = TickSystemName.Replace("AUTO_DEAL_SUCCESS_SYSTEM_EVALUATION_システム評価（", "実売買_システム評価_ＮＧ（")
            End If

            ' The body buffer and both picked summary lines start empty, so a missing line adds
            ' nothing to the subject.
            Disp = ""
            SystemEvalutionErrorDisp = ""
            EvaluationDisp = ""
            TickErrorDisp = ""
            SystemEvaluationFileNumber = FreeFile()    ' ファイル番号を取得する。
            FileOpen(SystemEvaluationFileNumber, SystemEvaluationFileName, OpenMode.Input, OpenAccess.Read)    ' ファイルをオープンする(読み込み)。
            ' Every summary line is added to the body with CRLF. The last line starting with 売買回数：
            ' and the last starting with 損益： are kept, each with a leading space. Lines such as
            ' 調整損益： do not start with 損益：, so they are not picked.
            Do Until EOF(SystemEvaluationFileNumber)    ' ファイルの終わりのときTrueを返す処理で繰り返す。
                SystemEvalutionErrorDisp = LineInput(SystemEvaluationFileNumber)    ' Readする。
                If Mid(SystemEvalutionErrorDisp, 1, 5) = "売買回数：" Then
                    EvaluationDisp = " " & SystemEvalutionErrorDisp
                Else
                End If
                If Mid(SystemEvalutionErrorDisp, 1, 3) = "損益：" Then
                    TickErrorDisp = " " & SystemEvalutionErrorDisp
                Else
                End If
                Disp = Disp & SystemEvalutionErrorDisp & vbCrLf
            Loop
            FileClose(SystemEvaluationFileNumber)    ' ファイルをクローズする。

            ' Inserts the trade count and net result before every "）_" in the subject, which
            ' places them just inside the bracket after the system name.
            TickSystemName = TickSystemName.Replace("）_", EvaluationDisp & TickErrorDisp & "）_")

            ' A dashed separator with blank lines divides the summary from the CSV rows in the
            ' body.
            Disp = Disp & vbCrLf & "-------------------------------------------------------------------------------------------------------------" & vbCrLf & vbCrLf

            SystemEvaluationSubFileNumber = FreeFile()    ' ファイル番号を取得する。
            ' The CSV is reopened for reading and appended line by line, header first.
            FileOpen(SystemEvaluationSubFileNumber, SystemEvaluationSubFileName, OpenMode.Input, OpenAccess.Read)    ' ファイルをオープンする(読み込み)。
            Do Until EOF(SystemEvaluationSubFileNumber)    ' ファイルの終わりのときTrueを返す処理で繰り返す。
                Disp = Disp & LineInput(SystemEvaluationSubFileNumber) & vbCrLf    ' Readする。
            Loop
            FileClose(SystemEvaluationSubFileNumber)    ' ファイルをクローズする。

            ' Called only after the CSV is closed, and before its output file is opened below.
            PutSystemEvaluationIndividual(SystemEvaluationSubFileName, SystemEvaluationIndividualFileName)

            Disp = Disp & vbCrLf & "-------------------------------------------------------------------------------------------------------------" & vbCrLf & vbCrLf

            SubSystemEvaluationFileNumber = FreeFile()    ' ファイル番号を取得する。
            ' Opens the name left by the call above and appends its lines after a second
            ' separator.
            FileOpen(SubSystemEvaluationFileNumber, SystemEvaluationIndividualFileName, OpenMode.Input, OpenAccess.Read)    ' ファイルをオープンする(読み込み)。
            Do Until EOF(SubSystemEvaluationFileNumber)    ' ファイルの終わりのときTrueを返す処理で繰り返す。
                Disp = Disp & LineInput(SubSystemEvaluationFileNumber) & vbCrLf    ' Readする。
            Loop
            FileClose(SubSystemEvaluationFileNumber)    ' ファイルをクローズする。

            ' Makes up to 10 send attempts. The status is reset to 0 before each call, and 0
            ' afterwards counts as success. Each failure is followed by a one-second pause, and
            ' after the tenth failure the method ends without raising an error.
            For EvaluationCodeLoop = 1 To 10
                CalvafenCall_Contract_Mail_Send = 0
                Contract_Mail_Send2(TickSystemName, Disp, CalvafenCall_Contract_Mail_Send)
                If CalvafenCall_Contract_Mail_Send = 0 Then
                    'リターンコードが正常なら終了
                    Exit For
                End If
                Threading.Thread.Sleep(1000)
            Next

        Else
        End If

    End Sub

End Class
