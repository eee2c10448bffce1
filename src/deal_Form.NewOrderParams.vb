' Builds the query string for a new order by appending "&name=value" pairs to the shared sendparm
' field, with one method for each parameter layout. The methods read the same group of form
' controls: tradeType_Option for side, orderValue_Text for quantity, marketOrderKbn_Option for
' limit versus market, marketOrderPrice_Text for price and execCondCd_Combo for execution and
' expiry. None of them clears sendparm, so it must be seeded first, and each pair lands after
' whatever is already there. Several methods also reset execCondCd_Combo to index 0 for codes 1005
' and 1006 when index 2 to 4 is chosen, which changes the form and every later read of the combo.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Builds the pool_* pairs: pool_cond_price carries the limit price only when
	''' marketOrderKbn_Option(0) is checked, and ReverseLimitOperationId picks how pool_order_price
	''' is filled.
	''' </summary>
	Private Sub subNewOderFormSendParmf2()
		
		' Side is 3 when tradeType_Option(0) is checked and 1 otherwise.
		If tradeType_Option(0).Checked Then
			sendparm = sendparm & "&side=3"
		Else
			sendparm = sendparm & "&side=1"
		End If
		
		sendparm = sendparm & "&order_qty=" & fncchardel((orderValue_Text.Text), ",")
		
		If marketOrderKbn_Option(0).Checked Then
			sendparm = sendparm & "&pool_cond_price=" & fncchardel((marketOrderPrice_Text.Text), ",")
		Else
			sendparm = sendparm & "&pool_cond_price="
		End If
		' Resets execCondCd_Combo to index 0 for codes 1005 and 1006 when index 2, 3 or 4 is
		' chosen. This changes the form itself, so the user sees the new choice afterwards.
		If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (CStr(meigara_code.Text) = "1005" Or CStr(meigara_code.Text) = "1006") Then
			execCondCd_Combo.SelectedIndex = 0
		Else
		End If
		
		' pool_cond_type follows the same side option as above: 1 with tradeType_Option(0),
		' otherwise 2.
		If tradeType_Option(0).Checked Then
			sendparm = sendparm & "&pool_cond_type=1"
		Else
			sendparm = sendparm & "&pool_cond_type=2"
		End If
		
		' Id 1 takes the order price from marketOrderPrice_Text and id 2 from kakaku_Text(3), both
		' with pool_price_type=1 and exec_num_cond_cd=3. Id 0 and any other value send an empty
		' price with pool_price_type=2 and exec_num_cond_cd=2.
		If ReverseLimitOperationId = 0 Then
			sendparm = sendparm & "&pool_price_type=2"
			sendparm = sendparm & "&pool_order_price="
			sendparm = sendparm & "&exec_num_cond_cd=2"
		ElseIf ReverseLimitOperationId = 1 Then
			sendparm = sendparm & "&pool_price_type=1"
			sendparm = sendparm & "&pool_order_price=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&exec_num_cond_cd=3"
		ElseIf ReverseLimitOperationId = 2 Then
			sendparm = sendparm & "&pool_price_type=1"
			sendparm = sendparm & "&pool_order_price=" & fncchardel((kakaku_Text(3).Text), ",")
			sendparm = sendparm & "&exec_num_cond_cd=3"
		Else 
			sendparm = sendparm & "&pool_price_type=2"
			sendparm = sendparm & "&pool_order_price="
			sendparm = sendparm & "&exec_num_cond_cd=2"
		End If
		
		' All three branches append validity_type=1, so neither the combo choice nor the reset
		' above changes this pair.
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&validity_type=1"
		ElseIf execCondCd_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&validity_type=1"
		Else 
			sendparm = sendparm & "&validity_type=1"
		End If
		
		
		If OrderMarket_Combo.SelectedIndex = 0 Then
		Else
		End If
		
	End Sub
	
	''' <summary>
	''' Builds a paired order: order_price is the limit from marketOrderPrice_Text, pool_cond_price
	''' is the second price from wmarketOrderPrice_Text, and pool_order_price is that second price
	''' shifted by tempLimit.
	''' </summary>
	Private Sub subNewOderFormSendParmfw()
		Dim tempLimit As Double
		
		If tradeType_Option(0).Checked Then
			' With WLimitOption 3 the second price is offset by 20 ticks, upward for side 3 and
			' downward for side 1. For example, OneTick 5 gives +100 or -100. Any other option
			' leaves the offset at 0.
			If WLimitOption = 3 Then
				tempLimit = 1 * OneTick * 20
			Else
				tempLimit = 0
			End If
			sendparm = sendparm & "&side=3"
		Else
			If WLimitOption = 3 Then
				tempLimit = -1 * OneTick * 20
			Else
				tempLimit = 0
			End If
			sendparm = sendparm & "&side=1"
		End If
		
		sendparm = sendparm & "&order_qty=" & fncchardel((orderValue_Text.Text), ",")
		sendparm = sendparm & "&price_type=1"
		sendparm = sendparm & "&order_price=" & fncchardel((marketOrderPrice_Text.Text), ",")
		sendparm = sendparm & "&exec_num_cond_cd=3"
		sendparm = sendparm & "&validity_type=1"
		sendparm = sendparm & "&pool_cond_price=" & fncchardel((wmarketOrderPrice_Text.Text), ",")
		
		' Val reads the leading number of each price, so the comparison is numeric. An order price
		' of 1000 against 1050 gives 1000 < 1050 and picks pool_cond_type=1. Equal prices fall
		' through to 2.
		If Val(fncchardel((marketOrderPrice_Text.Text), ",")) < Val(fncchardel((wmarketOrderPrice_Text.Text), ",")) Then
			sendparm = sendparm & "&pool_cond_type=1"
		Else
			sendparm = sendparm & "&pool_cond_type=2"
		End If
		
		' Because + binds tighter than &, the text and tempLimit are added numerically under
		' Option Strict Off before the result is appended. For example, text 1050 with an offset
		' of 100 sends pool_order_price=1150.
		sendparm = sendparm & "&pool_order_price=" & wmarketOrderPrice_Text.Text + tempLimit
		
	End Sub
	
	''' <summary>
	''' Builds the pairs keyed by stock_sec_code, buy_sell K or U, and quantity. The inputdata
	''' argument is used only when execCondCd_Combo index 1 needs a period limit.
	''' </summary>
	Private Sub subNewOderFormSendParm3(ByVal inputdata As String)
		'URL列を追加
		sendparm = sendparm & "&stock_sec_code=" & meigara_code.Text
		
		If tradeType_Option(0).Checked Then
			sendparm = sendparm & "&buy_sell=K"
		Else
			sendparm = sendparm & "&buy_sell=U"
		End If
		
		' With Deal_Option(0) checked, exchange_code and hitokutei_trade_kbn come from the market
		' and account options, and exchange_code is left out if no marketCd option is checked.
		' Otherwise payment_limit is 6 or 9 from mgnMaturityCd_Option, and hitokutei_trade_kbn is
		' fixed at 0.
		If Deal_Option(0).Checked Then
			
			If marketCd_Option(0).Checked Then
				sendparm = sendparm & "&exchange_code=TKY"
			ElseIf marketCd_Option(1).Checked Then 
				sendparm = sendparm & "&exchange_code=OSK"
			ElseIf marketCd_Option(2).Checked Then 
				sendparm = sendparm & "&exchange_code=NDJ"
			ElseIf marketCd_Option(3).Checked Then 
				sendparm = sendparm & "&exchange_code=OTC"
			End If
			
			If accountCd_Option(0).Checked Then
				sendparm = sendparm & "&hitokutei_trade_kbn=1"
			Else
				sendparm = sendparm & "&hitokutei_trade_kbn=0"
			End If
			
		Else
			
			If mgnMaturityCd_Option(0).Checked Then
				sendparm = sendparm & "&payment_limit=6"
			Else
				sendparm = sendparm & "&payment_limit=9"
			End If
			
			sendparm = sendparm & "&hitokutei_trade_kbn=0"
		End If
		
		sendparm = sendparm & "&quantity=" & fncchardel((orderValue_Text.Text), ",")
		
		' A limit order sends in_sasinari_kbn=S with the price. A market order sends N and an
		' empty input_price, so the input_price key is present in both cases.
		If marketOrderKbn_Option(0).Checked Then
			sendparm = sendparm & "&in_sasinari_kbn=S" & "&input_price=" & fncchardel((marketOrderPrice_Text.Text), ",")
		Else
			sendparm = sendparm & "&in_sasinari_kbn=N"
			sendparm = sendparm & "&input_price="
		End If
		
		' The combo index maps to sasinari_condition: indices 0 and 1 send 0, and indices 2 to 4
		' send 1 to 3. Only index 1 switches selected_limit_in to kikan and adds a URL-encoded
		' limit_in from fncGetLimit_in3. Any other index, such as -1 when nothing is selected, is
		' treated like index 0.
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=kikan"
			sendparm = sendparm & "&limit_in=" & UrlEncode(fncGetLimit_in3(inputdata))
		ElseIf execCondCd_Combo.SelectedIndex = 2 Then 
			sendparm = sendparm & "&sasinari_condition=1"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd_Combo.SelectedIndex = 3 Then 
			sendparm = sendparm & "&sasinari_condition=2"
			sendparm = sendparm & "&selected_limit_in=this_day"
		ElseIf execCondCd_Combo.SelectedIndex = 4 Then 
			sendparm = sendparm & "&sasinari_condition=3"
			sendparm = sendparm & "&selected_limit_in=this_day"
		Else 
			sendparm = sendparm & "&sasinari_condition=0"
			sendparm = sendparm & "&selected_limit_in=this_day"
		End If
		
	End Sub
	
	
	''' <summary>
	''' Builds the pairs keyed by OrderMarket, Taxation, Amount and the TempPriceCondition fields.
	''' DealType and MarginTradeType are added only when Deal_Option(0) is not checked.
	''' </summary>
	Private Sub subNewOderFormSendParm4(ByVal inputdata As String)
		
		' If none of the four marketCd options is checked, OrderMarket is omitted entirely.
		If marketCd_Option(0).Checked Then
			sendparm = sendparm & "&OrderMarket=1,0"
		ElseIf marketCd_Option(1).Checked Then 
			sendparm = sendparm & "&OrderMarket=2,0"
		ElseIf marketCd_Option(2).Checked Then 
			sendparm = sendparm & "&OrderMarket=4,0"
		ElseIf marketCd_Option(3).Checked Then 
			sendparm = sendparm & "&OrderMarket=16,0"
		End If
		
		If accountCd_Option(0).Checked Then
			sendparm = sendparm & "&Taxation=2"
		Else
			sendparm = sendparm & "&Taxation=4"
		End If
		
		If Deal_Option(0).Checked Then
		Else
			If tradeType_Option(0).Checked Then
				sendparm = sendparm & "&DealType=2"
			Else
				sendparm = sendparm & "&DealType=1"
			End If
			
			If mgnMaturityCd_Option(0).Checked Then
				sendparm = sendparm & "&MarginTradeType=1"
			Else
				sendparm = sendparm & "&MarginTradeType=2"
			End If
			
		End If
		
		sendparm = sendparm & "&Amount=" & fncchardel((orderValue_Text.Text), ",")
		
		' Indices 0 and 1 use TempPriceCondition 11 with Price11 for a limit, or 1 for a market
		' order. Every other index goes to TempPriceCondition 99, where the detail sits in
		' OtherTempPriceCondition and Price99 instead.
		If marketOrderKbn_Option(0).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then
			sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&OtherTempPriceCondition=-1"
			sendparm = sendparm & "&Price99="
		ElseIf marketOrderKbn_Option(1).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then 
			sendparm = sendparm & "&TempPriceCondition=1"
			sendparm = sendparm & "&Price11="
			sendparm = sendparm & "&OtherTempPriceCondition=-1"
			sendparm = sendparm & "&Price99="
		Else
			sendparm = sendparm & "&TempPriceCondition=99"
			sendparm = sendparm & "&Price11="
			
			' Indices 2 and 3 send 12 or 13 with Price99 for a limit, and 2 or 3 for a market
			' order. Index 4 sends 21 without any Price99 key, and an index outside 2 to 4 sends
			' neither key.
			If execCondCd_Combo.SelectedIndex = 2 Then
				If marketOrderKbn_Option(0).Checked Then
					sendparm = sendparm & "&OtherTempPriceCondition=12" & "&Price99=" & fncchardel((marketOrderPrice_Text.Text), ",")
				Else
					sendparm = sendparm & "&OtherTempPriceCondition=2"
					sendparm = sendparm & "&Price99="
				End If
			ElseIf execCondCd_Combo.SelectedIndex = 3 Then 
				If marketOrderKbn_Option(0).Checked Then
					sendparm = sendparm & "&OtherTempPriceCondition=13" & "&Price99=" & fncchardel((marketOrderPrice_Text.Text), ",")
				Else
					sendparm = sendparm & "&OtherTempPriceCondition=3"
					sendparm = sendparm & "&Price99="
				End If
			ElseIf execCondCd_Combo.SelectedIndex = 4 Then 
				sendparm = sendparm & "&OtherTempPriceCondition=21"
			End If
			
			' The zero-padded 24-hour text makes string order match clock order. For example,
			' 09:30 sorts before 11:00 and sends Session99=1, while 11:00 or 13:05 sends 2.
			If Format(TimeOfDay, "HH:mm") < "11:00" Then
				sendparm = sendparm & "&Session99=1"
			Else
				sendparm = sendparm & "&Session99=2"
			End If
			
		End If
		
		' Only index 1 sends TimeLimit=2, with fncGetLimit_in4 called with 6. Every other index
		' sends TimeLimit=1 with 1, so LimitDate is always present.
		If execCondCd_Combo.SelectedIndex = 1 Then
			sendparm = sendparm & "&TimeLimit=2"
			sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
		Else
			sendparm = sendparm & "&TimeLimit=1"
			sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
		End If
		
		' Payment and Azukari are sent only with Deal_Option(0) checked. ForceLimit and
		' BuyKabuOption are sent in both cases.
		If Deal_Option(0).Checked Then
			sendparm = sendparm & "&ForceLimit=0&Payment=1&Azukari=20&BuyKabuOption=0"
		Else
			sendparm = sendparm & "&ForceLimit=0&BuyKabuOption=0"
		End If
		
	End Sub
	
	
	''' <summary>
	''' Builds the pairs keyed by productCategory and productCode. productCategory is N2F only for
	''' code 1006, so every other code, not only 1005, gets M2F. productCode comes from
	''' fncGetFtProductCode3 with inputdata and the code.
	''' </summary>
	Private Sub subNewOderFormSendParm3f(ByVal inputdata As String)
		'URL列を追加
		
		If CStr(meigara_code.Text) = "1006" Then
			sendparm = sendparm & "&productCategory=N2F"
		Else
			sendparm = sendparm & "&productCategory=M2F"
		End If

		sendparm = sendparm & "&productCode=" & fncGetFtProductCode3(inputdata, meigara_code.Text)
		
		If tradeType_Option(0).Checked Then
			sendparm = sendparm & "&buySellType=BUY"
		Else
			sendparm = sendparm & "&buySellType=SELL"
		End If
		
		sendparm = sendparm & "&quantity=" & fncchardel((orderValue_Text.Text), ",")
		
		' priceType and executionType both follow marketOrderKbn_Option(0). A limit order pairs
		' with FILL_AND_STORE, and a market order pairs with FILL_AND_KILL and an empty
		' orderPrice.
		If marketOrderKbn_Option(0).Checked Then
			sendparm = sendparm & "&priceType=LIMIT&orderPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
		Else
			sendparm = sendparm & "&priceType=MARKET"
			sendparm = sendparm & "&orderPrice="
		End If
		
		' The reset runs before expirationType is chosen. For 1005 and 1006, index 2 to 4 becomes
		' 0 and sends DAY, which those indices would also send without the reset.
		If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (CStr(meigara_code.Text) = "1005" Or CStr(meigara_code.Text) = "1006") Then
			execCondCd_Combo.SelectedIndex = 0
		Else
		End If
		
		If marketOrderKbn_Option(0).Checked Then
			sendparm = sendparm & "&executionType=FILL_AND_STORE"
		Else
			sendparm = sendparm & "&executionType=FILL_AND_KILL"
		End If
		
		' Only index 1 sends WEEK. Index 0, indices 2 to 4 and no selection all send DAY.
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&expirationType=DAY"
		ElseIf execCondCd_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&expirationType=WEEK"
		Else 
			sendparm = sendparm & "&expirationType=DAY"
		End If
		
		If OrderMarket_Combo.SelectedIndex = 0 Then
		Else
		End If
		
		sendparm = sendparm & "&orderType=NORMAL_ORDER"
		
	End Sub
	
	''' <summary>
	''' Builds the same product, side and quantity keys as subNewOderFormSendParm3f, but adds a
	''' triggerPrice that always comes from marketOrderPrice_Text and ends with
	''' orderType=LIMIT_ORDER.
	''' </summary>
	Private Sub subNewOderFormSendParm3f2(ByVal inputdata As String)
		'URL列を追加
		
		If CStr(meigara_code.Text) = "1006" Then
			sendparm = sendparm & "&productCategory=N2F"
		Else
			sendparm = sendparm & "&productCategory=M2F"
		End If
		sendparm = sendparm & "&productCode=" & fncGetFtProductCode3(inputdata, meigara_code.Text)
		
		If tradeType_Option(0).Checked Then
			sendparm = sendparm & "&buySellType=BUY"
		Else
			sendparm = sendparm & "&buySellType=SELL"
		End If
		
		sendparm = sendparm & "&quantity=" & fncchardel((orderValue_Text.Text), ",")
		' ReverseLimitOperationId follows the same mapping as subNewOderFormSendParmf2. Id 1 uses
		' the trigger price as the limit, id 2 uses kakaku_Text(3), and 0 or any other value sends
		' a MARKET order with an empty orderPrice and FILL_AND_KILL.
		If ReverseLimitOperationId = 0 Then
			sendparm = sendparm & "&triggerPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&priceType=MARKET"
			sendparm = sendparm & "&orderPrice="
			sendparm = sendparm & "&executionType=FILL_AND_KILL"
		ElseIf ReverseLimitOperationId = 1 Then 
			sendparm = sendparm & "&triggerPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&priceType=LIMIT"
			sendparm = sendparm & "&orderPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&executionType=FILL_AND_STORE"
		ElseIf ReverseLimitOperationId = 2 Then 
			sendparm = sendparm & "&triggerPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&priceType=LIMIT"
			sendparm = sendparm & "&orderPrice=" & fncchardel((kakaku_Text(3).Text), ",")
			sendparm = sendparm & "&executionType=FILL_AND_STORE"
		Else
			sendparm = sendparm & "&triggerPrice=" & fncchardel((marketOrderPrice_Text.Text), ",")
			sendparm = sendparm & "&priceType=MARKET"
			sendparm = sendparm & "&orderPrice="
			sendparm = sendparm & "&executionType=FILL_AND_KILL"
		End If
		
		' Unlike subNewOderFormSendParm3f, priceType here ignores marketOrderKbn_Option, so this
		' reset only affects expirationType and the combo shown to the user.
		If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (CStr(meigara_code.Text) = "1005" Or CStr(meigara_code.Text) = "1006") Then
			execCondCd_Combo.SelectedIndex = 0
		Else
		End If
		
		If execCondCd_Combo.SelectedIndex = 0 Then
			sendparm = sendparm & "&expirationType=DAY"
		ElseIf execCondCd_Combo.SelectedIndex = 1 Then 
			sendparm = sendparm & "&expirationType=WEEK"
		Else 
			sendparm = sendparm & "&expirationType=DAY"
		End If
		
		
		If OrderMarket_Combo.SelectedIndex = 0 Then
		Else
		End If
		
		sendparm = sendparm & "&orderType=LIMIT_ORDER"
	End Sub


    ''' <summary>
    ''' Chooses between two layouts. Codes 1007 and 1008 get the DealType, Amount and
    ''' TempPriceCondition keys. Every other code, whether Login4mobile is set or not, gets the
    ''' BuySell, Qty and FrontOrderType keys, built by identical code in two branches.
    ''' </summary>
    Private Sub subNewOderFormSendParm4f(ByVal inputdata As String)
        
        If CStr(meigara_code.Text) = "1007" Or CStr(meigara_code.Text) = "1008" Then
            
            If tradeType_Option(0).Checked Then
                sendparm = sendparm & "&DealType=2"
            Else
                sendparm = sendparm & "&DealType=1"
            End If
            
            sendparm = sendparm & "&Amount=" & fncchardel((orderValue_Text.Text), ",")
            
            ' Only indices 0 and 1 add price keys in this branch. Index 2 to 4, or no selection,
            ' sends no TempPriceCondition at all, since this branch has no reset and no fallback.
            If marketOrderKbn_Option(0).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then
                sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel((marketOrderPrice_Text.Text), ",")
                sendparm = sendparm & "&OtherTempPriceCondition=-1"
                sendparm = sendparm & "&Price99="
            ElseIf marketOrderKbn_Option(1).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then 
                sendparm = sendparm & "&TempPriceCondition=1"
                sendparm = sendparm & "&Price11="
                sendparm = sendparm & "&OtherTempPriceCondition=-1"
                sendparm = sendparm & "&Price99="
            Else
            End If
            
            ' Follows the same TimeLimit rule as subNewOderFormSendParm4: only index 1 calls
            ' fncGetLimit_in4 with 6.
            If execCondCd_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&TimeLimit=2"
                sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
            Else
                sendparm = sendparm & "&TimeLimit=1"
                sendparm = sendparm & "&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
            End If
            
            sendparm = sendparm & "&BuyKabuOption=0"
            
        ElseIf Login4mobile = True Then 
            
            If tradeType_Option(0).Checked Then
                sendparm = sendparm & "&BuySell=2"
            Else
                sendparm = sendparm & "&BuySell=1"
            End If
            
            ' The reset must come before the FrontOrderType check. For 1005 and 1006 it turns
            ' index 2 to 4 into 0, so a FrontOrderType is sent; for other codes those indices send
            ' none.
            If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (CStr(meigara_code.Text) = "1005" Or CStr(meigara_code.Text) = "1006") Then
                execCondCd_Combo.SelectedIndex = 0
            Else
            End If
            
            sendparm = sendparm & "&Qty=" & fncchardel((orderValue_Text.Text), ",")
            
            If marketOrderKbn_Option(0).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then
                sendparm = sendparm & "&FrontOrderType=20&sashineConditions.Price=" & fncchardel((marketOrderPrice_Text.Text), ",")
            ElseIf marketOrderKbn_Option(1).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then 
                sendparm = sendparm & "&FrontOrderType=120"
            Else
            End If
            
            ' The TimeInForce key name switches with the order kind. A limit order uses the
            ' sashineConditions prefix with 3, and a market order uses the moConditions prefix
            ' with 2.
            If marketOrderKbn_Option(0).Checked Then
                sendparm = sendparm & "&sashineConditions.TimeInForce=3"
            Else
                sendparm = sendparm & "&moConditions.TimeInForce=2"
            End If
            
            ' Here only index 0 sends EffectiveDayIsSpecified=2 with fncGetLimit_in4 called with
            ' 1. Every other index, not just 1, sends 1 with 6, unlike the TimeLimit rule in the
            ' 1007 and 1008 branch.
            If execCondCd_Combo.SelectedIndex = 0 Then
                sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2"
                sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
            Else
                sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1"
                sendparm = sendparm & "&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
            End If
            
            ' Index 0 of OrderMarket_Combo sends selectedMarket=23. Any other index, including no
            ' selection, sends 24.
            If OrderMarket_Combo.SelectedIndex = 0 Then
                sendparm = sendparm & "&selectedMarket=23"
            Else
                sendparm = sendparm & "&selectedMarket=24"
            End If
            
            sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
            
        Else 
            
            ' Mirrors the Login4mobile branch line for line, so a change to one must be repeated
            ' in the other to keep both paths sending the same pairs.
            If tradeType_Option(0).Checked Then
                sendparm = sendparm & "&BuySell=2"
            Else
                sendparm = sendparm & "&BuySell=1"
            End If
            
            If (execCondCd_Combo.SelectedIndex = 2 Or execCondCd_Combo.SelectedIndex = 3 Or execCondCd_Combo.SelectedIndex = 4) And (CStr(meigara_code.Text) = "1005" Or CStr(meigara_code.Text) = "1006") Then
                execCondCd_Combo.SelectedIndex = 0
            Else
            End If
            
            sendparm = sendparm & "&Qty=" & fncchardel((orderValue_Text.Text), ",")
            
            If marketOrderKbn_Option(0).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then
                sendparm = sendparm & "&FrontOrderType=20&sashineConditions.Price=" & fncchardel((marketOrderPrice_Text.Text), ",")
            ElseIf marketOrderKbn_Option(1).Checked And (execCondCd_Combo.SelectedIndex = 0 Or execCondCd_Combo.SelectedIndex = 1) Then 
                sendparm = sendparm & "&FrontOrderType=120"
            Else
            End If
            
            If marketOrderKbn_Option(0).Checked Then
                sendparm = sendparm & "&sashineConditions.TimeInForce=3"
            Else
                sendparm = sendparm & "&moConditions.TimeInForce=2"
            End If
            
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
            
        End If
    End Sub
End Class
