' Turns DDE advise updates into formatted text for the order-board price, quote and quantity
' boxes, and also holds a keyed text scrambler and position-refresh wrappers.
' NewDdeClientChangeValue first formats the incoming bytes according to the topic. It then routes
' the result by item name to a single text box and resets that box's blink counter. Process
' derives three seeds from a key string and passes them to Cipher, which rewrites the text in
' place. The rewrite is an XOR with a keystream that depends only on those seeds, so running
' Process twice with the same key restores the original text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports NDde.Client.DdeClient
Imports System
Imports System.Data
Imports System.Net.Sockets
Imports System.Text
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs for each DDE advise; the sender is read as a DdeClient to get its topic, and the bytes
	''' are decoded with the system default encoding.
	''' </summary>
	Private Sub NewDdeClientChangeValue(ByVal sender As Object, ByVal e As NDde.Client.DdeAdviseEventArgs)
		Dim Client As NDde.Client.DdeClient
		Dim NewDdeClientChangeValueData_Renamed As Byte()
		Dim StrChange2 As String
		Dim Byko As Short
		Dim Aryko(10) As String

		Client = sender
		NewDdeClientChangeValueData_Renamed = e.Data

		' The update time is stamped before any parsing, so it advances even when the payload
		' proves non-numeric.
		DdeLastUpdateTime = System.DateTime.Now

		If Client.Topic = "USD/JPY.T" Or Client.Topic = "USD/JPY.R" Or Client.Topic = "BID" Then 
			'ＦＸの場合
			If IsNumeric(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed, 0, NewDdeClientChangeValueData_Renamed.Length - 1).Trim) Then
				
				' For the FX topics the final byte is dropped before trimming; DJ30m and US30 get
				' one decimal and other items three, so 145.2 becomes 145.200.
				If e.Item = "DJ30m" Or e.Item = "US30" Then
					StrChange2 = Format(CDec(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed, 0, NewDdeClientChangeValueData_Renamed.Length - 1).Trim), "#,0.0")
				Else
					StrChange2 = Format(CDec(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed, 0, NewDdeClientChangeValueData_Renamed.Length - 1).Trim), "#,0.000")
				End If
			Else
				' A non-numeric payload yields an empty string, which blanks the target box below.
				StrChange2 = ""
			End If
		Else
			token(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed).ToString, ".", Aryko, Byko)

			' When Byko is above 1 and the second piece is not 2, 4 or 6 zeros, one or two decimal
			' places are shown; for example, 1234.56 becomes 1,234.56 and 1234.50 becomes 1,234.5.
			' Otherwise the value is shown as a whole number with separators.
			If Byko > 1 And fncchardel(Aryko(2), vbNullChar) <> "00" And fncchardel(Aryko(2), vbNullChar) <> "0000" And fncchardel(Aryko(2), vbNullChar) <> "000000" Then 
				'小数点
				If IsNumeric(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed, 0, NewDdeClientChangeValueData_Renamed.Length - 1).Trim) Then
					StrChange2 = Format(CDec(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed, 0, NewDdeClientChangeValueData_Renamed.Length - 1).Trim), "#,0.0#")
				Else
					StrChange2 = ""
				End If
			Else
				If IsNumeric(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed).ToString) Then
					' This branch decodes the whole byte array, and CInt rounds away any fraction
					' before the #,0. format adds separators.
					StrChange2 = Format(CDec(CInt(Encoding.Default.GetString(NewDdeClientChangeValueData_Renamed)).ToString), "#,0.")
				Else
					StrChange2 = ""
				End If
			End If
			
		End If

		' Items not listed leave every box unchanged. Sell levels ８ down to １ fill indexes 0 to 7
		' and buy levels １ to ８ fill 8 to 15, so each column runs from the highest sell level to
		' the highest buy level.
		Select Case e.Item
			Case "始値"
				_kakaku_Text_0.Text = StrChange2
				Blink_kakaku_Text_0count = 1
			Case "高値"
				_kakaku_Text_1.Text = StrChange2
				Blink_kakaku_Text_1count = 1
			Case "安値"
				_kakaku_Text_2.Text = StrChange2
				Blink_kakaku_Text_2count = 1
			Case "現在値"
				_kakaku_Text_3.Text = StrChange2
				Blink_kakaku_Text_3count = 1
			Case "前日比"
				_kakaku_Text_4.Text = StrChange2
				Blink_kakaku_Text_4count = 1
			Case "出来高"
				_kakaku_Text_5.Text = StrChange2
				Blink_kakaku_Text_5count = 1
			Case "最良売気配数量８"
				_uri_Text_0.Text = StrChange2
				Blink_uri_Text_0count = 1
			Case "最良売気配数量７"
				_uri_Text_1.Text = StrChange2
				Blink_uri_Text_1count = 1
			Case "最良売気配数量６"
				_uri_Text_2.Text = StrChange2
				Blink_uri_Text_2count = 1
			Case "最良売気配数量５"
				_uri_Text_3.Text = StrChange2
				Blink_uri_Text_3count = 1
			Case "最良売気配数量４"
				_uri_Text_4.Text = StrChange2
				Blink_uri_Text_4count = 1
			Case "最良売気配数量３"
				_uri_Text_5.Text = StrChange2
				Blink_uri_Text_5count = 1
			Case "最良売気配数量２"
				_uri_Text_6.Text = StrChange2
				Blink_uri_Text_6count = 1
			Case "最良売気配数量１"
				_uri_Text_7.Text = StrChange2
				Blink_uri_Text_7count = 1
			Case "最良買気配数量１"
				_kai_Text_8.Text = StrChange2
				Blink_kai_Text_8count = 1
			Case "最良買気配数量２"
				_kai_Text_9.Text = StrChange2
				Blink_kai_Text_9count = 1
			Case "最良買気配数量３"
				_kai_Text_10.Text = StrChange2
				Blink_kai_Text_10count = 1
			Case "最良買気配数量４"
				_kai_Text_11.Text = StrChange2
				Blink_kai_Text_11count = 1
			Case "最良買気配数量５"
				_kai_Text_12.Text = StrChange2
				Blink_kai_Text_12count = 1
			Case "最良買気配数量６"
				_kai_Text_13.Text = StrChange2
				Blink_kai_Text_13count = 1
			Case "最良買気配数量７"
				_kai_Text_14.Text = StrChange2
				Blink_kai_Text_14count = 1
			Case "最良買気配数量８"
				_kai_Text_15.Text = StrChange2
				Blink_kai_Text_15count = 1
			Case "最良売気配値８"
				_kehaine_Text_0.Text = StrChange2
				Blink_kehaine_Text_0count = 1
			Case "最良売気配値７"
				_kehaine_Text_1.Text = StrChange2
				Blink_kehaine_Text_1count = 1
			Case "最良売気配値６"
				_kehaine_Text_2.Text = StrChange2
				Blink_kehaine_Text_2count = 1
			Case "最良売気配値５"
				_kehaine_Text_3.Text = StrChange2
				Blink_kehaine_Text_3count = 1
			Case "最良売気配値４"
				_kehaine_Text_4.Text = StrChange2
				Blink_kehaine_Text_4count = 1
			Case "最良売気配値３"
				_kehaine_Text_5.Text = StrChange2
				Blink_kehaine_Text_5count = 1
			Case "最良売気配値２"
				_kehaine_Text_6.Text = StrChange2
				Blink_kehaine_Text_6count = 1
			Case "最良売気配値１"
				_kehaine_Text_7.Text = StrChange2
				Blink_kehaine_Text_7count = 1
			Case "最良買気配値１"
				_kehaine_Text_8.Text = StrChange2
				Blink_kehaine_Text_8count = 1
			Case "最良買気配値２"
				_kehaine_Text_9.Text = StrChange2
				Blink_kehaine_Text_9count = 1
			Case "最良買気配値３"
				_kehaine_Text_10.Text = StrChange2
				Blink_kehaine_Text_10count = 1
			Case "最良買気配値４"
				_kehaine_Text_11.Text = StrChange2
				Blink_kehaine_Text_11count = 1
			Case "最良買気配値５"
				_kehaine_Text_12.Text = StrChange2
				Blink_kehaine_Text_12count = 1
			Case "最良買気配値６"
				_kehaine_Text_13.Text = StrChange2
				Blink_kehaine_Text_13count = 1
			Case "最良買気配値７"
				_kehaine_Text_14.Text = StrChange2
				Blink_kehaine_Text_14count = 1
			Case "最良買気配値８"
				_kehaine_Text_15.Text = StrChange2
				Blink_kehaine_Text_15count = 1
			Case "買気配値"
				' The five FX items share _uri_Text_8, and its old text is saved to
				' NewDdeBeforeFxData before being replaced.
				NewDdeBeforeFxData = _uri_Text_8.Text

				_uri_Text_8.Text = StrChange2
				Blink_uri_Text_8count = 1
			Case "USDJPY_"
				NewDdeBeforeFxData = _uri_Text_8.Text

				_uri_Text_8.Text = StrChange2
				Blink_uri_Text_8count = 1
			Case "USDJPY"
				NewDdeBeforeFxData = _uri_Text_8.Text

				_uri_Text_8.Text = StrChange2
				Blink_uri_Text_8count = 1
			Case "DJ30m"
				NewDdeBeforeFxData = _uri_Text_8.Text

				_uri_Text_8.Text = StrChange2
				Blink_uri_Text_8count = 1
			Case "US30"
				NewDdeBeforeFxData = _uri_Text_8.Text

				_uri_Text_8.Text = StrChange2
				Blink_uri_Text_8count = 1
		End Select
	End Sub
	Private Sub Process(ByRef text_Renamed As String, ByRef analysisid As String)
		Dim Rvalue, r, c As Integer
		Dim i As Short

		' 初期化
		Rvalue = 0
		r = 0 '３つのlcg
		c = 0 'それらを求める

		'鍵(analysisid)を使って生成
		For i = 1 To Len(analysisid)
			' Each key character is folded into a chain of three values, each held in 0 to 4094 by
			' Mod 4095. For the key "A" (Asc 65) the loop yields 3711, 1937 and 2048, and an empty
			' key leaves all three at 0.
			Rvalue = Rvalue + Asc(Mid(analysisid, i, 1))
			Rvalue = (Rvalue * 367 + 331) Mod 4095
			r = (r + Rvalue) * 743 + 599
			r = r Mod 4095
			c = (c + r) * 563 + 787
			c = c Mod 4095
		Next
		'Cipher関数に移動
		Cipher(text_Renamed, Rvalue, r, c)
	End Sub
	''' <summary>
	''' These wrappers pass the shared position-order fields and the selected day index on to the
	''' ShowPositionOrderForm variants; Case21 and Case23 omit PositionOrderMeigaracode.
	''' </summary>
	Private Sub PositionRefreshCase22()
		ShowPositionOrderForm2(PositionOrderhttps, PositionOrderValue, PositionOrderMeigaracode, OderDay2_Combo.SelectedIndex)
	End Sub
	Private Sub PositionRefreshCase23()
		ShowPositionOrderForm3(PositionOrderhttps, PositionOrderValue, OderDay2_Combo.SelectedIndex)
	End Sub
	Private Sub PositionRefreshCase24()
		ShowPositionOrderForm4(PositionOrderhttps, PositionOrderValue, PositionOrderMeigaracode, OderDay2_Combo.SelectedIndex)
	End Sub
	Private Sub PositionRefreshCase21()
		ShowPositionOrderForm(PositionOrderhttps, PositionOrderValue, OderDay2_Combo.SelectedIndex)
	End Sub

	Private Sub Cipher(ByRef text_Renamed As String, Optional ByRef Rvalue As Integer = 0, Optional ByRef a As Integer = 0, Optional ByRef b As Integer = 0)
		Static r As Integer
		Static c, d As Integer
		Dim i, j, K As Integer

		' An Integer argument is never Nothing, so every call reseeds r, d and c from its
		' arguments rather than reusing the Static values.
		If Not IsNothing(Rvalue) Then r = Rvalue

		If IsNothing(a) Then
			If d = 0 Then d = 69
		Else
			' Setting d to 4a+1 and c to 2b+1 makes the multiplier 1 mod 4 and the increment odd,
			' which gives the generator below a full period of 32768.
			d = (a * 4 + 1) Mod 32768
		End If

		If IsNothing(b) Then
			If c = 0 Then c = 47
		Else
			c = (b * 2 + 1) Mod 32768
		End If

		' The 64-symbol alphabet maps digits to 0 to 9, ASCII 63 to 90 (? @ A-Z) to 10 to 37, and
		' a-z to 38 to 63.
		For i = 1 To Len(text_Renamed)
			j = Asc(Mid(text_Renamed, i, 1))
			Select Case j
				Case 48 To 57
					K = j - 48
				Case 63 To 90
					K = j - 53
				Case 97 To 122
					K = j - 59
				Case Else
					K = -1
			End Select
			' Characters outside the alphabet stay as they are and do not advance r, so the
			' keystream stays aligned when the same text is processed again.
			If K >= 0 Then
				r = (r * d + c) Mod 32768
				' XOR with the low six bits keeps K within 0 to 63. With an empty key (r 0, d 1, c
				' 1), the first alphabet character moves r to 1, so '0' becomes '1', and a second
				' pass turns it back.
				K = (r And 63) Xor K '暗号の核
				Select Case K
					Case 0 To 9
						j = K + 48
					Case 10 To 37
						j = K + 53
					Case 38 To 63
						j = K + 59
				End Select
				' Mid assignment replaces the character in place, and ByRef returns the changed
				' string to the caller of Process.
				Mid(text_Renamed, i, 1) = Chr(j)
			End If
		Next i
	End Sub
End Class
