' Handles DDE advise updates for a deal form's board. Each incoming value is decoded from bytes,
' formatted as text by rules that depend on the client topic and the item name, and written into
' the text box the item name selects. Every write also sets the matching blink counter field to 1.
' When the item routes to _uri2_Text_8, the shared field PositionDdeBeforeFxData first keeps that
' box's previous text.
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs once per advised item. The sender must be a DdeClient, because the CType on the line
	''' below throws InvalidCastException otherwise.
	''' </summary>
	Private Sub PositionDdeClientChangeValue(ByVal sender As Object, ByVal e As NDde.Client.DdeAdviseEventArgs)
		Dim Ai As Short
		Dim Client As NDde.Client.DdeClient = CType(sender, NDde.Client.DdeClient)
		Dim Data As Byte() = e.Data
		Dim data_decimal As String
		Dim ParamArr(10) As String
		Dim s As String
		
		' For these three topics the number of decimals is fixed: DJ30m and US30 get one place and
		' every other item gets three, so "145.2" becomes "145.200". The last byte of Data is left
		' out, so Data must hold at least one byte. Text that is not numeric yields an empty
		' string.
		If Client.Topic = "USD/JPY.T" Or Client.Topic = "USD/JPY.R" Or Client.Topic = "BID" Then
			If IsNumeric(System.Text.Encoding.Default.GetString(Data, 0, Data.Length - 1).Trim) = True Then
				If e.Item = "DJ30m" Or e.Item = "US30" Then
					data_decimal = Format(CDec(System.Text.Encoding.Default.GetString(Data, 0, Data.Length - 1).Trim), "#,0.0")
				Else
					data_decimal = Format(CDec(System.Text.Encoding.Default.GetString(Data, 0, Data.Length - 1).Trim), "#,0.000")
				End If
			Else
				data_decimal = ""
			End If
		Else
			' Other topics decode every byte, including the trailing one, and split the text on
			' "." to choose between showing decimals and showing a whole number.
			s = System.Text.Encoding.Default.GetString(Data).ToString
			
			token(s, ".", ParamArr, Ai)
			' One or two decimals are shown only when Ai is above 1 and ParamArr(2), after fncchardel
			' with vbNullChar, is not "00", "0000" or "000000". Otherwise the value is shown as a
			' whole number.
			If Ai > 1 And fncchardel(ParamArr(2), vbNullChar) <> "00" And fncchardel(ParamArr(2), vbNullChar) <> "0000" And fncchardel(ParamArr(2), vbNullChar) <> "000000" Then
				' The "#,0.0#" format keeps one or two places, so "1234.50" becomes "1,234.5".
				If IsNumeric(System.Text.Encoding.Default.GetString(Data, 0, Data.Length - 1).Trim) = True Then
					data_decimal = Format(CDec(System.Text.Encoding.Default.GetString(Data, 0, Data.Length - 1).Trim), "#,0.0#")
				Else
					data_decimal = ""
				End If
			Else
				' On the whole-number path, CInt rounds the text to an integer, so "1500.00"
				' becomes "1,500". Values outside the Int32 range make CInt throw
				' OverflowException.
				If IsNumeric(System.Text.Encoding.Default.GetString(Data).ToString) = True Then
					data_decimal = Format(CDec(CInt(System.Text.Encoding.Default.GetString(Data)).ToString), "#,0.")
				Else
					data_decimal = ""
				End If
			End If
		End If
		
		
		' The item name picks the target box. An item that matches no case leaves the form
		' unchanged and the formatted value is dropped. The first six items fill _kakaku2_Text_0
		' to 5 in order.
		Select Case e.Item
			Case "始値"
				_kakaku2_Text_0.Text = data_decimal
				Blink_kakaku2_Text_0count = 1
				
			Case "高値"
				_kakaku2_Text_1.Text = data_decimal
				Blink_kakaku2_Text_1count = 1
				
			Case "安値"
				_kakaku2_Text_2.Text = data_decimal
				Blink_kakaku2_Text_2count = 1
				
			Case "現在値"
				_kakaku2_Text_3.Text = data_decimal
				Blink_kakaku2_Text_3count = 1
				
			Case "前日比"
				_kakaku2_Text_4.Text = data_decimal
				Blink_kakaku2_Text_4count = 1
				
			Case "出来高"
				_kakaku2_Text_5.Text = data_decimal
				Blink_kakaku2_Text_5count = 1
				
				
				
			' Numbered items run from 8 down to 1 and then from 1 up to 8. They fill _uri2_Text_0
			' to 7 first and then _kai2_Text_8 to 15.
			Case "最良売気配数量８"
				_uri2_Text_0.Text = data_decimal
				Blink_uri2_Text_0count = 1
				
			Case "最良売気配数量７"
				_uri2_Text_1.Text = data_decimal
				Blink_uri2_Text_1count = 1
				
			Case "最良売気配数量６"
				_uri2_Text_2.Text = data_decimal
				Blink_uri2_Text_2count = 1
				
			Case "最良売気配数量５"
				_uri2_Text_3.Text = data_decimal
				Blink_uri2_Text_3count = 1
				
			Case "最良売気配数量４"
				_uri2_Text_4.Text = data_decimal
				Blink_uri2_Text_4count = 1
				
			Case "最良売気配数量３"
				_uri2_Text_5.Text = data_decimal
				Blink_uri2_Text_5count = 1
				
			Case "最良売気配数量２"
				_uri2_Text_6.Text = data_decimal
				Blink_uri2_Text_6count = 1
				
			Case "最良売気配数量１"
				_uri2_Text_7.Text = data_decimal
				Blink_uri2_Text_7count = 1
				
			Case "最良買気配数量１"
				_kai2_Text_8.Text = data_decimal
				Blink_kai2_Text_8count = 1
				
			Case "最良買気配数量２"
				_kai2_Text_9.Text = data_decimal
				Blink_kai2_Text_9count = 1
				
			Case "最良買気配数量３"
				_kai2_Text_10.Text = data_decimal
				Blink_kai2_Text_10count = 1
				
			Case "最良買気配数量４"
				_kai2_Text_11.Text = data_decimal
				Blink_kai2_Text_11count = 1
				
			Case "最良買気配数量５"
				_kai2_Text_12.Text = data_decimal
				Blink_kai2_Text_12count = 1
				
			Case "最良買気配数量６"
				_kai2_Text_13.Text = data_decimal
				Blink_kai2_Text_13count = 1
				
			Case "最良買気配数量７"
				_kai2_Text_14.Text = data_decimal
				Blink_kai2_Text_14count = 1
				
			Case "最良買気配数量８"
				_kai2_Text_15.Text = data_decimal
				Blink_kai2_Text_15count = 1
				
				
			' The sixteen items in this group use the same 8-to-1, 1-to-8 numbering and fill
			' _kehaine2_Text_0 to 15 in order.
			Case "最良売気配値８"
				_kehaine2_Text_0.Text = data_decimal
				Blink_kehaine2_Text_0count = 1
				
			Case "最良売気配値７"
				_kehaine2_Text_1.Text = data_decimal
				Blink_kehaine2_Text_1count = 1
				
			Case "最良売気配値６"
				_kehaine2_Text_2.Text = data_decimal
				Blink_kehaine2_Text_2count = 1
				
			Case "最良売気配値５"
				_kehaine2_Text_3.Text = data_decimal
				Blink_kehaine2_Text_3count = 1
				
			Case "最良売気配値４"
				_kehaine2_Text_4.Text = data_decimal
				Blink_kehaine2_Text_4count = 1
				
			Case "最良売気配値３"
				_kehaine2_Text_5.Text = data_decimal
				Blink_kehaine2_Text_5count = 1
				
			Case "最良売気配値２"
				_kehaine2_Text_6.Text = data_decimal
				Blink_kehaine2_Text_6count = 1
				
			Case "最良売気配値１"
				_kehaine2_Text_7.Text = data_decimal
				Blink_kehaine2_Text_7count = 1
				
			Case "最良買気配値１"
				_kehaine2_Text_8.Text = data_decimal
				Blink_kehaine2_Text_8count = 1
				
			Case "最良買気配値２"
				_kehaine2_Text_9.Text = data_decimal
				Blink_kehaine2_Text_9count = 1
				
			Case "最良買気配値３"
				_kehaine2_Text_10.Text = data_decimal
				Blink_kehaine2_Text_10count = 1
				
			Case "最良買気配値４"
				_kehaine2_Text_11.Text = data_decimal
				Blink_kehaine2_Text_11count = 1
				
			Case "最良買気配値５"
				_kehaine2_Text_12.Text = data_decimal
				Blink_kehaine2_Text_12count = 1
				
			Case "最良買気配値６"
				_kehaine2_Text_13.Text = data_decimal
				Blink_kehaine2_Text_13count = 1
				
			Case "最良買気配値７"
				_kehaine2_Text_14.Text = data_decimal
				Blink_kehaine2_Text_14count = 1
				
			Case "最良買気配値８"
				_kehaine2_Text_15.Text = data_decimal
				Blink_kehaine2_Text_15count = 1
				
			' These five items all feed _uri2_Text_8. The old text is saved before the box is
			' overwritten; swapping the two lines would store the new value instead.
			Case "買気配値"
				PositionDdeBeforeFxData = _uri2_Text_8.Text
				_uri2_Text_8.Text = data_decimal
				Blink_uri2_Text_8count = 1
				
			Case "USDJPY_"
				PositionDdeBeforeFxData = _uri2_Text_8.Text
				_uri2_Text_8.Text = data_decimal
				Blink_uri2_Text_8count = 1
				
			Case "USDJPY"
				PositionDdeBeforeFxData = _uri2_Text_8.Text
				_uri2_Text_8.Text = data_decimal
				Blink_uri2_Text_8count = 1
				
			' DJ30m values reaching this point carry one decimal place, set by the topic branch
			' above.
			Case "DJ30m"
				PositionDdeBeforeFxData = _uri2_Text_8.Text
				_uri2_Text_8.Text = data_decimal
				Blink_uri2_Text_8count = 1
				
			Case "US30"
				PositionDdeBeforeFxData = _uri2_Text_8.Text
				_uri2_Text_8.Text = data_decimal
				Blink_uri2_Text_8count = 1
		End Select
		
	End Sub
End Class
