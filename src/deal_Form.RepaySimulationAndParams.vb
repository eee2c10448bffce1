' Turns the close-order and new-order screen inputs into simulated position-file edits, log
' entries and outgoing request parameters. The simulation routines pick one position text file
' from the deal type, account type and buy or sell side. Those come from autodealdata when
' OderType is 2 and from the form's option controls otherwise. The path then goes to
' position_lst_output_simulation_add or position_lst_output_simulation_del. Single-system file
' names end in calvafencompanyid, and multisystem ones end in MultisystemId padded to three
' digits. The SendParm routines only append "&key=value" pieces to the shared sendparm string, so
' whatever it held before stays in front, and each routine writes its own parameter naming scheme.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    '建玉シミュレーション　注文画面入力値から注文シミュレーション＿持ち株情報に保存
    Private Sub subPositionOderSimulation()

        ' Holds the security code whose position line is removed at the end; it comes from
        ' autodealdata for automatic orders and from meigara_code2 otherwise.
        Dim positionsc As String
        Dim positionfile As String
        ' OderType 2 reads deal type, account and side from autodealdata instead of the form.
        ' DealType 0 or 1 selects cash stock, 2 and 3 margin buy and sell, 6 and 7 futures buy and
        ' sell, and any other value falls back to the generic file.
        If autodealdata.OderType = 2 Then

            '証券コード
            positionsc = autodealdata.DscrCd
            '取引区分
            If autodealdata.DealType = 0 Or autodealdata.DealType = 1 Then

                ' AccountCd 0 selects the 一般口座 file; any other value selects 特定口座.
                If autodealdata.AccountCd = 0 Then

                    positionfile = apppath & "一般口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"

                Else

                    positionfile = apppath & "特定口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"

                End If

            ElseIf autodealdata.DealType = 2 _
                    Or autodealdata.DealType = 3 Then
                '信用取引
                '現金か現先か
                If autodealdata.AccountCd = 0 Then
                    '一般
                    If autodealdata.DealType = 2 Then

                        ' Example: AccountCd 0, DealType 2 and calvafencompanyid 3 give apppath
                        ' followed by 一般口座_持ち株情報_信用買い_証券会社_3.txt.
                        positionfile = apppath & "一般口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If
                Else
                    '特定
                    If autodealdata.DealType = 2 Then

                        positionfile = apppath & "特定口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"

                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If

                End If

            ElseIf autodealdata.DealType = 6 Or autodealdata.DealType = 7 Then
                '先物
                If autodealdata.DealType = 6 Then
                    positionfile = apppath & "先物口座_持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
                Else
                    positionfile = apppath & "先物口座_持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
                End If
            Else
                ' Fallback for deal types outside 0-3 and 6-7; this name carries neither account
                ' nor side.
                positionfile = apppath & "持ち株情報_証券会社_" & calvafencompanyid & ".txt"
            End If
        Else
            ' On the form path, Deal2_Option index 0 is cash, 1 margin, 2 the 現先 case and anything
            ' else futures; accountCd2_Option(0) means 一般口座.
            positionsc = meigara_code2.Text

            If Deal2_Option(0).Checked = True Then
                '現物
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    positionfile = apppath & "一般口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
                Else
                    '特定
                    positionfile = apppath & "特定口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
                End If

            ElseIf Deal2_Option(1).Checked = True Then
                '信用
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    If tradeType2_Label.Text = "返済（売埋）" Then
                        ' A close by selling (返済（売埋）) settles a long position, so the buy-side
                        ' file is edited; any other label text goes to the sell-side file.
                        positionfile = apppath & "一般口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If
                Else
                    '特定
                    If tradeType2_Label.Text = "返済（売埋）" Then
                        positionfile = apppath & "特定口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If
                End If
            ElseIf Deal2_Option(2).Checked = True Then
                '現先
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    If tradeType2_Label.Text = "返済（現引）" Then
                        ' In the 現先 case the label 返済（現引） also maps to the buy-side margin file;
                        ' no separate 現先 file exists.
                        positionfile = apppath & "一般口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If
                Else
                    '特定
                    If tradeType2_Label.Text = "返済（現引）" Then
                        positionfile = apppath & "特定口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                    End If
                End If
            Else
                '先物
                If tradeType2_Label.Text = "返済（売埋）" Then
                    ' Futures ignore the account options: only the label decides between the buy
                    ' and sell futures files.
                    positionfile = apppath & "先物口座_持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
                Else
                    positionfile = apppath & "先物口座_持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
                End If
            End If
        End If

        ''↓2007/08/07　修正
        Dim positionCancel As String
        Dim dealTime As String
        Dim dealorderForm As String

        ' Exactly one log entry is written: a cancel message for automatic orders, otherwise a
        ' close-order message built from the form by one of two formatters.
        If autodealdata.OderType = 2 Then
            ' MultisystemId and AutodealDataAnalysisNo are zero-padded to three digits, so 5
            ' becomes 005.
            positionCancel = "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & ",取引種別：取消注文,銘柄コード：" & autodealdata.DscrCd & ",分析番号：" & Format(AutodealDataAnalysisNo, "000")
            ' Only the cancel path sets AgentInfomation here; the other branches leave its
            ' previous value in place.
            AgentInfomation = "銘柄コードが" & autodealdata.DscrCd & "でマルチシステム番号が" & Format(autodealdata.MultisystemId, "000") & "の取り消し注文しました。"

            '２０１６・０９・１０　ログ出力をより簡潔に（仮）
            dealorderForm = "取消注文シミュレーション," & positionCancel
            dealTime = "注文取り消しを受け付けました。"
            ' The variable names are swapped compared with the other branches, but the first
            ' argument is still the log line and the second the acceptance message, matching the
            ' later calls.
            Call OutPrintSuccessInfomation(dealorderForm, dealTime)
            ''↑2007/08/07　修正

        ElseIf Deal2_Option(3).Checked = True Then

            '返済注文
            dealTime = "返済注文シミュレーション," & fncPositionOderFormInfomationf()
            ' Deal2_Option(3) uses the fncPositionOderFormInfomationf formatter, while the
            ' remaining form cases use fncPositionOderFormInfomation.
            dealorderForm = "注文を受け付けました。"
            Call OutPrintSuccessInfomation(dealTime, dealorderForm)
        Else
            '返済注文
            '                    「返済注文シミュレーション」を受け付けました”
            '            画像出力処理と情報出力処理呼出（終了情報を出力する）
            '↓2007/08/02　修正


            '↓2008/2/15 約定日時、新規日時追加　↓
            dealTime = "返済注文シミュレーション," & fncPositionOderFormInfomation()
            dealorderForm = "注文を受け付けました。"

            Call OutPrintSuccessInfomation(dealTime, dealorderForm)
            ''↑2007/08/02　修正

            '↑2008/2/15 約定日時、新規日時追加　↑
        End If

        ' The position line is removed only when MultisystemId is 0; a nonzero id still writes the
        ' log but leaves the file untouched. positionfile is assigned on every branch above, so it
        ' is set by this point.
        If autodealdata.MultisystemId = 0 Then
            '非マンシは今まで高速でない方を使っていた
            Call position_lst_output_simulation_del(positionfile, positionsc)
        Else

        End If
    End Sub
    'マルチシステムの新規シミュレーション用注文情報書き込み
    Private Sub subNewOderMultisystem()

        ' Builds one comma-separated record for a new simulated order and appends it to the
        ' multisystem position file chosen from the new-order controls.
        Dim quotValue As String

        Dim dealTime As String
        Dim dealDate As String
        Dim ordertoday As String
        Dim marketOrderPrice As String
        Dim positionfile As String

        '2007.04.23 追加
        Dim meigaraCd As String
        Dim meigaraName As String

        ' Code and name come from the new-order controls, not the close-order controls that carry
        ' the 2 suffix.
        meigaraCd = meigara_code.Text
        meigaraName = meigaramei.Text

        '成行注文の場合
        If marketOrderKbn_Option(0).Checked = True Then
            ' ordertoday becomes the last record field: 1 when marketOrderKbn_Option(0) is
            ' checked, 0 otherwise.
            ordertoday = "1"
            ' ReverseLimitOperationId 2 takes the price from kakaku_Text(3); values 0, 1 and any
            ' other value all use marketOrderPrice_Text. Each source is passed through fncchardel
            ' with a comma.
            If ReverseLimitOperationId = 0 Then
                marketOrderPrice = fncchardel(marketOrderPrice_Text.Text, ",")
            ElseIf ReverseLimitOperationId = 1 Then
                marketOrderPrice = fncchardel(marketOrderPrice_Text.Text, ",")

            ElseIf ReverseLimitOperationId = 2 Then

                marketOrderPrice = fncchardel(kakaku_Text(3).Text, ",")
            Else

                marketOrderPrice = fncchardel(marketOrderPrice_Text.Text, ",")

            End If
        Else
            '指値注文の場合
            ordertoday = "0"
            ' In tick-data simulation the price also comes from kakaku_Text(3); otherwise it is
            ' read from kehaine_Text(7) when tradeType_Option(0) is checked and from
            ' kehaine_Text(8) otherwise.
            If TickDataSimulationLogin = True Then

                marketOrderPrice = fncchardel(kakaku_Text(3).Text, ",")
            Else



                If tradeType_Option(0).Checked = True Then

                    marketOrderPrice = fncchardel(kehaine_Text(7).Text, ",")
                Else

                    marketOrderPrice = fncchardel(kehaine_Text(8).Text, ",")
                End If
            End If
        End If

        ' A non-numeric price is replaced by autodealdata.TickPrice when that is positive;
        ' otherwise the text goes into the record unchanged.
        If IsNumeric(marketOrderPrice) Then

        Else
            If autodealdata.TickPrice > 0 Then
                marketOrderPrice = autodealdata.TickPrice
            Else
            End If

        End If

        ' Quantity goes through fncchardel like the price. Time and date are separate calls to
        ' fncTickDateTime, formatted as HH:mm:ss and yyyy/MM/dd.
        quotValue = fncchardel(orderValue_Text.Text, ",")
        dealTime = Format(fncTickDateTime, "HH:mm:ss")
        dealDate = Format(fncTickDateTime, "yyyy/MM/dd")
        Dim ordermultisystemData As String


        ' Field order is code, name, price, quantity, time, date, TradeSimulationMode, ordertoday.
        ' Example: code 1234, price 1500, quantity 100 as a market order give
        ' 1234,<name>,1500,100,<time>,<date>,<mode>,1.
        ordermultisystemData = meigaraCd & "," & meigaraName & "," & marketOrderPrice & "," & quotValue _
        & "," & dealTime & "," & dealDate & "," & TradeSimulationMode & "," & ordertoday


        ' tradeType_Option(0) selects the buy file, and any Deal_Option other than 0 and 1 is
        ' treated as futures. Example: MultisystemId 7, cash and 一般 give 一般口座_持ち株情報_現物_007.txt.
        If Deal_Option(0).Checked = True Then
            '現物
            '現金か現先か
            If accountCd_Option(0).Checked = True Then
                '一般

                positionfile = apppath & "一般口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"
            Else
                '特定

                positionfile = apppath & "特定口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"
            End If
        ElseIf Deal_Option(1).Checked = True Then
            '信用
            '現金か現先か
            If accountCd_Option(0).Checked = True Then
                '一般
                If tradeType_Option(0).Checked = True Then

                    positionfile = apppath & "一般口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                Else

                    positionfile = apppath & "一般口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                End If
            Else
                '特定
                If tradeType_Option(0).Checked = True Then

                    positionfile = apppath & "特定口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                Else
                    positionfile = apppath & "特定口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                End If
            End If
        Else
            '先物
            If tradeType_Option(0).Checked = True Then

                positionfile = apppath & "先物口座_持ち株情報_先物買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
            Else
                positionfile = apppath & "先物口座_持ち株情報_先物売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
            End If
        End If

        ' Only appends; nothing is deleted on the new-order path.
        Call position_lst_output_simulation_add(positionfile, ordermultisystemData)

    End Sub
    'マルチシステムの建玉シミュレーション　注文画面入力値から注文シミュレーション＿持ち株情報に保存
    Private Sub subPositionOderMultisystem()

        ' Uses the same file-selection rules as subPositionOderSimulation, but names end in
        ' MultisystemId padded to three digits instead of the company id.
        Dim positionsc As String
        Dim positionfile As String
        If autodealdata.OderType = 2 Then

            '証券コード
            positionsc = autodealdata.DscrCd

            '取引区分
            If autodealdata.DealType = 0 Or autodealdata.DealType = 1 Then

                If autodealdata.AccountCd = 0 Then

                    positionfile = apppath & "一般口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"

                Else

                    positionfile = apppath & "特定口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"

                End If

            ElseIf autodealdata.DealType = 2 _
                    Or autodealdata.DealType = 3 Then
                '信用取引
                '現金か現先か
                If autodealdata.AccountCd = 0 Then
                    '一般
                    If autodealdata.DealType = 2 Then

                        positionfile = apppath & "一般口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If
                Else
                    '特定
                    If autodealdata.DealType = 2 Then

                        positionfile = apppath & "特定口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"

                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If

                End If

            ElseIf autodealdata.DealType = 6 Or autodealdata.DealType = 7 Then
                '先物
                If autodealdata.DealType = 6 Then
                    positionfile = apppath & "先物口座_持ち株情報_先物買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                Else
                    positionfile = apppath & "先物口座_持ち株情報_先物売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                End If
            Else
                ' Unlike the single-system fallback, this name has no suffix at all.
                positionfile = apppath & "持ち株情報.txt"
            End If
        Else
            ' Margin and 現先 closes pick the buy or sell file from the tradeType2_Label text, as in
            ' the single-system method.
            positionsc = meigara_code2.Text

            If Deal2_Option(0).Checked = True Then
                '現物
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    positionfile = apppath & "一般口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                Else
                    '特定
                    positionfile = apppath & "特定口座_持ち株情報_現物_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                End If

            ElseIf Deal2_Option(1).Checked = True Then
                '信用買い
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    If tradeType2_Label.Text = "返済（売埋）" Then
                        positionfile = apppath & "一般口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If
                Else
                    '特定
                    If tradeType2_Label.Text = "返済（売埋）" Then
                        positionfile = apppath & "特定口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If
                End If
            ElseIf Deal2_Option(2).Checked = True Then
                '現先
                '現金か現先か
                If accountCd2_Option(0).Checked = True Then
                    '一般
                    If tradeType2_Label.Text = "返済（現引）" Then
                        positionfile = apppath & "一般口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    Else
                        positionfile = apppath & "一般口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If
                Else
                    '特定
                    If tradeType2_Label.Text = "返済（現引）" Then
                        positionfile = apppath & "特定口座_持ち株情報_信用買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    Else
                        positionfile = apppath & "特定口座_持ち株情報_信用売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                    End If
                End If
            Else
                '先物
                If tradeType2_Label.Text = "返済（売埋）" Then
                    positionfile = apppath & "先物口座_持ち株情報_先物買い_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                Else
                    positionfile = apppath & "先物口座_持ち株情報_先物売り_" & Format(autodealdata.MultisystemId, "000") & ".txt"
                End If
            End If
        End If

        ' Removal runs on every path here, with no MultisystemId check.
        Call position_lst_output_simulation_del(positionfile, positionsc)

    End Sub

    '建玉シミュレーション　注文画面入力値からSENDPARMに保存
    Private Sub subPositionOderFormSendParm()
        ' Writes the first scheme (marketCd, orderValue, marketOrderKbn, execCondCd or the
        ' per-position repay fields). Deal2_Option(0) is cash, (1) margin and anything else
        ' futures. For cash, marketCd2_Option 0 to 3 map to marketCd 1, 2, 5 and 9; with none
        ' checked no marketCd is sent.
        If Deal2_Option(0).Checked = True Then
            '現物買い
            If marketCd2_Option(0).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCd=1"
            ElseIf marketCd2_Option(1).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCd=2"
            ElseIf marketCd2_Option(2).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCd=5"
            ElseIf marketCd2_Option(3).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCd=9"
            End If

            sendparm = sendparm & "&orderValue=" & orderValue2_Text.Text

            ' Option 0 sends kbn 0 with the typed price; otherwise kbn 1 with an empty price. Here
            ' the price and quantity text go in without fncchardel.
            If marketOrderKbn2_Option(0).Checked = True Then
                sendparm = sendparm & "&marketOrderKbn=0"
                '   現物の部分
                sendparm = sendparm & "&marketOrderPrice=" & marketOrderPrice2_Text.Text
            Else
                sendparm = sendparm & "&marketOrderKbn=1"
                '   現物の部分
                sendparm = sendparm & "&marketOrderPrice="
            End If

            ' execCondCd is the ItemData attached to the selected combo entry, not its index, so
            ' the combo's item data defines the code sent.
            sendparm = sendparm & "&execCondCd=" & CStr(VB6.GetItemData(execCondCd2_Combo, execCondCd2_Combo.SelectedIndex))
        ElseIf Deal2_Option(1).Checked = True Then
            '信用取引
            '現金か現先か
            Dim parmText As String
            Dim i As Short
            ' For each repayable position i the four parm slots get names with suffix i, such as
            ' marginNo0 and quotAccountCd0. parm and parmcount are shared fields set before each
            ' fncGetSendParm call, which also reads PositionOrderFormResponseText.
            For i = 0 To Positionrepaycount - 1
                parm(1) = "marginNo" & CStr(i)
                parm(2) = "quotAccountCd" & CStr(i)
                parm(3) = "quotValue" & CStr(i)
                parm(4) = "orderValue" & CStr(i)

                ''2007/04/18 整理番号[112]

                parmcount = 4
                parmText = fncGetSendParm(PositionOrderFormResponseText)

                sendparm = sendparm & "&" & parmText
            Next i

            ' An OderDay2_Combo index equal to Positionrepaycount closes every position, flagging
            ' each with its own quotValue; a lower index closes only that one. Positionrepay is
            ' 1-based, hence i + 1. Example: count 3 and index 1 send chkRepay1=on with
            ' repayValue1 from Positionrepay(2).
            If Positionrepaycount = OderDay2_Combo.SelectedIndex Then
                For i = 0 To Positionrepaycount - 1
                    sendparm = sendparm & "&" & "chkRepay" & CStr(i) & "=" & "on"
                    sendparm = sendparm & "&" & "repayValue" & CStr(i) & "=" & Positionrepay(i + 1).quotValue
                Next
            Else
                sendparm = sendparm & "&" & "chkRepay" & CStr(OderDay2_Combo.SelectedIndex) & "=" & "on"
                sendparm = sendparm & "&" & "repayValue" & CStr(OderDay2_Combo.SelectedIndex) & "=" & Positionrepay(OderDay2_Combo.SelectedIndex + 1).quotValue
            End If
            ' Both total fields carry the same quantity text.
            sendparm = sendparm & "&repayTotalValue=" & orderValue2_Text.Text
            sendparm = sendparm & "&" + "repayTotalValue2=" & orderValue2_Text.Text

            If marketOrderKbn2_Option(0).Checked = True Then
                sendparm = sendparm & "&marketOrderKbn=0"
                '   現物の部分
                sendparm = sendparm & "&marketOrderPrice=" & marketOrderPrice2_Text.Text
            Else
                sendparm = sendparm & "&marketOrderKbn=1"
                '   現物の部分
                sendparm = sendparm & "&marketOrderPrice="
            End If

            sendparm = sendparm & "&execCondCd=" & CStr(VB6.GetItemData(execCondCd2_Combo, execCondCd2_Combo.SelectedIndex))

        Else
            '先物
            Dim parmText As String
            Dim i As Short

            ' Futures repeat the per-position fragment loop, but the selection fields are named
            ' chkOrder and quotOrderValue.
            For i = 0 To Positionrepaycount - 1
                parm(1) = "marginNo" & CStr(i)
                parm(2) = "quotAccountCd" & CStr(i)
                parm(3) = "quotValue" & CStr(i)
                parm(4) = "orderValue" & CStr(i)

                ''2007/04/18 整理番号[112]

                parmcount = 4
                parmText = fncGetSendParm(PositionOrderFormResponseText)

                sendparm = sendparm & "&" & parmText
            Next i

            ' Same all-or-one rule as the margin branch.
            If Positionrepaycount = OderDay2_Combo.SelectedIndex Then
                For i = 0 To Positionrepaycount - 1
                    sendparm = sendparm & "&" & "chkOrder" & CStr(i) & "=" & "on"
                    sendparm = sendparm & "&" & "quotOrderValue" & CStr(i) & "=" & Positionrepay(i + 1).quotValue
                Next
            Else
                sendparm = sendparm & "&" & "chkOrder" & CStr(OderDay2_Combo.SelectedIndex) & "=" & "on"
                sendparm = sendparm & "&" & "quotOrderValue" & CStr(OderDay2_Combo.SelectedIndex) & "=" & Positionrepay(OderDay2_Combo.SelectedIndex + 1).quotValue
            End If

            ' ReceiptDeliverytradeType 3 sends the quantity as the receiptTotalValue pair; any
            ' other value sends it as the deliveryTotalValue pair.
            If ReceiptDeliverytradeType = 3 Then
                sendparm = sendparm & "&" & "receiptTotalValue=" & orderValue2_Text.Text
                sendparm = sendparm & "&" & "receiptTotalValue2=" & orderValue2_Text.Text
            Else
                sendparm = sendparm & "&" & "deliveryTotalValue=" & orderValue2_Text.Text
                sendparm = sendparm & "&" & "deliveryTotalValue2=" & orderValue2_Text.Text
            End If

            ' The account is read from accountCd2_Option, the close-order controls.
            If accountCd2_Option(0).Checked = True Then
                '一般
                sendparm = sendparm & "&accountCd=0"
            Else
                '特定
                sendparm = sendparm & "&accountCd=1"
            End If
        End If

    End Sub
    '建玉シミュレーション　注文画面入力値からSENDPARMに保存
    Private Sub subPositionOderFormSendParmf()

        ' Writes a second scheme (price_type, order_price, exec_num_cond_cd, validity_type).
        ' Option 0 sends price_type=1 with the price passed through fncchardel; otherwise
        ' price_type=2 with an empty order_price.
        If marketOrderKbn2_Option(0).Checked = True Then
            sendparm = sendparm & "&price_type=1&order_price=" & fncchardel(marketOrderPrice2_Text.Text, ",")

        Else


            sendparm = sendparm & "&price_type=2"
            sendparm = sendparm & "&order_price="

        End If
        ' For codes 1005 and 1006 an execution index of 2 to 4 is reset to 0 on the form itself,
        ' so the change persists after this call and is what the validity branch below reads.
        If (execCondCd2_Combo.SelectedIndex = 2 _
            Or execCondCd2_Combo.SelectedIndex = 3 _
            Or execCondCd2_Combo.SelectedIndex = 4) _
            And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
            execCondCd2_Combo.SelectedIndex = 0
        End If
        ' exec_num_cond_cd follows the same option: 3 with a typed price, 2 without.
        If marketOrderKbn2_Option(0).Checked = True Then
            sendparm = sendparm & "&exec_num_cond_cd=3"
        Else


            sendparm = sendparm & "&exec_num_cond_cd=2"

        End If


        ' All three branches append validity_type=1, so the combo index does not change the
        ' output.
        If execCondCd2_Combo.SelectedIndex = 0 Then

            sendparm = sendparm & "&validity_type=1"


        ElseIf execCondCd2_Combo.SelectedIndex = 1 Then

            sendparm = sendparm & "&validity_type=1"
        Else
            '当日限定

            sendparm = sendparm & "&validity_type=1"

        End If


    End Sub
    '建玉シミュレーション　注文画面入力値からSENDPARMに保存
    Private Sub subPositionOderFormSendParmfw()

        ' Offset for the pool order price: 20 ticks of OneTick when WLimitOption is 3, added for
        ' 返済（買埋） and subtracted for any other label, zero otherwise. Example: OneTick 5 gives +100
        ' or -100.
        Dim Worderadjust As Double
        If tradeType2_Label.Text = "返済（買埋）" Then
            If WLimitOption = 3 Then
                Worderadjust = 1 * OneTick * 20
            Else
                Worderadjust = 0
            End If
        Else
            If WLimitOption = 3 Then
                Worderadjust = -1 * OneTick * 20
            Else
                Worderadjust = 0
            End If
        End If


        ' Always sends price_type=1 with the typed price and exec_num_cond_cd=3, plus a pool
        ' condition built from wmarketOrderPrice2_Text.
        sendparm = sendparm & "&price_type=1&order_price=" & fncchardel(marketOrderPrice2_Text.Text, ",")
        sendparm = sendparm & "&exec_num_cond_cd=3"
        sendparm = sendparm & "&validity_type=1"
        sendparm = sendparm & "&pool_cond_price=" & fncchardel(wmarketOrderPrice2_Text.Text, ",")
        ' pool_cond_type is 1 when the order price is below the pool price and 2 otherwise, equal
        ' prices included. Val compares the texts after fncchardel, so 1,000 against 1,050 gives
        ' 1.
        If Val(fncchardel(marketOrderPrice2_Text.Text, ",")) < Val(fncchardel(wmarketOrderPrice2_Text.Text, ",")) Then
            sendparm = sendparm & "&pool_cond_type=1"
        Else
            sendparm = sendparm & "&pool_cond_type=2"
        End If


        ' With Option Strict Off, text plus a Double is numeric addition, so a pool price of 1050
        ' with an offset of -100 sends 950.
        sendparm = sendparm & "&pool_order_price=" & CStr(wmarketOrderPrice2_Text.Text + Worderadjust)


    End Sub


    '建玉シミュレーション　注文画面入力値からSENDPARMに保存
    Private Sub subPositionOderFormSendParm2()

        ' Writes a third scheme (marketCDInfo/marketCDOrder, orderNominal or nominal_0, orderPrc
        ' or orderNari, validDt, execCondCD). For cash, options 0 to 2 send the same code in both
        ' fields (1, 2, 5), while option 3 sends 19 and 9.
        If Deal2_Option(0).Checked = True Then
            '現物買い
            If marketCd2_Option(0).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCDInfo=1"
                sendparm = sendparm & "&marketCDOrder=1"

            ElseIf marketCd2_Option(1).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCDInfo=2"
                sendparm = sendparm & "&marketCDOrder=2"
            ElseIf marketCd2_Option(2).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCDInfo=5"
                sendparm = sendparm & "&marketCDOrder=5"
            ElseIf marketCd2_Option(3).Checked = True Then
                '   現物の部分
                sendparm = sendparm & "&marketCDInfo=19"
                '商品先物
                sendparm = sendparm & "&marketCDOrder=9"
            End If
            sendparm = sendparm & "&orderNominal=" & fncchardel(orderValue2_Text.Text, ",")

            ' A typed price goes into orderPrc; otherwise orderNari=1 is added and orderPrc is
            ' left empty.
            If marketOrderKbn2_Option(0).Checked = True Then
                sendparm = sendparm & "&orderPrc=" & fncchardel(marketOrderPrice2_Text.Text, ",")
            Else


                sendparm = sendparm & "&orderNari=1"
                sendparm = sendparm & "&orderPrc="


            End If


            ' Combo index maps to (validDt, execCondCD): 0 to (0,0), 1 to (1,0), 2 to (0,2), 3 to
            ' (0,3), 4 to (0,1). Any other index, including -1 with nothing selected, falls back
            ' to (0,0), so only index 1 sets validDt=1.
            If execCondCd2_Combo.SelectedIndex = 0 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&validDt=1"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 2 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=2"
            ElseIf execCondCd2_Combo.SelectedIndex = 3 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=3"
            ElseIf execCondCd2_Combo.SelectedIndex = 4 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=1"

            Else
                '当日限定

                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            End If
        ElseIf Deal2_Option(1).Checked = True Then
            '信用取引
            '現金か現先か
            sendparm = sendparm & "&nominal_0=" & fncchardel(orderValue2_Text.Text, ",")

            ' Margin sends the quantity as nominal_0 instead of orderNominal and sends no market
            ' code, then uses the same price rule.
            If marketOrderKbn2_Option(0).Checked = True Then
                sendparm = sendparm & "&orderPrc=" & fncchardel(marketOrderPrice2_Text.Text, ",")
            Else

                sendparm = sendparm & "&orderNari=1"
                sendparm = sendparm & "&orderPrc="
            End If

            ' Same index map as the cash branch.
            If execCondCd2_Combo.SelectedIndex = 0 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&validDt=1"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 2 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=2"
            ElseIf execCondCd2_Combo.SelectedIndex = 3 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=3"
            ElseIf execCondCd2_Combo.SelectedIndex = 4 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=1"
            Else
                '当日限定
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            End If
            '↓2007/11/22 はじめ
            ''↓2007/04/09 該当作業整理番号[063]
        Else
            '先物
            sendparm = sendparm & "&nominal_0=" & fncchardel(orderValue2_Text.Text, ",")


            ' Futures use the same price rule and index map as margin.
            If marketOrderKbn2_Option(0).Checked = True Then
                sendparm = sendparm & "&orderPrc=" & fncchardel(marketOrderPrice2_Text.Text, ",")
            Else


                sendparm = sendparm & "&orderNari=1"
                sendparm = sendparm & "&orderPrc="

            End If
            ' orderGen=1 is sent only in the futures branch.
            sendparm = sendparm & "&orderGen=1"
            If execCondCd2_Combo.SelectedIndex = 0 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&validDt=1"
                sendparm = sendparm & "&execCondCD=0"
            ElseIf execCondCd2_Combo.SelectedIndex = 2 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=2"
            ElseIf execCondCd2_Combo.SelectedIndex = 3 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=3"
            ElseIf execCondCd2_Combo.SelectedIndex = 4 Then
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=1"
            Else
                '当日限定
                sendparm = sendparm & "&validDt=0"
                sendparm = sendparm & "&execCondCD=0"
            End If
            '↑2007/11/22 おわり
        End If
        ''↑2007/04/09
    End Sub

End Class
