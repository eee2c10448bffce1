' Reads automated trading records from a mailslot and turns each one into a live order, a trade
' simulation, a multi-system order or a notification mail. getmailslotkabuauto reads the records
' and decodes the packed price, order-kind and system-id fields into the shared autodealdata
' record and form-level flags. It then logs the fields and dispatches by message id.
' Mailslotstockdeal, Mailslotstocksimulation and MailslotstockMultisystem follow one pattern: fill
' the quantity and price boxes from the record when they hold no number, then run the new-order or
' position routine chosen by OderType. Because all three read autodealdata, the decoding must
' finish before any of them runs.
Option Strict Off
Option Explicit On

Partial Class deal_Form
    Inherits System.Windows.Forms.Form

    'MsgId =12 DDE接続をリトライしている状態(１０回目以降)

    Private Sub initvisiblefalse()

        '画面から実態（状態・内容）のある要素を除く
        testfile_Text.Visible = False
        ' Along with the test file box, the analysis and evaluation commands are hidden here, as
        ' are the response frame and its three rich text boxes, three group boxes, the report and
        ' second login buttons and the date picker.
        InputAnalysis_Command.Visible = False
        evaluation_Command.Visible = False
        oHttpResponseFrame.Visible = False
        _oHttpResponse_RichTextBox_0.Visible = False
        _oHttpResponse_RichTextBox_1.Visible = False
        _oHttpResponse_RichTextBox_2.Visible = False
        GroupBox2.Visible = False
        GroupBox3.Visible = False
        GroupBox4.Visible = False
        CorporateReport_Button.Visible = False
        Login_Button2.Visible = False
        DateTimePicker1.Visible = False

    End Sub

    ''' <summary>
    ''' Runs a bounded polling pass that reads up to loopmax records. It does nothing unless the
    ''' mailslot handle is nonzero and LoginSuccess is True. It stops at the first read that returns
    ''' a negative rc while no payment division is pending.
    ''' </summary>
    Private Sub getmailslotkabuauto(ByRef loopmax As Short)
        '処理概要　：　自動売買データを受信して、株　売買の自動処理を行う。

        Dim j As Short
        Dim k As Short
        Dim r As String
        Dim buf() As Byte
        Dim lngReadByte As Integer
        Dim sSubject As String
        Dim sMailText As String
        Dim rc As Integer
        Dim infocnt As Short
        Dim info(100) As String
        Dim meigaraidx As Short
        Dim resultcnt As Integer
        Dim hArray As Integer
        Dim nowdatetime As Date
        Dim span As System.TimeSpan

        ReDim buf(1000)

        If Not (P_hMailslot = 0) And LoginSuccess = True Then
            For j = 1 To loopmax
                ' execprocess works as a busy flag: it is True while a record is handled, so an
                ' iteration that finds it already True reads nothing and moves on to the next j.
                If execprocess = False Then
                    'MailslotRead関数で１件分の自動売買データを読み込む
                    rc = MailslotAutoDealReadData(autodealdata, lngReadByte)

                    ' A negative rc with PaymentDivision True replays the record saved in
                    ' autodealdatadivision instead of ending the pass, and clears the flag so the
                    ' replay happens once. With PaymentDivision False, the record just read is
                    ' saved as the one in progress; while it is True, a newly read record is
                    ' handled without overwriting the saved one.
                    If rc >= 0 Or PaymentDivision = True Then
                        If rc < 0 And PaymentDivision = True Then
                            '返済注文決済中に、自動売買の新規データを読み込んだ時の処理
                            autodealdata = autodealdatadivision
                            PaymentDivision = False
                        End If
                        If PaymentDivision = False Then
                            '現在処理中のデータとして登録
                            autodealdatadivision = autodealdata
                        End If
                        execprocess = True

                        ' The raw id is kept before the remapping below. The simulation branch
                        ' uses it to tell a simulation request (3 or 4) from an order request
                        ' converted to 3 (2 or 5), and it is logged next to the remapped id.
                        save_autodealdata_MsgId = autodealdata.MsgId

                        ' Ids 1 to 9 are order requests, and the later branches only send mail.
                        ' With TickDataSimulationLogin an id 2 becomes 3, and an id 5 always
                        ' becomes 3, so those records are simulated rather than sent as live
                        ' orders.
                        If autodealdata.MsgId > 0 And autodealdata.MsgId < 10 Then
                            '自動売買の新規注文と返済注文処理

                            '株ぶ＆松井用　新規注文と返済注文を区別する処理
                            If TickDataSimulationLogin = True Then
                                If autodealdata.MsgId = 2 Then
                                    autodealdata.MsgId = 3
                                End If
                            End If

                            If autodealdata.MsgId = 5 Then
                                autodealdata.MsgId = 3
                            End If

                            ' Unless MaximizedContinue is set, the form is restored to its normal
                            ' window state and its handle is passed to subSetWindowPos before the
                            ' order screen is driven.
                            If MaximizedContinue = False Then
                                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                                hArray = Me.Handle.ToInt32
                                Call subSetWindowPos(hArray)
                            End If

                            ' Every price flag and the label text are reset for each record, so
                            ' stop-order settings from the previous record do not carry over.
                            ReverseLimitOperationId = 0
                            WLimitPriceId = 0
                            WLimitOption = 0
                            RLimitOption = 0
                            _marketOrderKbn_Option_0.Text = "指し値"
                            ' OrderPriceId packs an offset and a flag. 100 to 199 and -199 to -100
                            ' mark a stop order with ReverseLimitOperationId 1; 200 to 299 and
                            ' -299 to -200 mark one with ReverseLimitOperationId 0. The offset is
                            ' then removed, so 150 becomes 50 with operation id 1 and -250 becomes
                            ' -50 with operation id 0. Values from -99 to 99 pass through
                            ' unchanged.
                            If autodealdata.OrderPriceId >= 200 And autodealdata.OrderPriceId < 300 Then
                                autodealdata.OrderPriceId = autodealdata.OrderPriceId - 200
                                ReverseLimitOperationId = 0
                                RLimitOption = 1
                                _marketOrderKbn_Option_0.Text = "逆指値"

                            ElseIf autodealdata.OrderPriceId >= 100 And autodealdata.OrderPriceId < 200 Then
                                autodealdata.OrderPriceId = autodealdata.OrderPriceId - 100
                                ReverseLimitOperationId = 1
                                RLimitOption = 1
                                _marketOrderKbn_Option_0.Text = "逆指値"

                            ElseIf autodealdata.OrderPriceId > -100 And autodealdata.OrderPriceId < 100 Then

                            ElseIf autodealdata.OrderPriceId <= -100 And autodealdata.OrderPriceId > -200 Then
                                autodealdata.OrderPriceId = autodealdata.OrderPriceId + 100
                                ReverseLimitOperationId = 1
                                RLimitOption = 1
                                _marketOrderKbn_Option_0.Text = "逆指値"

                            ElseIf autodealdata.OrderPriceId <= -200 And autodealdata.OrderPriceId > -300 Then
                                autodealdata.OrderPriceId = autodealdata.OrderPriceId + 200
                                ReverseLimitOperationId = 0
                                RLimitOption = 1
                                _marketOrderKbn_Option_0.Text = "逆指値"

                            ElseIf autodealdata.OrderPriceId >= 1000 And autodealdata.OrderPriceId < 50000 Then
                                '新規注文時：逆指値の注文

                                WLimitPriceId = -1 * (autodealdata.OrderPriceId \ 1000)
                                ' Values from 1000 to 49999 carry a second price id in the
                                ' thousands and above, stored with the opposite sign: 2500 gives
                                ' WLimitPriceId -2 and leaves OrderPriceId 500.
                                autodealdata.OrderPriceId = 1 * (autodealdata.OrderPriceId Mod 1000)

                            ElseIf autodealdata.OrderPriceId <= -1000 And autodealdata.OrderPriceId > -50000 Then
                                'ポジション返済注文時：指値の場合

                                WLimitPriceId = 1 * (-1 * autodealdata.OrderPriceId \ 1000)
                                ' Multiplication binds tighter than \ and Mod here, so -2500
                                ' becomes 2500 before both operations: WLimitPriceId is 2 and
                                ' OrderPriceId is -500.
                                autodealdata.OrderPriceId = -1 * (-1 * autodealdata.OrderPriceId Mod 1000)

                            Else
                                ' Values outside every band, such as 300 to 999, -999 to -300 or a
                                ' magnitude of 50000 or more, leave OrderPriceId as it is and
                                ' clear both ids, with RLimitOption still 0.
                                ReverseLimitOperationId = 0
                                WLimitPriceId = 0
                            End If

                            ' MarketOrderKbn 2 or 3 sets WLimitOption to that value and is turned
                            ' into 0 before the order routines run. Any other kind throws away the
                            ' WLimitPriceId decoded above, so a second price survives only with
                            ' these two kinds.
                            If autodealdata.MarketOrderKbn = 2 Then

                                WLimitOption = 2
                                autodealdata.MarketOrderKbn = 0

                            ElseIf autodealdata.MarketOrderKbn = 3 Then

                                WLimitOption = 3
                                autodealdata.MarketOrderKbn = 0

                            Else
                                WLimitPriceId = 0
                            End If

                            '取引条件データを表示するためのコントロールを非表示にする
                            If WLimitPriceId <> 0 Then

                            Else
                                ' With no second price, both second-price boxes are hidden and
                                ' emptied, so no value from an earlier record is left in them.
                                wmarketOrderPrice_Text.Visible = False
                                wmarketOrderPrice2_Text.Visible = False
                                wmarketOrderPrice_Text.Text = ""
                                wmarketOrderPrice2_Text.Text = ""

                            End If

                            ' MultisystemId packs an analysis number above a three-digit system
                            ' id: 12005 gives AutodealDataAnalysisNo 12 and MultisystemId 5. From
                            ' here on in this branch, MultisystemId is the bare id.
                            AutodealDataAnalysisNo = autodealdata.MultisystemId \ 1000
                            autodealdata.MultisystemId = autodealdata.MultisystemId Mod 1000

                            ' Users who pass none of the three checks have the id forced to 1,
                            ' which reaches no order routine, unless TrialCompileMode is set. For
                            ' permitted users the tick price and time are copied, with
                            ' TickDateTime converted from an OLE Automation date. An id 4 also
                            ' sets TickDataSimulationMode and becomes 3, so the simulation stamps
                            ' the tick time instead of the clock.
                            TickDataSimulationMode = False
                            If administratorpasscheck = True Or calvafenpasscheck = True Or analysisandtrialpasscheck = True Then
                                If administratorpasscheck = True Or analysispasscheck = True Then
                                    meigaraidx = searchmeigaraidx(autodealdata.DscrCd)
                                End If
                                TickDataSimulationPrice = autodealdata.TickPrice
                                TickDataSimulationDateTime = System.DateTime.FromOADate(autodealdata.TickDateTime)
                                '自動売買時間取得
                                If autodealdata.MsgId = 4 Then
                                    TickDataSimulationMode = True
                                    TickDataSimulationPrice = autodealdata.TickPrice
                                    TickDataSimulationDateTime = System.DateTime.FromOADate(autodealdata.TickDateTime)
                                    '自動売買時間取得
                                    autodealdata.MsgId = 3
                                End If
                            Else
                                If TrialCompileMode = True Then

                                Else
                                    ' AUTODEALの無効　マニュアルでの取引制限
                                    autodealdata.MsgId = 1
                                End If
                            End If

                            ' The log is written after decoding. OrderPriceId and MultisystemId
                            ' appear in reduced form, MarketOrderKbn is 0 for kinds 2 and 3, and
                            ' MsgId is shown after remapping.
                            PutModuleTrace("getmailslotkabuauto", "autodealdata", "入力情報")
                            PutModuleTrace("getmailslotkabuauto", "save_autodealdata_MsgId", CStr(save_autodealdata_MsgId))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.MsgId", CStr(autodealdata.MsgId))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.DscrCd", CStr(autodealdata.DscrCd))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.OderType", CStr(autodealdata.OderType))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.DealType", CStr(autodealdata.DealType))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.MarketCd", CStr(autodealdata.MarketCd))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.MgnMaturityCd", CStr(autodealdata.MgnMaturityCd))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.OrderDayType", CStr(autodealdata.OrderDayType))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.OrderValue", CStr(autodealdata.OrderValue))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.OrderPriceId", CStr(autodealdata.OrderPriceId))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.ExecCondCd", CStr(autodealdata.ExecCondCd))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.MarketOrderKbn", CStr(autodealdata.MarketOrderKbn))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.AccountCd", CStr(autodealdata.AccountCd))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.TickDateTime", CStr(autodealdata.TickDateTime))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.TickPrice", CStr(autodealdata.TickPrice))
                            PutModuleTrace("getmailslotkabuauto", "AutodealDataAnalysisNo", CStr(AutodealDataAnalysisNo))
                            PutModuleTrace("getmailslotkabuauto", "autodealdata.MultisystemId", CStr(autodealdata.MultisystemId))
                            PutModuleTrace("getmailslotkabuauto", "ReverseLimitOperationId", CStr(ReverseLimitOperationId))
                            PutModuleTrace("getmailslotkabuauto", "WLimitPriceId", CStr(WLimitPriceId))
                            PutModuleTrace("getmailslotkabuauto", "WLimitOption", CStr(WLimitOption))

                            ' TradeSimulationMode is cleared for each record and set only in the
                            ' id 3 branch.
                            TradeSimulationMode = 0

                            ' Nothing is dispatched unless fncMailslotStockDealShow returns True,
                            ' and its result is logged either way.
                            If (fncMailslotStockDealShow() = True) Then

                                PutModuleTrace("getmailslotkabuauto", "fncMailslotStockDealShow()", "True")

                                If autodealdata.MsgId = 1 Then
                                    '自動売買の動作確認　MSGID = 1

                                ElseIf autodealdata.MsgId = 2 Then
                                    '新規・返済注文処理　MSGID = 2
                                    If autodealdata.MultisystemId = 0 Then

                                    Else
                                        ' A nonzero system id runs the multi-system routine first.
                                        ' That routine fills the quantity and price boxes, so the
                                        ' fill in Mailslotstockdeal then finds numbers there and
                                        ' leaves them.
                                        MailslotstockMultisystem()
                                    End If

                                    ' Administrators also get AutodealExecution and
                                    ' OutprintResponse set and the response frame captioned before
                                    ' the same order call.
                                    If administratorpasscheck = True Then
                                        AutodealExecution = True
                                        OutprintResponse = True
                                        oHttpResponseFrame.Text = "表示内容（レスポンス情報出力）"
                                        Mailslotstockdeal()
                                    Else
                                        Mailslotstockdeal()

                                    End If

                                    ' If the order call left PaymentDivision True, the thread
                                    ' blocks for ten seconds. On a later read that returns
                                    ' nothing, the saved record is then replayed.
                                    If PaymentDivision = True Then
                                        System.Threading.Thread.Sleep(10000)
                                    End If

                                ElseIf autodealdata.MsgId = 3 Then
                                    '新規・返済注文　売買シミュレーション処理　MSGID = 3
                                    If save_autodealdata_MsgId = 3 Or save_autodealdata_MsgId = 4 Then
                                        ' The pre-remap id picks the mode: 3 or 4 gives 1, while 2
                                        ' or 5 (converted to 3 above) gives 2. For example, an id
                                        ' 5 record is simulated with TradeSimulationMode 2.
                                        TradeSimulationMode = 1

                                    ElseIf save_autodealdata_MsgId = 2 Or save_autodealdata_MsgId = 5 Then
                                        TradeSimulationMode = 2

                                    End If

                                    If autodealdata.MultisystemId = 0 Then

                                    Else
                                        MailslotstockMultisystem()
                                    End If

                                    Mailslotstocksimulation()

                                ElseIf autodealdata.MsgId = 4 Then

                                End If

                            Else
                                PutModuleTrace("getmailslotkabuauto", "fncMailslotStockDealShow()", "False")
                            End If

                            ' The tick-time mode is cleared after each order-range record, so it
                            ' does not carry into the next one.
                            TickDataSimulationMode = False

                        ElseIf autodealdata.MsgId = 10 Then
                            '新規・返済注文　売買シミュレーション終了処理　MSGID = 10

                            If calvafencompanyid = 1 Then
                                '楽天証券

                                sSubject = "株てくてくの簡易シミュレーション" & fncGetSystemName(autodealdata.MultisystemId Mod 1000) & "が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に終了しました。（楽天証券：" & My.Computer.Name & "）"

                            ElseIf calvafencompanyid = 2 Then
                                '株まつい

                                sSubject = "株てくてくの簡易シミュレーション" & fncGetSystemName(autodealdata.MultisystemId Mod 1000) & "が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に終了しました。（松井証券：" & My.Computer.Name & "）"

                            ElseIf calvafencompanyid = 3 Then
                                '株のの

                                sSubject = "株てくてくの簡易シミュレーション" & fncGetSystemName(autodealdata.MultisystemId Mod 1000) & "が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に終了しました。（野村ネット証券：" & My.Computer.Name & "）"

                            ElseIf calvafencompanyid = 4 Then
                                '株ぶ
                                sSubject = "株てくてくの簡易シミュレーション" & fncGetSystemName(autodealdata.MultisystemId Mod 1000) & "が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に終了しました。（カブドットコム証券：" & My.Computer.Name & "）"

                            Else
                                ' Any calvafencompanyid other than 1 to 4 gets a placeholder
                                ' broker name. This branch skips the decoding above, so the system
                                ' id is taken here as MultisystemId Mod 1000.
                                sSubject = "株てくてくの簡易シミュレーション" & fncGetSystemName(autodealdata.MultisystemId Mod 1000) & "が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に終了しました。（ＸＸＸ証券：" & My.Computer.Name & "）"

                            End If

                            ' The start time is the TickDateTime the message carries, and the
                            ' elapsed time runs from it to now. The name is looked up by the
                            ' system id, the low three digits of the packed MultisystemId.
                            nowdatetime = System.DateTime.FromOADate(autodealdata.TickDateTime)
                            span = (Now() - nowdatetime)

                            ' The elapsed time is formatted by adding the span to the zero date
                            ' and printing hours, minutes and seconds, so it wraps after a day: a
                            ' run of 25 hours 30 minutes prints as 01:30:00.
                            sMailText = "簡易シミュレーション開始日時：" & Format(nowdatetime, "yyyy/MM/dd HH:mm:ss") & vbCrLf & _
                            "簡易シミュレーション終了日時：" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & vbCrLf & _
                            "簡易シミュレーション経過時間：" & New Date(0).Add(span).ToString("HH:mm:ss")

                            ' Sending is tried up to five times, 500 ms apart. rc is cleared
                            ' before each call and the loop stops at the first attempt that leaves
                            ' it 0, so repeated failure costs about 2.5 seconds and is then given
                            ' up.
                            For k = 1 To 5
                                rc = 0
                                Call Contract_Mail_Send2(sSubject, sMailText, rc)
                                If rc = 0 Then
                                    Exit For
                                End If
                                System.Threading.Thread.Sleep(500)
                            Next k

                        ElseIf (autodealdata.MsgId = 11 And MailStop = False) Then
                            '返済注文条件決済　売買シミュレーション終了処理　MSGID = 11

                            r = apppath & "ANALYSIS_PAYMENT_INFORMATION_" & Format(autodealdata.MultisystemId Mod 1000, "000") & ".txt"
                            ' The file name carries the three-digit system id, so system 7 reads
                            ' ANALYSIS_PAYMENT_INFORMATION_007.txt under apppath, and no mail is
                            ' sent if Dir finds no such file. With MailStop True, this branch is
                            ' skipped and the id falls through to the later comparisons.
                            If Dir(r) <> "" Then
                                ' token splits the path on backslashes, and element infocnt of the
                                ' result goes into the subject.
                                Call token(r, "\", info, infocnt)

                                ' calvafencompanyid picks the broker name in the subject. Values
                                ' other than 1 to 4 fall back to a placeholder name.
                                If calvafencompanyid = 1 Then
                                    sSubject = "返済注文条件通知ファイル（ " & info(infocnt) & " ）：楽天証券[" & My.Computer.Name & "]"
                                ElseIf calvafencompanyid = 2 Then
                                    sSubject = "返済注文条件通知ファイル（ " & info(infocnt) & " ）：松井証券[" & My.Computer.Name & "]"
                                ElseIf calvafencompanyid = 3 Then
                                    sSubject = "返済注文条件通知ファイル（ " & info(infocnt) & " ）：野村ネット証券[" & My.Computer.Name & "]"
                                ElseIf calvafencompanyid = 4 Then
                                    sSubject = "返済注文条件通知ファイル（ " & info(infocnt) & " ）：カブドットコム証券[" & My.Computer.Name & "]"
                                Else
                                    sSubject = "返済注文条件通知ファイル（ " & info(infocnt) & " ）：ＸＸＸ証券[" & My.Computer.Name & "]"
                                End If

                                ' The whole file becomes the body, one line at a time with CRLF
                                ' after each, so an empty file gives an empty body.
                                sMailText = ""
                                resultcnt = FreeFile()
                                FileOpen(resultcnt, r, OpenMode.Input, OpenAccess.Read)
                                While Not EOF(resultcnt)
                                    sMailText = sMailText & LineInput(resultcnt) & vbCrLf
                                End While
                                FileClose(resultcnt)

                                ' This mail gets up to ten attempts, one second apart, using the
                                ' same rc test as the other send loops.
                                For k = 1 To 10
                                    rc = 0
                                    Call Contract_Mail_Send2(sSubject, sMailText, rc)
                                    If rc = 0 Then
                                        Exit For
                                    End If
                                    System.Threading.Thread.Sleep(1000)
                                Next k

                            End If

                        ElseIf (autodealdata.MsgId = NTP_REF_ID) Then
                            '株てくてく簡易シミュレーション中に、DDE情報取得のリトライを１０回越えて行っているときの処理

                            If calvafencompanyid = 1 Then
                                '楽天証券
                                sSubject = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（楽天証券：" & My.Computer.Name & "）"
                            ElseIf calvafencompanyid = 2 Then
                                '株まつい
                                sSubject = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（松井証券：" & My.Computer.Name & "）"
                            ElseIf calvafencompanyid = 3 Then
                                '株のの
                                sSubject = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（野村ネット証券：" & My.Computer.Name & "）"
                            ElseIf calvafencompanyid = 4 Then
                                '株ぶ
                                sSubject = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（カブドットコム証券：" & My.Computer.Name & "）"
                            Else
                                sSubject = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。（ＸＸＸ証券：" & My.Computer.Name & "）"

                            End If

                            ' This alert uses the same five-attempt send loop as the
                            ' end-of-simulation mail, and its subject again depends on
                            ' calvafencompanyid.
                            sMailText = "日経先物、日経先物ミニで１０回以上ＤＤＥリトライしています。" & vbCrLf & "再度リトライしても失敗するならば、株てくてくを再起動する必要があります。"

                            For k = 1 To 5
                                rc = 0
                                Call Contract_Mail_Send2(sSubject, sMailText, rc)
                                If rc = 0 Then
                                    Exit For
                                End If
                                System.Threading.Thread.Sleep(500)
                            Next k

                        ElseIf autodealdata.MsgId = 13 Then
                            'リアルタイム取得終了処理　MSGID = 13

                            sSubject = "リアルタイム株価情報の取得処理が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に完了しました。" & My.Computer.Name

                            ' Subject and body are the same text, and the completion time is the
                            ' clock reading when the mail is built.
                            sMailText = "リアルタイム株価情報の取得処理が " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & " に完了しました。" & My.Computer.Name

                            For k = 1 To 5
                                rc = 0
                                Call Contract_Mail_Send2(sSubject, sMailText, rc)
                                If rc = 0 Then
                                    Exit For
                                End If
                                System.Threading.Thread.Sleep(500)
                            Next k
                            'リアルタイム取得の終了メール送信

                        End If

                        ' The busy flag is cleared after every handled record, whichever branch
                        ' ran, including ids that match no branch.
                        execprocess = False

                    Else

                        ' A negative rc with no pending payment division ends this pass early; the
                        ' rest of the loop is left for the next call.
                        Exit For
                    End If

                End If
            Next j
        End If

    End Sub

    ''' <summary>
    ''' Drives the order screen from the current record as if its buttons were pressed. OderType 0
    ''' fills the new-order boxes and clicks the new-order command, 1 does the same for the position
    ''' boxes and command, and 2 prepares the cancel form; other types do nothing.
    ''' AutoDealMsgControl is True for the whole call.
    ''' </summary>
    Private Sub Mailslotstockdeal()
        'オーダー入力画面からの新規注文処理
        AutoDealMsgControl = True
        If autodealdata.OderType = 0 Then
            ' Quantity is filled only when the box holds no number, as OrderValue times
            ' searchzaimutanikabux: 3 units with a factor of 100 give 300. A zero or negative
            ' value in either leaves the box unchanged.
            If IsNumeric(orderValue_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice_Text.Text) = True Then

            Else
                ' Price likewise falls back to the record's tick price only when the box holds no
                ' number and the tick price is positive.
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice_Text.Text = autodealdata.TickPrice

                End If
            End If
            ' The click handler is called directly with a new EventArgs, so it runs to completion
            ' before AutoDealMsgControl is cleared.
            Call oder_Command_Click(oder_Command, New System.EventArgs())

        ElseIf autodealdata.OderType = 1 Then
            ' The position side mirrors the new-order side, using the boxes and command whose
            ' names end in 2.
            If IsNumeric(orderValue2_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue2_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice2_Text.Text) = True Then

            Else
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice2_Text.Text = autodealdata.TickPrice

                End If
            End If
            Call oder2_Command_Click(oder2_Command, New System.EventArgs())

        ElseIf autodealdata.OderType = 2 Then
            Call SetCancelFormInfomation()

        End If
        AutoDealMsgControl = False

    End Sub

    ''' <summary>
    ''' Uses the same fill rules as Mailslotstockdeal but passes the record to the simulation
    ''' routines instead of clicking commands. For administrators, it also stamps a label with the
    ''' order time, system name and id.
    ''' </summary>
    Private Sub Mailslotstocksimulation()

        If autodealdata.OderType = 0 Then
            If IsNumeric(orderValue_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice_Text.Text) = True Then

            Else
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice_Text.Text = autodealdata.TickPrice

                End If
            End If

            If administratorpasscheck = True Then
                NewOrderDateTime_Label.Visible = True
                ' The stamped time is the tick time when the record arrived as id 4, and the local
                ' clock otherwise. The id is shown with three digits, so system 5 appears as 005.
                If TickDataSimulationMode = True Then
                    NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss") & _
                                        "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）"

                Else
                    NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & _
                                        "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）"

                End If
            Else

            End If

            Call subNewOderSimulation()

        ElseIf autodealdata.OderType = 1 Then
            If IsNumeric(orderValue2_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue2_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice2_Text.Text) = True Then

            Else
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice2_Text.Text = autodealdata.TickPrice

                End If
            End If
            ' The position label also shows OrderValue as received, not multiplied by
            ' searchzaimutanikabux.
            If administratorpasscheck = True Then
                PositionOrderDateTime_Label.Visible = True
                If TickDataSimulationMode = True Then
                    PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss") & _
                                        "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）" & _
                                        "　　口数 ： " & autodealdata.OrderValue
                Else
                    PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(Now(), "yyyy/MM/dd HH:mm:ss") & _
                                        "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）" & _
                                        "　　口数 ： " & autodealdata.OrderValue
                End If
            Else

            End If

            Call subPositionOderSimulation()

        ElseIf autodealdata.OderType = 2 Then
            ' OderType 2 goes straight to the position simulation without filling any box.
            Call subPositionOderSimulation()

        End If

    End Sub

    ''' <summary>
    ''' Applies the same fill rules, then passes control to the multi-system new-order or position
    ''' routine. On the id 2 path it runs before Mailslotstockdeal, so the boxes it fills are the
    ''' ones the live order uses.
    ''' </summary>
    Private Sub MailslotstockMultisystem()

        If autodealdata.OderType = 0 Then
            If IsNumeric(orderValue_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice_Text.Text) = True Then

            Else
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice_Text.Text = autodealdata.TickPrice
                End If
            End If
            Call subNewOderMultisystem()

        ElseIf autodealdata.OderType = 1 Then
            If IsNumeric(orderValue2_Text.Text) = True Then

            Else
                If autodealdata.OrderValue > 0 And searchzaimutanikabux > 0 Then
                    orderValue2_Text.Text = autodealdata.OrderValue * searchzaimutanikabux

                End If
            End If
            If IsNumeric(marketOrderPrice2_Text.Text) = True Then

            Else
                If autodealdata.TickPrice > 0 Then
                    marketOrderPrice2_Text.Text = autodealdata.TickPrice
                End If
            End If
            Call subPositionOderMultisystem()

        ElseIf autodealdata.OderType = 2 Then
            ' As in the simulation path, OderType 2 runs the position routine with no fill.
            Call subPositionOderMultisystem()

        End If

    End Sub

End Class
