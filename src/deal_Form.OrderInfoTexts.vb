' Builds order data for a trading form from the form's own controls. One routine appends price,
' period and option keys to the shared sendparm query string. Another appends per-position keys by
' loading the shared parm array and parmcount and then calling fncGetSendParm for each position.
' Four functions turn the current new-order or repayment choices, for stock or futures, into a
' comma-separated log line, and each sets the shared AgentInfomation field to a one-sentence
' message as a side effect. Two routines pull balance figures out of an HTML page by splitting it
' into lines and then cutting each line at ">" and "<".
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the price and period keys of a repayment order to sendparm, reading the second-tab
    ''' controls whose names end in 2. The TempPriceCondition and OtherTempPriceCondition pair
    ''' depends on both the checked price option and the execCondCd2_Combo index. Indexes 0 and 1
    ''' set the primary condition directly, while indexes 2 to 4 set condition 99 plus a secondary
    ''' code. Keys are only appended, never replaced, so sendparm must already hold the earlier part
    ''' of the request. inputdata is only handed on to fncGetLimit_in4.
    ''' </summary>
    Private Sub subPositionOderFormSendParm4fm(ByRef inputdata As String)

        ' Every price and amount text in this routine goes through fncchardel with "," before it
        ' is appended.
        sendparm = sendparm & "&Amount=" & fncchardel((orderValue2_Text.Text), ",")
        '指し値 within a day
        If marketOrderKbn2_Option.Item(0).Checked = True And _
            (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then
            ' Only this branch fills Price11. The other branches still send Price11 and Price99,
            ' but with empty values.
            sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel((marketOrderPrice2_Text.Text), ",")
            sendparm = sendparm & "&OtherTempPriceCondition=-1"
            sendparm = sendparm & "&Price99="
            '成行き within a day
        ElseIf marketOrderKbn2_Option.Item(1).Checked = True And _
            (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then
            ' Option 1 at index 0 or 1 gives condition 1, with no price in either price key.
            sendparm = sendparm & "&TempPriceCondition=1"
            sendparm = sendparm & "&Price11="
            sendparm = sendparm & "&OtherTempPriceCondition=-1"
            sendparm = sendparm & "&Price99="
        Else
            '寄り付き
            sendparm = sendparm & "&TempPriceCondition=99"
            sendparm = sendparm & "&Price11="
            ' The secondary code is 10 higher when option 0 is checked. Index 2 gives 12 together
            ' with the entered price, or 2 with an empty Price99. Index 3 gives 13 or 3 in the
            ' same way.
            If execCondCd2_Combo.SelectedIndex = 2 Then
                If marketOrderKbn2_Option.Item(0).Checked = True Then
                    sendparm = sendparm & "&OtherTempPriceCondition=12"
                    sendparm = sendparm & "&Price99=" & fncchardel((marketOrderPrice2_Text.Text), ",")
                Else
                    sendparm = sendparm & "&OtherTempPriceCondition=2"
                    sendparm = sendparm & "&Price99="
                End If
                '引け
            ElseIf execCondCd2_Combo.SelectedIndex = 3 Then
                If marketOrderKbn2_Option.Item(0).Checked = True Then
                    sendparm = sendparm & "&OtherTempPriceCondition=13"
                    sendparm = sendparm & "&Price99=" & fncchardel((marketOrderPrice2_Text.Text), ",")
                Else
                    sendparm = sendparm & "&OtherTempPriceCondition=3"
                    sendparm = sendparm & "&Price99="
                End If
                '不成
            ElseIf execCondCd2_Combo.SelectedIndex = 4 Then
                ' Index 4 writes code 21 whatever the price option is, and adds no Price99 key.
                sendparm = sendparm & "&OtherTempPriceCondition=21"
            End If
            '11時より前の場合は前場　後は後場を選択するようにする
            If Format$(TimeOfDay, "HH:mm") < "11:00" Then
                sendparm = sendparm & "&Session99=1"
            Else
                sendparm = sendparm & "&Session99=2"
            End If
        End If
        '期間指定 limit day 
        If execCondCd2_Combo.SelectedIndex = 1 Then
            '期間指定
            sendparm = sendparm & "&TimeLimit=2"
            ' Index 1 sends TimeLimit=2 with LimitDate taken from fncGetLimit_in4(inputdata, 6).
            ' Every other index, including 2 to 4, sends TimeLimit=1 with argument 1. Both dates
            ' are URL-encoded before they are appended.
            sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
        Else
            sendparm = sendparm & "&TimeLimit=1"
            sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
        End If
        ' BuyKabuOption is always 0 and is the last key this routine writes.
        sendparm = sendparm & "&BuyKabuOption=0"


    End Sub

    ''' <summary>
    ''' Builds the log line for a stock repayment order from the second-tab controls and sets
    ''' AgentInfomation to a matching message. The trade kind is read as text from tradeType2_Label
    ''' instead of being derived from option buttons. The returned line is a series of label："value"
    ''' fields joined by ",".
    ''' </summary>
    Private Function fncPositionOderFormInfomation() As String

        Dim strmarketCd As String
        ' If none of the four market options is checked, the first market label is used as well.
        If marketCd2_Option.Item(0).Checked = True Then
            strmarketCd = "東証"
        ElseIf marketCd2_Option.Item(1).Checked = True Then
            strmarketCd = "大証"
        ElseIf marketCd2_Option.Item(2).Checked = True Then
            strmarketCd = "ヘラクレス"
        ElseIf marketCd2_Option.Item(3).Checked = True Then
            strmarketCd = "ジャスダック"
        Else
            strmarketCd = "東証"
        End If

        Dim stricssueNum As String
        Dim stromp As String
        Dim stromp_kbn As String
        Dim strsubUnit As String
        Dim strTempPriceCondition As String
        Dim strorderValue As String
        Dim strmgnMaturityCd As String

        stromp = tradeType2_Label.Text
        stricssueNum = meigara_code2.Text
        Dim strmeigaramei As String
        strmeigaramei = meigaramei2.Text
        strorderValue = fncchardel((orderValue2_Text.Text), ",")
        ' For option 0 the price shown is the entered price. Otherwise it is a reference price
        ' chosen below.
        If marketOrderKbn2_Option.Item(0).Checked = True Then
            stromp_kbn = "指し値"
            strsubUnit = fncchardel((marketOrderPrice2_Text.Text), ",")
        Else
            stromp_kbn = "成り行き"

            ' In tick-study mode the reference price is kakaku2_Text item 3. Otherwise it depends
            ' on the exact label text: 返済（買埋） reads kehaine2_Text 7, 返済（売埋） reads 8, and any other
            ' text reads kakaku2_Text item 3. Because the match is exact, changing the label
            ' wording sends every order to the last case.
            If TickDataSimulationLogin = True Then
                'ティックスタディ
                strsubUnit = fncchardel(kakaku2_Text.Item(3).Text, ",") '終値の場合No.3です。
            Else

                If stromp = "返済（買埋）" Then
                    strsubUnit = fncchardel(kehaine2_Text(7).Text, ",")
                ElseIf stromp = "返済（売埋）" Then
                    strsubUnit = fncchardel(kehaine2_Text(8).Text, ",")
                Else
                    strsubUnit = fncchardel(kakaku2_Text.Item(3).Text, ",")
                End If
            End If
            ' This check also rejects non-numeric text, so a box showing "--" falls back to the
            ' entered price just as an empty one does. The new-order functions check only for
            ' empty text.
            If strsubUnit = "" Or IsNumeric(strsubUnit) = False Then
                '参考価格が取得できない場合は指し値の価格を使う
                strsubUnit = fncchardel((marketOrderPrice2_Text.Text), ",")
            Else
            End If
        End If
        ' The execution condition is logged as the display text of the selected combo item, not as
        ' its index.
        strTempPriceCondition = VB6.GetItemString(execCondCd2_Combo, execCondCd2_Combo.SelectedIndex)
        Dim strSystemKbn As String
        If accountCd2_Option.Item(0).Checked = True Then
            strSystemKbn = "一般"
        Else
            strSystemKbn = "特定"
        End If
        If Deal2_Option.Item(0).Checked = True Then
            strmgnMaturityCd = ""
        Else
            If mgnMaturityCd2_Option.Item(0).Checked = True Then
                strmgnMaturityCd = "制度（６ヶ月）"
            Else
                strmgnMaturityCd = "一般（３年）"
            End If

            ' With Deal2 option 2 checked, the execution condition is cleared, so the line ends
            ' with an empty 執行条件 value.
            If Deal2_Option.Item(2).Checked = True Then
                strTempPriceCondition = ""
            Else

            End If
        End If

        ' AgentInfomation is assigned before the Return, so a caller sees the new message as soon
        ' as the function has returned. The entered-price branch labels the figure 価格, and the
        ' other branch labels it 参考価格.
        If marketOrderKbn2_Option.Item(0).Checked = True Then
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "株を　" & stromp_kbn & "価格　" & strsubUnit & "円で　" & stromp & "　返済注文しました。"
            ' An analysis number of 0 leaves the 分析番号 field out. Any other value is appended using
            ' format "000": 7 becomes "007", and 1234 stays "1234". MultisystemId uses the same
            ' format, so 5 is logged as "005".
            If AutodealDataAnalysisNo = 0 Then
                ' Field order: system number, trade kind, price, share count, market, code, name,
                ' price type with OrderPriceId, account, execution condition. Parsers of this log
                ' depend on that order and on the "," separator.
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                        "取引種別：" & stromp & "," & _
                        "価格：" & strsubUnit & "," & _
                        "株数：" & strorderValue & "," & _
                        "市場区分：" & strmarketCd & "," & _
                        "銘柄コード：" & stricssueNum & "," & _
                        "銘柄名：" & strmeigaramei & "," & _
                        "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                         "口座：" & strSystemKbn & "," & _
                        "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                    "取引種別：" & stromp & "," & _
                    "価格：" & strsubUnit & "," & _
                    "株数：" & strorderValue & "," & _
                    "市場区分：" & strmarketCd & "," & _
                    "銘柄コード：" & stricssueNum & "," & _
                    "銘柄名：" & strmeigaramei & "," & _
                    "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                     "口座：" & strSystemKbn & "," & _
                        "執行条件：" & strTempPriceCondition & "," & _
                                         "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        Else
            ' Same fields in the same order, but the price key is 参考価格 and the message inserts
            ' 参考価格 before the figure.
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "株を　" & stromp_kbn & "　参考価格　" & strsubUnit & "円で　" & stromp & "　返済注文しました。"
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                    "取引種別：" & stromp & "," & _
                    "参考価格：" & strsubUnit & "," & _
                    "株数：" & strorderValue & "," & _
                    "市場区分：" & strmarketCd & "," & _
                    "銘柄コード：" & stricssueNum & "," & _
                    "銘柄名：" & strmeigaramei & "," & _
                    "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                     "口座：" & strSystemKbn & "," & _
                        "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                "取引種別：" & stromp & "," & _
                "参考価格：" & strsubUnit & "," & _
                "株数：" & strorderValue & "," & _
                "市場区分：" & strmarketCd & "," & _
                "銘柄コード：" & stricssueNum & "," & _
                "銘柄名：" & strmeigaramei & "," & _
                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                 "口座：" & strSystemKbn & "," & _
                        "執行条件：" & strTempPriceCondition & "," & _
                                         "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds the futures version of the repayment log line. It has no market, account or maturity
    ''' fields and adds a futures-class field instead. Quantities are labelled 枚 rather than 株.
    ''' Otherwise it selects the reference price and sets AgentInfomation exactly as the stock
    ''' version does.
    ''' </summary>
    Private Function fncPositionOderFormInfomationf() As String

        Dim stromp As String
        Dim stromp_syosai As String
        Dim stricssueNum As String
        Dim stromp_kbn As String
        Dim strsubUnit As String
        Dim strTempPriceCondition As String
        Dim strorderValue As String


        stromp = tradeType2_Label.Text
        ' Option 0 gives 先物期近. Any other state, including no option checked, gives 先物期先.
        If Futures2_Option.Item(0).Checked = True Then
            stromp_syosai = "先物期近"
        Else
            stromp_syosai = "先物期先"
        End If
        stricssueNum = meigara_code2.Text
        Dim strmeigaramei As String
        strmeigaramei = meigaramei2.Text
        strorderValue = fncchardel((orderValue2_Text.Text), ",")
        If marketOrderKbn2_Option.Item(0).Checked = True Then
            stromp_kbn = "指し値"
            strsubUnit = fncchardel((marketOrderPrice2_Text.Text), ",")
        Else
            stromp_kbn = "成り行き"

            ' Same three-way reference-price choice as the stock repayment function, keyed on the
            ' exact label text.
            If TickDataSimulationLogin = True Then
                'ティックスタディ
                strsubUnit = fncchardel(kakaku2_Text.Item(3).Text, ",")
            Else

                If stromp = "返済（買埋）" Then
                    strsubUnit = fncchardel(kehaine2_Text(7).Text, ",")
                ElseIf stromp = "返済（売埋）" Then
                    strsubUnit = fncchardel(kehaine2_Text(8).Text, ",")
                Else
                    strsubUnit = fncchardel(kakaku2_Text.Item(3).Text, ",")
                End If
            End If

            ' As in the stock repayment function, both empty and non-numeric reference prices fall
            ' back to the entered price.
            If strsubUnit = "" Or IsNumeric(strsubUnit) = False Then
                '参考価格が取得できない場合は指し値の価格を使う
                strsubUnit = fncchardel((marketOrderPrice2_Text.Text), ",")
            Else
            End If
        End If

        ' Unlike the stock version, the execution condition here is never cleared.
        strTempPriceCondition = VB6.GetItemString(execCondCd2_Combo, execCondCd2_Combo.SelectedIndex)

        If marketOrderKbn2_Option.Item(0).Checked = True Then
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "枚を　" & stromp_kbn & "価格　" & strsubUnit & "円で　" & stromp & "　返済注文しました。"
            ' With AutodealDataAnalysisNo at 0 the line has nine fields. Any other value adds the
            ' "000"-formatted 分析番号 as a tenth field.
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
            "取引種別：" & stromp & "," & _
            "価格：" & strsubUnit & "," & _
            "枚数：" & strorderValue & "," & _
            "先物区分：" & stromp_syosai & "," & _
            "銘柄コード：" & stricssueNum & "," & _
            "銘柄名：" & strmeigaramei & "," & _
            "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
            "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
            "取引種別：" & stromp & "," & _
            "価格：" & strsubUnit & "," & _
            "枚数：" & strorderValue & "," & _
            "先物区分：" & stromp_syosai & "," & _
            "銘柄コード：" & stricssueNum & "," & _
            "銘柄名：" & strmeigaramei & "," & _
            "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
            "執行条件：" & strTempPriceCondition & "," & _
            "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        Else
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "枚を　" & stromp_kbn & "　参考価格　" & strsubUnit & "円で　" & stromp & "　返済注文しました。"
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                "取引種別：" & stromp & "," & _
                "参考価格：" & strsubUnit & "," & _
                "枚数：" & strorderValue & "," & _
                "先物区分：" & stromp_syosai & "," & _
                "銘柄コード：" & stricssueNum & "," & _
                "銘柄名：" & strmeigaramei & "," & _
                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
            "取引種別：" & stromp & "," & _
            "参考価格：" & strsubUnit & "," & _
            "枚数：" & strorderValue & "," & _
            "先物区分：" & stromp_syosai & "," & _
            "銘柄コード：" & stricssueNum & "," & _
            "銘柄名：" & strmeigaramei & "," & _
            "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
            "執行条件：" & strTempPriceCondition & "," & _
            "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        End If

    End Function


    ''' <summary>
    ''' Builds the log line for a new stock order from the first-tab controls, whose names lack the
    ''' 2, and sets AgentInfomation to a message ending 新規注文しました. Unlike the repayment version, the
    ''' trade kind is built from option buttons rather than read from a label.
    ''' </summary>
    Private Function fncNewOderFormInfomation() As String
        Dim strmarketCd As String
        ' Same four-way market choice as the repayment function, with the same fallback when none
        ' is checked.
        If marketCd_Option.Item(0).Checked = True Then
            strmarketCd = "東証"
        ElseIf marketCd_Option.Item(1).Checked = True Then
            strmarketCd = "大証"
        ElseIf marketCd_Option.Item(2).Checked = True Then
            strmarketCd = "ヘラクレス"
        ElseIf marketCd_Option.Item(3).Checked = True Then
            strmarketCd = "ジャスダック"
        Else
            strmarketCd = "東証"
        End If
        Dim stricssueNum As String
        Dim stromp As String
        Dim stromp_kbn As String
        Dim strsubUnit As String
        Dim strTempPriceCondition As String
        Dim strorderValue As String
        Dim strmgnMaturityCd As String

        ' Deal option 0 gives 現物買い or 現物売り. Any other deal option gives 信用買い or 信用売り. The buy or
        ' sell half follows tradeType_Option item 0.
        If Deal_Option.Item(0).Checked = True Then
            If tradeType_Option.Item(0).Checked = True Then
                stromp = "現物買い"
            Else
                stromp = "現物売り"
            End If
        Else
            If tradeType_Option.Item(0).Checked = True Then
                stromp = "信用買い"
            Else
                stromp = "信用売り"
            End If
        End If
        stricssueNum = meigara_code.Text
        Dim strmeigaramei As String
        strmeigaramei = meigaramei.Text
        strorderValue = fncchardel((orderValue_Text.Text), ",")
        If marketOrderKbn_Option.Item(0).Checked = True Then
            stromp_kbn = "指し値"
            strsubUnit = fncchardel((marketOrderPrice_Text.Text), ",")
        Else
            stromp_kbn = "成り行き"

            If TickDataSimulationLogin = True Then
                'ティックスタディ
                strsubUnit = fncchardel(kakaku_Text.Item(3).Text, ",") '終値の場合No.3です。
            Else
                ' The reference price follows the trade side: option 0 reads kehaine_Text 7 and
                ' anything else reads 8.
                If tradeType_Option.Item(0).Checked = True Then
                    strsubUnit = fncchardel(kehaine_Text.Item(7).Text, ",")
                Else
                    strsubUnit = fncchardel(kehaine_Text.Item(8).Text, ",")
                End If
            End If

            ' Only empty text triggers the fallback here, so a non-numeric value such as "--" is
            ' kept and logged as the price. The fallback is kakaku_Text item 3, not the entered
            ' price. In tick-study mode that is the box already read, so an empty value stays
            ' empty.
            If strsubUnit = "" Then
                '気配値が取得できない場合は終値を使う
                strsubUnit = fncchardel(kakaku_Text.Item(3).Text, ",")
            Else
            End If
        End If
        ' Logged as the display text of the selected execution-condition item.
        strTempPriceCondition = VB6.GetItemString(execCondCd_Combo, execCondCd_Combo.SelectedIndex)
        Dim strSystemKbn As String
        If accountCd_Option.Item(0).Checked = True Then
            strSystemKbn = "一般"
        Else
            strSystemKbn = "特定"
        End If
        If Deal_Option.Item(0).Checked = True Then
            strmgnMaturityCd = ""
        Else
            If mgnMaturityCd_Option.Item(0).Checked = True Then
                strmgnMaturityCd = "制度（６ヶ月）"
            Else
                strmgnMaturityCd = "一般（３年）"
            End If
        End If
        ' The entered-price branch writes 価格 and the other branch writes 参考価格, matching the
        ' repayment functions.
        If marketOrderKbn_Option.Item(0).Checked = True Then
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "株を　" & stromp_kbn & "価格　" & strsubUnit & "円で　" & stromp & "　新規注文しました。"
            ' Same rule as elsewhere: a zero analysis number omits the last field, and a non-zero
            ' one appends it as "000".
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "価格：" & strsubUnit & "," & _
                                "株数：" & strorderValue & "," & _
                                "市場区分：" & strmarketCd & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                 "口座：" & strSystemKbn & "," & _
                                "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "価格：" & strsubUnit & "," & _
                                "株数：" & strorderValue & "," & _
                                "市場区分：" & strmarketCd & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                 "口座：" & strSystemKbn & "," & _
                                "執行条件：" & strTempPriceCondition & "," & _
                                                 "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        Else
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "株を　" & stromp_kbn & "　参考価格　" & strsubUnit & "円で　" & stromp & "　新規注文しました。"
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                            "取引種別：" & stromp & "," & _
                            "参考価格：" & strsubUnit & "," & _
                            "株数：" & strorderValue & "," & _
                            "市場区分：" & strmarketCd & "," & _
                            "銘柄コード：" & stricssueNum & "," & _
                            "銘柄名：" & strmeigaramei & "," & _
                            "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                             "口座：" & strSystemKbn & "," & _
                            "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "参考価格：" & strsubUnit & "," & _
                                "株数：" & strorderValue & "," & _
                                "市場区分：" & strmarketCd & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                 "口座：" & strSystemKbn & "," & _
                                "執行条件：" & strTempPriceCondition & "," & _
                                                 "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds the log line for a new futures order and sets AgentInfomation. The trade kind comes
    ''' from tradeType_Option (先物買い or 先物売り) and the futures class comes from Futures_Option. There
    ''' are no market or account fields, and quantities are labelled 枚.
    ''' </summary>
    Private Function fncNewOderFormInfomationf() As String
        Dim stromp As String
        Dim stromp_syosai As String
        Dim stricssueNum As String
        Dim stromp_kbn As String
        Dim strsubUnit As String
        Dim strTempPriceCondition As String
        Dim strorderValue As String

        If tradeType_Option.Item(0).Checked = True Then
            stromp = "先物買い"
        Else
            stromp = "先物売り"
        End If
        If Futures_Option.Item(0).Checked = True Then
            stromp_syosai = "先物期近"
        Else
            stromp_syosai = "先物期先"
        End If

        stricssueNum = meigara_code.Text
        Dim strmeigaramei As String
        strmeigaramei = meigaramei.Text
        strorderValue = fncchardel((orderValue_Text.Text), ",")
        If marketOrderKbn_Option.Item(0).Checked = True Then
            stromp_kbn = "指し値"
            '"指し値", "逆指値：以上", "逆指値：以下", "逆指値：現在値より"
            If ReverseLimitOperationId = 0 Then
                strsubUnit = fncchardel((marketOrderPrice_Text.Text), ",")
            ElseIf ReverseLimitOperationId = 1 Then
                strsubUnit = fncchardel((marketOrderPrice_Text.Text), ",")
            ElseIf ReverseLimitOperationId = 2 Then
                strsubUnit = fncchardel((kakaku_Text.Item(3).Text), ",")
            Else
                strsubUnit = fncchardel((marketOrderPrice_Text.Text), ",")
            End If
        Else
            stromp_kbn = "成り行き"
            ' The market-order reference price is chosen the same way as in the stock new-order
            ' function: tick-study mode reads kakaku_Text 3, and otherwise kehaine_Text 7 or 8 is
            ' read by trade side.
            If TickDataSimulationLogin = True Then
                'ティックスタディ
                strsubUnit = fncchardel(kakaku_Text.Item(3).Text, ",") '終値の場合No.3です。
            Else
                If tradeType_Option.Item(0).Checked = True Then
                    strsubUnit = fncchardel(kehaine_Text.Item(7).Text, ",")
                Else
                    strsubUnit = fncchardel(kehaine_Text.Item(8).Text, ",")
                End If
            End If

            ' As in the stock new-order function, only empty text falls back to kakaku_Text item
            ' 3, and non-numeric text is kept.
            If strsubUnit = "" Then
                '気配値が取得できない場合は終値を使う
                strsubUnit = fncchardel(kakaku_Text.Item(3).Text, ",")
            Else
            End If
        End If
        strTempPriceCondition = VB6.GetItemString(execCondCd_Combo, execCondCd_Combo.SelectedIndex)
        ' The messages and the log-line branches mirror the stock new-order function, but the 株数,
        ' 市場区分 and 口座 fields are replaced by 枚数 and 先物区分.
        If marketOrderKbn_Option.Item(0).Checked = True Then
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "枚を　" & stromp_kbn & "価格　" & strsubUnit & "円で　" & stromp & "　新規注文しました。"
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "価格：" & strsubUnit & "," & _
                                "枚数：" & strorderValue & "," & _
                                "先物区分：" & stromp_syosai & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "価格：" & strsubUnit & "," & _
                                "枚数：" & strorderValue & "," & _
                                "先物区分：" & stromp_syosai & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                "執行条件：" & strTempPriceCondition & "," & _
                                                 "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        Else
            AgentInfomation = strmeigaramei & "の　" & strorderValue & "枚を　" & stromp_kbn & "　参考価格　" & strsubUnit & "円で　" & stromp & "　新規注文しました。"
            If AutodealDataAnalysisNo = 0 Then
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "参考価格：" & strsubUnit & "," & _
                                "枚数：" & strorderValue & "," & _
                                "先物区分：" & stromp_syosai & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                "執行条件：" & strTempPriceCondition
            Else
                Return "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & "," & _
                                "取引種別：" & stromp & "," & _
                                "参考価格：" & strsubUnit & "," & _
                                "枚数：" & strorderValue & "," & _
                                "先物区分：" & stromp_syosai & "," & _
                                "銘柄コード：" & stricssueNum & "," & _
                                "銘柄名：" & strmeigaramei & "," & _
                                "価格タイプ：" & stromp_kbn & "（OrderPriceId：" & CStr(autodealdata.OrderPriceId) & "）," & _
                                "執行条件：" & strTempPriceCondition & "," & _
                                                 "分析番号：" & Format(AutodealDataAnalysisNo, "000")
            End If
        End If


    End Function
    ''' <summary>
    ''' Appends one group of keys to sendparm for each of Positionrepaycount positions. For each
    ''' position it loads parm(1) to parm(4) and parmcount, calls fncGetSendParm(inputdata), and
    ''' joins the result with "&amp;". parm and parmcount are shared and rewritten on every pass, so
    ''' they must be set before each call. With a count of 0 the loops run from 0 To -1 and nothing
    ''' is appended.
    ''' </summary>
    Private Sub subPositionRepayCountSendParm(ByRef inputdata As String)
        Dim strtmpparm As String
        Dim loopi As Short

        ' Deal2 option 0 needs no per-position keys, so sendparm is left unchanged.
        If Deal2_Option.Item(0).Checked = True Then
            Exit Sub
        End If

        If Deal2_Option.Item(1).Checked = True Then
            '必要なパラメータ　関係するパラメータは　marginNo,Repayvalue,QuotAccountCd

            For loopi = 0 To Positionrepaycount - 1
                ' Names are suffixed with the position index. For loopi 0 this gives marginNo0,
                ' repayValue0, quotAccountCd0 and chkRepay0.
                parm(1) = "marginNo" & CStr(loopi)
                parm(2) = "repayValue" & CStr(loopi)
                parm(3) = "quotAccountCd" & CStr(loopi)
                parm(4) = "chkRepay" & CStr(loopi)
                parmcount = 4
                strtmpparm = fncGetSendParm(inputdata)

                ' The "&" is added before every group, so each group is joined onto whatever
                ' sendparm already holds.
                sendparm = sendparm & "&" & strtmpparm
            Next loopi
        Else
            ' ReceiptDeliverytradeType 3 and every other value produce the same names, using
            ' quotOrderValue and chkOrder in place of repayValue and chkRepay.
            If ReceiptDeliverytradeType = 3 Then
                For loopi = 0 To Positionrepaycount - 1
                    parm(1) = "marginNo" & CStr(loopi)
                    parm(2) = "quotOrderValue" & CStr(loopi)
                    parm(3) = "quotAccountCd" & CStr(loopi)
                    parm(4) = "chkOrder" & CStr(loopi)
                    parmcount = 4
                    strtmpparm = fncGetSendParm(inputdata)
                    sendparm = sendparm & "&" & strtmpparm
                Next loopi
            Else
                '上記と同じ処理
                For loopi = 0 To Positionrepaycount - 1
                    parm(1) = "marginNo" & CStr(loopi)
                    parm(2) = "quotOrderValue" & CStr(loopi)
                    parm(3) = "quotAccountCd" & CStr(loopi)
                    parm(4) = "chkOrder" & CStr(loopi)
                    parmcount = 4
                    strtmpparm = fncGetSendParm(inputdata)
                    sendparm = sendparm & "&" & strtmpparm

                Next loopi
            End If

        End If
    End Sub


    ''' <summary>
    ''' Scans an HTML page for the line holding the 現在の評価額 label, then counts the lines after it
    ''' that contain "&lt;td". The second such line supplies stockValue and the sixth supplies
    ''' orderWaitValue. Both outputs are ByRef and are left unchanged if the label is never found.
    ''' </summary>
    Private Sub subGetStockValue3(ByRef inputdata As String, ByRef stockValue As String, ByRef orderWaitValue As String)
        Dim h As Short
        Dim i As Integer
        Dim j As Short
        Dim k As Short
        Dim l As Integer
        Dim s(10000) As String
        Dim sa(1000) As String
        Dim sb(1000) As String
        Dim targetmatch As Boolean
        Dim m As Match
        Dim InfomationCount As Short

        InfomationCount = 0

        ' The loops read s from index 1 to h, so token is relied on to fill s from index 1 and set
        ' h to the line count.
        token(inputdata, vbLf, s, h)

        '残高取得メソッド
        '						<tr class="bg_white">
        '                            <td  width="10" class="t01p">&nbsp;</td>
        '                            <td  width="131" class="t01p">倍率</td>
        '                            <td  width="10" class="t01p">&nbsp;</td>
        '                            <td  width="147">1.65</td>
        '                            <td width="10">&nbsp;</td>
        '                            <td  width="131" class="t01p">現在の評価額</td>
        '                            <td  width="10" class="t01p">&nbsp;</td>
        '                            <td  width="147">1,297,275<span class="t01s">円</span></td>
        '                        </tr>

        targetmatch = False

        '現在の評価額があるかどうか調査、あった場合は後に続く<td
        '-- >> 0

        For i = 1 To h
            sa(1) = ""
            sa(2) = ""
            sa(3) = ""
            sb(1) = ""
            sb(2) = ""
            sb(3) = ""
            token(s(i), ">", sa, j)
            token(sa(1), "<", sb, k)

            ' The pattern needs the label to sit between ">" and "<", so the label must be a
            ' cell's whole text.
            m = Regex.Match(s(i), ".*>現在の評価額<.*", RegexOptions.IgnoreCase)
            If m.Success Then
                ' Counting starts on the line after the label, so the label line itself is never
                ' counted.
                For l = i + 1 To h
                    ' Only lines containing <td are counted, so </tr>, <tr> and blank lines don't
                    ' shift the positions. In the sample row, count 1 is the &nbsp; cell and count
                    ' 2 is the amount. Counts 3 to 6 are the next row's cells, with its value at
                    ' 6.
                    m = Regex.Match(s(l), ".*<td.*", RegexOptions.IgnoreCase)
                    If m.Success Then
                        InfomationCount = InfomationCount + 1

                        Select Case InfomationCount
                            Case 1
                                '何もしない　→　次の行
                            Case 2
                                ' For the sample line, the text after the first ">" is
                                ' `1,297,275<span class="t01s"`, and cutting at "<" leaves
                                ' "1,297,275". The commas are kept here, while subGetStockValue
                                ' removes its unit.
                                token(s(l), ">", sa, j)
                                token(sa(2), "<", sb, k)
                                stockValue = sb(1)

                            Case 3 '何もしない　→　次の行
                            Case 4 '何もしない　→　次の行
                            Case 5
                            Case 6
                                token(s(l), ">", sa, j)
                                token(sa(2), "<", sb, k)
                                orderWaitValue = sb(1)
                                ' A "--" placeholder becomes "0". Any other text is passed through
                                ' as it was read.
                                If orderWaitValue = "--" Then
                                    orderWaitValue = "0"
                                Else
                                End If
                            Case 7
                            Case 8
                                ' The count is reset and the inner scan stops on the eighth "<td"
                                ' line. If the page ends first, the scan stops at its last line.
                                InfomationCount = 0
                                Exit For
                        End Select
                    Else
                    End If
                Next l
                ' Only the first line matching the label is used, and any later matches are
                ' ignored.
                Exit For
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Finds the first line whose text after the first "&gt;" begins with 保有数. It then reads
    ''' stockValue from the line five below it and orderWaitValue from the line six below it. Both
    ''' values go through fncchardel with 株. The outputs are left unchanged when no line matches.
    ''' </summary>
    Private Sub subGetStockValue(ByRef inputdata As String, ByRef stockValue As String, ByRef orderWaitValue As String)

        Dim i As Short
        Dim h As Short
        Dim j As Short
        Dim k As Short
        Dim s(10000) As String
        Dim sa(1000) As String
        Dim sb(1000) As String
        '残高取得メソッド
        '上から
        '●証券名
        '●日付
        '●銘柄
        '●口座
        '●売買
        '●数量
        '●受渡
        '●照会　について

        token(inputdata, vbLf, s, h)

        For i = 1 To h
            sa(1) = ""
            sa(2) = ""
            sa(3) = ""
            token(s(i), ">", sa, j)
            '出てきたとき
            If Mid(sa(2), 1, 3) = "保有数" Then
                ' The offsets are fixed, so any line added to or removed from the page layout
                ' shifts which cell is read. For a line `<td>1,000株</td>`, the cut at ">" and then
                ' at "<" leaves "1,000株" before the 株 is removed.
                token(s(i + 5), ">", sa, j)
                token(sa(2), "<", sb, k)
                stockValue = fncchardel(sb(1), "株")

                token(s(i + 6), ">", sa, j)
                token(sa(2), "<", sb, k)
                orderWaitValue = fncchardel(sb(1), "株")

                ' Stops at the first match, so later 保有数 lines are never read.
                Exit For
            End If
        Next i
    End Sub
End Class
