' Fills the second order panel of deal_Form for closing or selling an existing position, from a
' raw response string passed in as inputdata. Each variant runs the same sequence. It stores the
' response and re-enables the deal controls, then fills the code and name and sets the market,
' maturity and order-date controls. It then builds the trade-type label, fills the price boxes and
' price ladder, and finally enables or disables the order inputs. Values are pulled out through
' fncGetSendParm, which reads the names placed in parm(1..parmcount) and returns matches in
' outvalue. The panel mode comes from Deal2_Option: index 0 is a cash sale, index 1 a margin
' buy/sell close, and anything else a delivery-type close.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Index into Positionlist of the clicked position, used only by position_order_form_Change4 to
	''' read maturity, open date, trade type and quantities.
	''' </summary>
	Dim PositionlistClickIndex As Integer
	
	''' <summary>
	''' Number of names in parm that fncGetSendParm should look up; every call here sets it to 1
	''' after writing parm(1), and the result is read from outvalue(1).
	''' </summary>
	Dim parmcount As Short
	
	Dim Positionlist() As positionlisttype
	
	''' <summary>
	''' Repayment entries read from the 1-based range 1..Positionrepaycount; the count comes from
	''' the fncGetMgnPositionrepay* call that fills them.
	''' </summary>
	Dim Positionrepay() As positionrepaytype
	Dim Positionrepaycount As Short
	
	''' <summary>
	''' Last response text handed to a Change routine, stored before any parsing so other handlers
	''' can reread the same data.
	''' </summary>
	Dim PositionOrderFormResponseText As String
	
	''' <summary>
	''' Set to 3 for a 現引 close and 1 for a 現渡 close; left untouched by the other modes, so it keeps
	''' the previous value.
	''' </summary>
	Dim ReceiptDeliverytradeType As Short
	
	''' <summary>
	''' Code shown by position_order_form_Change4, which takes it from this field rather than
	''' parsing it from the response.
	''' </summary>
	Dim PositionOrderMeigaracode As String
	
	Public WithEvents Deal2_Option As VB6.RadioButtonArray
	Public WithEvents Futures2_Option As VB6.RadioButtonArray
	Public WithEvents Label1 As VB6.LabelArray
	Public WithEvents accountCd2_Option As VB6.RadioButtonArray
	Public WithEvents kai2_Text As VB6.TextBoxArray
	Public WithEvents kakaku2_Text As VB6.TextBoxArray
	Public WithEvents kehaine2_Text As VB6.TextBoxArray
	Public WithEvents marketCd2_Option As VB6.RadioButtonArray
	Public WithEvents marketOrderKbn2_Option As VB6.RadioButtonArray
	Public WithEvents mgnMaturityCd2_Option As VB6.RadioButtonArray
	
	
	''' <summary>
	''' Futures close variant: the futures, maturity and account options are all locked, and the
	''' order quantity is fixed to Value and made read-only.
	''' </summary>
	Private Sub position_order_form_Change2f(ByRef inputdata As String, ByRef Value As String, ByRef meigaracode As String, ByRef OderDay2ComboListIndex As Short)
		'2f現引成可
		'IDL2cllm03
		Dim token_rtn(100) As String
		Dim listindex As Short
		Dim tokencount As Short
		Dim bizDate, contDeskof, contDeskOrd, coveringDeposit, kyoKisitionTotal, ordAccptSuu, ordAccptTotalSuu As String
		Dim comment4, spcalCmmnt, orderPrice, limitPrice As String
		
		Dim kabuka(16) As String
		Dim kehaine(16) As String
		Dim kai(16) As String
		Dim tmp As String
		
		PositionOrderFormResponseText = inputdata
		
		' Must run first, because the lines below selectively disable controls that this call
		' turns back on.
		Call position_order_deal_enabletrue()
		
		meigara_code2.Text = meigaracode
		
		Futures2_Option(0).Enabled = False
		Futures2_Option(1).Enabled = False
		
		Futures2_Option(0).Checked = False
		Futures2_Option(1).Checked = False
		
		'制度信用有効無効
		mgnMaturityCd2_Option(0).Enabled = False
		mgnMaturityCd2_Option(1).Enabled = False
		accountCd2_Option(0).Enabled = False
		accountCd2_Option(1).Enabled = False
		mgnMaturityCd2_Option(0).Enabled = False
		mgnMaturityCd2_Option(1).Enabled = False
		
		OderDay2_Label.Visible = True
		OderDay2_Combo.Visible = True
		
		' Returns the entry count and fills Positionrepay from index 1, so combo item n-1 holds
		' Positionrepay(n).Orderday.
		Positionrepaycount = fncGetMgnPositionrepay2f(inputdata)
		
		OderDay2_Combo.Items.Clear()
		For listindex = 1 To Positionrepaycount
			OderDay2_Combo.Items.Add(Positionrepay(listindex).Orderday)
		Next 
		
		' -1 means no earlier selection to restore, so the first open date is chosen; any other
		' value re-selects the caller's previous index.
		If OderDay2ComboListIndex <> -1 Then
			OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
		Else
			OderDay2_Combo.SelectedIndex = 0
		End If
		
		parm(1) = "refundKbn"
		parmcount = 1
		
		tmp = fncGetSendParm(inputdata)
		
		' refundKbn "3" gives the sell-close label; every other value, including empty, gives the
		' buy-close label.
		If outvalue(1) = "3" Then
			tradeType2_Label.Text = "返済（売埋）"
		Else
			tradeType2_Label.Text = "返済（買埋）"
		End If
		
		stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"
		
		orderValue2_Text.Text = Value
		orderValue2_Text.ReadOnly = True
		
		bizDate = ""
		contDeskof = ""
		contDeskOrd = ""
		kyoKisitionTotal = ""
		spcalCmmnt = ""
		orderPrice = ""
		comment4 = ""
		ordAccptSuu = ""
		ordAccptTotalSuu = ""
		coveringDeposit = ""
		limitPrice = ""
		' All outputs are reset to empty first, so a field the parser does not find shows as blank
		' rather than keeping a previous value.
		Call subGetKabuka2f(inputdata, bizDate, contDeskof, contDeskOrd, kyoKisitionTotal, spcalCmmnt, orderPrice, comment4, ordAccptSuu, ordAccptTotalSuu, coveringDeposit, limitPrice, kabuka, kehaine, kai)
		
		' The month shown in the name is the second "/" token of comment4. For example, "X/6/Y"
		' yields 6, assuming token fills its array from index 1 as the loops elsewhere read it.
		Call token(comment4, "/", token_rtn, tokencount)
		
		' 1006, 1005 and 1009 each pick their own name prefix; any other code falls back to the
		' same prefix as 1005.
		If meigara_code2.Text = "1006" Then
			meigaramei2.Text = "日経２２５先物（" & token_rtn(2) & "月）"
		ElseIf meigara_code2.Text = "1005" Then 
			meigaramei2.Text = "日経２２５ミニ（" & token_rtn(2) & "月）"
		ElseIf meigara_code2.Text = "1009" Then 
			meigaramei2.Text = "東証マザーズ（" & token_rtn(2) & "月）"
		Else
			meigaramei2.Text = "日経２２５ミニ（" & token_rtn(2) & "月）"
		End If
		
		kakaku2_Text(0).Text = bizDate
		kakaku2_Text(1).Text = contDeskof
		kakaku2_Text(2).Text = contDeskOrd
		kakaku2_Text(3).Text = kyoKisitionTotal
		kakaku2_Text(4).Text = orderPrice
		' OLE colors are BGR. A positive value is drawn red (255), a negative one blue (&HFF0000),
		' and zero or non-numeric text uses the system window-text color (&H80000008).
		If IsNumeric(orderPrice) = True Then
			If CDec(orderPrice) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
			ElseIf CDec(orderPrice) = 0 Then 
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		kakaku2_Text(5).Text = spcalCmmnt
		
		' Only the centre of the ladder is used here: kabuka(5) and kehaine(5) go to row 7, and
		' kai(6) and kehaine(6) go to row 8.
		uri2_Text(7).Text = kabuka(5)
		kehaine2_Text(7).Text = kehaine(5)
		kai2_Text(8).Text = kai(6)
		kehaine2_Text(8).Text = kehaine(6)
		
		If comment4 = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【　" & comment4 & "　 】"
		End If
		
		tangen2_Label.Text = ordAccptTotalSuu & " 枚"
		marketOrderPrice2_Text.Enabled = True
		execCondCd_Combo.Enabled = True
		' Code 1009 shows its price range in points; all others show it in yen.
		If meigara_code2.Text = "1009" Then
			nehaba2_Label.Text = coveringDeposit & " pt ～　" & limitPrice & " pt"
		Else
			nehaba2_Label.Text = coveringDeposit & " 円 ～　" & limitPrice & " 円"
		End If
		
		
	End Sub
	
	 
	'現渡可
	Private Sub position_order_form_Change3(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short)
		
		Dim i As Integer
		
		Dim marketCd, msgTrnsKbn As String
		
		Dim auKabuKakakuValue, auKabuOrderSuryoValue, benDate, dscrNm, freeSpace, kabuKakakuValue, kahnaKabuKakakuValue, kashando, kubunLong, marketOrderFlgValue, mgnMaturityCdValue, orderCdValue, orderSuryoValue, orderWaitCashForm, orderWaitValue As String
		Dim stockOrderWaitSuryoValue, syuusyu, tdshTyka, tnkmTyka, tradeType, trnsAccountCd, wrnMsgFrag, zmnCory, zyouKnyuuSuryoValue As String
		Dim kahanekakakuTky(16), kahanekakakuTnkm(16), uriKabuKakaku(16) As String
		Dim token_meigara(100) As String
		Dim token_rtn() As String
		Dim stockDateSuryo As String
		Dim stockOrderSize As Short
		
		Dim hyouJiSuryoValue, mysGryKyuuKbn As String
		
		'保有現渡可
		PositionOrderFormResponseText = inputdata
		Call position_order_deal_enabletrue()
		stockDateSuryo = ""
		' This first call sets marketCd for every mode; the cash-sale branch below calls it again,
		' and the margin and delivery branch overwrites it from exchange_code.
		marketCd = fncGetMarketCd3(inputdata, stockDateSuryo)
		
		parm(1) = "stock_sec_code_mul"
		parmcount = 1
		auKabuKakakuValue = fncGetSendParm(inputdata)
		
		' The code is the first four characters of the stock_sec_code_mul value.
		meigara_code2.Text = Mid(outvalue(1), 1, 4)
		
		meigaramei2.Text = fncGetDscrNm3(inputdata)
		
		If Deal2_Option(0).Checked Then
			stockDateSuryo = ""
			marketCd = fncGetMarketCd3(inputdata, stockDateSuryo)
			
			marketCd2_Option(0).Enabled = False
			marketCd2_Option(1).Enabled = False
			marketCd2_Option(2).Enabled = False
			marketCd2_Option(3).Enabled = False
			
			' stockDateSuryo is a comma list of market tags where the holding can be sold. Each
			' listed tag enables its option, so "TKY,OTC" enables options 0 and 3 and leaves 1 and
			' 2 disabled.
			Call token(stockDateSuryo, ",", token_meigara, stockOrderSize)
			
			For i = 1 To stockOrderSize
				If token_meigara(i) = "TKY" Then
					marketCd2_Option(0).Enabled = True
				ElseIf token_meigara(i) = "NGY" Then 
					marketCd2_Option(1).Enabled = True
				ElseIf token_meigara(i) = "NDJ" Then 
					marketCd2_Option(2).Enabled = True
				ElseIf token_meigara(i) = "OTC" Then 
					marketCd2_Option(3).Enabled = True
				End If
			Next 
			
		Else
			parm(1) = "exchange_code"
			parmcount = 1
			marketCd = fncGetSendParm(inputdata)
			
			marketCd = outvalue(1)
			
			
			marketCd2_Option(0).Enabled = False
			marketCd2_Option(1).Enabled = False
			marketCd2_Option(2).Enabled = False
			marketCd2_Option(3).Enabled = False
		End If
		
		
		' Maps the chosen tag to its option; an unknown or empty tag checks option 0.
		If marketCd = "TKY" Then
			marketCd2_Option(0).Checked = True
		ElseIf marketCd = "NGY" Then 
			marketCd2_Option(1).Checked = True
		ElseIf marketCd = "NDJ" Then 
			marketCd2_Option(2).Checked = True
		ElseIf marketCd = "OTC" Then 
			marketCd2_Option(3).Checked = True
		Else
			marketCd2_Option(0).Checked = True
		End If
		
		If Deal2_Option(0).Checked Then
			'制度信用有効無効
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			
			mgnMaturityCd2_Option(0).Checked = False
			mgnMaturityCd2_Option(1).Checked = False
			
			OderDay2_Label.Visible = False
			OderDay2_Combo.Visible = False
			
			tradeType2_Label.Text = "現物売り"
			stockorderWaitValue2_Label.Text = "保有，執行中株数："
			
			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = False
		ElseIf Deal2_Option(1).Checked Then 
			
			'制度信用有効無効
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			parm(1) = "payment_limit"
			parmcount = 1
			auKabuKakakuValue = fncGetSendParm(inputdata)
			
			' payment_limit "6" checks maturity option 0, and any other value checks option 1;
			' both stay disabled, so they only display the value.
			If outvalue(1) = "6" Then
				mgnMaturityCd2_Option(0).Checked = True
			Else
				mgnMaturityCd2_Option(1).Checked = True
			End If
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True
			
			
			Positionrepaycount = fncGetMgnPositionrepay3(inputdata)
			
			OderDay2_Combo.Items.Clear()
			For i = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(i).Orderday)
			Next 
			' An extra "全建日" (all open dates) item is appended after the dates. With 3 dates the
			' items are indexes 0-2 plus 3 for it, and the default SelectedIndex =
			' Positionrepaycount = 3 selects it.
			OderDay2_Combo.Items.Add("全建日")
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = Positionrepaycount
			End If
			
			
			
			
			auKabuKakakuValue = fncGetTradeType3(inputdata)
			' The label changes only on an exact match; any other return leaves the previous
			' trade-type text in place.
			If auKabuKakakuValue = "売り返済" Then
                tradeType2_Label.Text = "返済（売埋）"
			ElseIf auKabuKakakuValue = "買い返済" Then 
                tradeType2_Label.Text = "返済（買埋）"
			End If
			
			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"
			
			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True
		Else
			'制度信用有効無効
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			parm(1) = "payment_limit"
			parmcount = 1
			auKabuKakakuValue = fncGetSendParm(inputdata)
			
			If outvalue(1) = "6" Then
				mgnMaturityCd2_Option(0).Checked = True
			Else
				mgnMaturityCd2_Option(1).Checked = True
			End If
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True
			
			' Delivery close has no all-dates entry, so the default selection is the first date,
			' index 0.
			Positionrepaycount = fncGetMgnPositionrepay32(inputdata)
			
			OderDay2_Combo.Items.Clear()
			For i = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(i).Orderday)
			Next 
			
			
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = 0
			End If
			
			
			
			
			auKabuKakakuValue = fncGetTradeType3(inputdata)
			' 現引 sets ReceiptDeliverytradeType to 3 and 現渡 sets it to 1; the label and the flag
			' change together.
			If auKabuKakakuValue = "現引" Then
                tradeType2_Label.Text = "返済（現引）"
                ReceiptDeliverytradeType = 3
			ElseIf auKabuKakakuValue = "現渡" Then 
                tradeType2_Label.Text = "返済（現渡）"
                ReceiptDeliverytradeType = 1
			End If
			
			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"
			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True
		End If
		
		benDate = ""
		auKabuOrderSuryoValue = ""
		kabuKakakuValue = ""
		zmnCory = ""
		kashando = ""
		kahnaKabuKakakuValue = ""
		dscrNm = ""
		mgnMaturityCdValue = ""
		stockOrderWaitSuryoValue = ""
		tdshTyka = ""
		tnkmTyka = ""
		' Reset to empty before the call so missing fields display blank; kahnaKabuKakakuValue
		' becomes box 4, with the same sign coloring as the other variants.
		Call subGetKabuka3(inputdata, benDate, auKabuOrderSuryoValue, kabuKakakuValue, zmnCory, kashando, kahnaKabuKakakuValue, dscrNm, mgnMaturityCdValue, stockOrderWaitSuryoValue, tdshTyka, tnkmTyka)
		
		kakaku2_Text(0).Text = benDate
		kakaku2_Text(1).Text = auKabuOrderSuryoValue
		kakaku2_Text(2).Text = kabuKakakuValue
		kakaku2_Text(3).Text = zmnCory
		kakaku2_Text(4).Text = kahnaKabuKakakuValue
		If IsNumeric(kahnaKabuKakakuValue) = True Then
			If CDec(kahnaKabuKakakuValue) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
			ElseIf CDec(kahnaKabuKakakuValue) = 0 Then 
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		kakaku2_Text(5).Text = kashando
		
		Call subGetKehaine3(inputdata, kahanekakakuTky, kahanekakakuTnkm, uriKabuKakaku)
		
		' Bottom-aligns a short ladder. Entries 1-15 of kahanekakakuTky are counted as non-empty.
		' When fewer than 8 are filled, the writes start 8 - count rows down. For example, 5
		' filled gives a shift of 3, so entries 1-13 go to rows 3-15.
		Dim tmp_use3 As Integer
		tmp_use3 = 0
		For i = 1 To 15
			If kahanekakakuTky(i) <> "" Then
				tmp_use3 = tmp_use3 + 1
			End If
		Next 
		If tmp_use3 < 8 Then
			tmp_use3 = 8 - tmp_use3
		Else
			tmp_use3 = 0
		End If
		
		' Rows above the shift are not written, so they keep whatever text an earlier call left
		' there. With a shift of 0, entries 1-16 map to rows 0-15.
		For i = 1 To 16 - tmp_use3
			uri2_Text(i - 1 + tmp_use3).Text = kahanekakakuTky(i)
			kehaine2_Text(i - 1 + tmp_use3).Text = kahanekakakuTnkm(i)
			kai2_Text(i - 1 + tmp_use3).Text = uriKabuKakaku(i)
		Next 
		
		If dscrNm = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & dscrNm & " 】"
		End If
		
		tangen2_Label.Text = stockOrderWaitSuryoValue & " 株"
		
		' Cash sale: market-order options, price entry, account options and execution condition
		' are enabled, and held and pending share counts come from subGetStockValue3.
		If Deal2_Option(0).Checked Then
			marketOrderKbn2_Option(0).Enabled = True
			marketOrderKbn2_Option(1).Enabled = True
			marketOrderPrice2_Text.Enabled = True
			
			accountCd2_Option(0).Enabled = True
			accountCd2_Option(1).Enabled = True
			' The account option mirrors accountCd2_Combo: index 0 checks option 0, and any other
			' index, including -1, checks option 1.
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			
			
			orderSuryoValue = ""
			orderWaitValue = ""
			Call subGetStockValue3(inputdata, orderSuryoValue, orderWaitValue)
			
			stockValue2_Label.Text = orderSuryoValue & " 株"
			orderWaitValue2_Label.Text = orderWaitValue & " 株"
			nehaba2_Label.Text = tdshTyka & " 円 ～　" & tnkmTyka & " 円"
			
			execCondCd2_Combo.Enabled = True
		ElseIf Deal2_Option(1).Checked Then 
			
			marketOrderKbn2_Option(0).Enabled = True
			marketOrderKbn2_Option(1).Enabled = True
			marketOrderPrice2_Text.Enabled = True
			
			' Margin close keeps the account options disabled but still checks one from the combo,
			' so the current account is displayed.
			accountCd2_Option(0).Enabled = False
			accountCd2_Option(1).Enabled = False
			
			
			
			
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			nehaba2_Label.Text = tdshTyka & " 円 ～　" & tnkmTyka & " 円"
			
			execCondCd2_Combo.Enabled = True
		Else
			
			' Delivery close has no price: the range is blanked and the market-order, price and
			' execution-condition inputs are disabled, while the account options stay selectable.
			nehaba2_Label.Text = ""
			
			
			accountCd2_Option(0).Enabled = True
			accountCd2_Option(1).Enabled = True
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			marketOrderKbn2_Option(0).Enabled = False
			marketOrderKbn2_Option(1).Enabled = False
			marketOrderPrice2_Text.Enabled = False
			
			execCondCd2_Combo.Enabled = False
		End If
		
		
	End Sub
	
	'2f現引成済以外
	Private Sub position_order_form_Change4(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short)
		
		Dim i As Integer
		
		Dim marketCd, msgTrnsKbn As String
		
		Dim auKabuKakakuValue, auKabuOrderSuryoValue, benDate, dscrNm, freeSpace, kabuKakakuValue, kahnaKabuKakakuValue, kashando, kubunLong, marketOrderFlgValue, mgnMaturityCdValue, orderCdValue, orderSuryoValue, orderWaitCashForm, orderWaitValue As String
		Dim stockOrderWaitSuryoValue, syuusyu, tdshTyka, tnkmTyka, tradeType, trnsAccountCd, wrnMsgFrag, zmnCory, zyouKnyuuSuryoValue As String
		Dim kahanekakakuTky(16), kahanekakakuTnkm(16), uriKabuKakaku(16) As String
		Dim token_meigara(100) As String
		Dim stockDateSuryo As String
		Dim stockOrderSize As Short
		
		Dim hyouJiSuryoValue, mysGryKyuuKbn As String
		
		'保有現渡可
		PositionOrderFormResponseText = inputdata
		Call position_order_deal_enabletrue()
		
		meigara_code2.Text = PositionOrderMeigaracode
		
		meigaramei2.Text = fncGetDscrNm4(inputdata)
		
		If Deal2_Option(0).Checked Then
			stockDateSuryo = ""
			' Markets here are numeric codes ("1", "2", "4", "16") mapped to the same four options
			' as the tags in position_order_form_Change3.
			marketCd = fncGetMarketCd4(inputdata, stockDateSuryo)
			
			marketCd2_Option(0).Enabled = False
			marketCd2_Option(1).Enabled = False
			marketCd2_Option(2).Enabled = False
			marketCd2_Option(3).Enabled = False
			
			Call token(stockDateSuryo, ",", token_meigara, stockOrderSize)
			
			For i = 1 To stockOrderSize
				' Each listed code enables its option, so "1,16" enables options 0 and 3; codes
				' outside the four leave every option disabled.
				If token_meigara(i) = "1" Then
					marketCd2_Option(0).Enabled = True
				ElseIf token_meigara(i) = "2" Then 
					marketCd2_Option(1).Enabled = True
				ElseIf token_meigara(i) = "4" Then 
					marketCd2_Option(2).Enabled = True
				ElseIf token_meigara(i) = "16" Then 
					marketCd2_Option(3).Enabled = True
				End If
			Next 
		Else
			marketCd = fncGetDscrMt4(inputdata)
			marketCd2_Option(0).Enabled = False
			marketCd2_Option(1).Enabled = False
			marketCd2_Option(2).Enabled = False
			marketCd2_Option(3).Enabled = False
		End If
		
		' An unmatched or empty code checks option 0.
		If marketCd = "1" Then
			marketCd2_Option(0).Checked = True
		ElseIf marketCd = "2" Then 
			marketCd2_Option(1).Checked = True
		ElseIf marketCd = "4" Then 
			marketCd2_Option(2).Checked = True
		ElseIf marketCd = "16" Then 
			marketCd2_Option(3).Checked = True
		Else
			marketCd2_Option(0).Checked = True
		End If
		
		If Deal2_Option(0).Checked Then
			
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			mgnMaturityCd2_Option(0).Checked = False
			mgnMaturityCd2_Option(1).Checked = False
			
			OderDay2_Label.Visible = False
			OderDay2_Combo.Visible = False
			
			tradeType2_Label.Text = "現物売り"
			stockorderWaitValue2_Label.Text = "保有，執行中株数："
			
			' Unlike position_order_form_Change3, ReadOnly is not set in this method, so the
			' quantity box keeps whatever read-only state it already had.
			orderValue2_Text.Text = Value
		ElseIf Deal2_Option(1).Checked Then 
			'制度信用有効無効
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			
			' Only the exact text "制度信用" checks option 0; every other maturity text checks option
			' 1.
			If Positionlist(PositionlistClickIndex).MaturityCd = "制度信用" Then
				mgnMaturityCd2_Option(0).Checked = True
			Else
				mgnMaturityCd2_Option(1).Checked = True
			End If
			
			OderDay2_Label.Visible = True
			' The combo is hidden and the single open date of the clicked row is shown in the
			' label instead, so this variant always closes one specific position.
			OderDay2_Combo.Visible = False
			OderDay2_Label.Text = "建日：" & Positionlist(PositionlistClickIndex).getyyyymmdd
			' The label changes only when the row's trade type matches one of the two close
			' strings; otherwise it keeps its previous text.
			If Positionlist(PositionlistClickIndex).tradeType = "返済（売埋）" Then
				tradeType2_Label.Text = "返済（売埋）"
			ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（買埋）" Then 
				tradeType2_Label.Text = "返済（買埋）"
			End If
			
			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"
			
			orderValue2_Text.Text = Value
		Else
			'制度信用有効無効
			mgnMaturityCd2_Option(0).Enabled = False
			mgnMaturityCd2_Option(1).Enabled = False
			
			If Positionlist(PositionlistClickIndex).MaturityCd = "制度信用" Then
				mgnMaturityCd2_Option(0).Checked = True
			Else
				mgnMaturityCd2_Option(1).Checked = True
			End If
			
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = False
			OderDay2_Label.Text = "建日：" & Positionlist(PositionlistClickIndex).getyyyymmdd
			' ReceiptDeliverytradeType is set only on a match: 3 for 現引 and 1 for 現渡.
			If Positionlist(PositionlistClickIndex).tradeType = "返済（現引）" Then
                tradeType2_Label.Text = "返済（現引）"
                ReceiptDeliverytradeType = 3
			ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（現渡）" Then 
                tradeType2_Label.Text = "返済（現渡）"
                ReceiptDeliverytradeType = 1
			End If
			
			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"
			orderValue2_Text.Text = Value
		End If
		Dim bizDate, contDeskof, contDeskOrd, coveringDeposit, kyoKisitionTotal, spcalCmmnt, zmnCory2 As String
		Dim comment4, spcalCmmnt2 As String
		
		Dim kabuka(16) As String
		Dim kehaine(16) As String
		Dim kai(16) As String
		
		bizDate = ""
		contDeskof = ""
		contDeskOrd = ""
		coveringDeposit = ""
		spcalCmmnt = ""
		zmnCory2 = ""
		spcalCmmnt2 = ""
		kyoKisitionTotal = ""
		comment4 = ""
		tdshTyka = ""
		tnkmTyka = ""
		' The code is passed in, unlike subGetKabuka3. All outputs start empty, so unfound fields
		' show blank; zmnCory2 goes to box 4 with the same sign coloring.
		Call subGetKabuka4(inputdata, meigara_code2.Text, bizDate, contDeskof, contDeskOrd, coveringDeposit, spcalCmmnt, zmnCory2, spcalCmmnt2, kyoKisitionTotal, comment4, tdshTyka, tnkmTyka)
		
		kakaku2_Text(0).Text = bizDate
		kakaku2_Text(1).Text = contDeskof
		kakaku2_Text(2).Text = contDeskOrd
		kakaku2_Text(3).Text = coveringDeposit
		kakaku2_Text(4).Text = zmnCory2
		If IsNumeric(zmnCory2) = True Then
			If CDec(zmnCory2) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
			ElseIf CDec(zmnCory2) = 0 Then 
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If
		kakaku2_Text(5).Text = spcalCmmnt
		
		Call subGetKehaine4(inputdata, kabuka, kehaine, kai)
		
		' Same bottom alignment as position_order_form_Change3, counting non-empty kabuka(1..15).
		' For example, 10 filled gives a shift of 0, and 2 filled gives a shift of 6, with rows
		' 6-15 written.
		Dim kabuka_use As Integer
		kabuka_use = 0
		For i = 1 To 15
			If kabuka(i) <> "" Then
				kabuka_use = kabuka_use + 1
			End If
		Next 
		If kabuka_use < 8 Then
			kabuka_use = 8 - kabuka_use
		Else
			kabuka_use = 0
		End If
		
		For i = 1 To 16 - kabuka_use
			uri2_Text(i - 1 + kabuka_use).Text = kabuka(i)
			kehaine2_Text(i - 1 + kabuka_use).Text = kehaine(i)
			kai2_Text(i - 1 + kabuka_use).Text = kai(i)
		Next 
		
		
		If spcalCmmnt2 = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & spcalCmmnt2 & " 】"
		End If
		
		' The lot size is not parsed in this variant, so a fixed placeholder is shown.
		tangen2_Label.Text = "－－ 株"
		
		If Deal2_Option(0).Checked Then
			marketOrderKbn2_Option(0).Enabled = True
			marketOrderKbn2_Option(1).Enabled = True
			marketOrderPrice2_Text.Enabled = True
			
			accountCd2_Option(0).Enabled = True
			accountCd2_Option(1).Enabled = True
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			' Quantities shown come from the clicked row, not from the response, in all three
			' modes.
			stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & " 株"
			orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & " 株"
			nehaba2_Label.Text = tdshTyka & " 円 ～　" & tnkmTyka & " 円"
			
			execCondCd2_Combo.Enabled = True
		ElseIf Deal2_Option(1).Checked Then 
			marketOrderKbn2_Option(0).Enabled = True
			marketOrderKbn2_Option(1).Enabled = True
			marketOrderPrice2_Text.Enabled = True
			
			
			accountCd2_Option(0).Enabled = False
			accountCd2_Option(1).Enabled = False
			
			
			
			
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & " 株"
			orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & " 株"
			nehaba2_Label.Text = tdshTyka & " 円 ～　" & tnkmTyka & " 円"
			execCondCd2_Combo.Enabled = True
		Else
			
			nehaba2_Label.Text = ""
			accountCd2_Option(0).Enabled = True
			accountCd2_Option(1).Enabled = True
			If accountCd2_Combo.SelectedIndex = 0 Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
			stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & " 株"
			orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & " 株"
			
			marketOrderKbn2_Option(0).Enabled = False
			marketOrderKbn2_Option(1).Enabled = False
			marketOrderPrice2_Text.Enabled = False
			
			execCondCd2_Combo.Enabled = False
		End If
		
		' Runs after every mode, setting the unit text of Label1(26) to yen.
		Label1(26).Text = "円"
		
	End Sub
End Class
