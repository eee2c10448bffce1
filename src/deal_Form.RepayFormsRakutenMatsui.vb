' Fills the position-repayment order panel of the deal form from a server response string, using
' three variants: a margin/cash stock layout, a second stock layout with different field keys, and
' a futures layout. Each variant stores the response, resets controls through
' position_order_deal_enabletrue, then fills the issue, market, trade type, repayment dates, price
' summary, board and account controls. Most fields are read by putting a key in parm(1), setting
' parmcount to 1, calling fncGetSendParm and reading outvalue(1), so these shared arrays must be
' set right before each call. The futures variant takes its issue data from the clicked
' Positionlist row and parses price and board data from two separate input strings.
Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Value is copied into the order-quantity box, and OderDay2ComboListIndex is -1 on first
	''' display or a previously chosen date index on redisplay. A value other than -1 restores that
	''' date and leaves the account options untouched. Which branch runs depends on Deal2_Option
	''' being already checked before the call: option 0 is a cash sale, option 1 is a margin
	''' repayment, and anything else is receipt or delivery.
	''' </summary>
	Private Sub position_order_form_Change(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short)
		'現物、信用の使い分けをする
		'信用返済もする
		'inputdata 取得データ
		'Value  転記していく数値
		Dim marketcd As Short
		Dim marketstring As String
		Dim obj() As String
		ReDim obj(100)
		Dim i, j As Integer
		Dim sences As Short
		Dim tttt As String

		' Keeps the raw response in a form-level field so other form code can read it again after
		' this method returns.
		PositionOrderFormResponseText = inputdata

		' Runs before any control is configured, so every Enabled, Checked or Visible setting
		' below overrides what it leaves behind.
		position_order_deal_enabletrue()

		'銘柄コード
		marketstring = ""
		' Returns the primary market code and, through marketstring, a comma-separated list of the
		' market codes the issue trades on.
		marketcd = fncGetMarketCd(inputdata, marketstring)

		' Each field is read in the same order of steps: set the key, set parmcount to 1, call
		' fncGetSendParm, then read outvalue(1) before the next read overwrites it.
		parm(1) = "dscrCd"
		parmcount = 1
		tttt = fncGetSendParm(inputdata)
		meigara_code2.Text = outvalue(1)

		parm(1) = "dscrNm"
		parmcount = 1
		tttt = fncGetSendParm(inputdata)
		meigaramei2.Text = outvalue(1)

		'市場
		marketCd2_Option.Item(0).Enabled = False
		marketCd2_Option.Item(1).Enabled = False
		marketCd2_Option.Item(2).Enabled = False
		marketCd2_Option.Item(3).Enabled = False
		' All four market options were just disabled, so the checked option only shows the market
		' and cannot be changed unless the loop below re-enables it. An unrecognised code falls
		' back to option 0.
		Select Case marketcd
			Case 1 '東証1部
				marketCd2_Option.Item(0).Checked = True
			Case 2 '東証2部
				marketCd2_Option.Item(1).Checked = True
			Case 5 '名証2部
				marketCd2_Option.Item(2).Checked = True
			Case 9 'JASDAQ
				marketCd2_Option.Item(3).Checked = True
			Case Else
				marketCd2_Option.Item(0).Checked = True
		End Select
		' Splits the market list into obj(1..sences). Only the codes 1, 2, 5 and 9 re-enable an
		' option, so "1,9" enables options 0 and 3, and any other code is ignored.
		Call token(marketstring, ",", obj, sences)
		For i = 1 To sences
			Select Case obj(i)
				Case "1" '東証1部
					marketCd2_Option.Item(0).Enabled = True
				Case "2" '東証2部
					marketCd2_Option.Item(1).Enabled = True
				Case "5" '名証2部
					marketCd2_Option.Item(2).Enabled = True
				Case "9" 'JASDAQ
					marketCd2_Option.Item(3).Enabled = True
				Case Else

			End Select
		Next

		'売買　現物、信用、先物判別
		If Deal2_Option(0).Checked = True Then '現物のとき現物売り

			' Both maturity options are cleared as well as disabled, so no margin maturity is left
			' selected from an earlier margin display.
			mgnMaturityCd2_Option.Item(0).Enabled = False 'ここでは、現物だけの処理だから 信用期日を先に選択不可にしてから
			mgnMaturityCd2_Option.Item(1).Enabled = False

			mgnMaturityCd2_Option(0).Checked = False
			mgnMaturityCd2_Option(1).Checked = False

			'返済日の選択を使用不可にする
			OderDay2_Label.Visible = False
			OderDay2_Combo.Visible = False

			tradeType2_Label.Text = "現物売り"

			stockorderWaitValue2_Label.Text = "保有，執行中株数："

			' For a cash sale the quantity stays editable. Both repayment branches below make it
			' read-only.
			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = False

		ElseIf Deal2_Option(1).Checked = True Then '信用の時 返済の時

			mgnMaturityCd2_Option.Item(0).Enabled = False
			mgnMaturityCd2_Option.Item(1).Enabled = False

			'信用区分
			parm(1) = "marginType"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			' A margin type of "0" selects maturity option 0, and any other value, including an
			' empty one, selects option 1.
			If outvalue(1) = "0" Then
				mgnMaturityCd2_Option.Item(0).Checked = True
			Else
				mgnMaturityCd2_Option.Item(1).Checked = True
			End If

			'返済日の情報を集め、コンボに表示する
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True

			' Fills Positionrepay(1..count) with the open positions and returns the count that
			' drives the date list.
			Positionrepaycount = fncGetMgnPositionrepay(inputdata)

			OderDay2_Combo.Items.Clear()

			For j = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(j).Orderday)
			Next

			' The all-dates entry always lands at index Positionrepaycount. With 3 dates, items 0
			' to 2 are dates and item 3 is this entry, which is also the default selection below.
			OderDay2_Combo.Items.Add("全建日")

			' Restoring the earlier index keeps the user's date choice when the panel is rebuilt,
			' instead of falling back to the default.
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = Positionrepaycount
			End If

			'返済の売り買いの区別
			parm(1) = "tradeType"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			' A trade type of "3" marks a buy-to-close, and every other value is shown as
			' sell-to-close.
			If outvalue(1) = "3" Then
				tradeType2_Label.Text = "返済（買埋）"
			Else
				tradeType2_Label.Text = "返済（売埋）"
			End If

			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"

			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True

		Else '現引、現渡の時

			mgnMaturityCd2_Option.Item(0).Enabled = False
			mgnMaturityCd2_Option.Item(1).Enabled = False

			parm(1) = "marginType"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			If outvalue(1) = "0" Then
				mgnMaturityCd2_Option.Item(0).Checked = True
			Else
				mgnMaturityCd2_Option.Item(1).Checked = True
			End If

			'返済日の選択を使用可にする
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True

			Positionrepaycount = fncGetMgnPositionrepay(inputdata)

			OderDay2_Combo.Items.Clear()

			For j = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(j).Orderday)
			Next

			OderDay2_Combo.Items.Add("全建日")

			'2011.11.26 新規で継続的に画面を作っていくようにしないと、タイムアウトのときに、初期の表示に戻る
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = Positionrepaycount
			End If

			'返済の売り買いの区別
			parm(1) = "tradeType"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			' The numeric trade type is stored in a form-level field alongside the label, so later
			' order code can tell receipt (3) from delivery (1) without parsing the label text.
			If outvalue(1) = "3" Then
				tradeType2_Label.Text = "返済（現引）"
				ReceiptDeliverytradeType = 3
			Else
				tradeType2_Label.Text = "返済（現渡）"
				ReceiptDeliverytradeType = 1
			End If

			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"

			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True

		End If

		'株価四本値
		Dim kabuka_zenjituowari As String
		Dim kabuka_zenjituowase As String
		Dim kabuka_zenjituhajime As String
		Dim kabuka_zenjituowari2a As String
		Dim kabuka_zenzituhikene As String
		Dim kabuka_zenzituhikeritu As String
		Dim meigarakubunstr As String
		Dim tangen As String
		Dim nehaba As String
		Dim kabutaU As String
		Dim kabutaS As String

		kabuka_zenjituowari = ""
		kabuka_zenjituowase = ""
		kabuka_zenjituhajime = ""
		kabuka_zenjituowari2a = ""
		kabuka_zenzituhikene = ""
		kabuka_zenzituhikeritu = ""
		meigarakubunstr = ""

		tangen = ""

		nehaba = ""
		kabutaU = ""
		kabutaS = ""

		' Fills the price summary, the notice text, the unit size (tangen), the price range bounds
		' (nehaba and kabutaS) and kabutaU through ByRef arguments. Note that the change rate is
		' passed before the change amount.
		Call subGetKabuka(inputdata, kabuka_zenjituowari, kabuka_zenjituowase, kabuka_zenjituhajime, kabuka_zenjituowari2a, kabuka_zenzituhikeritu, kabuka_zenzituhikene, meigarakubunstr, kabutaU, tangen, nehaba, kabutaS)
		kakaku2_Text(0).Text = kabuka_zenjituowari
		kakaku2_Text(1).Text = kabuka_zenjituowase
		kakaku2_Text(2).Text = kabuka_zenjituhajime
		kakaku2_Text(3).Text = kabuka_zenjituowari2a
		kakaku2_Text(4).Text = kabuka_zenzituhikene

		' The change amount is coloured by its sign: positive and negative each get their own
		' colour, while zero and non-numeric text share one colour. The IsNumeric check keeps CDec
		' from failing on empty or text values.
		If IsNumeric(kabuka_zenzituhikene) = True Then
			If CDec(kabuka_zenzituhikene) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
			ElseIf CDec(kabuka_zenzituhikene) = 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If

		kakaku2_Text(5).Text = kabuka_zenzituhikeritu

		'板の値
		Dim itaVU(16) As String
		Dim itaVS(16) As String
		Dim itaK(16) As String

		Call subGetKehaine(inputdata, itaK, itaVS, itaVU)
		'気配一覧の、最新をとりだすための処理

		j = 0
		' Counts the non-empty prices in slots 1 to 15 only; slot 16 does not affect the shift.
		For i = 1 To 15
			If itaK(i) <> "" Then
				j = j + 1
			Else
			End If
		Next
		' Fewer than eight prices means a short book, so it is shifted to start at slot 8 minus
		' the count. Example: 5 prices gives j = 3, so itaK(1..13) land in slots 3 to 15, and
		' slots 0 to 2 are cleared.
		If j < 8 Then
			j = 8 - j
		Else
			j = 0
		End If
		For i = 0 To j - 1
			uri2_Text(i).Text = ""
			kehaine2_Text(i).Text = ""
			kai2_Text(i).Text = ""
		Next
		' When j is 0, all of itaK(1..16) fill rows 0 to 15; index 16 is valid because the arrays
		' are declared with an upper bound of 16.
		For i = 1 To 16 - j
			uri2_Text(i - 1 + j).Text = itaK(i)
			kehaine2_Text(i - 1 + j).Text = itaVS(i)
			kai2_Text(i - 1 + j).Text = itaVU(i)
		Next

		'売買条件の見出しの部分に、銘柄に関するお知らせ　を表示
		If meigarakubunstr = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & meigarakubunstr & " 】"
		End If

		tangen2_Label.Text = tangen & " 株"

		'口座区分
		parm(1) = "accountCd"
		parmcount = 1
		tttt = fncGetSendParm(inputdata)

		accountCd2_Option(0).Enabled = False
		accountCd2_Option(1).Enabled = False
		' On redisplay the read of accountCd is still made, but its value is ignored so the
		' account choice the user made survives.
		If OderDay2ComboListIndex <> -1 Then
			'二回目以降の表示時は口座区分を変えない
			'2011.12.12　実害報告　二回目の時に、特定口座一般のわくを全部変えてしまう
		Else
			If outvalue(1) = "0" Then
				accountCd2_Option(0).Checked = True
			Else
				accountCd2_Option(1).Checked = True
			End If
		End If

		' These order controls are enabled for every case first, so that only the receipt/delivery
		' branch below needs to disable them.
		marketOrderKbn2_Option(0).Enabled = True
		marketOrderKbn2_Option(1).Enabled = True

		marketOrderPrice2_Text.Enabled = True

		execCondCd_Combo.Enabled = True

		'売買が　現物、信用、先物　何を判別する
		If Deal2_Option(0).Checked = True Then '現物のとき現物売り
			'現物のとき 残高、注文中残高

			parm(1) = "stockValue"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)
			stockValue2_Label.Text = outvalue(1) & " 株"

			parm(1) = "orderWaitValue"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)
			orderWaitValue2_Label.Text = outvalue(1) & " 株"

			nehaba2_Label.Text = nehaba & " 円 ～　" & kabutaS & " 円"

		ElseIf Deal2_Option(1).Checked = True Then '信用の時

			nehaba2_Label.Text = nehaba & " 円 ～　" & kabutaS & " 円"

		Else '現引、現渡の時
			' Receipt and delivery get no price range, but their account options become selectable
			' again after being disabled above.
			nehaba2_Label.Text = ""

			accountCd2_Option.Item(0).Enabled = True
			accountCd2_Option.Item(1).Enabled = True

			marketOrderKbn2_Option.Item(0).Enabled = False
			marketOrderKbn2_Option.Item(1).Enabled = False

			marketOrderPrice2_Text.Enabled = False

			execCondCd2_Combo.Enabled = False

		End If

	End Sub

	''' <summary>
	''' Does the same job as position_order_form_Change for a response with different field keys and
	''' value codes. Here methodKbn "2" and spAccKbn "2" select option 0, and refundKbn "3" means
	''' sell-to-close, the reverse of the other method's mapping. The date list has no all-dates
	''' entry and defaults to index 0. The board shows only summary values instead of a price
	''' ladder.
	''' </summary>
	Private Sub position_order_form_Change2(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short)
		'現物、信用の使い分けをする
		'信用返済もする
		'inputdata 取得データ
		'Value  転記していく数値
		Dim marketcd As Short
		Dim marketstring As String
		Dim obj() As String
		ReDim obj(100)
		Dim i, j As Short
		Dim sences As Short
		Dim tttt As String
		Dim kabuka_mikan(16) As String
		Dim kabuka_gotol(16) As String
		Dim kabuka_gotor(16) As String

		PositionOrderFormResponseText = inputdata

		position_order_deal_enabletrue()

		'銘柄コード
		marketstring = ""
		' Uses its own parser, fncGetMarketCd2, but returns the same code and comma list that the
		' loop below consumes.
		marketcd = fncGetMarketCd2(inputdata, marketstring)

		parm(1) = "dscrCD"
		parmcount = 1
		tttt = fncGetSendParm(inputdata)

		' Keeps only the first four characters of the code field.
		meigara_code2.Text = Mid(outvalue(1), 1, 4)

		' The issue name comes from a dedicated parser instead of a keyed fncGetSendParm lookup.
		meigaramei2.Text = fncGetDscrNm(inputdata)

		'市場
		marketCd2_Option.Item(0).Enabled = False
		marketCd2_Option.Item(1).Enabled = False
		marketCd2_Option.Item(2).Enabled = False
		marketCd2_Option.Item(3).Enabled = False

		Dim marketstr As String
		Dim rpz_meigara As String
		Select Case marketcd
			Case 1 '東証1部
				marketCd2_Option.Item(0).Checked = True
				marketstr = "T" '東証

			Case 2 '東証2部
				marketCd2_Option.Item(1).Checked = True
				marketstr = "O" '大証

			Case 5 '名証2部
				marketCd2_Option.Item(2).Checked = True
				marketstr = "NJ"

			Case 9 'JASDAQ
				marketCd2_Option.Item(3).Checked = True
				marketstr = "JQ"

			Case Else
				marketCd2_Option.Item(0).Checked = True
				marketstr = "T"

		End Select
		rpz_meigara = meigara_code2.Text & "/" & marketstr

		Call token(marketstring, ",", obj, sences)
		For i = 1 To sences
			Select Case obj(i)
				Case "1" '東証1部
					marketCd2_Option.Item(0).Enabled = True
				Case "2" '東証2部
					marketCd2_Option.Item(1).Enabled = True
				Case "5" '名証2部
					marketCd2_Option.Item(2).Enabled = True
				Case "9" 'JASDAQ
					marketCd2_Option.Item(3).Enabled = True
				Case Else

			End Select
		Next

		'売買　現物、信用、先物判別
		If Deal2_Option(0).Checked = True Then '現物のとき現物売り

			mgnMaturityCd2_Option.Item(0).Enabled = False 'ここでは、現物だけの処理だから 信用期日を先に選択不可にしてから
			mgnMaturityCd2_Option.Item(1).Enabled = False

			mgnMaturityCd2_Option(0).Checked = False
			mgnMaturityCd2_Option(1).Checked = False

			'返済日の選択を使用不可にする
			OderDay2_Label.Visible = False
			OderDay2_Combo.Visible = False

			tradeType2_Label.Text = "現物売り"

			stockorderWaitValue2_Label.Text = "保有，執行中株数："

			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = False

		ElseIf Deal2_Option(1).Checked = True Then '信用の時 返済の時

			mgnMaturityCd2_Option.Item(0).Enabled = False
			mgnMaturityCd2_Option.Item(1).Enabled = False

			'信用区分
			parm(1) = "methodKbn"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			If outvalue(1) = "2" Then
				mgnMaturityCd2_Option.Item(0).Checked = True
			Else
				mgnMaturityCd2_Option.Item(1).Checked = True
			End If
			'返済日の情報を集め、コンボに表示する
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True

			' Fills the shared Positionrepay array and count, as the other method does, but with
			' this response format's parser.
			Positionrepaycount = fncGetMgnPositionrepay2(inputdata)

			OderDay2_Combo.Items.Clear()

			For j = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(j).Orderday)
			Next

			' With no saved index, the first date (index 0) is selected, because this list has no
			' all-dates entry.
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = 0
			End If

			'返済の売り買いの区別
			parm(1) = "refundKbn"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			If outvalue(1) = "3" Then
				tradeType2_Label.Text = "返済（売埋）"
			Else
				tradeType2_Label.Text = "返済（買埋）"
			End If

			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"

			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True

		Else '現引、現渡の時

			mgnMaturityCd2_Option.Item(0).Enabled = False
			mgnMaturityCd2_Option.Item(1).Enabled = False

			'信用区分
			parm(1) = "methodKbn"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			If outvalue(1) = "2" Then
				mgnMaturityCd2_Option.Item(0).Checked = True
			Else
				mgnMaturityCd2_Option.Item(1).Checked = True
			End If

			'返済日の選択を使用可にする
			OderDay2_Label.Visible = True
			OderDay2_Combo.Visible = True

			Positionrepaycount = fncGetMgnPositionrepay2(inputdata)

			OderDay2_Combo.Items.Clear()

			For j = 1 To Positionrepaycount
				OderDay2_Combo.Items.Add(Positionrepay(j).Orderday)
			Next

			'2011.11.26 新規で継続的に画面を作っていくようにしないと、タイムアウトのときに、初期の表示に戻る
			If OderDay2ComboListIndex <> -1 Then
				OderDay2_Combo.SelectedIndex = OderDay2ComboListIndex
			Else
				OderDay2_Combo.SelectedIndex = 0
			End If

			'返済の売り買いの区別
			parm(1) = "refundKbn"
			parmcount = 1
			tttt = fncGetSendParm(inputdata)

			If outvalue(1) = "3" Then
				tradeType2_Label.Text = "返済（現引）"
				ReceiptDeliverytradeType = 3
			Else
				tradeType2_Label.Text = "返済（現渡）"
				ReceiptDeliverytradeType = 1
			End If

			stockorderWaitValue2_Label.Text = "建玉数，建玉総数:"

			orderValue2_Text.Text = Value
			orderValue2_Text.ReadOnly = True

		End If

		'株価四本値
		Dim kabuka_zenjituowari As String
		Dim kabuka_zenjituowase As String
		Dim kabuka_zenjituhajime As String
		Dim kabuka_zenjituowari2a As String
		Dim kabuka_zenzituhikene As String
		Dim kabuka_zenzituhikeritu As String
		Dim meigarakubunstr As String
		Dim tangen As String
		Dim nehaba As String
		Dim kabutaU As String
		Dim kabutaS As String
		Dim B_buywaku As String
		Dim B_itanehaba As String
		Dim B_sellwaku As String
		Dim B_yobinehaba As String

		kabuka_zenjituowari = ""
		kabuka_zenjituowase = ""
		kabuka_zenjituhajime = ""
		kabuka_zenjituowari2a = ""
		kabuka_zenzituhikene = ""
		kabuka_zenzituhikeritu = ""
		meigarakubunstr = ""

		tangen = ""

		nehaba = ""
		kabutaU = ""
		kabutaS = ""

		B_buywaku = ""
		B_itanehaba = ""
		B_sellwaku = ""
		B_yobinehaba = ""

		' Like subGetKabuka, but it also returns four board values through the last ByRef
		' arguments, which fill rows 7 and 8 of the board below.
		Call subGetKabuka2(inputdata, kabuka_zenjituowari, kabuka_zenjituowase, kabuka_zenjituhajime, kabuka_zenjituowari2a, kabuka_zenzituhikeritu, kabuka_zenzituhikene, meigarakubunstr, kabutaU, tangen, nehaba, kabutaS, B_itanehaba, B_buywaku, B_yobinehaba, B_sellwaku)
		kakaku2_Text(0).Text = kabuka_zenjituowari
		kakaku2_Text(1).Text = kabuka_zenjituowase
		kakaku2_Text(2).Text = kabuka_zenjituhajime
		kakaku2_Text(3).Text = kabuka_zenjituowari2a
		kakaku2_Text(4).Text = kabuka_zenzituhikene

		If IsNumeric(kabuka_zenzituhikene) = True Then

			If CDec(kabuka_zenzituhikene) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
			ElseIf CDec(kabuka_zenzituhikene) = 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If

		kakaku2_Text(5).Text = kabuka_zenzituhikeritu

		' This layout fills only rows 7 and 8 of the board; the other rows are cleared.
		For i = 0 To 15
			uri2_Text(i).Text = ""
			kehaine2_Text(i).Text = ""
			kai2_Text(i).Text = ""
		Next
		uri2_Text(7).Text = B_buywaku
		kehaine2_Text(7).Text = B_itanehaba
		kai2_Text(8).Text = B_sellwaku
		kehaine2_Text(8).Text = B_yobinehaba

		'売買条件の見出しの部分に、銘柄に関するお知らせ　を表示
		If meigarakubunstr = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & meigarakubunstr & " 】"
		End If

		tangen2_Label.Text = tangen & " 株"

		'口座区分
		parm(1) = "spAccKbn"
		parmcount = 1
		tttt = fncGetSendParm(inputdata)

		accountCd2_Option.Item(0).Enabled = False
		accountCd2_Option.Item(1).Enabled = False
		If OderDay2ComboListIndex <> -1 Then
			'二回目以降の表示時は口座区分を変えない
			'2011.12.12　実害報告　二回目の時に、特定口座一般のわくを全部変えてしまう
		Else
			' As in the other method, the account code is applied only on first display.
			If outvalue(1) = "2" Then
				accountCd2_Option.Item(0).Checked = True
			Else
				accountCd2_Option.Item(1).Checked = True
			End If
		End If

		marketOrderKbn2_Option.Item(0).Enabled = True
		marketOrderKbn2_Option.Item(1).Enabled = True

		marketOrderPrice2_Text.Enabled = True

		execCondCd_Combo.Enabled = True

		'売買が　現物、信用、先物　何を判別する
		If Deal2_Option(0).Checked = True Then '現物のとき現物売り
			'現物のとき 残高、注文中残高

			Dim stockValue2 As String
			Dim orderWaitVal As String
			stockValue2 = ""
			orderWaitVal = ""

			' Holdings and pending quantities come from one parser call instead of two keyed
			' lookups.
			Call subGetStockValue(inputdata, stockValue2, orderWaitVal)
			stockValue2_Label.Text = stockValue2 & " 株"
			orderWaitValue2_Label.Text = orderWaitVal & " 株"

			nehaba2_Label.Text = nehaba & " 円 ～　" & kabutaS & " 円"

		ElseIf Deal2_Option(1).Checked = True Then '信用の時

			nehaba2_Label.Text = nehaba & " 円 ～　" & kabutaS & " 円"

		Else '現引、現渡の時
			nehaba2_Label.Text = ""

			accountCd2_Option.Item(0).Enabled = True
			accountCd2_Option.Item(1).Enabled = True

			marketOrderKbn2_Option.Item(0).Enabled = False
			marketOrderKbn2_Option.Item(1).Enabled = False

			marketOrderPrice2_Text.Enabled = False

			execCondCd2_Combo.Enabled = False

		End If

	End Sub

	'12.20先物埋まるように改めてやっていく
	Private Sub position_order_form_Changef(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short, ByRef kakakuinputdata As String, ByRef itainputdata As String)
		'先物の返済

		PositionOrderFormResponseText = inputdata

		' The futures variant fills the issue, quantities and trade type from the clicked
		' Positionlist row, and reads prices and the board from kakakuinputdata and itainputdata
		' rather than from inputdata.
		position_order_deal_enabletrue()

		'銘柄コード
		meigara_code2.Text = Positionlist(PositionlistClickIndex).meigaracode
		' The code decides the product label, and Case Else reuses the mini label. The month is
		' two characters taken from position 7 of the row's meigara text.
		Select Case meigara_code2.Text
			Case "1006"

				meigaramei2.Text = "日経２２５先物（" & Mid(Positionlist(PositionlistClickIndex).meigara, 7, 2) & "月）"
			Case "1005"

				meigaramei2.Text = "日経２２５ミニ（" & Mid(Positionlist(PositionlistClickIndex).meigara, 7, 2) & "月）"

			Case "1009"

				meigaramei2.Text = "東証マザーズ（" & Mid(Positionlist(PositionlistClickIndex).meigara, 7, 2) & "月）"

			Case Else

				meigaramei2.Text = "日経２２５ミニ（" & Mid(Positionlist(PositionlistClickIndex).meigara, 7, 2) & "月）"

		End Select

		' The futures options, maturity options and account options are all disabled, so none of
		' them can be changed when repaying a futures position.
		Futures2_Option.Item(0).Enabled = False
		Futures2_Option.Item(1).Enabled = False

		Futures2_Option(0).Checked = False
		Futures2_Option(1).Checked = False

		mgnMaturityCd2_Option.Item(0).Enabled = False
		mgnMaturityCd2_Option.Item(1).Enabled = False

		'口座区分
		accountCd2_Option.Item(0).Enabled = False
		accountCd2_Option.Item(1).Enabled = False

		'返済日は表示し、返済日の選択は使用不可にする
		OderDay2_Label.Visible = True
		' The label stays visible to show the last trading day set below, while the date combo is
		' hidden because the position is already fixed.
		OderDay2_Combo.Visible = False

		'売埋か買埋か
		If Positionlist(PositionlistClickIndex).tradeType = "返済（売埋）" Then
			tradeType2_Label.Text = "返済（売埋）"
		ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（買埋）" Then
			tradeType2_Label.Text = "返済（買埋）"
		Else
		End If

		stockorderWaitValue2_Label.Text = "建玉数，返済中数:"

		' Quantities are shown in contracts, taken directly from the position row instead of the
		' response.
		stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & "枚"
		orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & "枚"

		orderValue2_Text.Text = Value
		orderValue2_Text.ReadOnly = True

		'株価四本値
		Dim kabuka_meigara As String
		Dim kabuka_zenjituowari As String
		Dim kabuka_zenjituowase As String
		Dim kabuka_zenjituhajime As String
		Dim kabuka_zenjituowari2a As String
		Dim kabuka_zenzituhikene As String
		Dim kabuka_zenzituhikeritu As String
		Dim meigarakubunstr As String
		Dim tangen As String
		Dim nehaba As String
		Dim kabutaU As String
		Dim nehaba_kagen As String
		Dim nehaba_jougen As String
		Dim B_buywaku As String
		Dim B_itanehaba As String
		Dim B_sellwaku As String
		Dim B_yobinehaba As String
		Dim B_yobikakaku As String
		Dim B_yobiwaku As String
		Dim B_kehaine10 As String
		Dim kehaineyoko As String
		Dim uriyoko As String
		Dim kaiyoko As String

		kabuka_meigara = ""
		kabuka_zenjituowari = ""
		kabuka_zenjituowase = ""
		kabuka_zenjituhajime = ""
		kabuka_zenjituowari2a = ""
		kabuka_zenzituhikene = ""
		kabuka_zenzituhikeritu = ""
		meigarakubunstr = ""

		tangen = ""

		nehaba = ""
		kabutaU = ""
		nehaba_kagen = ""
		nehaba_jougen = ""

		B_buywaku = ""
		B_itanehaba = ""
		B_sellwaku = ""
		B_yobinehaba = ""
		B_yobikakaku = ""
		B_yobiwaku = ""
		B_kehaine10 = ""
		kehaineyoko = ""
		uriyoko = ""
		kaiyoko = ""

		' Several variables here (B_sellwaku, B_yobikakaku, kabutaU) are given to this price
		' parser and then reused in other roles by the board parser below. Only kabutaU is read
		' between the two calls.
		Call subGetKabuka1f(kakakuinputdata, kabuka_meigara, kabuka_zenjituowari, kabuka_zenjituowase, kabuka_zenjituhajime, kabuka_zenjituowari2a, kabuka_zenzituhikeritu, kabuka_zenzituhikene, B_sellwaku, B_yobikakaku, kabutaU, nehaba_kagen, nehaba_jougen)

		' kabutaU from the price parser is shown as the last trading day.
		OderDay2_Label.Text = "最終日：" & kabutaU

		kakaku2_Text(0).Text = kabuka_zenjituowari
		kakaku2_Text(1).Text = kabuka_zenjituowase
		kakaku2_Text(2).Text = kabuka_zenjituhajime
		kakaku2_Text(3).Text = kabuka_zenjituowari2a
		kakaku2_Text(4).Text = kabuka_zenzituhikene

		If IsNumeric(kabuka_zenzituhikene) = True Then

			If CDec(kabuka_zenzituhikene) > 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
			ElseIf CDec(kabuka_zenzituhikene) = 0 Then
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
			Else
				kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
			End If
		Else
			kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		End If

		kakaku2_Text(5).Text = kabuka_zenzituhikeritu

		'板の値
		Call subGetIta1f(itainputdata, kehaineyoko, uriyoko, B_itanehaba, B_buywaku, B_sellwaku, nehaba, B_yobikakaku, kaiyoko, B_yobinehaba, B_yobiwaku, B_kehaine10, tangen)

		' The futures board fills rows 5 to 10 with fixed summary fields from subGetIta1f. Rows
		' not written here keep whatever text they already had, since this method does not clear
		' them.
		uri2_Text(5).Text = uriyoko
		kehaine2_Text(5).Text = kehaineyoko
		uri2_Text(6).Text = B_buywaku
		kehaine2_Text(6).Text = B_itanehaba
		uri2_Text(7).Text = nehaba
		kehaine2_Text(7).Text = B_sellwaku
		kai2_Text(8).Text = kaiyoko
		kehaine2_Text(8).Text = B_yobikakaku
		kai2_Text(9).Text = B_yobiwaku
		kehaine2_Text(9).Text = B_yobinehaba
		kai2_Text(10).Text = tangen
		kehaine2_Text(10).Text = B_kehaine10

		'売買条件の見出しの部分に、銘柄に関するお知らせ　を表示
		If meigarakubunstr = "" Then
			deal2_Frame.Text = "売買条件"
		Else
			deal2_Frame.Text = "売買条件　　【　" & meigarakubunstr & "　 】"
		End If

		tangen2_Label.Text = "1 枚"

		' Code 1009 is quoted in points, so its price range uses pt, and every other code uses
		' yen.
		If meigara_code2.Text = "1009" Then
			nehaba2_Label.Text = nehaba_kagen & " pt ～　" & nehaba_jougen & " pt"
		Else
			nehaba2_Label.Text = nehaba_kagen & " 円 ～　" & nehaba_jougen & " 円"
		End If

	End Sub
End Class
