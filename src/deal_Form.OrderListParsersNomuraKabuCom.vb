' Turns HTML order-list pages into entries of the shared Requestlist array, filling elements from
' index 1, and each function returns how many orders it completed. The futures parser converts the
' page to text and counts non-empty lines, giving each field a fixed position within an order. The
' two stock parsers work on raw HTML lines: one counts non-empty lines after a header cell, the
' other splits one table row per order at each '>'. All three overwrite Requestlist, so a caller
' must read the results before the next parse. The last parser also sends one HTTP GET per
' cancellable order to read its account code.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads a futures order list, in which each order spans a run of non-empty text lines. i2 is
	''' that line's position within the current order, and x is the Requestlist slot being filled.
	''' </summary>
	Private Function fncGetFtRequestlist3(ByRef inputdata As String) As Short
		Dim Trade(10000) As String
		Dim i, x, k As Integer
		Dim j As Short
		Dim i2 As Integer
		Dim dFirsrcreditflg As Boolean
		Dim SftWorkst As String
		Dim buf As String
		Dim textdata As String

		fncGetFtRequestlist3 = 0
		SftWorkst = ""

		x = 1
		ReDim Preserve Requestlist(x)
		i2 = 0
		dFirsrcreditflg = False

		' HTML is converted to text first, so the positions counted below are text lines, not
		' tags.
		textdata = fncFromHtmlToText(inputdata)
		token(textdata, vbLf, Trade, j)

		For i = 1 To j
			' Only the first line containing the order-number header starts parsing, because the
			' Exit For after the inner loop ends the outer search.
			If System.Text.RegularExpressions.Regex.Match(Trade(i), "注文番号", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then
				For k = i + 1 To j
					If System.Text.RegularExpressions.Regex.Match(Trade(k), "取消確認", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then Exit For
					If System.Text.RegularExpressions.Regex.Match(Trade(k), "該当するデータがありません", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then Exit For
					' Spaces, tabs and CRs are removed, so lines that are blank after cleanup do
					' not advance the field counter.
					buf = fncchardel(fncchardel((spacealldel(Trade(k))), vbTab), vbCr)
					If Len(buf) >= 1 Then
						i2 = i2 + 1
						' A leading "訂正" line fills position 1. Without it the counter jumps
						' straight to 2, so the same line is read as the product line.
						If i2 = 1 Then
							If buf = "訂正" Then
							Else
								Requestlist(x).AccountCd = "先物"
								i2 = i2 + 1
							End If
						End If
						Select Case i2
							Case 1
								Requestlist(x).AccountCd = "先物"
							Case 2
								' The product check looks at the raw line, while the contract
								' month is the last two characters of the cleaned line.
								If Mid(Trade(k), 1, 7) = "日経225先物" Then
									Requestlist(x).meigara = "225先物(" & VB.Right(buf, 2) & "月)"
									Requestlist(x).meigaracode = "1006"
								Else
									Requestlist(x).meigara = "225ミニ(" & VB.Right(buf, 2) & "月)"
									Requestlist(x).meigaracode = "1005"
								End If
							Case 3
								SftWorkst = buf
							Case 4
								' Buy or sell comes from this line, and new or closing comes from
								' the position-3 line saved in SftWorkst. For example, "新規" with
								' "買" gives "先新:買".
								If Mid(buf, 1, 1) = "買" Then
									If Mid(SftWorkst, 1, 2) = "新規" Then
										Requestlist(x).tradeType = "先新:買"
									Else
										Requestlist(x).tradeType = "先返:買"
									End If
								Else
									If Mid(SftWorkst, 1, 2) = "新規" Then
										Requestlist(x).tradeType = "先新:売"
									Else
										Requestlist(x).tradeType = "先返:売"
									End If
								End If
							Case 5
								Requestlist(x).OrderValue = buf
							Case 6
								Requestlist(x).OrderPrice = buf
								If Mid(Requestlist(x).OrderPrice, 1, 2) = "成行" Then
								Else
								End If

							Case 7
							Case 8
							Case 9
							Case 10
							Case 11
								' Position 11 must start with an 8-character date, which CDate
								' parses and which is reformatted as MM/dd. Its last 5 characters
								' are kept as the time.
								Requestlist(x).date_Renamed = VB.Format(CDate(Mid(buf, 1, 8)), "MM/dd")
								Requestlist(x).time = VB.Right(buf, 5)
							Case 12
								Requestlist(x).status = buf
							Case 13
							Case 14
								' Position 14 ends an order: the link is stored, the counter
								' resets and the array grows by one empty slot for the next order.
								Requestlist(x).https = "https" & buf
								x = x + 1
								i2 = 0
								ReDim Preserve Requestlist(x)
							Case Else
						End Select
					End If
				Next 
				Exit For
			End If
		Next 
		' x always points at an unfinished slot, so two completed orders leave x = 3 and the
		' function returns 2.
		fncGetFtRequestlist3 = x - 1
	End Function

	''' <summary>
	''' Reads a stock order list in which fields follow a header cell, one per non-empty line. Fixed
	''' positions in i2 select each field, and the order's type decides where the record ends.
	''' </summary>
	Private Function fncGetStkRequestlist3(ByRef inputdata As String) As Short
        Dim Trade(10000) As String
        Dim Trade2(1000) As String
        Dim Trade3(1000) As String
        Dim Trade4(1000) As String
		Dim i, x As Integer
		Dim j, k As Short
		Dim i2 As Integer
		Dim dFirsrcreditflg As Boolean

		fncGetStkRequestlist3 = 0
		x = 1
        ReDim Requestlist(x)
		i2 = 0
		dFirsrcreditflg = False

		token(inputdata, vbLf, Trade, j)
		For i = 1 To j
			Trade2(1) = ""
			Trade3(2) = ""
			token(Trade(i), ">", Trade2, k)
			token(Trade2(1), "<", Trade3, k)
			' Each line is split at '>' and its first piece at '<', so Trade3(2) is the text of
			' the line's first tag. A centered cell with this class whose text is "詳細" marks the
			' header.
			If UCase(Mid(Trade3(2), 1, 34)) = "TD ALIGN=""CENTER"" CLASS=""BG_T1GRD""" Then
				token(Trade2(2), "<", Trade3, k)
				If Trade3(1) = "詳細" Then
					' j is reused as the line index, and the walk starts two lines below the
					' header.
					For j = i + 2 To j
						If Len(spacealldel(Trade(j))) = 0 Then Continue For

						i2 = i2 + 1
						Select Case i2
							Case 3
								token(Trade(j), ">", Trade2, k)
								token(Trade2(2), "<", Trade3, k)
								Requestlist(x).date_Renamed = Trade3(1)
								token(Trade2(3), "<", Trade3, k)
								Requestlist(x).time = Trade3(1)
								' A time that does not parse as a date means the rows have ended.
								If Not IsDate(Requestlist(x).time) Then Exit For
							Case 5
								token(Trade(j), ">", Trade2, k)
								token(Trade2(2), "<", Trade3, k)
								Requestlist(x).meigara = Mid(Trade3(1), 1, 8)
							Case 6
								token(Trade(j), ">", Trade2, k)
								token(Trade2(2), "<", Trade3, k)
								token(Trade3(1), "]", Trade4, k)
								' The code is characters 2 to 5 of the text before ']'.
								Requestlist(x).meigaracode = Mid(Trade4(1), 2, 4)
							Case 8
								Trade3(1) = ""
								token(Trade(j), ">", Trade2, k)
								token(Trade2(2), "<", Trade3, k)
								Requestlist(x).AccountCd = ""
								If Mid(Trade3(1), 1, 2) = "買付" Then
									Requestlist(x).tradeType = "現物:買"
								ElseIf Mid(Trade3(1), 1, 2) = "売却" Then 
									Requestlist(x).tradeType = "現物:売"
								Else
									'信用
									Requestlist(x).AccountCd = MgnAccountCd3
									' For a margin order the detail is in the third '>' piece. For
									' example, "新規売り" gives "信新:売".
									token(Trade2(3), "<", Trade3, k)
									If Mid(Trade3(1), 1, 4) = "新規売り" Then
										Requestlist(x).tradeType = "信新:売"
									ElseIf Mid(Trade3(1), 1, 4) = "新規買い" Then 
										Requestlist(x).tradeType = "信新:買"
									ElseIf Mid(Trade3(1), 1, 4) = "売り返済" Then 
										Requestlist(x).tradeType = "信返:売"
									ElseIf Mid(Trade3(1), 1, 4) = "買い返済" Then 
										Requestlist(x).tradeType = "信返:買"
									ElseIf Mid(Trade3(1), 1, 2) = "現渡" Then 
										Requestlist(x).tradeType = "現渡し"
									ElseIf Mid(Trade3(1), 1, 2) = "現引" Then 
										Requestlist(x).tradeType = "現引き"
									Else
									End If

								End If
							Case 10
								Requestlist(x).OrderValue = spacealldel(Trade(j))
							Case 13
								' Delivery types (現引き and 現渡し) have no price. Market orders keep
								' "成行", and any other price is the text after the first ';'.
								If Requestlist(x).tradeType = "現引き" Or Requestlist(x).tradeType = "現渡し" Then
									Requestlist(x).OrderPrice = "--"

								Else
									token(Trade(j), ">", Trade2, k)
									token(Trade2(1), "<", Trade3, k)
									If spacealldel(Trade3(1)) = "成行" Then
										Requestlist(x).OrderPrice = spacealldel(Trade3(1))
									Else
										token(Trade3(1), ";", Trade4, k)
										Requestlist(x).OrderPrice = spacealldel(Trade4(2))
									End If
								End If

							Case 16
								If Requestlist(x).tradeType = "現引き" Or Requestlist(x).tradeType = "現渡し" Then
									token(Trade(j), """", Trade2, k)
									Requestlist(x).status = Mid(Trade2(4), 1, 3)
								Else
								End If

							Case 17
								If Requestlist(x).tradeType = "現引き" Or Requestlist(x).tradeType = "現渡し" Then
									' 現引約定は２箇所必要なので読み飛ばし
								Else
									' Status is the first 3 characters of the fourth
									' quote-delimited piece, found at position 16 for delivery
									' types and at 17 otherwise.
									token(Trade(j), """", Trade2, k)
									Requestlist(x).status = Mid(Trade2(4), 1, 3)
								End If

							Case 19
								If Requestlist(x).tradeType = "現引き" Or Requestlist(x).tradeType = "現渡し" Then
									Trade2(2) = ""
									token(Trade(j), """", Trade2, k)
                                    ' The link is the second quote-delimited piece with its first
                                    ' 4 characters dropped, appended to basedir.
                                    If Trade2(2) <> "" Then Requestlist(x).https = basedir & Mid(Trade2(2), 5, Len(Trade2(2)) - 4) Else Requestlist(x).https = ""
								Else
									token(Trade(j), ">", Trade2, k)
									token(Trade2(1), "<", Trade3, k)
									' A closing table tag at position 19 sets dFirsrcreditflg,
									' which makes this record end at 23 instead of 29.
									If spacealldel(Trade3(2)) = "/table" Then
										dFirsrcreditflg = True
									Else
									
									End If
								End If
							Case 20
								If Requestlist(x).tradeType = "現引き" Or Requestlist(x).tradeType = "現渡し" Then
									' Delivery records end at position 20.
									x = x + 1
									ReDim Preserve Requestlist(x)
									i2 = 0
								Else
								End If

                            Case 21
                                If dFirsrcreditflg Then
                                    Trade2(2) = ""
                                    token(Trade(j), """", Trade2, k)
                                    If Trade2(2) <> "" Then Requestlist(x).Detailshttps = basedir & Mid(Trade2(2), 5, Len(Trade2(2)) - 4) Else Requestlist(x).Detailshttps = ""
                                Else
                                End If
                            Case 23
                                If dFirsrcreditflg Then
                                    ' A flagged record ends here. Otherwise position 23 holds the
                                    ' order link and the record continues to 29. The flag is
                                    ' cleared in both cases.
                                    x = x + 1
                                    ReDim Preserve Requestlist(x)
                                    i2 = 0
                                Else
                                    Trade2(2) = ""
                                    token(Trade(j), """", Trade2, k)
                                    If Trade2(2) <> "" Then Requestlist(x).https = basedir & Mid(Trade2(2), 5, Len(Trade2(2)) - 4) Else Requestlist(x).https = ""
                                End If
                                dFirsrcreditflg = False
                            Case 27
                                Trade2(2) = ""
                                token(Trade(j), """", Trade2, k)
                                If Trade2(2) <> "" Then Requestlist(x).Detailshttps = basedir & Mid(Trade2(2), 5, Len(Trade2(2)) - 4) Else Requestlist(x).Detailshttps = ""
                            Case 29
                                ' Unflagged, non-delivery records end at position 29.
                                x = x + 1
                                ReDim Preserve Requestlist(x)
                                i2 = 0
                                dFirsrcreditflg = False
                            Case Else


                        End Select

                    Next j
                    Exit For
                End If
            End If
        Next i
        fncGetStkRequestlist3 = x - 1
    End Function

	''' <summary>
	''' Reads a stock order list where each order is one HTML line, split at '&gt;' into cells that
	''' are picked out by fixed index.
	''' </summary>
	Private Function fncGetStkRequestlist4(ByRef inputdata As String) As Short
        Dim Trade(10000) As String
        Dim Trade2(1000) As String
        Dim Trade3(1000) As String
        Dim Trade4(1000) As String
		Dim i, x, k As Integer
		Dim j, l, m, l3 As Short
        Dim l2 As Integer = 0
        Dim i2 As Integer

        Dim dFirsrcreditflg As Boolean
		fncGetStkRequestlist4 = 0
        x = 1
        ReDim Requestlist(x)
		i2 = 0
		dFirsrcreditflg = False

		token(inputdata, vbLf, Trade, j)
		For i = 1 To j
			' Rows are read from the line after the ">状態<" header up to the first "</table>".
			' Lines with fewer than 20 pieces are skipped.
			If System.Text.RegularExpressions.Regex.Match(Trade(i), ".*>状態<.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then
				For k = i + 1 To j
					' 目的の行まで
                    If System.Text.RegularExpressions.Regex.Match(Trade(k), ".*</table>", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Success Then Exit For
					' 下記でtradeを分離することで次回のtokenの値を変える
                    token(Trade(k), ">", Trade2, l)
                    ' 20個未満のセルの行は不要
					If l < 20 Then Continue For

					' 銘柄コード
					token(Trade2(4), "<", Trade3, m)
					Requestlist(x).meigara = Mid(Trade3(1), 1, 8)
					' The code is characters 2 to 5 of the sixth piece.
					Requestlist(x).meigaracode = Mid(Trade2(6), 2, 4)

                    ' 売買状況
                    token(Trade2(9), "<", Trade3, m)
                    If Mid(Trade3(1), 1, 1) = "買" Then
                        Requestlist(x).tradeType = "現物:買"
                    ElseIf Mid(Trade3(1), 1, 1) = "売" Then
                        Requestlist(x).tradeType = "現物:売"
                    Else

                    End If

                    ' 注文数量
                    token(Trade2(NTP_REF_ID), "株", Trade3, m)
                    Requestlist(x).OrderValue = fncchardel(spacealldel(Trade3(1)), vbTab)

                    ' 注文価格区分
                    token(Trade2(15), "<", Trade3, m)
                    Requestlist(x).OrderPrice = fncchardel(spacealldel(Trade3(1)), vbTab)
                    ' A limit order carries an extra price cell, so l2 = 1 shifts every later
                    ' index by one.
                    If Requestlist(x).OrderPrice = "指値" Then
                        token(Trade2(16), "円", Trade3, m)
                        Requestlist(x).OrderPrice = spacealldel(Trade3(1))
                        l2 = 1
                    Else
                        l2 = 0
                    End If

                    ' 注文発注日 (指値なら行トークン番号が1ずれているためl2を足す
                    token(Trade2(17 + l2), "日", Trade3, m)
                    ' The text before "日" is parsed with "日" restored. If it does not parse, the
                    ' date is left unchanged.
                    If IsDate(Trade3(1) & "日") Then
                        Requestlist(x).date_Renamed = VB.Format(CDate(Trade3(1) & "日"), "MM/dd")
                    Else


                    End If

                    token(Trade2(17 + l2), "<", Trade3, m)
                    token(Trade3(1), "日", Trade4, l3)
                    ' The time is whatever follows "日" in the same cell.
                    Requestlist(x).time = Trade4(2)

                    ' 状態
                    token(Trade2(23 + l2), "<", Trade3, m)
                    Requestlist(x).status = Trade3(1)

                    ' 取消詳細へのリンク
                    ' 取消ができるのは”受付"状態の時のみ
                    token(Trade2(26 + l2), """", Trade3, m)
                    If Len(Trade3(2)) - 3 >= 1 Then
                        ' The link is the second quote-delimited piece without its first 3
                        ' characters, placed under BrokerUrl(4). Rows without such a piece get no
                        ' link and no account lookup.
                        Requestlist(x).https = BrokerUrl(4) & "/Members/Trade/" & Mid(Trade3(2), 4, Len(Trade3(2)) - 3)

                        ' 取消詳細を取得してアカウント情報を得る
                        strURI = Requestlist(x).https
                        If strURI <> "" Then
                            ' Fetches the cancel form for this order. If the request fails or
                            ' reports an error, the account code falls back to "一般".
                            GetoHttp(strURI, "Get_株式注文取り消しフォーム表示（口座情報取得用）")
                            Errinfomation = fncGetErrInfomation4(ObjWebResponse, "株式注文取り消しフォーム表示（口座情報取得用）")
                            If Errinfomation = "" And oHttpStatus = True Then
                                Requestlist(x).AccountCd = fncGetStkRequestlistAccountCd4(ObjWebResponse)
                            Else
                                Requestlist(x).AccountCd = "一般"
                            End If

                        End If

                    End If
                    '次の要素へ
                    x = x + 1
                    l2 = 0
                    ' Every row that passes the size check takes a slot, whether or not it has a
                    ' link.
                    ReDim Preserve Requestlist(x)
                Next
                Exit For
            End If


        Next i
        ' The return value is x - 1, the number of rows stored, because x always points at the
        ' next empty slot.
        fncGetStkRequestlist4 = x - 1
    End Function

End Class
