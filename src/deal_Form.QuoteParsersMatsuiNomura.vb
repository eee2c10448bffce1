' Pulls quote fields out of fetched page text for the deal form, and each routine writes its
' results back through ByRef parameters. subGetKabuka2 and subGetKabuka2f work on markup lines
' after tabs are removed, while subGetKabuka3 and yoryoku3 work on text from fncFromHtmlToText. In
' every routine the page is broken into lines, a line is matched by the label it starts with, and
' the value is read from that line or from a fixed number of lines after it. A parameter whose
' label is never found keeps whatever the caller passed in. Each loop ends at a final label, so
' anything after it is ignored.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.compatibility
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' For most labels the value is in the line after the label line: its second "&gt;" piece is
	''' cut at "&lt;" (or "〔"), and the unit 円 or 株 is handed to fncchardel before the value is
	''' stored.
	''' </summary>
	Private Sub subGetKabuka2(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String, ByRef urikehaine As String, ByRef urikehaisu As String, ByRef kaikehaine As String, ByRef kaikehaisu As String)
		Dim temp(10000), temp3(1000), temp4(1000), temp5(1000) As String
		Dim i, tempnum, temp3num, temp4num, temp5num As Short
		Dim data1 As String
		
		' Tabs are passed to fncchardel before the text is broken into lines, so the label
		' comparisons below see the text without them.
		data1 = fncchardel(inputdata, vbTab)
		
		token(data1, vbLf, temp, tempnum)
		
		For i = 1 To tempnum
			' The first three pieces are cleared for each line so that a line yielding fewer
			' pieces cannot match on a label left over from the previous line.
			temp3(1) = ""
			temp3(2) = ""
			temp3(3) = ""
			token(temp(i), ">", temp3, temp3num)
			' For the 現在値 label, the next line gives owarine as the text before 〔 and zenjitsuhi
			' as the third piece up to "<".
			If Mid(temp3(2), 1, 3) = "現在値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "〔", temp4, temp4num)
				owarine = temp4(1)
				token(temp3(3), "<", temp4, temp4num)
				zenjitsuhi = temp4(1)
			ElseIf Mid(temp3(2), 1, 3) = "出来高" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				dekidaka = fncchardel(temp4(1), "株")
			ElseIf Mid(temp3(2), 1, 4) = "売気配値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(4), "<", temp4, temp4num)
				token(temp4(1), "-", temp5, temp5num)
				urikehaine = fncchardel(temp5(1), "円")
				urikehaisu = fncchardel(temp5(2), "株")
			ElseIf Mid(temp3(2), 1, 4) = "買気配値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(4), "<", temp4, temp4num)
				token(temp4(1), "-", temp5, temp5num)
				kaikehaine = fncchardel(temp5(1), "円")
				kaikehaisu = fncchardel(temp5(2), "株")
			ElseIf Mid(temp3(2), 1, 2) = "始値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				hajimene = fncchardel(temp4(1), "円")
			ElseIf Mid(temp3(2), 1, 2) = "高値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				takane = fncchardel(temp4(1), "円")
			ElseIf Mid(temp3(2), 1, 2) = "安値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				yasune = fncchardel(temp4(1), "円")
			ElseIf Mid(temp3(2), 1, 4) = "売買単位" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				tangenkabu = fncchardel(temp4(1), "株")
			ElseIf Mid(temp3(2), 1, 4) = "値幅上限" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				kabukahigh = fncchardel(temp4(1), "円")
			ElseIf Mid(temp3(2), 1, 4) = "値幅下限" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				kabukalow = fncchardel(temp4(1), "円")
			ElseIf Mid(temp3(4), 1, 4) = "規制情報" Then
				token(temp(i + 3), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				infomation = temp4(1)
				If Deal_Option(0).Checked = True Then
					yoryoku = StkYoryoku
				Else
					yoryoku = MrgYoryoku
				End If
				Exit For
			End If
		Next 
	End Sub
	
	''' <summary>
	''' Counterpart of subGetKabuka2 whose sizes carry 枚 instead of 株 and whose prices also drop "p"
	''' and "t". The sell-side best quote goes into slot 5 of kehaine and uri, and the buy-side best
	''' quote into slot 6 of kehaine and kai.
	''' </summary>
	Private Sub subGetKabuka2f(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String, ByRef uri() As String, ByRef kehaine() As String, ByRef kai() As String)
		Dim temp(10000), temp3(1000), temp4(1000), temp5(1000) As String
		Dim i, tempnum, temp3num, temp4num, temp5num As Short
		Dim data1 As String
		
		data1 = fncchardel(inputdata, vbTab)
		
		token(data1, vbLf, temp, tempnum)
		
		For i = 1 To tempnum
			' Every piece read later is cleared per line, so an empty value below means the piece
			' was not produced on this line.
			temp3(1) = ""
			temp3(2) = ""
			temp3(3) = ""
			temp3(4) = ""
			temp4(1) = ""
			temp5(1) = ""
			temp5(2) = ""
			token(temp(i), ">", temp3, temp3num)
			
			' 買建 starts infomation afresh and 売建 appends to it, so the text holds both only when
			' 買建 comes first. If the third piece has nothing before "<", the value is taken from
			' the fourth piece instead.
			If Mid(temp3(2), 1, 2) = "買建" Then
				token(temp3(3), "<", temp4, temp4num)
				If temp4(1) = "" Then
					token(temp3(4), "<", temp4, temp4num)
					infomation = "買建：" & temp4(1) & "　"
				Else
					infomation = "買建：" & temp4(1) & "　"
				End If
			ElseIf Mid(temp3(2), 1, 2) = "売建" Then
				token(temp3(3), "<", temp4, temp4num)
				If temp4(1) = "" Then
					token(temp3(4), "<", temp4, temp4num)
					infomation = infomation & "売建：" & temp4(1) & "　"
				Else
					infomation = infomation & "売建：" & temp4(1) & "　"
				End If
			ElseIf Mid(temp3(2), 1, 3) = "現在値" Then
				token(temp(i + 2), ">", temp3, temp3num)
				owarine = temp3(3)
				token(temp(i + 3), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				zenjitsuhi = temp4(1)
			ElseIf Mid(temp3(2), 1, 3) = "出来高" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				dekidaka = fncchardel(temp4(1), "枚")
			ElseIf Mid(temp3(2), 1, 4) = "売気配値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(4), "<", temp4, temp4num)
				token(temp4(1), "-", temp5, temp5num)
				kehaine(5) = fncchardel(fncchardel(fncchardel(temp5(1), "円"), "p"), "t")
				uri(5) = fncchardel(temp5(2), "枚")
				' An empty price means the quote is not on the next line. The line after that is
				' then parsed the same way and overwrites both slot-5 values.
				If kehaine(5) = "" Then
					token(temp(i + 2), ">", temp3, temp3num)
					token(temp3(4), "<", temp4, temp4num)
					token(temp4(1), "-", temp5, temp5num)
					kehaine(5) = fncchardel(fncchardel(fncchardel(temp5(1), "円"), "p"), "t")
					uri(5) = fncchardel(temp5(2), "枚")
				Else
				End If
			ElseIf Mid(temp3(2), 1, 4) = "買気配値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(4), "<", temp4, temp4num)
				token(temp4(1), "-", temp5, temp5num)
				kehaine(6) = fncchardel(fncchardel(fncchardel(temp5(1), "円"), "p"), "t")
				kai(6) = fncchardel(temp5(2), "枚")
				If kehaine(6) = "" Then
					token(temp(i + 2), ">", temp3, temp3num)
					token(temp3(4), "<", temp4, temp4num)
					token(temp4(1), "-", temp5, temp5num)
					kehaine(6) = fncchardel(fncchardel(fncchardel(temp5(1), "円"), "p"), "t")
					kai(6) = fncchardel(temp5(2), "枚")
				Else
				End If
			ElseIf Mid(temp3(2), 1, 2) = "始値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				hajimene = fncchardel(fncchardel(fncchardel(temp4(1), "円"), "p"), "t")
			ElseIf Mid(temp3(2), 1, 2) = "高値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				takane = fncchardel(fncchardel(fncchardel(temp4(1), "円"), "p"), "t")
			ElseIf Mid(temp3(2), 1, 2) = "安値" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				yasune = fncchardel(fncchardel(fncchardel(temp4(1), "円"), "p"), "t")
			ElseIf Mid(temp3(2), 1, 4) = "値幅上限" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				kabukahigh = fncchardel(fncchardel(fncchardel(temp4(1), "円"), "p"), "t")
			ElseIf Mid(temp3(2), 1, 4) = "値幅下限" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				kabukalow = fncchardel(fncchardel(fncchardel(temp4(1), "円"), "p"), "t")
			ElseIf Mid(temp3(2), 1, 4) = "売買単位" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				tangenkabu = fncchardel(temp4(1), "枚")
			ElseIf Mid(temp3(2), 1, 3) = "ＳＱ日" Then
				token(temp(i + 1), ">", temp3, temp3num)
				token(temp3(2), "<", temp4, temp4num)
				infomation = infomation & "ＳＱ日：" & temp4(1)
				yoryoku = FtYoryoku
				Exit For
			End If
		Next 
	End Sub
	
	''' <summary>
	''' The text here has each label on its own line and its value on the next. Values are cut at
	''' "(", so only the part before any bracketed note is kept. Mid compares only the label's
	''' length, so a line such as "始値(円)" still matches 始値.
	''' </summary>
	Private Sub subGetKabuka3(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
		Dim temp(10000), temp3(1000), temp4(1000), temp5(1000) As String
		Dim i, tempnum, temp3num, temp4num, temp5num As Short
		Dim data1 As String
		
		data1 = fncFromHtmlToText(inputdata)
		'項目毎にtempに配列する
		token(data1, vbLf, temp, tempnum)
		For i = 1 To tempnum
			' Each line goes through fncchardel with vbCr before comparison, the same as the value
			' lines read below.
			data1 = fncchardel(temp(i), vbCr)
			
			If Mid(data1, 1, 3) = "現在値" Then
				' Only the first 現在値 is taken, and only if the caller passes owarine empty; later
				' occurrences leave it alone. This is also the only value that has commas passed
				' to fncchardel.
				If owarine = "" Then
					owarine = fncchardel(fncchardel(temp(i + 1), vbCr), ",")
				Else
				End If
			ElseIf Mid(data1, 1, 3) = "前日比" Then
				zenjitsuhi = fncchardel(temp(i + 1), vbCr)
				token(zenjitsuhi, "(", temp4, temp4num)
				zenjitsuhi = temp4(1)
			ElseIf Mid(data1, 1, 3) = "出来高" Then
				dekidaka = fncchardel(temp(i + 1), vbCr)
				token(dekidaka, "(", temp4, temp4num)
				dekidaka = temp4(1)
			ElseIf Mid(data1, 1, 2) = "始値" Then
				hajimene = fncchardel(temp(i + 1), vbCr)
				token(hajimene, "(", temp4, temp4num)
				hajimene = temp4(1)
			ElseIf Mid(data1, 1, 2) = "高値" Then
				takane = fncchardel(temp(i + 1), vbCr)
				token(takane, "(", temp4, temp4num)
				takane = temp4(1)
			ElseIf Mid(data1, 1, 2) = "安値" Then
				yasune = fncchardel(temp(i + 1), vbCr)
				token(yasune, "(", temp4, temp4num)
				yasune = temp4(1)
			ElseIf Mid(data1, 1, 5) = "売買単位：" Then
				tangenkabu = fncchardel(temp(i + 1), vbCr)
				token(tangenkabu, "株", temp4, temp4num)
				tangenkabu = temp4(1)
			ElseIf Mid(data1, 1, 6) = "数量</td" Then
				token(temp(i + 8), "/", temp3, temp3num)
				token(temp3(2), "：", temp4, temp4num)
				token(temp4(2), "&", temp5, temp5num)
				tangenkabu = temp5(1)
			ElseIf Mid(data1, 1, 7) = "株▲▼（単元：" Then
				token(data1, "：", temp4, temp4num)
				token(temp4(2), "株", temp5, temp5num)
				tangenkabu = temp5(1)
			ElseIf Mid(data1, 1, 5) = "制限値幅：" Then
				' Each of the next two lines gives a value inside double quotes: the first is the
				' lower limit and the second is the upper limit.
				token(temp(i + 1), """", temp3, temp3num)
				kabukalow = temp3(2)
				token(temp(i + 2), """", temp3, temp3num)
				kabukahigh = temp3(2)
			ElseIf Mid(data1, 1, 5) = "買付限度額" Then
				' Both limit labels clear infomation. 買付限度額 sets yoryoku only when Deal_Option(0)
				' is checked and does not stop the scan. 信用建限度額 sets it only when that option is
				' unchecked and always ends the loop.
				infomation = ""
				If Deal_Option(0).Checked = True Then
					yoryoku = fncchardel(fncchardel(temp(i + 1), vbCr), "円")
				Else
				End If
			ElseIf Mid(data1, 1, 6) = "信用建限度額" Then
				infomation = ""
				If Deal_Option(0).Checked = True Then
				Else
					yoryoku = fncchardel(fncchardel(temp(i + 1), vbCr), "円")
				End If
				Exit For
			End If
		Next 
	End Sub
	
	''' <summary>
	''' Reads only the available amount: whichever of 買付可能額 or 新規建可能額（総合） appears first supplies the
	''' next line, with 円 handed to fncchardel, and stops the scan. If neither label appears,
	''' yoryoku keeps its passed value.
	''' </summary>
	Private Sub yoryoku3(ByRef inputdata As String, ByRef yoryoku As String)
		Dim temp(10000) As String
		Dim data1 As String
		Dim i, tempnum As Short
		
		data1 = fncFromHtmlToText(inputdata)
		token(data1, vbLf, temp, tempnum)
		
		For i = 1 To tempnum
			data1 = fncchardel(temp(i), vbCr)
			
			If Mid(data1, 1, 5) = "買付可能額" Then
				yoryoku = fncchardel(fncchardel(temp(i + 1), vbCr), "円")
				Exit For
			ElseIf Mid(data1, 1, 10) = "新規建可能額（総合）" Then
				yoryoku = fncchardel(fncchardel(temp(i + 1), vbCr), "円")
				Exit For
			End If
		Next 
	End Sub
End Class
