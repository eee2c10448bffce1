' Builds the query-string tail for an order that closes (repays) an open position. Each routine
' appends "&name=value" pairs to the shared sendparm field, and none clears it, so whatever
' sendparm already holds stays as the prefix. The values come from the form's second order panel:
' the quantity and price boxes, the limit/market options, and the condition and market combos.
' Several routines also read the saved order page in PositionOrderFormResponseText or inputdata,
' and two regex helpers turn that page's position-list inputs into repeated name/value pairs. Some
' routines change the UI by forcing execCondCd2_Combo to index 0 for symbol codes 1005 and 1006.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.RegularExpressions
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Appends quantity, price, validity and session fields. When fncGetFtPositionValueNumber
	''' returns a non-empty fragment from the saved page for the entered quantity, that fragment is
	''' appended as it stands. Only when it returns "" is a single orderNominal_0 built from the
	''' comma-stripped quantity box. A market order still sends an empty orderPrice, so that key
	''' appears in both branches.
	''' </summary>
	Private Sub subPositionOderFormSendParm2f()
		Dim s As String
		s = fncGetFtPositionValueNumber(PositionOrderFormResponseText, orderValue2_Text.Text)
		If s <> "" Then
			sendparm = sendparm & s
		Else
			sendparm = sendparm & "&orderNominal_0=" & fncchardel(orderValue2_Text.Text, ",")
		End If
		If marketOrderKbn2_Option(0).Checked = True Then
			'Limit
			sendparm = sendparm & "&orderPrice=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		Else
			'Market
			sendparm = sendparm & "&orderNari=1"
			sendparm = sendparm & "&orderPrice="
		End If
		
		' Condition indexes 2 to 4 are not kept for symbol codes 1005 or 1006. The combo itself is
		' reset to 0, so the user sees the change and the branches below treat the order as index
		' 0.
		If (execCondCd2_Combo.SelectedIndex = 2 Or execCondCd2_Combo.SelectedIndex = 3 Or execCondCd2_Combo.SelectedIndex = 4) And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
			execCondCd2_Combo.SelectedIndex = 0
		Else
			
		End If
		' validDt follows OrderMarket_Combo (0 for index 0, 1 otherwise) for every condition
		' except index 1, which sends 2, and execCondCD is 0 in every branch. Example: condition 3
		' with market index 1 gives validDt=1&execCondCD=0.
		If execCondCd2_Combo.SelectedIndex = 0 Then
			If OrderMarket_Combo.SelectedIndex = 0 Then
				sendparm = sendparm & "&validDt=0"
			Else
				sendparm = sendparm & "&validDt=1"
			End If
			sendparm = sendparm & "&execCondCD=0"
			
		ElseIf execCondCd2_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&validDt=2"
			sendparm = sendparm & "&execCondCD=0"
		Else
			If OrderMarket_Combo.SelectedIndex = 0 Then
				sendparm = sendparm & "&validDt=0"
			Else
				sendparm = sendparm & "&validDt=1"
			End If
			sendparm = sendparm & "&execCondCD=0"
		End If
		' sessionKbn is 2 for market index 0 and 5 for any other index.
		If OrderMarket_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&sessionKbn=2"
		Else
			sendparm = sendparm & "&sessionKbn=5"
		End If

	End Sub
	''' <summary>
	''' Handles quantity the same way as subPositionOderFormSendParm2f, but for a two-price order.
	''' orderPrice always comes from the price box, whatever the limit/market option. triggerPrice
	''' comes from the wmarketOrderPrice2 box. The reserve part is either a price or a market flag,
	''' depending on WLimitOption.
	''' </summary>
	Private Sub subPositionOderFormSendParm2fw()
		
		Dim s As String
		s = fncGetFtPositionValueNumber(PositionOrderFormResponseText, orderValue2_Text.Text)
		If s <> "" Then
			sendparm = sendparm & s
		Else
			sendparm = sendparm & "&orderNominal_0=" & fncchardel(orderValue2_Text.Text, ",")
		End If
		
		sendparm = sendparm & "&orderPrice=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		If (execCondCd2_Combo.SelectedIndex = 2 Or execCondCd2_Combo.SelectedIndex = 3 Or execCondCd2_Combo.SelectedIndex = 4) And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
			execCondCd2_Combo.SelectedIndex = 0
		Else
			
		End If
		
		'trigger
		sendparm = sendparm & "&triggerPrice=" & fncchardel(wmarketOrderPrice2_Text.Text, ",")
		'takehane
		If WLimitOption <> 3 Then
			' Any WLimitOption other than 3 sends reserveOrderPrc from the same wmarketOrderPrice2
			' box used for triggerPrice. A value of 3 sends reserveOrderNari=1 with no price.
			sendparm = sendparm & "&reserveOrderPrc=" & fncchardel(wmarketOrderPrice2_Text.Text, ",")
		Else
			sendparm = sendparm & "&reserveOrderNari=1"
		End If
		
		' Uses the same validDt mapping as subPositionOderFormSendParm2f, but appends no
		' execCondCD or sessionKbn here.
		If execCondCd2_Combo.SelectedIndex = 0 Then
			If OrderMarket_Combo.SelectedIndex = 0 Then
				sendparm = sendparm & "&validDt=0"
			Else
				sendparm = sendparm & "&validDt=1"
			End If
		ElseIf execCondCd2_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&validDt=2"
		Else
			If OrderMarket_Combo.SelectedIndex = 0 Then
				sendparm = sendparm & "&validDt=0"
			Else
				sendparm = sendparm & "&validDt=1"
			End If
		End If
		If OrderMarket_Combo.SelectedIndex = 0 Then
			'Hane
		Else
			'Tatu
		End If
	End Sub
	''' <summary>
	''' Appends quantity, price type and condition fields. The first and third Deal2 options both
	''' send a plain quantity with hitokutei_trade_kbn 1 when the first account option is checked,
	''' else 0. The second option instead sends a per-position breakdown built from the saved order
	''' page.
	''' </summary>
	Private Sub subPositionOderFormSendParm3()
		Dim j As Integer
		Dim sendparm2 As String
		Dim ParseString(10000) As String
		Dim endpot As Short
		If Deal2_Option(0).Checked = True Then
			
			sendparm = sendparm & "&quantity=" & fncchardel(orderValue2_Text.Text, ",")
			If accountCd2_Option(0).Checked = True Then
				sendparm = sendparm & "&hitokutei_trade_kbn=1"
			Else
				sendparm = sendparm & "&hitokutei_trade_kbn=0"
			End If
		ElseIf Deal2_Option(1).Checked = True Then 
			sendparm = sendparm & "&sort1=a1&sort2=b1&orderby="
			
			sendparm = sendparm & "&tmp_quantity_total=" & fncchardel(orderValue2_Text.Text, ",")
			Dim p0 As String
			' fncMakeSendParm turns the saved page into an "&"-joined string, which token splits
			' into ParseString. The loop below reads entries 1 to endpot of an array sized for
			' 10001 entries.
			p0 = fncMakeSendParm(Me.PositionOrderFormResponseText, 4022)
			token(p0, "&", ParseString, endpot)
			Dim positionIndex As Integer
			Dim tokenCount As Integer
			Dim isRowEnd As Boolean
			Dim isAllSelected As Boolean
			sendparm2 = ""
			positionIndex = 0
			tokenCount = endpot
			' Tokens are taken as rows of six, and each token is copied unchanged. After every
			' sixth token, positionIndex counts the row and a tmp_quantity may follow. Example:
			' with combo index 1, Positionrepaycount 3 and 12 tokens, row 1 gets an empty
			' "&tmp_quantity=" and row 2 gets Positionrepay(2).quotValue. Tokens after the last
			' multiple of six get no tmp_quantity.
			For j = 1 To tokenCount Step 1
				sendparm2 = sendparm2 & "&" & ParseString((j))
				isRowEnd = (j Mod 6 = 0)
				If (isRowEnd = True) Then
					positionIndex += 1
					' When Positionrepaycount equals a non-zero combo index, no tmp_quantity is
					' added to any row. The request then carries only tmp_quantity_total and the
					' copied fields.
					isAllSelected = (Positionrepaycount = OderDay2_Combo.SelectedIndex And OderDay2_Combo.SelectedIndex <> 0)
					If (isAllSelected = True) Then

					ElseIf (positionIndex = OderDay2_Combo.SelectedIndex + 1) Then
						' Row n reads Positionrepay(n), so the rows line up with that array from
						' index 1.
						sendparm2 = sendparm2 & "&tmp_quantity=" & Positionrepay(positionIndex).quotValue
					Else
						sendparm2 = sendparm2 & "&tmp_quantity="
                    End If
                Else

				End If
			Next 
			sendparm = sendparm & sendparm2
		Else
			
			sendparm = sendparm & "&quantity=" & fncchardel(orderValue2_Text.Text, ",")
			
			If accountCd2_Option(0).Checked = True Then
				sendparm = sendparm & "&hitokutei_trade_kbn=1"
			Else
				sendparm = sendparm & "&hitokutei_trade_kbn=0"
			End If
		End If
		
		' Limit sends in_sasinari_kbn=S with the comma-stripped price. Market sends N with an
		' empty input_price.
		If marketOrderKbn2_Option(0).Checked = True Then
			'Limit
			sendparm = sendparm & "&in_sasinari_kbn=S&input_price=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		Else
			'Market
			sendparm = sendparm & "&in_sasinari_kbn=N"
			sendparm = sendparm & "&input_price="
		End If
		
		' Condition mapping: index 0 gives sasinari_condition 0 for today. Index 1 gives condition
		' 0 with a period limit, whose date fncGetLimit_in3 reads from the saved page and which is
		' URL-encoded. Indexes 2, 3 and 4 give conditions 1, 2 and 3 for today. Any other index,
		' such as -1 with nothing selected, falls back to 0 for today.
		If execCondCd2_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd2_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=kikan"
			sendparm = sendparm & "&limit_in=" & UrlEncode(fncGetLimit_in3(PositionOrderFormResponseText))
		ElseIf execCondCd2_Combo.SelectedIndex = 2 Then 
			sendparm = sendparm & "&sasinari_condition=1"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd2_Combo.SelectedIndex = 3 Then 
			sendparm = sendparm & "&sasinari_condition=2"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd2_Combo.SelectedIndex = 4 Then 
			sendparm = sendparm & "&sasinari_condition=3"
			sendparm = sendparm & "&selected_limit_in=this_day"
		Else
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=this_day"
		End If
	End Sub
	''' <summary>
	''' Appends named price, execution and expiration types.
	''' </summary>
	Private Sub subPositionOderFormSendParm3f()
		
		sendparm = sendparm & "&quantity=" & fncchardel(orderValue2_Text.Text, ",")
		If marketOrderKbn2_Option(0).Checked = True Then
			'Limit
			sendparm = sendparm & "&priceType=LIMIT&orderPrice=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		Else
			'Market
			sendparm = sendparm & "&priceType=MARKET"
			sendparm = sendparm & "&orderPrice="
		End If
		
		If (execCondCd2_Combo.SelectedIndex = 2 Or execCondCd2_Combo.SelectedIndex = 3 Or execCondCd2_Combo.SelectedIndex = 4) And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
			execCondCd2_Combo.SelectedIndex = 0
		Else
			
		End If
		' executionType follows the limit/market option, not the condition combo: limit gives
		' FILL_AND_STORE, market gives FILL_AND_KILL.
		If marketOrderKbn2_Option(0).Checked Then
			sendparm = sendparm & "&executionType=FILL_AND_STORE"
		Else
			sendparm = sendparm & "&executionType=FILL_AND_KILL"
		End If
		
		' Only condition index 1 gives WEEK. Every other index gives DAY, including the forced
		' reset for codes 1005 and 1006.
		If execCondCd2_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&expirationType=DAY"
		ElseIf execCondCd2_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&expirationType=WEEK"
		Else
			sendparm = sendparm & "&expirationType=DAY"
		End If
		
		sendparm = sendparm & "&orderType=NORMAL_ORDER"
		
	End Sub
	''' <summary>
	''' Appends fields for three kinds of repay, chosen by Deal2_Option; if none is checked, nothing
	''' is appended. inputdata is the order page from which fncGetLimit_in4 reads the limit date.
	''' </summary>
	Private Sub subPositionOderFormSendParm4(ByRef inputdata As String)
		
		If Deal2_Option(0).Checked = True Then
			' OrderMarket is appended only for the first Deal2 option, and only if one of the four
			' market options is checked; with none checked the key is left out.
			If marketCd2_Option(0).Checked = True Then
				sendparm = sendparm & "&OrderMarket=1,0"
			ElseIf marketCd2_Option(1).Checked = True Then
				sendparm = sendparm & "&OrderMarket=2,0"
			ElseIf marketCd2_Option(2).Checked = True Then
				sendparm = sendparm & "&OrderMarket=4,0"
			ElseIf marketCd2_Option(3).Checked = True Then
				sendparm = sendparm & "&OrderMarket=16,0"
			End If
			sendparm = sendparm & "&Amount=" & fncchardel(orderValue2_Text.Text, ",")
			
			' Price condition: limit with condition 0 or 1 gives TempPriceCondition 11 with
			' Price11. Market with 0 or 1 gives 1. Any other combination gives 99, with the
			' other-condition fields set below.
			If marketOrderKbn2_Option(0).Checked = True And (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then
				sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel(marketOrderPrice2_Text.Text, ",")
				sendparm = sendparm & "&OtherTempPriceCondition=-1"
				sendparm = sendparm & "&Price99="
			ElseIf marketOrderKbn2_Option(1).Checked = True And (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then 
				sendparm = sendparm & "&TempPriceCondition=1"
				sendparm = sendparm & "&Price11="
				sendparm = sendparm & "&OtherTempPriceCondition=-1"
				sendparm = sendparm & "&Price99="
			Else
				sendparm = sendparm & "&TempPriceCondition=99"
				sendparm = sendparm & "&Price11="
				' Index 2 maps to 12 (limit, with Price99) or 2 (market), and index 3 maps to 13
				' or 3. Index 4 maps to 21 with no Price99 key at all. An index outside 2 to 4
				' appends no OtherTempPriceCondition.
				If execCondCd2_Combo.SelectedIndex = 2 Then
					If marketOrderKbn2_Option(0).Checked = True Then
						sendparm = sendparm & "&OtherTempPriceCondition=12"
						sendparm = sendparm & "&Price99=" & fncchardel(marketOrderPrice2_Text.Text, ",")
					Else
						sendparm = sendparm & "&OtherTempPriceCondition=2"
						sendparm = sendparm & "&Price99="
					End If
				ElseIf execCondCd2_Combo.SelectedIndex = 3 Then 
					If marketOrderKbn2_Option(0).Checked = True Then
						sendparm = sendparm & "&OtherTempPriceCondition=13"
						sendparm = sendparm & "&Price99=" & fncchardel(marketOrderPrice2_Text.Text, ",")
					Else
						sendparm = sendparm & "&OtherTempPriceCondition=3"
						sendparm = sendparm & "&Price99="
					End If
				ElseIf execCondCd2_Combo.SelectedIndex = 4 Then 
					sendparm = sendparm & "&OtherTempPriceCondition=21"
				End If
				' "HH:mm" is zero-padded 24-hour text, so the string comparison orders times
				' correctly. 10:59 gives Session99=1, and 11:00 or later gives 2. Only this
				' fallback branch sends Session99.
				If Format(TimeOfDay, "HH:mm") < "11:00" Then
					sendparm = sendparm & "&Session99=1"
				Else
					sendparm = sendparm & "&Session99=2"
				End If
			End If
			' Condition 1 sends TimeLimit 2 with fncGetLimit_in4(inputdata, 6). Every other index
			' sends TimeLimit 1 with argument 1.
			If execCondCd2_Combo.SelectedIndex = 1 Then
				sendparm = sendparm & "&TimeLimit=2"
				sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
			Else
				sendparm = sendparm & "&TimeLimit=1"
				sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
			End If
			
			sendparm = sendparm & "&ForceLimit=0&BuyKabuOption=0"
		ElseIf Deal2_Option(1).Checked = True Then 
			' The second option repeats the first one's price and limit fields without
			' OrderMarket, and adds Payment=1 at the end.
			sendparm = sendparm & "&Amount=" & fncchardel(orderValue2_Text.Text, ",")
			
			If marketOrderKbn2_Option(0).Checked = True And (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then
				sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel(marketOrderPrice2_Text.Text, ",")
				sendparm = sendparm & "&OtherTempPriceCondition=-1"
				sendparm = sendparm & "&Price99="
			ElseIf marketOrderKbn2_Option(1).Checked = True And (execCondCd2_Combo.SelectedIndex = 0 Or execCondCd2_Combo.SelectedIndex = 1) Then 
				sendparm = sendparm & "&TempPriceCondition=1"
				sendparm = sendparm & "&Price11="
				sendparm = sendparm & "&OtherTempPriceCondition=-1"
				sendparm = sendparm & "&Price99="
			Else
				sendparm = sendparm & "&TempPriceCondition=99"
				sendparm = sendparm & "&Price11="
				If execCondCd2_Combo.SelectedIndex = 2 Then
					If marketOrderKbn2_Option(0).Checked = True Then
						sendparm = sendparm & "&OtherTempPriceCondition=12"
						sendparm = sendparm & "&Price99=" & fncchardel(marketOrderPrice2_Text.Text, ",")
					Else
						sendparm = sendparm & "&OtherTempPriceCondition=2"
						sendparm = sendparm & "&Price99="
					End If
				ElseIf execCondCd2_Combo.SelectedIndex = 3 Then 
					If marketOrderKbn2_Option(0).Checked = True Then
						sendparm = sendparm & "&OtherTempPriceCondition=13"
						sendparm = sendparm & "&Price99=" & fncchardel(marketOrderPrice2_Text.Text, ",")
					Else
						sendparm = sendparm & "&OtherTempPriceCondition=3"
						sendparm = sendparm & "&Price99="
					End If
				ElseIf execCondCd2_Combo.SelectedIndex = 4 Then 
					sendparm = sendparm & "&OtherTempPriceCondition=21"
				End If
				If Format(TimeOfDay, "HH:mm") < "11:00" Then
					sendparm = sendparm & "&Session99=1"
				Else
					sendparm = sendparm & "&Session99=2"
				End If
			End If
			If execCondCd2_Combo.SelectedIndex = 1 Then
				sendparm = sendparm & "&TimeLimit=2"
				sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
			Else
				sendparm = sendparm & "&TimeLimit=1"
				sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
			End If
			sendparm = sendparm & "&ForceLimit=0&BuyKabuOption=0&Payment=1"
		ElseIf Deal2_Option(2).Checked = True Then 
			' The third option sends only tax, deposit and payment fields: Taxation is 2 for the
			' first account option, else 4.
			If accountCd2_Option(0).Checked = True Then
				sendparm = sendparm & "&Taxation=2"
			Else
				sendparm = sendparm & "&Taxation=4"
			End If
			' Azukari=20 is added only when ReceiptDeliverytradeType is 3.
			If ReceiptDeliverytradeType = 3 Then
				sendparm = sendparm & "&Azukari=20"
			End If
			sendparm = sendparm & "&Payment=1"
		Else
		End If
	End Sub
	''' <summary>
	''' Appends fields in a view-model naming scheme. Price type and validity are chosen from
	''' execCondCd_Combo, while the reset above acts on execCondCd2_Combo.
	''' </summary>
	Private Sub subPositionOderFormSendParm4f(ByRef inputdata As String)
		
		If (execCondCd2_Combo.SelectedIndex = 2 Or execCondCd2_Combo.SelectedIndex = 3 Or execCondCd2_Combo.SelectedIndex = 4) And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
			execCondCd2_Combo.SelectedIndex = 0
		Else
			
		End If
		sendparm = sendparm & "&Qty=" & fncchardel(orderValue2_Text.Text, ",")
		' Limit with index 0 or 1 gives FrontOrderType 20 plus the price, and market gives 120.
		' Other indexes send no FrontOrderType.
		If marketOrderKbn2_Option(0).Checked = True And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then
			sendparm = sendparm & "&FrontOrderType=20&sashineConditions.Price=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		ElseIf marketOrderKbn2_Option(1).Checked = True And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then 
			sendparm = sendparm & "&FrontOrderType=120"
		Else
		End If
		
		' The TimeInForce key depends on the type: limit uses the sashineConditions prefix with 3,
		' market uses the moConditions prefix with 2.
		If marketOrderKbn2_Option(0).Checked Then
			'Limit
			sendparm = sendparm & "&sashineConditions.TimeInForce=3"
		Else
			'Market
			sendparm = sendparm & "&moConditions.TimeInForce=2"
		End If
		
		' Index 0 sends EffectiveDayIsSpecified 2 with fncGetLimit_in4(inputdata, 1). Any other
		' index sends 1 with argument 6.
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2"
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
		Else
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1"
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
		End If
		' selectedMarket is 23 for market index 0 and 24 for any other index.
		If OrderMarket_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&selectedMarket=23"
		Else
			sendparm = sendparm & "&selectedMarket=24"
		End If
		sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
		sendparm = sendparm & "&SelectPositionDetailFlag=false"
		' fncGetPositionListParm returns pairs that each start with "&". SelectedOrderAll itself
		' is therefore sent empty, and every position's fields follow as separate parameters.
		sendparm = sendparm & "&SelectedOrderAll=" & fncGetPositionListParm(inputdata)
		
	End Sub
	''' <summary>
	''' Builds a trigger order in the same view-model scheme. It sends FrontOrderType 40, the price
	''' box as the pre-trigger price, the wmarket box as the trigger, a direction flag, and an
	''' after-hit price moved by 20 ticks when WLimitOption is 3.
	''' </summary>
	Private Sub subPositionOderFormSendParm4fw(ByRef inputdata As String)
		
		' The sign depends on the label text: 返済（買埋） adds 20 ticks, and any other label subtracts
		' them; a WLimitOption other than 3 gives 0. Example: with OneTick 5, trigger 20000 and
		' that label, AfterHitPrice is 20100; with another label it is 19900.
		Dim OneTickValue As Double
		If Me.tradeType2_Label.Text = "返済（買埋）" Then
			If WLimitOption = 3 Then
				OneTickValue = 1 * OneTick * 20
			Else
				OneTickValue = 0
			End If
		Else
			
			If WLimitOption = 3 Then
				OneTickValue = -1 * OneTick * 20
			Else
				OneTickValue = 0
			End If
		End If
		
		If (execCondCd2_Combo.SelectedIndex = 2 Or execCondCd2_Combo.SelectedIndex = 3 Or execCondCd2_Combo.SelectedIndex = 4) And (meigara_code2.Text = "1005" Or meigara_code2.Text = "1006") Then
			execCondCd2_Combo.SelectedIndex = 0
		Else
			
		End If
		sendparm = sendparm & "&Qty=" & fncchardel(orderValue2_Text.Text, ",")
		sendparm = sendparm & "&FrontOrderType=40&wSashineViewModel.BeforeTriggerHitPrice=" & fncchardel(marketOrderPrice2_Text.Text, ",")
		sendparm = sendparm & "&wSashineViewModel.TriggerPrice=" & fncchardel(wmarketOrderPrice2_Text.Text, ",")
		' Val compares the comma-stripped prices as numbers, as the new order does. Equal prices
		' fall to UnderOrOver=1.
		If Val(fncchardel(marketOrderPrice2_Text.Text, ",")) < Val(fncchardel(wmarketOrderPrice2_Text.Text, ",")) Then
			sendparm = sendparm & "&wSashineViewModel.UnderOrOver=2"
		Else
			sendparm = sendparm & "&wSashineViewModel.UnderOrOver=1"
		End If
		' An empty or non-numeric trigger box makes CDbl throw InvalidCastException, so this line
		' needs a number in that box.
		sendparm = sendparm & "&wSashineViewModel.AfterHitPrice=" & CStr(CDbl(wmarketOrderPrice2_Text.Text) + OneTickValue)
		
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2"
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
		Else
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1"
			sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
		End If
		
		If OrderMarket_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&selectedMarket=23"
		Else
			sendparm = sendparm & "&selectedMarket=24"
		End If
		
		sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
		sendparm = sendparm & "&SelectPositionDetailFlag=false"
		sendparm = sendparm & "&SelectedOrderAll="
		sendparm = sendparm & fncGetPositionListParm(inputdata)
		
	End Sub
	
	''' <summary>
	''' Scans the order page for position-list inputs and returns "&amp;name=value" pairs for each
	''' position found, or "" when nothing matches. The pairs always come in the order PositionId,
	''' RemainderQty, OrderQty, SelectFlag. Names come from the page's name attributes and values
	''' from its value attributes, and both are appended as captured, with no URL encoding.
	''' </summary>
	Private Function fncGetPositionListParm(ByRef inputdata As String) As String
		
		Dim strRegex As String
		Dim myRegex As Regex
		Dim myMatch As Match
		' The mobile pattern looks for SelectFlag before OrderQty. The other pattern looks for it
		' after OrderQty, with the word "hidden" between its name and value. Singleline lets each
		' .*? cross line breaks, and each match takes one position's four inputs before NextMatch
		' searches on from there.
		If Login4mobile = True Then
			strRegex = "positionList.*?PositionId.*?name=""(?<PositionId>.*?)"".*?value=""(?<PositionIdvalue>.*?)"".*?" & "positionList.*?RemainderQty.*?name=""(?<RemainderQty>.*?)"".*?value=""(?<RemainderQtyvalue>.*?)"".*?" & "positionList.*?SelectFlag.*?name=""(?<SelectFlag>.*?)"".*?value=""(?<SelectFlagvalue>.*?)"".*?" & "positionList.*?OrderQty.*?name=""(?<OrderQty>.*?)"".*?value=""(?<OrderQtyvalue>.*?)"""
			myRegex = New Regex(strRegex, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			myMatch = myRegex.Match(inputdata)
		Else
			strRegex = "positionList.*?PositionId.*?name=""(?<PositionId>.*?)"".*?value=""(?<PositionIdvalue>.*?)"".*?" & "positionList.*?RemainderQty.*?name=""(?<RemainderQty>.*?)"".*?value=""(?<RemainderQtyvalue>.*?)"".*?" & "positionList.*?OrderQty.*?name=""(?<OrderQty>.*?)"".*?value=""(?<OrderQtyvalue>.*?)"".*?" & "positionList.*?SelectFlag.*?name=""(?<SelectFlag>.*?)"".*?hidden.*?value=""(?<SelectFlagvalue>.*?)"""
			myRegex = New Regex(strRegex, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			myMatch = myRegex.Match(inputdata)
		End If
		fncGetPositionListParm = ""
		Do While myMatch.Success
			fncGetPositionListParm = fncGetPositionListParm & "&" & myMatch.Groups("PositionId").Value & "=" & myMatch.Groups("PositionIdvalue").Value & "&" & myMatch.Groups("RemainderQty").Value & "=" & myMatch.Groups("RemainderQtyvalue").Value & "&" & myMatch.Groups("OrderQty").Value & "=" & myMatch.Groups("OrderQtyvalue").Value & "&" & myMatch.Groups("SelectFlag").Value & "=" & myMatch.Groups("SelectFlagvalue").Value
			myMatch = myMatch.NextMatch
		Loop 
	End Function
	
	''' <summary>
	''' Performs the same scan as fncGetPositionListParm, but for three inputs per position:
	''' PositionId, Qty and RemainQty. It has no mobile variant and no SelectFlag, and returns ""
	''' when nothing matches.
	''' </summary>
	Private Function fncGetPositionListParmC(ByRef inputdata As String) As String
		
		Dim strRegex As String
		Dim myRegex As Regex
		Dim myMatch As Match
		
		strRegex = "positionList.*?PositionId.*?name=""(?<PositionId>.*?)"".*?value=""(?<PositionIdvalue>.*?)"".*?" & "positionList.*?Qty.*?name=""(?<Qty>.*?)"".*?value=""(?<Qtyvalue>.*?)"".*?" & "positionList.*?RemainQty.*?name=""(?<RemainQty>.*?)"".*?value=""(?<RemainQtyvalue>.*?)"""
		myRegex = New Regex(strRegex, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
		
		myMatch = myRegex.Match(inputdata)
		fncGetPositionListParmC = ""
		Do While myMatch.Success
			fncGetPositionListParmC = fncGetPositionListParmC & "&" & myMatch.Groups("PositionId").Value & "=" & myMatch.Groups("PositionIdvalue").Value & "&" & myMatch.Groups("Qty").Value & "=" & myMatch.Groups("Qtyvalue").Value & "&" & myMatch.Groups("RemainQty").Value & "=" & myMatch.Groups("RemainQtyvalue").Value
			myMatch = myMatch.NextMatch
		Loop 
	End Function
End Class
