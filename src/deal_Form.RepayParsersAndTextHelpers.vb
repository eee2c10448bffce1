' Parses HTML pages, each passed in as one string, by splitting them into lines with token and
' then splitting each line again on ">", "<", quotes, spaces or ";" to pick values by position.
' The repay parsers and fncGetMgnRequestlist find a marker line, count the cell lines after it,
' and write fields into the shared Positionrepay or Requestlist arrays, opening a new entry each
' time the per-row counter reaches its last case. The URL finders return an href from the page,
' and fncGetMgnPositionHttp3 and fncGetMgnRequestlist join theirs to the shared basedir.
' subGetKabuka hands quote and margin values back through its ByRef arguments. The repay parsers
' set parm and parmcount before calling fncGetSendParm and then read outvalue(1), so these shared
' fields carry both the request and the answer.
Option Strict Off
Option Explicit On

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
#Region "銘柄行生成関数"
    ''' <summary>
    ''' Finds the first line containing &gt;返済注文中数量&lt;, then checks each later line for a link
    ''' whose line contains 現渡 or, failing that, 現引; the first line matching either one decides.
    ''' Returns an empty string when the marker or such a link is missing.
    ''' </summary>
    Private Function fncGetMgnPositionHttp3(ByRef inputdata As String) As String
        Dim cells(10000) As String
        Dim detailcells(1000) As String
        Dim detailcells2(1000) As String
        Dim strHttp As String
        Dim gyo1 As Integer
        Dim gyo2 As Integer
        Dim rec, rec2, rec3 As Short
        Dim ts As System.Text.RegularExpressions.Match

        strHttp = ""

        token(inputdata, vbLf, cells, rec)
        For gyo1 = 1 To rec
            token(cells(gyo1), ">", detailcells, rec2)
            token(detailcells(1), "<", detailcells2, rec3)
            ts = System.Text.RegularExpressions.Regex.Match(cells(gyo1), ".*>返済注文中数量<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If ts.Success Then
                For gyo2 = gyo1 + 1 To rec
                    ts = System.Text.RegularExpressions.Regex.Match(cells(gyo2), ".*<a href.*現渡.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If ts.Success = True Then
                        ' The second piece of a split on double quotes is the href value. Mid from
                        ' position 5 drops its first four characters, so a value "1234a.html"
                        ' gives basedir & "a.html".
                        token(cells(gyo2), """", detailcells, rec2)
                        strHttp = basedir & Mid(detailcells(2), 5, Len(detailcells(2)) - 4)
                        Exit For
                    Else
                        ts = System.Text.RegularExpressions.Regex.Match(cells(gyo2), ".*<a href.*現引.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        If ts.Success = True Then
                            token(cells(gyo2), """", detailcells, rec2)
                            strHttp = basedir & Mid(detailcells(2), 5, Len(detailcells(2)) - 4)
                            Exit For
                        End If
                    End If
                Next
                ' Only the first marker line is used; the outer loop stops here whether or not a
                ' link was found.
                Exit For
            End If
        Next


        fncGetMgnPositionHttp3 = strHttp

    End Function
	
	''' <summary>
	''' Reads the table after the &gt;返済注文中数量&lt; line. Each later line containing &lt;td counts as
	''' one cell, numbered by i2, and cells 1, 4 and 11 fill Orderday, quotValue and limitday of
	''' Positionrepay(rec). Index 0 is never filled, and the last slot holds any unfinished row.
	''' </summary>
	Private Function fncGetMgnPositionrepay3(ByRef inputdata As String) As Short
		Dim cells(10000) As String
		Dim detailcells(1000) As String
		Dim detailcells2(1000) As String
		Dim gyo1 As Integer
		Dim gyo2 As Integer
        Dim rec As Short
        Dim rec2, rec3, rec4 As Short
		Dim wkstr As String
		Dim ts As System.Text.RegularExpressions.Match
		Dim tmp As String
		
		rec = 1
		
		ReDim Positionrepay(rec)
		Dim i2 As Short
		i2 = 0
		
		Dim seigen As Boolean
		seigen = False
		
		token(inputdata, vbLf, cells, rec2)
		For gyo1 = 1 To rec2
			detailcells(1) = ""
			detailcells(2) = ""
			detailcells(3) = ""
			detailcells2(1) = ""
			detailcells2(2) = ""
			detailcells2(3) = ""
			
			
			token(cells(gyo1), ">", detailcells, rec3)
			token(detailcells(1), "<", detailcells2, rec4)
			ts = System.Text.RegularExpressions.Regex.Match(cells(gyo1), ".*>返済注文中数量<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If ts.Success Then
				For gyo2 = gyo1 + 1 To rec2
					
					token(cells(gyo2), "<", detailcells, rec3)
					' A line such as "</div>" has "/div>" as its second "<" piece, compared
					' without regard to case. It ends the table and stops the scan.
					If UCase(detailcells(2)) = UCase("/div>") Then
						Exit For
					End If
					
					ts = System.Text.RegularExpressions.Regex.Match(cells(gyo2), ".*<td.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
					If ts.Success = True Then
						i2 = i2 + 1
						
						Select Case i2
							Case 1
								' The cell value is the text between the first ">" and the next
								' "<", so <td>1500</td> gives 1500.
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								' A cell that is not a date leaves Orderday as it was.
								If IsDate(detailcells2(1)) Then
									Positionrepay(rec).Orderday = detailcells2(1)
								Else
									'日付ではない場合
								End If
								
								' fncGetSendParm is given the whole page with the single parameter
								' payment_limit. Its answer in outvalue(1) picks the label: "6"
								' gives 制度, and any other value gives 無期限.
								parm(1) = "payment_limit"
								parmcount = 1
								tmp = fncGetSendParm(inputdata)
								If outvalue(1) = "6" Then
                                    Positionrepay(rec).MgnMaturityCd = "制度"
								Else
                                    Positionrepay(rec).MgnMaturityCd = "無期限"
								End If
							Case 2
							Case 3
							Case 4
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								' A non-numeric cell stores "0" instead of leaving the field
								' unset.
								If IsNumeric(detailcells2(1)) Then
									Positionrepay(rec).quotValue = detailcells2(1)
								Else
									Positionrepay(rec).quotValue = CStr(0)
								End If
							Case 5
							Case 6
							Case 7
							Case 8
							Case 9
							Case 10
							Case 11
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								If IsDate(detailcells2(1)) Then
                                    Positionrepay(rec).limitday = detailcells2(1)
								Else
									'日付ではない場合
								End If
							Case 12
								' The twelfth cell closes the row. The array grows by one with its
								' filled entries kept, and the cell count restarts for the next
								' row.
								rec = rec + 1
								ReDim Preserve Positionrepay(rec)
								i2 = 0
						End Select
					Else
					End If
				Next 
				' Once the first marker's table is read, the outer loop stops.
				Exit For
			End If
		Next 
        ' rec points at the slot opened for the next row, so one is subtracted. With two complete
        ' rows rec is 3 and 2 is returned, and when no marker is found the result is 0.
        fncGetMgnPositionrepay3 = rec - 1
	End Function
	
	''' <summary>
	''' Parses the same way as fncGetMgnPositionrepay3, but for a layout with eight cells per row.
	''' Cell 1 gives Orderday and the maturity label, cell 4 gives quotValue, cell 7 gives limitday,
	''' and cell 8 closes the row.
	''' </summary>
	Private Function fncGetMgnPositionrepay32(ByRef inputdata As String) As Short
		Dim cells(10000) As String
		Dim detailcells(1000) As String
		Dim detailcells2(1000) As String
		Dim gyo1 As Integer
		Dim gyo2 As Integer
		Dim rec As Short
		Dim rec2, rec3, rec4 As Short
		Dim wkstr As String
		Dim ts As System.Text.RegularExpressions.Match
		Dim tmp As String
		
		rec = 1
		
		' Like fncGetMgnPositionrepay3 this clears all earlier entries, so a field whose cell is
		' not a date stays empty.
		ReDim Positionrepay(rec)
		Dim i2 As Short
		i2 = 0
		
		Dim seigen As Boolean
		seigen = False
		
		token(inputdata, vbLf, cells, rec2)
		For gyo1 = 1 To rec2
			detailcells(1) = ""
			detailcells(2) = ""
			detailcells(3) = ""
			detailcells2(1) = ""
			detailcells2(2) = ""
			detailcells2(3) = ""
			
			token(cells(gyo1), ">", detailcells, rec3)
			token(detailcells(1), "<", detailcells2, rec4)
			ts = System.Text.RegularExpressions.Regex.Match(cells(gyo1), ".*>返済注文中数量<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
			If ts.Success Then
				For gyo2 = gyo1 + 1 To rec2
					
					token(cells(gyo2), "<", detailcells, rec3)
					' This layout ends at a "/table>" line rather than "/div>".
					If UCase(detailcells(2)) = UCase("/table>") Then
						Exit For
					End If
					
					ts = System.Text.RegularExpressions.Regex.Match(cells(gyo2), ".*<td.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
					If ts.Success = True Then
						i2 = i2 + 1
						
						Select Case i2
							Case 1
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								If IsDate(detailcells2(1)) Then
									Positionrepay(rec).Orderday = detailcells2(1)
								Else
									'日付ではない場合
								End If
								
								parm(1) = "payment_limit"
								parmcount = 1
								tmp = fncGetSendParm(inputdata)
								If outvalue(1) = "6" Then
									Positionrepay(rec).MgnMaturityCd = "制度"
								Else
									Positionrepay(rec).MgnMaturityCd = "無期限"
								End If
							Case 2
							Case 3
							Case 4
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								If IsNumeric(detailcells2(1)) Then
									Positionrepay(rec).quotValue = detailcells2(1)
								Else
									Positionrepay(rec).quotValue = CStr(0)
								End If
								
							Case 5
							Case 6
							Case 7
								' Here the limit date is the seventh cell rather than the
								' eleventh.
								token(cells(gyo2), ">", detailcells, rec3)
								token(detailcells(2), "<", detailcells2, rec4)
								If IsDate(detailcells2(1)) Then
									Positionrepay(rec).limitday = detailcells2(1)
								Else
									'日付ではない場合
								End If
								
							Case 8
								rec = rec + 1
								ReDim Preserve Positionrepay(rec)
								i2 = 0
						End Select
					Else
					End If
				Next 
				Exit For
			End If
		Next 
        ' Returns the number of complete eight-cell rows.
        fncGetMgnPositionrepay32 = rec - 1
    End Function
#End Region

#Region "public関数"
    ''' <summary>
    ''' Builds Requestlist from an order list page. A line counts as a cell when the text before its
    ''' first "&gt;", split on "&lt;", has a second piece starting with td class="ta1 (either quote
    ''' style). The value of i then picks lines at fixed distances below that cell line. The tenth
    ''' cell closes the entry, and the result is the number of complete ten-cell entries.
    ''' </summary>
    Private Function fncGetMgnRequestlist(ByRef inputdata As String) As Short
        Dim cells(10000) As String
        Dim detailcells(1000) As String
        Dim detailcells2(1000) As String
        Dim detailcells3(1000) As String
        Dim gyo1, gyo2, i, rec, rec2, rec3, rec4, rec5 As Short
        Dim wk, wkurl As String

        rec = 1

        ReDim Requestlist(rec)
        i = 0

        token(inputdata, vbLf, cells, rec2)
        For gyo1 = 1 To rec2
            detailcells(1) = ""
            detailcells(2) = ""
            detailcells(3) = ""
            detailcells2(1) = ""
            detailcells2(2) = ""
            detailcells2(3) = ""

            token(cells(gyo1), ">", detailcells, rec3)
            token(detailcells(1), "<", detailcells2, rec4)

            ' For <td class="ta1"> the text before ">" splits on "<" into leading whitespace and
            ' td class="ta1", so the second piece is the one tested.
            If Mid(detailcells2(2), 1, 13) = "td class=""ta1" Or Mid(detailcells2(2), 1, 13) = "td class='ta1" Then
                i = i + 1
                Select Case i
                    Case 1
                        ' Offsets such as +7 and +8 are line distances from the current ta1 line,
                        ' so they depend on where the page breaks its lines. Date and time each
                        ' keep five characters after the first ">".
                        token(cells(gyo1 + 7), ">", detailcells, rec3)
                        Requestlist(rec).date_Renamed = Mid(detailcells(2), 1, 5)
                        token(cells(gyo1 + 8), ">", detailcells, rec3)
                        Requestlist(rec).time = Mid(detailcells(2), 1, 5)

                    Case 2
                        token(cells(gyo1 + 1), ">", detailcells, rec3)
                        token(detailcells(3), "<", detailcells2, rec4)
                        ' Status keeps at most three characters of the text between the second ">"
                        ' and the following "<".
                        Requestlist(rec).status = Mid(detailcells2(1), 1, 3)
                    Case 3
                        token(cells(gyo1 + 2), ">", detailcells, rec3)
                        token(detailcells(1), "<", detailcells2, rec4)
                        ' The name has tabs removed by fncchardel and spaces removed by
                        ' spacealldel. The code is the first four characters after ">" on the line
                        ' three below.
                        Requestlist(rec).meigara = spacealldel(fncchardel(detailcells2(1), Chr(9)))
                        token(cells(gyo1 + 3), ">", detailcells, rec3)
                        Requestlist(rec).meigaracode = Mid(detailcells(2), 1, 4)
                    Case 4
                        token(cells(gyo1 + 3), ">", detailcells, rec3)
                        token(detailcells(2), "<", detailcells2, rec4)
                        Requestlist(rec).tradeType = detailcells2(1)
                    Case 5
                    Case 6
                    Case 7
                        token(cells(gyo1 + 2), ">", detailcells, rec3)
                        token(detailcells(2), "<", detailcells2, rec4)
                        Requestlist(rec).AccountCd = detailcells2(1)
                    Case 8

                        token(cells(gyo1 + 2), ">", detailcells, rec3)
                        token(detailcells(2), "<", detailcells2, rec4)
                        ' The quantity is the part before the first space, so "100 株" gives "100".
                        token(detailcells2(1), " ", detailcells3, rec5)
                        Requestlist(rec).OrderValue = detailcells3(1)

                        ' The price comes from the first line three to eight lines below that
                        ' splits into at least three pieces on ">". Its text up to "<" is cut at
                        ' the first space, as with the quantity.
                        For gyo2 = gyo1 + 3 To gyo1 + 8
                            token(cells(gyo2), ">", detailcells, rec3)
                            If rec3 >= 3 Then
                                token(detailcells(2), "<", detailcells2, rec4)
                                token(detailcells2(1), " ", detailcells3, rec5)
                                Requestlist(rec).OrderPrice = detailcells3(1)
                                Exit For
                            End If
                        Next gyo2
                    Case 9
                        ' Looks up to 20 lines ahead for a link whose text (the third ">" piece,
                        ' up to "<") is 取消. For <td><a href="/x/c.html">取消</a> the second piece,
                        ' with its quotes removed, is "a href=/x/c.html". Mid from 8 drops "a
                        ' href=", giving basedir & "/x/c.html".
                        For gyo2 = gyo1 + 2 To gyo1 + 20
                            token(cells(gyo2), ">", detailcells, rec3)
                            If rec3 >= 4 Then
                                token(detailcells(3), "<", detailcells2, rec4)
                                If detailcells2(1) = "取消" Then
                                    token(detailcells(2), "<", detailcells2, rec4)
                                    wk = fncchardel(detailcells2(2), Chr(34))
                                    ' When nothing follows those seven characters, https is left
                                    ' unchanged.
                                    If Len(wk) - 7 >= 1 Then
                                        Requestlist(rec).https = basedir & Mid(wk, 8, Len(wk) - 7)
                                    Else
                                    End If

                                    Exit For
                                End If
                            Else

                            End If
                        Next

                    Case 10
                        ' The tenth cell closes the entry and restarts the count, just as in the
                        ' repay parsers.
                        rec = rec + 1
                        ReDim Preserve Requestlist(rec)
                        i = 0
                End Select
            Else

            End If
        Next

        fncGetMgnRequestlist = rec - 1
    End Function

    ''' <summary>
    ''' Removes every occurrence of char_Renamed by splitting text_Renamed on it and joining the
    ''' pieces back together. Removing Chr(9) from "a" &amp; Chr(9) &amp; "b" gives "ab".
    ''' </summary>
    Private Function fncchardel(ByRef text_Renamed As String, ByRef char_Renamed As String) As String
        Dim detailcells(10000) As String
        Dim ix As Short
        Dim rec As Short

        fncchardel = ""

        token(text_Renamed, char_Renamed, detailcells, rec)
        For ix = 1 To rec
            fncchardel = fncchardel & detailcells(ix)
        Next ix

    End Function

    ''' <summary>
    ''' Returns the href that follows &gt;通常&lt; when &gt;逆指値&lt; appears later in the page, or an
    ''' empty string if there is none. Singleline lets "." cross line breaks. The leading greedy .*
    ''' chooses the last &gt;通常&lt; that still has a later href and &gt;逆指値&lt;, and the lazy parts
    ''' take the nearest href after it. The href is returned as written, without basedir.
    ''' </summary>
    Private Function fncCounterbidPageUrlft(ByRef inputdata As String) As String
        Dim strUrl As String
        Dim text_pattern As String = ".*>通常<.*?href=""(?<url>.*?)"".*>逆指値<"
        Dim text_options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline
        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(text_pattern, text_options)
        Dim match As System.Text.RegularExpressions.Match = regex.Match(inputdata)
        fncCounterbidPageUrlft = ""

        If match.Success Then
            fncCounterbidPageUrlft = match.Groups("url").Value
        Else
        End If

    End Function

    ''' <summary>
    ''' Matches the same way as fncCounterbidPageUrlft, taking the href after &gt;逆指値&lt; that has
    ''' &gt;追跡指値&lt; later on the page.
    ''' </summary>
    Private Function fncWbidPageUrlft(ByRef inputdata As String) As String
        Dim strUrl As String
        Dim text_pattern As String = ".*>逆指値<.*?href=""(?<url>.*?)"".*>追跡指値<"
        Dim text_options As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline
        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(text_pattern, text_options)
        Dim match As System.Text.RegularExpressions.Match = regex.Match(inputdata)
        fncWbidPageUrlft = ""
        If match.Success Then
            fncWbidPageUrlft = match.Groups("url").Value
        Else
        End If

    End Function
#End Region

    ''' <summary>
    ''' Returns True only for a 逆指値 setup: option 0 checked, RLimitOption = 1, and that option's
    ''' label is 逆指値. In addition, marketOrderPrice_Text must be above kakaku_Text(3) when
    ''' tradeType_Option(0) is checked, and below it otherwise. With option 0 checked, 1010 against
    ''' 1000 gives True, while equal values or any non-numeric text give False.
    ''' </summary>
    Private Function fncCounterbid() As Boolean
        fncCounterbid = False
        If marketOrderKbn_Option(0).Checked = True And RLimitOption = 1 And _marketOrderKbn_Option_0.Text = "逆指値" Then
            If IsNumeric(marketOrderPrice_Text.Text) = True And IsNumeric(kakaku_Text(3).Text) Then
                If tradeType_Option(0).Checked = True Then
                    Select Case CDbl(marketOrderPrice_Text.Text) > CDbl(kakaku_Text(3).Text)
                        Case True
                            fncCounterbid = True
                        Case Else
                    End Select
                Else
                    Select Case CDbl(marketOrderPrice_Text.Text) < CDbl(kakaku_Text(3).Text)
                        Case True
                            fncCounterbid = True
                        Case Else
                    End Select

                End If
            Else
            End If
        Else
        End If

    End Function

#Region "public関数"
	''' <summary>
	''' Reads リアルタイム自動売買システム.txt from apppath line by line and splits each line on commas. Returns
	''' the second field of the first line whose first field is numeric and equals checkno, so
	''' "3,abc" gives "abc" for checkno 3. The result is empty when the file is missing or no line
	''' matches.
	''' </summary>
	Private Function fncSystemName(ByVal checkno As Integer) As String
		Dim parmcnt As Short
		Dim filenum As Integer
		Dim filename As String
		Dim wktxt As String
		Dim checktxt(100) As String
		Dim wknum As Integer

		filename = apppath & "リアルタイム自動売買システム.txt"
		fncSystemName = ""

		If Dir(filename, FileAttribute.Normal) <> "" Then
			filenum = FreeFile
			FileOpen(filenum, filename, OpenMode.Input, OpenAccess.Read)
			While Not EOF(filenum)
				wktxt = LineInput(filenum)
				token(wktxt, ",", checktxt, parmcnt)
				
				If IsNumeric(checktxt(1)) Then
					wknum = CInt(checktxt(1))
					Select Case wknum
						Case checkno
							fncSystemName = checktxt(2)
							' Exit While still reaches FileClose below, so the file is closed
							' after a match too.
							Exit While
					End Select
				Else
				End If
			End While
			FileClose(filenum)
		Else
			'ファイルがない場合
		End If
	End Function
	
	''' <summary>
	''' In simulation mode this returns TickDataSimulationDateTime in place of Now, so callers see
	''' the simulated time.
	''' </summary>
	Private Function fncTickDateTime() As Date
		If TickDataSimulationMode = True Then
			fncTickDateTime = TickDataSimulationDateTime
		Else
			fncTickDateTime = Now
		End If
	End Function
	
	''' <summary>
	''' Scans a quote page and fills each ByRef output whose label it finds, leaving the caller's
	''' value in outputs whose label is absent. On each line the labels are tested in a fixed order.
	''' The value comes from the same line or from a fixed number of lines below; for 始値, 高値, 安値 and
	''' 出来高 it is the first space-separated piece four lines down. Reading stops at the 値幅制限 line,
	''' so labels after it are not read.
	''' </summary>
	Private Sub subGetKabuka(ByRef inputdata As String, ByRef hajimene As String, ByRef takane As String, ByRef yasune As String, ByRef owarine As String, ByRef dekidaka As String, ByRef zenjitsuhi As String, ByRef infomation As String, ByRef yoryoku As String, ByRef tangenkabu As String, ByRef kabukalow As String, ByRef kabukahigh As String)
		Dim cells(10000) As String
		Dim detailcells(1000) As String
		Dim detailcells2(1000) As String
		Dim detailcells3(1000) As String
        Dim detailcells4(1000) As String
		Dim gyo1, rec As Short
		Dim rec2, rec3, rec4, rec5 As Short
		
		token(inputdata, vbLf, cells, rec)
		For gyo1 = 1 To rec
			detailcells(1) = ""
			detailcells(2) = ""
			detailcells(3) = ""
			
			token(cells(gyo1), ">", detailcells, rec2)
			If Mid(detailcells(2), 1, 3) = "前日比" Then
				' The closing price and the change are read 17 and 21 lines below the 前日比 label.
				' The price is the text after the last ";", e.g. &nbsp;1,234 gives 1,234.
				token(cells(gyo1 + 17), ">", detailcells, rec2)
				token(detailcells(3), "<", detailcells2, rec3)
				token(detailcells2(1), ";", detailcells3, rec4)
				owarine = detailcells3(rec4)
				token(cells(gyo1 + 21), ">", detailcells, rec2)
				token(detailcells(1), "<", detailcells2, rec3)
				zenjitsuhi = detailcells2(1)
			Else
				If Mid(detailcells(2), 1, 2) = "始値" Then
					token(cells(gyo1 + 4), " ", detailcells, rec2)
					hajimene = detailcells(1)
				Else
					If Mid(detailcells(2), 1, 2) = "高値" Then
						token(cells(gyo1 + 4), " ", detailcells, rec2)
						takane = detailcells(1)
					Else
						If Mid(detailcells(2), 1, 2) = "安値" Then
							token(cells(gyo1 + 4), " ", detailcells, rec2)
							yasune = detailcells(1)
						Else
							If Mid(detailcells(2), 1, 3) = "出来高" Then
								token(cells(gyo1 + 4), " ", detailcells, rec2)
								dekidaka = detailcells(1)
							Else
								' The notice is the part after the last ";" in the text before the
								' next "<", which drops entity prefixes such as &nbsp;.
								If Mid(detailcells(2), 1, 10) = "銘柄に関するお知らせ" Then
									token(detailcells(2), "<", detailcells2, rec3)
									token(detailcells2(1), ";", detailcells3, rec4)
									infomation = detailcells3(rec4)
								Else
									' This matches the same label found before the first ">" on
									' the line once spaces are removed.
									If Mid(spacealldel(detailcells(1)), 1, 10) = "銘柄に関するお知らせ" Then
										token(detailcells(1), "<", detailcells2, rec3)
										token(detailcells2(1), ";", detailcells3, rec4)
										infomation = detailcells3(rec4)
									Else
										' All three 余力 labels write yoryoku, so the one found
										' furthest down the page wins.
										If Mid(detailcells(3), 1, 4) = "購買余力" Then
											token(cells(gyo1 + 1), ">", detailcells, rec2)
											token(detailcells(4), " ", detailcells2, rec3)
											yoryoku = detailcells2(1)
										Else
											If Mid(detailcells(3), 1, 4) = "信用余力" Then
												token(cells(gyo1 + 1), ">", detailcells, rec2)
												token(detailcells(4), " ", detailcells2, rec3)
												yoryoku = detailcells2(1)
											Else
												If Mid(detailcells(3), 1, 7) = "信用新規建余力" Then
													' Takes the text before the first 円 five lines down
													' and removes half-width spaces and ChrW(12288)
													' full-width spaces, so " 12,000円" gives "12,000".
													token(cells(gyo1 + 5), "円", detailcells, rec2)
													yoryoku = fncchardel(fncchardel(detailcells(1), " "), ChrW(12288))
												Else
													If Mid(detailcells(2), 1, 4) = "単元株数" Then
														' The value is the third ";" piece, cut at the first
														' space and then at the first "&".
														' "単元株数&nbsp;&nbsp;100&nbsp;" has third piece
														' "100&nbsp", which gives "100".
														token(detailcells(2), ";", detailcells2, rec3)
														token(detailcells2(3), " ", detailcells3, rec4)
														token(detailcells3(1), "&", detailcells4, rec5)
														tangenkabu = detailcells4(1)
                                                    Else
														If Mid(detailcells(3), 1, 4) = "単元株数" Then
															token(detailcells(3), ";", detailcells2, rec3)
															token(detailcells2(3), " ", detailcells3, rec4)
															token(detailcells3(1), "&", detailcells4, rec5)
															tangenkabu = detailcells4(1)
														Else
															' This handles a label standing alone on its line
															' once spaces and tabs are removed. The whole next
															' line, with spaces removed, becomes tangenkabu.
															If Mid(fncchardel(fncchardel(fncchardel(detailcells(1), " "), ChrW(12288)), Chr(9)), 1, 4) = "単元株数" Then
																tangenkabu = fncchardel(fncchardel(cells(gyo1 + 1), " "), ChrW(12288))
															Else
																If Mid(detailcells(3), 1, 4) = "値幅制限" Then
																	' The lower and upper limits are the third and fifth
																	' ";" pieces of the same cell, each cut at the first
																	' space and "&".
																	token(detailcells(3), ";", detailcells2, rec3)
																	token(detailcells2(3), " ", detailcells3, rec4)
																	token(detailcells3(1), "&", detailcells4, rec5)
																	kabukalow = detailcells4(1)
																	token(detailcells(3), ";", detailcells2, rec3)
																	token(detailcells2(5), " ", detailcells3, rec4)
																	token(detailcells3(1), "&", detailcells4, rec5)
																	kabukahigh = detailcells4(1)
																	Exit For
																End If
															End If
														End If
													End If
												End If
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		Next 
	End Sub
#End Region
    ''' <summary>
    ''' Returns the quoted value of the third space-separated word on each line starting with
    ''' &lt;FORM method=. For &lt;FORM method="post" action="x.cgi"&gt; that word is
    ''' action="x.cgi"&gt;, whose second double-quote piece is x.cgi. With several forms the last
    ''' one wins, and with none the result is empty.
    ''' </summary>
    Private Function fncGetPreKehaine(ByRef inputdata As String) As String
        Dim cells(10000) As String
        Dim detailcells(1000) As String
        Dim detailcells2(1000) As String
        Dim gyo1 As Short
        Dim rec, rec2, rec3 As Short
        fncGetPreKehaine = ""

        token(inputdata, vbLf, cells, rec)
        For gyo1 = 1 To rec
            If Mid(cells(gyo1), 1, 13) = "<FORM method=" Then
                token(cells(gyo1), " ", detailcells, rec2)
                token(detailcells(3), """", detailcells2, rec3)
                fncGetPreKehaine = detailcells2(2)
            Else
            End If
        Next

    End Function
End Class
