' Parses a futures broker's order-list pages into the shared Requestlist array and extracts single
' link or form URLs from the same HTML. The list parsers fill Requestlist from index 1 and return
' a count of entries. Each entry gets a display name such as 225先物(MM月), a product code from 1005
' to 1008, a 先新: or 先返: side prefix, quantity, price, date, time, status and a detail URL.
' fncGetFtRequestlist2 reads table cells line by line, while fncGetFtRequestlist4 and
' fncGetFtRequestlist4m match whole rows with regular expressions. The 4m variant also fetches
' each order's detail page through GetoHttp before it fills that entry. The URL helpers return an
' empty string when nothing matches.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns the action URL of the id-th form, counting from 1. Forms whose action comes before
	''' method are counted first; forms with method first are counted only when that first pass
	''' yields nothing. MatchCount is not reset between the passes, so with two action-first forms
	''' and id = 3, the first method-first form is returned. An id of zero or less returns "".
	''' </summary>
	Private Function fncGetActionft(ByRef inputdata As String, ByVal id As Short) As String
		
		Dim astrArray(100) As String
		Dim ipart As Short
		
		Dim chkpattern As String
        Dim re As Regex
		Dim aMatch As Match
		
		Dim MatchCount As Short
		Dim fncGetActionft_Renamed As String
		chkpattern = "<form action=""(?<url>.*?)"".*?method"
		re = New Regex(chkpattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
		aMatch = re.Match(inputdata)
		MatchCount = 0
		fncGetActionft_Renamed = ""
        ipart = 0
		Do While aMatch.Success
			Dim matchStr As String = aMatch.Groups("url").Value
			
			MatchCount = MatchCount + 1
			If MatchCount = id Then
				fncGetActionft_Renamed = (matchStr)
			Else
			End If
			
			aMatch = aMatch.NextMatch
		Loop 
		' The second pattern runs only when the first pass left the result empty.
		If fncGetActionft_Renamed = "" Then
			chkpattern = "<form method.*?action=""(?<url>.*?)"""
			re = New Regex(chkpattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			aMatch = re.Match(inputdata)
			ipart = 0
			Do While aMatch.Success
				Dim matchStr As String = aMatch.Groups("url").Value
				
				MatchCount = MatchCount + 1
				If MatchCount = id Then
					fncGetActionft_Renamed = (matchStr)
				Else
				End If
				
				aMatch = aMatch.NextMatch
			Loop 
		Else
		End If
		
		fncGetActionft = fncGetActionft_Renamed
	End Function

    ''' <summary>
    ''' The greedy leading .* with Singleline pushes the single match to the last link whose text
    ''' starts with 指定終了, so that link's href is returned, or "" when there is none.
    ''' </summary>
    Private Function fncGetValueUrlft(ByRef inputdata As String) As String

        Dim MatchCount As Short
        Dim chkpattern As String
        Dim re As Regex
        Dim aMatch As Match

        chkpattern = ".*<a href=""(?<url>.*?)"">指定終了"
        re = New Regex(chkpattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        aMatch = re.Match(inputdata)
        MatchCount = 0
        fncGetValueUrlft = ""
        ' After the greedy match no later text can match again, so the loop ends after one pass.
        Do While aMatch.Success
            Dim matchStr As String = aMatch.Groups("url").Value

            fncGetValueUrlft = (matchStr)

            aMatch = aMatch.NextMatch
        Loop

    End Function

    ''' <summary>
    ''' Works like fncGetValueUrlft but for the last link whose text starts with 戻る.
    ''' </summary>
    Private Function fncGetBackUrlft(ByRef inputdata As String) As String

        Dim MatchCount As Short
        Dim chkpattern As String
        Dim re As Regex
        Dim aMatch As Match

        chkpattern = ".*<a href=""(?<url>.*?)"">戻る"
        re = New Regex(chkpattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        aMatch = re.Match(inputdata)
        MatchCount = 0
        fncGetBackUrlft = ""
        Do While aMatch.Success
            Dim matchStr As String = aMatch.Groups("url").Value

            fncGetBackUrlft = (matchStr)

            aMatch = aMatch.NextMatch
        Loop

    End Function
    ''' <summary>
    ''' Fills Requestlist from a list page in which each table cell sits on its own line, and
    ''' returns the number of orders whose ten cells were all seen.
    ''' </summary>
    Private Function fncGetFtRequestlist2(ByRef inputdata As String) As Short
		Dim aryCell(10000) As String
		Dim b(1000) As String
		Dim c(1000) As String
		Dim iPart, j, ipit, iLine, ibn, icn As Short
		Dim blankflg As String = ""
		
		iPart = 1
		' Slot 1 is prepared before the first cell is read; iPart always names the slot being
		' filled.
		ReDim Preserve Requestlist(iPart)
		j = 0
		'明細（個別銘柄）の行に分割    
		call token(inputdata, vbLf, aryCell, iLine)
		For ipit = 1 To iLine
			' The pieces are cleared so text from the previous line cannot be mistaken for this
			' line's tag.
			b(1) = ""
			b(2) = ""
			b(3) = ""
			b(4) = ""
			b(5) = ""
			c(1) = ""
			c(2) = ""
			c(3) = ""
			call token(aryCell(ipit), ">", b, ibn)
			call token(b(1), "<", c, icn)
			' c(2) holds the tag text of the line's first element. Only TD tags that open with one
			' of these exact align/valign strings count as data cells, compared on their first 30,
			' 32 or 33 characters.
			If Mid(c(2), 1, 30) = "TD align=""center"" valign=""top""" Or Mid(c(2), 1, 30) = "TD valign=""top"" align=""center""" Or Mid(c(2), 1, 33) = "TD align=""center"" valign=""middle""" Or Mid(c(2), 1, 33) = "TD valign=""middle"" align=""center""" Or Mid(c(2), 1, 32) = "TD align=""right"" valign=""middle""" Or Mid(c(2), 1, 33) = "TD align=""right""  valign=""middle""" Then
				' j is the column number of this cell within the current order.
				j = j + 1
				
				Select Case j 
					' The first cell holds the detail link. Cutting the text after the first ">"
					' at quotes leaves the href in c(2), which is joined to basedir.
					Case 1
						c(2) = ""
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(2), """", c, icn)
						If c(2) <> "" Then
							Requestlist(iPart).https = basedir & c(2)
						Else
							Requestlist(iPart).https = ""
						End If
						Requestlist(iPart).AccountCd = "先物"
					Case 2
						call token(aryCell(ipit), ">", b, ibn)
						' A name starting with 日経２２５先物 gives 225先物 with code 1006; any other name
						' is taken as the mini contract with code 1005. The month is characters 4
						' and 5 of b(6).
						If Mid(b(5), 1, 7) = "日経２２５先物" Then
							Requestlist(iPart).meigara = "225先物(" & Mid(b(6), 4, 2) & "月)"
							Requestlist(iPart).meigaracode = "1006"
						Else
							Requestlist(iPart).meigara = "225ミニ(" & Mid(b(6), 4, 2) & "月)"
							Requestlist(iPart).meigaracode = "1005"
						End If
					' This cell only sets the 先新: or 先返: prefix that the next cell puts in front
					' of the trade type. If neither 新規 nor 返済 is found, the prefix is empty.
					Case 3
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(2), "<", c, icn)
						If Mid(c(1), 1, 2) = "新規" Then
							blankflg = "先新:"
						ElseIf Mid(c(1), 1, 2) = "返済" Then 
							blankflg = "先返:"
						Else
							call token(b(5), "<", c, icn)
							If Mid(c(1), 1, 2) = "返済" Then
								blankflg = "先返:"
							Else
								blankflg = ""
							End If
						End If
					Case 4
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(4), "<", c, icn)
						Requestlist(iPart).tradeType = blankflg & c(1)
					Case 5
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(2), "<", c, icn)
						Requestlist(iPart).OrderValue = c(1)
					Case 6
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(2), "<", c, icn)
						Requestlist(iPart).OrderPrice = c(1)
					Case 7
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(2), "<", c, icn)
						If IsDate(c(1)) Then
							Requestlist(iPart).date_Renamed = c(1)
							call token(b(3), "<", c, icn)
							' The brackets are removed from the time, so "[10:15]" becomes
							' "10:15".
							Requestlist(iPart).time = fncchardel(fncchardel(c(1), "["), "]")
						Else
							' A cell that is not a date takes back the j increment, so the next
							' qualifying cell is tried again as column 7.
							j = j - 1
						End If
					' The eighth column is read but nothing is kept from it.
					Case 8

					Case 9
						call token(aryCell(ipit), ">", b, ibn)
						call token(b(5), "<", c, icn)
						Requestlist(iPart).status = c(1)
					' The tenth cell closes the order: a new slot is opened and column counting
					' restarts.
					Case 10
						iPart = iPart + 1
						ReDim Preserve Requestlist(iPart)
						j = 0
				End Select
			Else
			End If
			
		Next 
		
		' iPart is one past the finished orders. For example, two full rows leave iPart at 3 and
		' return 2; a trailing row with fewer than ten cells is not counted.
		fncGetFtRequestlist2 = iPart - 1
		
	End Function
	
	''' <summary>
	''' Builds Requestlist from one regex match per order row and returns the number of rows
	''' matched.
	''' </summary>
	Private Function fncGetFtRequestlist4(ByRef inputdata As String) As Short
		Dim iPart As Integer
		
		Dim strCode As String
		Dim segment As String
		Dim tradeType As String
		Dim tradeType2 As String
		Dim OrderValue As String
		Dim OrderPrice As String
		Dim date_Renamed As String
		Dim time_Renamed As String
		Dim status As String
		Dim Url As String
		
		Dim urlBn As String
		Dim bn As Short
		
		Dim chkPattern As String
        Dim re As Regex
		Dim aMatch As Match
		
		Dim aryOrder(100) As String
		
		' Login4mobile selects the row pattern. The light layout uses BGCOLOR="" rows with a
		' quantity ending in 枚, and the PC layout uses class="m" rows.
		If Login4mobile Then
			chkPattern = "<TR BGCOLOR="""".*?" & "SecurityType=.*?" & "Market=.*?>(?<meigara>.*?)" & "<.*?" & "<FONT COLOR.*?>(?<tradetype>.*?)<.*?" & "<FONT COLOR.*?>(?<tradetype2>.*?)<.*?" & "<TD ALIGN=RIGHT>.*?>(?<ordervalue>.*?)枚.*?" & "<TD ALIGN=RIGHT>.*?>(?<orderprice>.*?)<.*?" & "<TD ALIGN=LEFT>.*?>(?<orderdate>.*?)<.*?" & "OrderCode=.*?>(?<status>.*?)<.*?" & "<A HREF=""(?<url>.*?)"">"
			re = New Regex(chkPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			aMatch = re.Match(inputdata)
		Else
			chkPattern = "<TR class=""m"".*?" & "SecurityType=.*?" & "Market=.*?>(?<meigara>.*?)" & "<.*?" & "<FONT COLOR.*?>(?<tradetype>.*?)<.*?" & "<FONT COLOR.*?>(?<tradetype2>.*?)<.*?" & "<TD ALIGN.*?>(?<ordervalue>.*?)<.*?" & "<TD ALIGN.*?>(?<orderprice>.*?)</TD.*?" & "<TD ALIGN.*?>(?<orderdate>.*?)<.*?" & "OrderDetail.*?>(?<status>.*?)<.*?" & "<A HREF=""(?<url>.*?)"">"
			re = New Regex(chkPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
			aMatch = re.Match(inputdata)
		End If
		iPart = 0
		Do While aMatch.Success
			iPart = iPart + 1
			' The first match clears any earlier list, and each later match grows it. With no
			' match, Requestlist is left as it was and 0 is returned.
			If iPart = 1 Then ReDim Requestlist(iPart) Else ReDim Preserve Requestlist(iPart)
			
			strCode = fncchardel(fncchardel(fncchardel(aMatch.Groups("meigara").Value, vbCr), vbLf), vbTab)
			segment = fncchardel(strCode, " ")
			strCode = fncchardel(segment, "　")
			tradeType = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("tradetype").Value, vbCr), vbLf), vbTab), " "), "　")
			tradeType2 = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("tradetype2").Value, vbCr), vbLf), vbTab), " "), "　")
			OrderValue = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("ordervalue").Value, vbCr), vbLf), vbTab), "枚"), " "), "　")
			OrderPrice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("orderprice").Value, vbCr), vbLf), vbTab), "円"), " "), "　")
			' A limit price loses its 指値 prefix, so 指値38000 becomes 38000. Values shorter than
			' three characters are kept as they are.
			If Not Len(OrderPrice) < 3 Then
				If Mid(OrderPrice, 1, 2) = "指値" Then
					If Login4mobile Then
						OrderPrice = Mid(OrderPrice, 3, Len(OrderPrice) - 2)
					Else
                        ' In the PC layout the price cell still carries markup, so only the piece
                        ' after the first ">" is kept.
                        call token(OrderPrice, ">", aryOrder, bn)
						OrderPrice = aryOrder(2)
					End If
				End If
			End If
			
			date_Renamed = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("orderdate").Value, vbCr), vbLf), vbTab), " "), "　")
            ' The date is cut at 日. When IsDate accepts the part up to and including 日, it is
            ' reformatted as MM/dd; the text after 日 becomes the time.
            call token(date_Renamed, "日", aryOrder, bn)
            date_Renamed = aryOrder(1) & "日"
			
			If IsDate(date_Renamed) Then
				date_Renamed = Format(CDate(date_Renamed), "MM/dd")
			Else
			End If
			
			time_Renamed = aryOrder(2)
			status = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("status").Value, vbCr), vbLf), vbTab), " "), "　")
			If Login4mobile Then
				Url = fncchardel(fncchardel(fncchardel(aMatch.Groups("url").Value, vbCr), vbLf), vbTab)
				' On the light site, a leading ".." is replaced by BrokerUrl(4) plus /Light/Trade,
				' so "../Order/x" becomes BrokerUrl(4)/Light/Trade/Order/x.
				If Mid(Url, 1, 2) = ".." Then
					urlBn = BrokerUrl(4) & "/Light/Trade" & Mid(Url, 3, Len(Url) - 2)
				Else
					urlBn = BrokerUrl(4) & Url
				End If
			Else
				Url = fncchardel(fncchardel(fncchardel(aMatch.Groups("url").Value, vbCr), vbLf), vbTab)
				' PC links that are already absolute https URLs are kept; relative links are
				' placed under the OrderDeriv path.
				If Mid(Url, 1, 5) = "https" Then
					urlBn = Url
				Else
					urlBn = BrokerUrl(4) & "/ap/PC/Trade/OrderDeriv/" & Url
				End If
			End If
			
            ' The month starts just after the product name. 日経平均先物 has 6 characters, so the month
            ' is Mid(strCode, 7, 2); TOPIX先物 gives 8, and the 9-character mini names give 10. A
            ' name matching none of these leaves meigara and meigaracode unset.
            call token(strCode, "　", aryOrder, bn)
			If Mid(aryOrder(1), 1, 6) = "日経平均先物" Then
				Requestlist(iPart).meigara = "225先物(" & Mid(strCode, 7, 2) & "月)"
				Requestlist(iPart).meigaracode = "1006"
            ElseIf Mid(aryOrder(1), 1, 9) = "日経２２５ｍｉｎｉ" Then
				Requestlist(iPart).meigara = "225ミニ(" & Mid(strCode, 10, 2) & "月)"
				Requestlist(iPart).meigaracode = "1005"
            ElseIf Mid(aryOrder(1), 1, 9) = "日経225mini" Then
				Requestlist(iPart).meigara = "225ミニ(" & Mid(strCode, 10, 2) & "月)"
				Requestlist(iPart).meigaracode = "1005"
            ElseIf Mid(aryOrder(1), 1, 7) = "TOPIX先物" Then
				Requestlist(iPart).meigara = "TPX先物(" & Mid(strCode, 8, 2) & "月)"
				Requestlist(iPart).meigaracode = "1007"
            ElseIf Mid(aryOrder(1), 1, 7) = "ＴＯＰＩＸ先物" Then
				Requestlist(iPart).meigara = "TPX先物(" & Mid(strCode, 8, 2) & "月)"
				Requestlist(iPart).meigaracode = "1007"
            ElseIf Mid(aryOrder(1), 1, 9) = "ミニＴＯＰＩＸ先物" Then
				Requestlist(iPart).meigara = "TPXミニ(" & Mid(strCode, 10, 2) & "月)"
				Requestlist(iPart).meigaracode = "1008"
            ElseIf Mid(aryOrder(1), 1, 9) = "ミニTOPIX先物" Then
				Requestlist(iPart).meigara = "TPXミニ(" & Mid(strCode, 10, 2) & "月)"
				Requestlist(iPart).meigaracode = "1008"
            ElseIf Mid(aryOrder(1), 1, 9) = "ﾐﾆTOPIX先物" Then
				Requestlist(iPart).meigara = "TPXミニ(" & Mid(strCode, 10, 2) & "月)"
				Requestlist(iPart).meigaracode = "1008"
			Else
			End If
			Requestlist(iPart).AccountCd = "先物"
			
			' Any side other than 買 is treated as a sale, and any type other than 新規 as a closing
			' order.
			If tradeType = "買" Then
				If tradeType2 = "新規" Then
					Requestlist(iPart).tradeType = "先新:買"
				Else
					Requestlist(iPart).tradeType = "先返:買"
				End If
			Else
				If tradeType2 = "新規" Then
					Requestlist(iPart).tradeType = "先新:売"
				Else
					Requestlist(iPart).tradeType = "先返:売"
				End If
			End If
			Requestlist(iPart).OrderValue = OrderValue
			Requestlist(iPart).OrderPrice = OrderPrice
			Requestlist(iPart).date_Renamed = date_Renamed
			Requestlist(iPart).time = time_Renamed
			Requestlist(iPart).status = status
            Requestlist(iPart).https = urlBn
			
			aMatch = aMatch.NextMatch
		Loop 
		
		fncGetFtRequestlist4 = iPart
		
	End Function
	
	''' <summary>
	''' Matches each order block on a mobile list page and fills one Requestlist entry per block.
	''' For each order it fetches the detail page to get the date, time, quantity and price, then
	''' returns the count.
	''' </summary>
	Private Function fncGetFtRequestlist4m(ByVal inputdata As String) As Short
		Dim iPart As Integer
		Dim strCode As String
		Dim tradeType As String
		Dim status As String
		Dim url As String
        Dim aryOrder(100) As String
        Dim ibn As Short
		
		Dim chkPattern As String
        Dim re As Regex
		Dim aMatch As Match
		
		' Blocks start after a dashed <BR> rule and a ・ bullet. The url is the href of the link
		' whose text begins with [取消, which follows the [訂正] marker.
		chkPattern = "---------------<BR>" & "・.*?" & "(?<meigara>.*?)<br>" & _
			".*?" & "(?<tradetype>.*?)<BR>" & _
			".*?" & "(?<status>.*?)<br>" & _
			".*?" & "\[訂正\].*?" & "a href=""(?<url>.*?)"">\[取消"

        re = New Regex(chkPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
		aMatch = re.Match(inputdata)
		iPart = 0
		Do While aMatch.Success
            Dim hyy As String
            Dim hmm As String

            hyy = fncchardel(fncchardel(fncchardel(aMatch.Groups("yyyy").Value, vbCr), vbLf), vbTab)
            hmm = fncchardel(fncchardel(fncchardel(aMatch.Groups("dd").Value, vbCr), vbLf), vbTab)
			iPart = iPart + 1
			' The list is grown with Preserve from the first match. With no match, Requestlist is
			' left untouched and 0 is returned.
			ReDim Preserve Requestlist(iPart)
            strCode = fncchardel(fncchardel(fncchardel(aMatch.Groups("meigara").Value, vbCr), vbLf), vbTab)
            tradeType = fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("tradetype").Value, vbCr), vbLf), vbTab), "　")
            status = fncchardel(fncchardel(fncchardel(fncchardel(aMatch.Groups("status").Value, vbCr), vbLf), vbTab), "　")
            url = fncchardel(fncchardel(fncchardel(aMatch.Groups("url").Value, vbCr), vbLf), vbTab)
            ' GetoHttp has to run first, because subGetFtDetailRequest4m reads ObjWebResponse for
            ' this order's detail values. This means one request is made per listed order.
            strURI = url
            Call GetoHttp(strURI, "Get_先物注文訂正・取り消し詳細表示")
            Dim date4m As String = ""
            Dim time4m As String = ""
            Dim OrderValue4m As String = ""
            Dim OrderPrice4m As String = ""
            Call subGetFtDetailRequest4m(ObjWebResponse, date4m, time4m, OrderValue4m, OrderPrice4m)

            ' The name is split at a half-width space and the second piece is used as the month.
            ' An unknown name falls back to 225先物 with code 1006.
            Call token(strCode, " ", aryOrder, ibn)
            If Mid(aryOrder(1), 1, 6) = "日経平均先物" Then
                Requestlist(iPart).meigara = "225先物(" & aryOrder(2) & "月)"
                Requestlist(iPart).meigaracode = "1006"
            ElseIf Mid(aryOrder(1), 1, 9) = "日経225mini" Then
                Requestlist(iPart).meigara = "225ミニ(" & aryOrder(2) & "月)"
                Requestlist(iPart).meigaracode = "1005"
            ElseIf Mid(aryOrder(1), 1, 7) = "TOPIX先物" Then
                Requestlist(iPart).meigara = "TPX先物(" & aryOrder(2) & "月)"
                Requestlist(iPart).meigaracode = "1007"
            ElseIf Mid(aryOrder(1), 1, 9) = "ﾐﾆTOPIX先物" Then
                Requestlist(iPart).meigara = "TPXミニ(" & aryOrder(2) & "月)"
                Requestlist(iPart).meigaracode = "1008"
            Else
                Requestlist(iPart).meigara = "225先物(" & aryOrder(2) & "月)"
                Requestlist(iPart).meigaracode = "1006"
            End If
            Requestlist(iPart).AccountCd = "先物"


            ' The first character gives the side and characters 2 and 3 give the type, so 売新規
            ' becomes 先新:売 and 買返済 becomes 先返:買.
            If Mid(tradeType, 1, 1) = "買" Then
                If Mid(tradeType, 2, 2) = "新規" Then
                    Requestlist(iPart).tradeType = "先新:買"
                Else
                    Requestlist(iPart).tradeType = "先返:買"
                End If
            Else
                If Mid(tradeType, 2, 2) = "新規" Then
                    Requestlist(iPart).tradeType = "先新:売"
                Else
                    Requestlist(iPart).tradeType = "先返:売"
                End If
            End If

            Requestlist(iPart).OrderValue = OrderValue4m
            Requestlist(iPart).OrderPrice = OrderPrice4m
            Requestlist(iPart).date_Renamed = date4m
            Requestlist(iPart).time = time4m
            Requestlist(iPart).status = status
            ' The detail URL is stored exactly as captured, with no BrokerUrl prefix.
            Requestlist(iPart).https = url


            aMatch = aMatch.NextMatch
		Loop 
		
		fncGetFtRequestlist4m = iPart
		
	End Function
End Class
