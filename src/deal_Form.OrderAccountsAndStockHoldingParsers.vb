' Scrapes stock order and holdings HTML pages by splitting the text on line feeds, then on tag
' brackets, and reading values from fixed piece positions. Order rows go into the form-level
' Requestlist, and holdings go into Positionlist. Each list builder grows its array one slot past
' the last filled entry and returns the count of entries filled from index 1. While building the
' order list, fncGetStkRequestlist42 fetches each order's cancel form and passes the response from
' ObjWebResponse to fncGetStkRequestlistAccountCd4. The smaller functions scan a page for a marker
' and return a flag or an account label, which defaults to 一般.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Text.RegularExpressions
Imports System.Web
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Finds the first line containing &gt;状態&lt;, then treats each later line before
	''' &lt;/table&gt; that splits into at least 20 '&gt;' pieces as one order row. Returns 0 when
	''' the marker is absent.
	''' </summary>
	Private Function fncGetStkRequestlist42(ByRef inputdata As String) As Short
		Dim counter As Integer
		Dim i, j, k As Integer
		Dim n As Short
		Dim nLine, nData, nPart As Short
		Dim spLine1(10000) As String
		Dim spLine(1000) As String
		Dim spData(1000) As String
		Dim spData1(1000) As String
		Dim m As Integer
		Dim cntr As Boolean
		Dim preCntr As Integer
		Dim matchResult As Match
		
		m = 1
		' Discards earlier orders, and index 0 stays unused.
		ReDim Requestlist(m)
		i = 0
		cntr = False
		counter = 0
		preCntr = 0
		
		token(inputdata, vbLf, spLine1, n)
		For j = 1 To n
			matchResult = (System.Text.RegularExpressions.Regex.Match(spLine1(j), ".*>状態<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
			If matchResult.Success Then
				For k = j + 1 To n
					matchResult = System.Text.RegularExpressions.Regex.Match(spLine1(k), ".*</table>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
					If matchResult.Success Then
						Exit For
					End If
					token(spLine1(k), ">", spLine, nLine)
					' Rows with fewer than 20 pieces are skipped and use no slot.
					If nLine >= 20 Then
						token(spLine(4), "<", spData1, nData)
						' The name is cut to 8 characters, and the code is the 4 characters after
						' the first character of piece 6.
						Requestlist(m).meigara = VB.Mid(spData1(1), 1, 8)
						Requestlist(m).meigaracode = VB.Mid(spLine(6), 2, 4)
						token(spLine(9), "<", spData1, nData)
						' The first character of piece 9 gives the side, and the first two
						' characters of piece 13 pick the label; any other text leaves tradeType
						' unset.
						If VB.Mid(spData1(1), 1, 1) = "買" Then
							token(spLine(13), "<", spData1, nData)
							If VB.Mid(spData1(1), 1, 2) = "新規" Then
								Requestlist(m).tradeType = "信新:買"
							ElseIf VB.Mid(spData1(1), 1, 2) = "返済" Then
								Requestlist(m).tradeType = "信返:買"
							ElseIf VB.Mid(spData1(1), 1, 2) = "品受" Then
								Requestlist(m).tradeType = "現引き"
							Else
							End If
						ElseIf VB.Mid(spData1(1), 1, 1) = "売" Then
							token(spLine(13), "<", spData1, nData)
							If VB.Mid(spData1(1), 1, 2) = "新規" Then
								Requestlist(m).tradeType = "信新:売"
							ElseIf VB.Mid(spData1(1), 1, 2) = "返済" Then
								Requestlist(m).tradeType = "信返:売"
							ElseIf VB.Mid(spData1(1), 1, 2) = "品渡" Then
								Requestlist(m).tradeType = "現渡し"
							Else
							End If
						Else
							' Rows with neither side character carry the delivery kind in piece 10
							' and are four pieces shorter, so preCntr = -4 shifts every later read
							' back by four.
							token(spLine(10), "<", spData1, nData)
							If spacealldel(VB.Mid(spData1(1), 1, 2)) = "品受" Then
								Requestlist(m).tradeType = "現引き"
								preCntr = -4
							ElseIf spacealldel(VB.Mid(spData1(1), 1, 2)) = "品渡" Then
								Requestlist(m).tradeType = "現渡し"
								preCntr = -4
							Else
							End If
						End If
						' The quantity is the text before 株, taken from piece 16 on normal rows
						' and from piece 12 on shifted rows.
						token(spLine(16 + preCntr), "株", spData1, nData)
						Requestlist(m).OrderValue = fncchardel(spacealldel(spData1(1)), vbTab)
						token(spLine(19 + preCntr), "<", spData1, nData)
						Requestlist(m).OrderPrice = fncchardel(spacealldel(spData1(1)), vbTab)
						' A limit order holds an extra price piece, read up to 円, and counter = 1
						' moves date, time, status and link one piece later. For example, a
						' shifted limit row reads its date from piece 21 + 1 - 4 = 18.
						If Requestlist(m).OrderPrice = "指値" Then
							token(spLine(20 + preCntr), "円", spData1, nData)
							Requestlist(m).OrderPrice = spacealldel(spData1(1))
							counter = 1
						Else
							counter = 0
						End If
						' The text before 日 becomes MM/dd only if it passes IsDate once 日 is
						' appended.
						token(spLine(21 + counter + preCntr), "日", spData1, nData)
						If IsDate(spData1(1) & "日") Then
							Requestlist(m).date_Renamed = Format(CType(spData1(1) & "日", Date), "MM/dd")
						Else
						End If
						token(spLine(21 + counter + preCntr), "<", spData1, nData)
						' The time is the part after 日 in the same piece's text before <.
						token(spData1(1), "日", spData, nPart)
						Requestlist(m).time = spData(2)
						token(spLine(27 + counter + preCntr), "<", spData1, nData)
						Requestlist(m).status = spData1(1)
						token(spLine(30 + counter + preCntr), """", spData1, nData)
						' The link is the second '"'-delimited part with its first three
						' characters dropped. When that part has three characters or fewer, https
						' and AccountCd stay unset.
						If Len(spData1(2)) - 3 >= 1 Then
							Requestlist(m).https = BrokerUrl(4) & "/Members/Trade/" & Mid(spData1(2), 4, Len(spData1(2)) - 3)
							strURI = Requestlist(m).https
							If strURI <> "" Then
								' Each order costs one request. If an error text comes back or
								' oHttpStatus is false, the account falls back to 一般.
								Call GetoHttp(strURI, "Get_株式注文取り消しフォーム表示（口座情報取得用）")
								Me.Errinfomation = fncGetErrInfomation4(ObjWebResponse, "株式注文取り消しフォーム表示（口座情報取得用）")
								If Errinfomation = "" And oHttpStatus Then
									Requestlist(m).AccountCd = fncGetStkRequestlistAccountCd4(ObjWebResponse)
								Else
									Requestlist(m).AccountCd = "一般"
								End If
							Else
							End If
						Else
						End If
						
						' Both shifts are reset so the next row starts unshifted, and the new
						' empty slot is added for it.
						m = m + 1
						counter = 0
						preCntr = 0
						ReDim Preserve Requestlist(m)
					Else
					End If
				Next 
				' Only the first status table is parsed.
				Exit For
			End If
		Next 
		fncGetStkRequestlist42 = m - 1
		
	End Function
	''' <summary>
	''' Returns 1 when any line contains open_trade_kbn=1, ignoring case, and 0 otherwise, including
	''' for empty input.
	''' </summary>
	Private Function fncGetMgnOpenTradeKbn(ByRef inputdata As String) As Short
		Dim i As Integer
		Dim n As Short
		Dim spLine(10000) As String
		Dim matchResult As Match
		
		fncGetMgnOpenTradeKbn = 0
		
		token(inputdata, vbLf, spLine, n)
		For i = 1 To n
			matchResult = (System.Text.RegularExpressions.Regex.Match(spLine(i), ".*open_trade_kbn=1.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
			If matchResult.Success Then
				fncGetMgnOpenTradeKbn = 1
				Exit For
			End If
		Next 
	End Function
	Private Function fncGetStkRequestlistAccountCd3(ByRef inputdata As String) As String
		'口座情報選択
		Dim i As Integer
		Dim n As Short
		Dim spLine(10000) As String
		Dim matchResult As Match
		
		' The result becomes 特定 only when some line holds >特定預り< as whole cell text, bounded by
		' tag brackets.
		fncGetStkRequestlistAccountCd3 = "一般"
		
		token(inputdata, vbLf, spLine, n)
		For i = 1 To n
			matchResult = (System.Text.RegularExpressions.Regex.Match(spLine(i), ".*>特定預り<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd3 = "特定"
				Exit For
			End If
		Next 
	End Function
	
	Private Function fncGetStkRequestlistAccountCd4(ByRef inputdata As String) As String
		'口座情報選択
		Dim i As Integer
		Dim n As Short
		Dim spLine(10000) As String
		Dim matchResult As Match
		
		' The patterns are tried in order within each line, and the first matching line ends the
		' scan. Within a line, 口座区分 beats 税区分, and 特定 beats 一般. A line reading 税区分 特定 therefore
		' returns 特定 unless an earlier line named 口座区分.
		fncGetStkRequestlistAccountCd4 = "一般"
		
		token(inputdata, vbLf, spLine, n)
		For i = 1 To n
			matchResult = System.Text.RegularExpressions.Regex.Match(spLine(i), ".*口座区分.*特定.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd4 = "特定"
				Exit For
			End If
			
			matchResult = System.Text.RegularExpressions.Regex.Match(spLine(i), ".*口座区分.*一般.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd4 = "一般"
				Exit For
			End If
			
			matchResult = System.Text.RegularExpressions.Regex.Match(spLine(i), ".*税区分.*特定.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd4 = "特定"
				Exit For
			End If
			
			matchResult = System.Text.RegularExpressions.Regex.Match(spLine(i), ".*税区分.*一般.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd4 = "一般"
				Exit For
			End If
			
			' 代用 is returned only when a line has 預り区分 before 代用 and matched none of the first
			' four patterns.
			matchResult = System.Text.RegularExpressions.Regex.Match(spLine(i), ".*預り区分.*代用.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If matchResult.Success Then
				fncGetStkRequestlistAccountCd4 = "代用"
				Exit For
			End If
		Next 
	End Function
	
	
	''信用取引							'2010-03-11
	Private Function fncGetMgnAccountCd3(ByRef inputdata As String) As String
		'口座情報選択
		Dim i As Integer
		Dim n As Short
		Dim spLine(10000) As String
		Dim matchResult As Match
		
		' Unlike the order version, this matches 特定預り anywhere in a line, with no surrounding
		' brackets required.
		fncGetMgnAccountCd3 = "一般"
		
		token(inputdata, vbLf, spLine, n)
		For i = 1 To n
			matchResult = (System.Text.RegularExpressions.Regex.Match(spLine(i), ".*特定預り.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
			If matchResult.Success Then
				fncGetMgnAccountCd3 = "特定"
				Exit For
			End If
			
		Next 
	End Function
	
	''' <summary>
	''' Counts lines whose first tag begins td class="ta1 (with either quote style) as cells. The
	''' cell number i picks which field to read from the lines just below, and six cells make one
	''' holding.
	''' </summary>
	Private Function fncGetStkPositionlist(ByRef inputdata As String) As Short
		Dim j, i, k As Short
		Dim n As Short
		Dim nLine, nData, nData2 As Short
		Dim spLine1(10000) As String
		Dim spLine(1000) As String
		Dim spData(1000) As String
		Dim spData2(1000) As String
		
		Dim l As Short
		Dim cntr As Short
		Dim m As String
		
		l = 1
		ReDim Positionlist(l)
		i = 0
		
		token(inputdata, vbLf, spLine1, n)
		For j = 1 To n
			' Clearing these slots keeps pieces from an earlier line out of the ta1 test when the
			' current line has fewer pieces.
			spLine(1) = ""
			spLine(2) = ""
			spLine(3) = ""
			
			spData(1) = ""
			spData(2) = ""
			spData(3) = ""
			token(spLine1(j), ">", spLine, nLine)
			token(spLine(1), "<", spData, nData)
			If Mid(spData(2), 1, 13) = "td class=""ta1" Or Mid(spData(2), 1, 13) = "td class='ta1" Then
				i = i + 1
				Select Case i
					Case 1
						' Takes the first line from j+2 to j+5 that has at least four pieces and a
						' quote-stripped link longer than 7 characters. It drops those 7
						' characters and prefixes basedir.
						For k = j + 2 To j + 5
							token(spLine1(k), ">", spLine, nLine)
							If nLine >= 4 Then
								token(spLine(3), "<", spData, nData)
								m = fncchardel(spData(2), """")
								If Len(m) - 7 >= 1 Then
									Positionlist(l).https = basedir & Mid(m, 8, Len(m) - 7)
									
									token(spLine(4), "<", spData, nData)
									Positionlist(l).tradeType = "現物売り"
									Exit For
								End If
							Else
								
							End If
						Next 
					Case 2
						token(spLine1(j + 2), ">", spLine, nLine)
						token(spLine(1), "<", spData, nData)
						Positionlist(l).meigara = spacealldel(fncchardel(spData(1), vbTab))
						token(spLine1(j + 3), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						' The code is the first 4 characters.
						Positionlist(l).meigaracode = Mid(spData(1), 1, 4)
					Case 3
						token(spLine1(j + 2), ">", spLine, nLine)
						' The quantity and the waiting quantity are each the text before the first
						' space.
						token(spLine(2), " ", spData, nData)
						Positionlist(l).positionValue = spData(1)
						token(spLine1(j + 3), ">", spLine, nLine)
						token(spLine(2), " ", spData, nData)
						Positionlist(l).waitValue = spData(1)
					Case 4
						
					' The fourth cell carries nothing that is read.
					Case 5
						token(spLine1(j + 2), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						Positionlist(l).nowPrice = spData(1)
					Case 6
						' The profit comes from the first line from j+3 to j+6 that has at least
						' three pieces, and the rate search starts again at j+6.
						For k = j + 3 To j + 6
							token(spLine1(k), ">", spLine, nLine)
							
							If Not nLine < 3 Then
								token(spLine(2), "<", spData, nData)
								Positionlist(l).Profit = spData(1)
								Exit For
							Else
							End If
						Next 
						For k = j + 6 To j + 9
							token(spLine1(k), ">", spLine, nLine)
							
							If Not nLine < 3 Then
								token(spLine(2), "<", spData, nData)
								token(spData(1), " ", spData2, nData2)
								' The rate keeps only the text before a space, padded with two
								' trailing spaces.
								Positionlist(l).Profitrate = spData2(1) & "  "
								
								Exit For
							Else
							End If
						Next 
						' The sixth cell closes the entry, and resetting i lets the next ta1 cell
						' start a new holding.
						l = l + 1
						ReDim Preserve Positionlist(l)
						i = 0
				End Select
			Else
				
			End If
		Next 
		fncGetStkPositionlist = l - 1
		
	End Function
	
	'backup_deal在庫情報取得(2006.8よりサイトの仕様変更による)
	Private Function fncGetStkPositionlist2(ByRef inputdata As String) As Short
		' Handles another page layout, where a cell is a line whose first tag is exactly TD
		' align="center" valign="middle" or its right-aligned form. Nine cells make one holding.
		Dim newt, j, l As Short
		Dim n As Short
		Dim nLine, nData As Short
		Dim spLine1(10000) As String
		Dim spLine(1000) As String
		Dim spData(1000) As String
		Dim m As Short
		Dim cntr As Short
		Dim Buy As String
		Dim Price As String
		Dim BuyPrice As String
		
		Buy = ""
		newt = 1
		' Preserve keeps slots 0 and 1 rather than clearing them, so values from a previous run
		' remain until overwritten.
		ReDim Preserve Positionlist(newt)
		l = 0
		
		token(inputdata, vbLf, spLine1, n)
		For m = 1 To n
			spLine(1) = ""
			spLine(2) = ""
			spLine(3) = ""
			spLine(4) = ""
			spLine(5) = ""
			
			spData(1) = ""
			spData(2) = ""
			spData(3) = ""
			token(spLine1(m), ">", spLine, nLine)
			token(spLine(1), "<", spData, nData)
			If spData(2) = "TD align=""center"" valign=""middle""" Or spData(2) = "TD align=""right"" valign=""middle""" Then
				l = l + 1
				
				Select Case l
					Case 1
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), """", spData, nData)
						' The link is the text between the first pair of quotes in piece 2.
						Positionlist(newt).https = basedir & spData(2)
						
						token(spLine(5), "<", spData, nData)
						Positionlist(newt).tradeType = "現物売り"
						
					Case 2
						
					Case 3
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(5), "<", spData, nData)
						' Full-width brackets and 株 are removed before the name is cut to 8
						' characters, and the code is the last 4 characters on the next line.
						Positionlist(newt).meigara = Mid(fncchardel(fncchardel(fncchardel(spData(1), "（"), "株"), "）"), 1, 8)
						token(spLine1(m + 1), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						Positionlist(newt).meigaracode = VB.Right(spData(1), 4)
					Case 4
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						Positionlist(newt).positionValue = spData(1)
					Case 5
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						' The purchase price is kept in Buy for the rate computed at cell 8.
						Buy = spData(1)
						Positionlist(newt).getPrice = spData(1)
					Case 6
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						Positionlist(newt).nowPrice = spData(1)
					Case 7
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						BuyPrice = spData(1)
					Case 8
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						' When piece 2 is not numeric, the profit is read from piece 3 instead.
						If IsNumeric(spData(1)) Then
							Positionlist(newt).Profit = spData(1)
						Else
							token(spLine1(m), ">", spLine, nLine)
							token(spLine(3), "<", spData, nData)
							Positionlist(newt).Profit = spData(1)
						End If
						' The rate is Profit / (Buy × quantity) × 100, rounded to two places. For
						' example, a profit of 5000 with a buy price of 1000 and 100 shares gives
						' 5000 / 100000 × 100 = 5. If any input is non-numeric, the rate becomes
						' "0  ".
						If IsNumeric(Buy) And IsNumeric(Positionlist(newt).positionValue) And IsNumeric(Positionlist(newt).Profit) Then
							Positionlist(newt).Profitrate = fncFourdownFiveup(CDec(Positionlist(newt).Profit / (Buy * Positionlist(newt).positionValue) * 100), 2) & "  "
						Else
							Positionlist(newt).Profitrate = 0 & "  "
						End If
					Case 9
						token(spLine1(m), ">", spLine, nLine)
						token(spLine(2), "<", spData, nData)
						' The ninth cell closes the entry and starts counting cells anew.
						Positionlist(newt).waitValue = spData(1)
						
						newt = newt + 1
						ReDim Preserve Positionlist(newt)
						l = 0
				End Select
			Else
				
			End If
		Next 
		fncGetStkPositionlist2 = newt - 1
		
	End Function
End Class
