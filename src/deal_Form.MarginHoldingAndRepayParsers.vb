' Parses HTML pages of margin positions and of pending repayment orders into the form-level arrays
' Positionlist and Positionrepay. Each parser splits the page into lines with token, cuts each
' line on tag delimiters, and picks values by fixed token positions or by the order of table
' cells. Entries start at index 1, and each function returns how many it filled (or 1 for the
' single-order parsers). The two position-list parsers also read UI state: accountCd2_Combo picks
' which account kind is kept, and Deal2_Option(1) or Deal2_Option(2) decides which repayment kind
' and link are stored.
Option Strict Off
Option Explicit On

Imports System
Imports System.Text.RegularExpressions
Imports System.Web
Imports Microsoft.VisualBasic
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "Form Deals"

#End Region

    ''' <summary>
    ''' Scans for the table whose header row holds 評価金額, then walks the following rows. Plain
    ''' &lt;td&gt; rows collect repayment links for the current position, and &lt;td ...&gt; rows
    ''' are counted as columns 1 to 15. Column 15 closes a position, keeps it if its account kind
    ''' matches the combo, and resets the per-position counters.
    ''' </summary>
    Private Function fncGetMgnPositionlist3(ByRef inputdata As String) As Short

        Dim sep As String
        Dim recvData(10000) As String
        Dim recvData2(1000) As String
        Dim recvData3(1000) As String
        Dim recvData4(1000) As String
        Dim responseData As String
        Dim cnt As Short
        Dim cnt2 As Short
        Dim cnt3 As Short
        Dim lineNo As Integer
        Dim rowNo As Integer
        Dim tataNo As Integer
        Dim lineCount As Short
        Dim cnt4 As Short
        Dim cnt5 As Short
        Dim cnt6 As Short
        Dim valueStr As String
        Dim ProfitStr As String
        Dim TmpProfitrate As String
        ' Per-position buffers of repayment kind labels and link URLs, indexed by cnt3 from 1 and
        ' refilled for each position.
        Dim tataduunit(4) As String
        Dim tataHTTPS(4) As String

        valueStr = ""
        ProfitStr = ""
        TmpProfitrate = ""
        cnt = 1

        ' cnt always points at the slot being filled, so index 0 is never written here and the
        ' array keeps one spare slot at the end.
        ReDim Positionlist(cnt)

        cnt2 = 0
        cnt3 = 0
        '2002/07/28

        '信用
        'edit2018.10.17
        sep = vbLf
        ' Splits the page on line feeds; lineCount receives the number of lines, read from
        ' recvData(1) on.
        token(inputdata, sep, recvData, lineCount)

        For lineNo = 1 To lineCount
            recvData2(1) = ""
            recvData2(2) = ""
            recvData2(3) = ""
            recvData2(4) = ""
            recvData2(5) = ""

            recvData3(1) = ""
            recvData3(2) = ""
            recvData3(3) = ""

            sep = ">"
            token(recvData(lineNo), sep, recvData2, cnt4)
            sep = "<"
            token(recvData2(1), sep, recvData3, cnt5)

            'edit2021.08.05
            If Regex.Match(recvData(lineNo), ".*<td.*class=.*>評価金額</td>", RegexOptions.IgnoreCase).Success Then
                For rowNo = lineNo + 1 To lineCount
                    ' A plain <td> row is read as a repayment link for the position in progress,
                    ' so cnt3 counts links until column 15 resets it.
                    If Regex.Match(recvData(rowNo), ".*<td>.*", RegexOptions.IgnoreCase).Success Then

                        cnt3 = cnt3 + 1
                        sep = ">"
                        token(recvData(rowNo), sep, recvData2, cnt4)
                        sep = """"
                        token(recvData2(2), sep, recvData3, cnt5)
                        ' The href is the second quoted piece of the second ">" token; its first
                        ' four characters are dropped and the rest is appended to basedir.
                        tataHTTPS(cnt3) = basedir & Mid(recvData3(2), 5, Len(recvData3(2)) - 4)

                        sep = """"
                        token(recvData2(3), sep, recvData3, cnt5)
                        ' Maps the link label to the tradeType text the rest of the form compares
                        ' against; any other label leaves that slot's kind unset.
                        If recvData3(4) = "買い返済" Then

                            tataduunit(cnt3) = "返済（買埋）"

                        ElseIf recvData3(4) = "売り返済" Then

                            tataduunit(cnt3) = "返済（売埋）"

                        ElseIf recvData3(4) = "現渡" Then

                            tataduunit(cnt3) = "返済（現渡）"

                        ElseIf recvData3(4) = "現引" Then

                            tataduunit(cnt3) = "返済（現引）"

                        Else

                        End If

                    Else
                    End If

                    ' A <td> with attributes is a data cell, and cnt2 gives its column position
                    ' within the current position.
                    If Regex.Match(recvData(rowNo), ".*<td .*", RegexOptions.IgnoreCase).Success Then

                        sep = """"
                        token(recvData(rowNo), sep, recvData2, cnt4)

                        ' A cell of class c_ts3 marks the totals row. Exit For leaves only the row
                        ' scan; the outer line loop keeps going, and another 評価金額 header would
                        ' start a new scan.
                        If UCase(recvData2(2)) = UCase("c_ts3") Then

                            '合計行
                            Exit For

                        End If


                        cnt2 = cnt2 + 1
                        ' Columns with empty cases are counted but not read, so the numbering must
                        ' match the page's column order exactly.
                        Select Case cnt2

                            Case 1  '銘柄
                                recvData3(1) = ""
                                recvData4(2) = ""
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(3), sep, recvData3, cnt5)
                                Positionlist(cnt).meigara = Mid(recvData3(1), 1, 8)

                                sep = "]"
                                token(recvData2(5), sep, recvData3, cnt5)
                                sep = "["
                                token(recvData3(1), sep, recvData4, cnt6)
                                Positionlist(cnt).meigaracode = recvData4(2)
                                ' With no bracketed code, the entry copies name and code from the
                                ' previous slot. rowNo is stepped back so the same row is read
                                ' again, and because cnt2 is now 1 it is taken as column 2.
                                If Positionlist(cnt).meigaracode = "" Then
                                    Positionlist(cnt).meigara = Positionlist(cnt - 1).meigara
                                    Positionlist(cnt).meigaracode = Positionlist(cnt - 1).meigaracode
                                    rowNo = rowNo - 1
                                Else

                                End If

                            Case 2  'ID
                                'edit2021.08.05
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                ProfitStr = recvData3(1)

                            Case 3  'パスワード

                            Case 4  '市場
                                'edit2021.08.05
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                valueStr = recvData3(1)

                            Case 5  '口座区分

                            Case 6  '評価額
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                Positionlist(cnt).positionValue = recvData3(1)

                            Case 7  '取得単価

                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                TmpProfitrate = recvData3(1)

                                Positionlist(cnt).getPrice = recvData3(1)

                            Case 8  '時価

                            Case 9  '増減

                            Case 10 '増減率
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(3), sep, recvData3, cnt5)
                                Positionlist(cnt).Profit = recvData3(1)

                                ' Rate is Profit / (getPrice × quantity) × 100, passed to
                                ' fncFourdownFiveup with 2 and then followed by two spaces. For
                                ' example, profit 5000, price 1000 and quantity 100 give 5000 /
                                ' 100000 × 100 = 5.
                                If IsNumeric(TmpProfitrate) And IsNumeric(Positionlist(cnt).positionValue) And IsNumeric(Positionlist(cnt).Profit) Then
                                    Positionlist(cnt).Profitrate = fncFourdownFiveup(Positionlist(cnt).Profit / (TmpProfitrate * Positionlist(cnt).positionValue) * 100, 2) & "  "

                                Else
                                    Positionlist(cnt).Profitrate = CStr(0) & "  "

                                End If

                            Case 11 '信用区分

                            Case 12

                            Case 13 '建玉
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                Positionlist(cnt).waitValue = recvData3(1)

                            Case 14 '現在値
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                Positionlist(cnt).nowPrice = recvData3(1)

                            Case 15
                                sep = ">"
                                token(recvData(rowNo), sep, recvData2, cnt4)
                                sep = "<"
                                token(recvData2(2), sep, recvData3, cnt5)
                                responseData = recvData3(1)

                                'edit2012.02.24
                                If accountCd2_Combo.SelectedIndex = 0 Then


                                    If valueStr = "一般" Or MgnAccountCd3 = "一般" Then

                                        ' Every collected link is tested in order, so when several
                                        ' match the selected option, the last one overwrites the
                                        ' rest.
                                        For tataNo = 1 To cnt3

                                            ' Option 1 keeps only buy or sell closing links, and
                                            ' option 2 keeps only delivery or receipt links.
                                            If (tataduunit(tataNo) = "返済（買埋）" Or tataduunit(tataNo) = "返済（売埋）") And Deal2_Option(1).Checked = True Then

                                                Positionlist(cnt).tradeType = tataduunit(tataNo)
                                                Positionlist(cnt).https = tataHTTPS(tataNo)


                                            ElseIf (tataduunit(tataNo) = "返済（現引）" Or tataduunit(tataNo) = "返済（現渡）") And Deal2_Option(2).Checked = True Then

                                                Positionlist(cnt).tradeType = tataduunit(tataNo)
                                                Positionlist(cnt).https = tataHTTPS(tataNo)

                                            End If
                                        Next tataNo

                                        ' cnt advances only for a kept position; a rejected one
                                        ' leaves cnt in place, and the next position overwrites
                                        ' that slot.
                                        cnt = cnt + 1

                                    Else


                                    End If

                                ElseIf (accountCd2_Combo.SelectedIndex = 1) Then

                                    If valueStr = "特定" Or MgnAccountCd3 = "特定" Then

                                        For tataNo = 1 To cnt3

                                            If (tataduunit(tataNo) = "返済（買埋）" Or tataduunit(tataNo) = "返済（売埋）") And Deal2_Option(1).Checked = True Then

                                                Positionlist(cnt).tradeType = tataduunit(tataNo)
                                                Positionlist(cnt).https = tataHTTPS(tataNo)


                                            ElseIf (tataduunit(tataNo) = "返済（現引）" Or tataduunit(tataNo) = "返済（現渡）") And Deal2_Option(2).Checked = True Then

                                                Positionlist(cnt).tradeType = tataduunit(tataNo)
                                                Positionlist(cnt).https = tataHTTPS(tataNo)

                                            End If
                                        Next tataNo

                                        cnt = cnt + 1

                                    Else


                                    End If

                                Else


                                End If
                                ' Grows the array to the new cnt so the next position has a slot;
                                ' Preserve keeps the entries already filled.
                                ReDim Preserve Positionlist(cnt)

                                ' Resets the column and link counters so the next <td ...> row is
                                ' read as column 1 of a new position.
                                cnt2 = 0
                                cnt3 = 0

                        End Select

                    Else
                    End If

                Next rowNo

            Else
            End If
        Next lineNo

        ' cnt is the spare slot, so cnt - 1 is the number of kept positions, and 0 when none
        ' matched.
        Return cnt - 1

    End Function

    ''' <summary>
    ''' Reads a margin list whose whole table sits on one line, five lines below the 信&lt;br&gt;用
    ''' heading. It splits that line on "&gt;" and reads each position at fixed offsets within
    ''' 45-token blocks. Some positions carry an extra token, so the offset is shifted by hasadd.
    ''' </summary>
    Private Function fncGetMgnPositionlist4(ByRef inputdata As String) As Short

        Dim sep As String
        Dim recvData(10000) As String
        Dim recvData2(1000) As String
        Dim recvData3(1000) As String
        Dim responseData As String
        Dim cnt As Short
        Dim cnt2 As Short
        Dim cnt3 As Short
        Dim cnt5 As Short
        Dim lineNo As Integer
        Dim cnt4 As Integer
        Dim hasadd As Integer
        Dim has2 As String
        Dim has3 As String

        has2 = ""
        has3 = ""
        responseData = ""

        cnt = 1
        hasadd = 0
        '2002/07/28

        ReDim Positionlist(cnt)

        '信用
        sep = vbLf
        token(inputdata, sep, recvData, cnt2)

        For lineNo = 1 To cnt2

            sep = ">"
            token(recvData(lineNo), sep, recvData2, cnt3)
            sep = "<"
            token(recvData2(1), sep, recvData3, cnt5)

            ' The heading spans a <br> tag, so the pattern matches 信 and 用 with the tag between
            ' them.
            If Regex.Match(recvData(lineNo), ".*>信<br>用<.*", RegexOptions.IgnoreCase).Success Then

                sep = ">"
                ' The table rows all sit on one line, so every cell becomes one ">" token in
                ' recvData2, and cnt3 is the token count.
                token(recvData(lineNo + 5), sep, recvData2, cnt3)

                ' Each position starts 45 tokens after the previous one. The limit cnt3 - 30 keeps
                ' only starts with room for most fields; for example, 100 tokens give starts 0 and
                ' 45, since 90 exceeds 70.
                For cnt4 = 0 To cnt3 - 30 Step 45
                    ' Applies the shift left by the previous record. After a record with a pending
                    ' quantity, the start moves one token later, or five tokens back when that
                    ' pending amount equals the quantity in the last kept slot. cnt4 is the loop
                    ' variable, so each shift carries into every later block.
                    If hasadd = 0 Then
                    ElseIf cnt = 1 Then
                    ElseIf hasadd = 1 And Positionlist(cnt - 1).positionValue - Positionlist(cnt - 1).waitValue = 0 Then
                        cnt4 = cnt4 - hasadd * 5
                    Else
                        cnt4 = cnt4 + hasadd
                    End If

                    ' hasadd then describes only the current record, so its later offsets start
                    ' unshifted.
                    hasadd = 0

                    sep = "<"
                    token(recvData2(cnt4 + 6), sep, recvData3, cnt5)
                    ' Name is the first eight characters, and the code is characters 2 to 5 of the
                    ' cell eight tokens in.
                    Positionlist(cnt).meigara = Mid(recvData3(1), 1, 8)

                    sep = "<"
                    token(recvData2(cnt4 + 8), sep, recvData3, cnt5)
                    Positionlist(cnt).meigaracode = Mid(recvData3(1), 2, 4)

                    sep = "<"
                    token(recvData2(cnt4 + 11), sep, recvData3, cnt5)
                    ' has2 holds the buy/sell mark (買 or 売) that later chooses the repayment kind.
                    has2 = recvData3(1)

                    sep = "<"
                    token(recvData2(cnt4 + 14), sep, recvData3, cnt5)
                    Positionlist(cnt).getyyyymmdd = recvData3(1)

                    ' Quantity is the text before 株; a non-numeric value becomes "0" so later
                    ' arithmetic does not fail.
                    sep = "株"
                    token(recvData2(cnt4 + 19), sep, recvData3, cnt5)


                    If IsNumeric(recvData3(1)) Then
                        Positionlist(cnt).positionValue = recvData3(1)
                    Else
                        Positionlist(cnt).positionValue = "0"
                    End If

                    sep = "株"
                    token(recvData2(cnt4 + 20), sep, recvData3, cnt5)
                    ' A numeric amount in parentheses is stored as waitValue and sets hasadd to 1.
                    ' That moves each later field of this record one token to the right, for
                    ' example the current price from +22 to +23.
                    If IsNumeric(fncchardel(fncchardel(recvData3(1), "("), ")")) Then

                        Positionlist(cnt).waitValue = fncchardel(fncchardel(recvData3(1), "("), ")")
                        hasadd = 1


                    Else
                        Positionlist(cnt).waitValue = "0"
                        hasadd = 0

                    End If

                    sep = "円"
                    token(recvData2(cnt4 + 22 + hasadd), sep, recvData3, cnt5)
                    Positionlist(cnt).nowPrice = recvData3(1)

                    sep = "円"
                    token(recvData2(cnt4 + 23 + hasadd), sep, recvData3, cnt5)
                    has3 = recvData3(1)
                    Positionlist(cnt).getPrice = recvData3(1)

                    sep = "<"
                    token(recvData2(cnt4 + 26 + hasadd), sep, recvData3, cnt5)
                    Positionlist(cnt).Profit = recvData3(1)

                    ' The rate is skipped as 0 when either value is not numeric or price ×
                    ' quantity is zero, which would otherwise divide by zero.
                    If IsNumeric(has3) And IsNumeric(Positionlist(cnt).positionValue) And IsNumeric(Positionlist(cnt).Profit) Then
                        If Not has3 * Positionlist(cnt).positionValue = 0 Then
                            Positionlist(cnt).Profitrate = fncFourdownFiveup(Positionlist(cnt).Profit / (has3 * Positionlist(cnt).positionValue) * 100, 2) & "  "
                        Else
                            Positionlist(cnt).Profitrate = CStr(0) & "  "
                        End If

                    Else
                        Positionlist(cnt).Profitrate = CStr(0) & "  "
                    End If
                    sep = "<"

                    ' responseData receives the account mark (一 or 特) that decides below whether
                    ' the record is kept.
                    token(recvData2(cnt4 + 29 + hasadd), sep, recvData3, cnt5)
                    responseData = recvData3(1)


                    ''''''''''''''''''''HTTPSを取得''''''''''''''''＠＠

                    If hasadd = 0 Or Positionlist(cnt).positionValue - Positionlist(cnt).waitValue >= 1 Then

                        If Deal2_Option(1).Checked = True And has2 = "買" Then
                            sep = """"
                            token(recvData2(cnt4 + 35 + hasadd), sep, recvData3, cnt5)
                            ' Closing links sit 35 tokens in and delivery links 38. The URL drops
                            ' the first six characters of the quoted href and is joined after
                            ' BrokerUrl(4) and /Members/.
                            Positionlist(cnt).https = BrokerUrl(4) & "/Members/" & Mid(recvData3(2), 7,
      Len(recvData3(2)) - 6)
                            Positionlist(cnt).tradeType = "返済（売埋）"

                        ElseIf Deal2_Option(1).Checked = True And has2 = "売" Then
                            sep = """"
                            token(recvData2(cnt4 + 35 + hasadd), sep, recvData3, cnt5)
                            Positionlist(cnt).https = BrokerUrl(4) & "/Members/" & Mid(recvData3(2), 7,
      Len(recvData3(2)) - 6)
                            Positionlist(cnt).tradeType = "返済（買埋）"

                        ElseIf Deal2_Option(2).Checked = True And has2 = "買" Then
                            sep = """"
                            token(recvData2(cnt4 + 38 + hasadd), sep, recvData3, cnt5)
                            Positionlist(cnt).https = BrokerUrl(4) & "/Members/" & Mid(recvData3(2), 7,
      Len(recvData3(2)) - 6)
                            Positionlist(cnt).tradeType = "返済（現引）"

                        ElseIf Deal2_Option(2).Checked = True And has2 = "売" Then
                            sep = """"
                            token(recvData2(cnt4 + 38 + hasadd), sep, recvData3, cnt5)
                            Positionlist(cnt).https = BrokerUrl(4) & "/Members/" & Mid(recvData3(2), 7,
      Len(recvData3(2)) - 6)
                            Positionlist(cnt).tradeType = "返済（現渡）"

                        Else


                        End If

                    Else
                        ' For a record whose whole quantity is pending, no link is read; https
                        ' gets the placeholder text "https", and only the trade kind is set.
                        If Deal2_Option(1).Checked = True And has2 = "買" Then
                            Positionlist(cnt).https = "https"
                            Positionlist(cnt).tradeType = "返済（売埋）"

                        ElseIf Deal2_Option(1).Checked = True And has2 = "売" Then
                            Positionlist(cnt).https = "https"
                            Positionlist(cnt).tradeType = "返済（買埋）"

                        ElseIf Deal2_Option(2).Checked = True And has2 = "買" Then
                            Positionlist(cnt).https = "https"
                            Positionlist(cnt).tradeType = "返済（現引）"

                        ElseIf Deal2_Option(2).Checked = True And has2 = "売" Then
                            Positionlist(cnt).https = "https"
                            Positionlist(cnt).tradeType = "返済（現渡）"

                        Else


                        End If
                    End If

                    sep = "<"
                    ' A cell starting with 制 marks 制度信用; anything else, including an empty cell,
                    ' is treated as 一般信用.
                    token(recvData2(cnt4 + NTP_RECV_TIMESTAMP + hasadd), sep, recvData3, cnt5)
                    If recvData3(1) = "制" Then
                        Positionlist(cnt).MaturityCd = "制度信用"

                    Else
                        Positionlist(cnt).MaturityCd = "一般信用"

                    End If

                    ' Keeps the record only when its account mark matches the combo; otherwise the
                    ' slot is overwritten by the next block.
                    If accountCd2_Combo.SelectedIndex = 0 And responseData = "一" Then
                        cnt = cnt + 1

                    ElseIf accountCd2_Combo.SelectedIndex = 1 And responseData = "特" Then
                        cnt = cnt + 1

                    Else


                    End If

                    ReDim Preserve Positionlist(cnt)


                Next cnt4

                ' Only the first matching heading is parsed; the line scan stops after its table.
                Exit For

            End If

        Next lineNo
        ' Returns the number of kept positions; cnt itself is the spare slot.
        Return cnt - 1
    End Function

    ''' <summary>
    ''' Parses the pending repayment order list once a 建日 header has been seen. Each &lt;td
    ''' class="ta1 cell bumps cnt2, and the value is read two lines below that cell. The ninth cell
    ''' closes the order and opens the next slot, and the function returns the number of completed
    ''' orders.
    ''' </summary>
    Private Function fncGetMgnPositionrepay(ByRef inputdata As String) As Short

        Dim sep As String
        Dim recvData(10000) As String
        Dim recvData2(1000) As String
        Dim recvData3(1000) As String
        Dim recvData4(1000) As String
        Dim responseData As String
        Dim cnt As Short
        Dim cnt2 As Short
        Dim lineNo As Short
        Dim cnt3 As Short
        Dim cnt4 As Short
        Dim cnt5 As Short
        Dim cnt6 As Short
        Dim orderyearF As Boolean

        cnt = 1
        ReDim Preserve Positionrepay(cnt)

        cnt2 = 0
        orderyearF = False

        '信用
        sep = vbLf
        token(inputdata, sep, recvData, cnt3)

        For lineNo = 1 To cnt3

            recvData2(1) = ""
            recvData2(2) = ""
            recvData2(3) = ""
            recvData3(1) = ""
            recvData3(2) = ""
            recvData3(3) = ""

            sep = ">"
            token(recvData(lineNo), sep, recvData2, cnt4)
            sep = "<"
            token(recvData2(4), sep, recvData3, cnt5)

            ' The 建日 header arms the cell counter; cells before it are ignored.
            If recvData3(1) = "建日" Then
                orderyearF = True

            Else

            End If

            sep = "<"
            token(recvData2(1), sep, recvData3, cnt5)


            '日付
            If Mid(recvData3(2), 1, 13) = "td class=""ta1" And orderyearF = True Then
                cnt2 = cnt2 + 1

                Select Case cnt2

                    Case 1 '注文日
                        sep = ">"
                        token(recvData(lineNo + 2), sep, recvData2, cnt4)
                        sep = "<"

                        token(recvData2(2), sep, recvData3, cnt5)


                        ' A non-date in the first cell means the rows are not orders. Capture is
                        ' turned off and the counter reset until another 建日 header appears.
                        If IsDate(recvData3(1)) Then
                            Positionrepay(cnt).Orderday = recvData3(1)


                        Else
                            orderyearF = False
                            cnt2 = 0

                        End If

                    Case 2 '期限
                        sep = ">"
                        token(recvData(lineNo + 2), sep, recvData2, cnt4)
                        sep = "<"

                        token(recvData2(2), sep, recvData3, cnt5)

                        Positionrepay(cnt).limitday = recvData3(1)

                    Case 3 '信用区分
                        sep = ">"
                        token(recvData(lineNo + 2), sep, recvData2, cnt4)
                        sep = "<"

                        token(recvData2(2), sep, recvData3, cnt5)

                        Positionrepay(cnt).MgnMaturityCd = recvData3(1)


                    Case 4

                    Case 5 '売

                    Case 6 '注文数
                        sep = ">"
                        token(recvData(lineNo + 2), sep, recvData2, cnt4)
                        sep = "<"

                        token(recvData2(2), sep, recvData3, cnt5)

                        ' The quantity cell holds a number followed by text after a space; only
                        ' the first space-separated part is kept, and it becomes "0" if not
                        ' numeric.
                        sep = " "
                        token(recvData3(1), sep, recvData4, cnt6)
                        If IsNumeric(recvData4(1)) Then
                            Positionrepay(cnt).quotValue = recvData4(1)


                        Else
                            Positionrepay(cnt).quotValue = CStr(0)

                        End If


                    Case 7 '価格

                    Case 8 '条件

                    Case 9 'おまかせ


                        ' The ninth cell ends an order, so the slot is kept, the array grows by
                        ' one, and cell counting restarts.
                        cnt = cnt + 1
                        ReDim Preserve Positionrepay(cnt)

                        cnt2 = 0

                End Select

            Else

            End If

        Next lineNo

        ' cnt - 1 counts only orders that reached the ninth cell; a partly read order left at
        ' index cnt is not counted.
        Return cnt - 1

    End Function

    ''' <summary>
    ''' Reads one repayment order form, anchored on the line whose label cell is 返済数. Quantity,
    ''' order date and limit are taken from lines at fixed distances below that label. The margin
    ''' kind comes from the methodKbn parameter through fncGetSendParm.
    ''' </summary>
    Private Function fncGetMgnPositionrepay2(ByRef inputdata As String) As Short
        Dim sep As String
        Dim recvData(10000) As String
        Dim recvData2(1000) As String
        Dim recvData3(1000) As String
        Dim responseData As String
        Dim cnt As Short
        Dim cnt2 As Short
        Dim lineNo As Short
        Dim cnt3 As Short
        Dim cnt4 As Short
        Dim cnt5 As Short
        Dim plgdata As String
        Dim orderyearF As Boolean

        cnt = 1
        ReDim Positionrepay(cnt)

        cnt2 = 0
        orderyearF = False

        '信用
        sep = vbLf
        token(inputdata, sep, recvData, cnt3)

        For lineNo = 1 To cnt3

            recvData2(1) = ""
            recvData2(2) = ""
            recvData2(3) = ""
            recvData3(1) = ""
            recvData3(2) = ""
            recvData3(3) = ""
            'edit2019.08.22
            sep = ">"
            token(recvData(lineNo), sep, recvData2, cnt4)
            sep = "<"
            token(recvData2(3), sep, recvData3, cnt5)

            ' Lines before the 返済数 label are skipped; if it never appears, entry 1 stays as ReDim
            ' created it.
            If recvData3(1) = "返済数" Then

                '日付数
                sep = ">"
                ' The quantity is four lines below the label; a non-numeric value is stored as
                ' "0".
                token(recvData(lineNo + 4), sep, recvData2, cnt4)
                sep = "<"
                token(recvData2(2), sep, recvData3, cnt5)

                If IsNumeric(recvData3(1)) Then
                    Positionrepay(cnt).quotValue = recvData3(1)

                Else
                    Positionrepay(cnt).quotValue = CStr(0)

                End If

                '注文日付
                sep = ">"
                ' The order date is the second ">" token six lines below. An invalid date leaves
                ' Orderday unset.
                token(recvData(lineNo + 6), sep, recvData2, cnt4)
                sep = "<"
                token(recvData2(2), sep, recvData3, cnt5)

                If IsDate(recvData3(1)) Then
                    Positionrepay(cnt).Orderday = recvData3(1)

                Else

                End If

                '注文期限
                sep = "<"
                ' The limit date comes from the third token of that same line, because recvData2
                ' still holds its split.
                token(recvData2(3), sep, recvData3, cnt5)

                If IsDate(recvData3(1)) Then
                    Positionrepay(cnt).limitday = recvData3(1)

                Else

                End If

                ' fncGetSendParm is called with the parameter name in parm(1) and its count in
                ' parmcount, and its result is then read from outvalue(1).
                parm(1) = "methodKbn"
                parmcount = 1
                plgdata = fncGetSendParm(inputdata)

                ' A methodKbn of "2" marks 制度; any other value, including none, is recorded as
                ' 無期限.
                If outvalue(1) = "2" Then
                    Positionrepay(cnt).MgnMaturityCd = "制度"

                Else
                    Positionrepay(cnt).MgnMaturityCd = "無期限"

                End If


                ' Only the first 返済数 label is used.
                Exit For


            Else

            End If

        Next lineNo

        ' Always returns 1, whether or not the label was found.
        Return 1

    End Function

    ''' <summary>
    ''' Reads the same one-order form layout as fncGetMgnPositionrepay2, but with no parameter
    ''' lookup. The margin kind is always set to 先物.
    ''' </summary>
    Private Function fncGetMgnPositionrepay2f(ByRef inputdata As String) As Short

        Dim sep As String
        Dim recvData(10000) As String
        Dim recvData2(1000) As String
        Dim recvData3(1000) As String
        Dim responseData As String
        Dim cnt As Short
        Dim cnt2 As Short
        Dim lineNo As Short
        Dim cnt3 As Short
        Dim cnt4 As Short
        Dim cnt5 As Short
        Dim orderyearF As Boolean

        cnt = 1
        ReDim Positionrepay(cnt)

        cnt2 = 0
        orderyearF = False

        '信用
        sep = vbLf
        token(inputdata, sep, recvData, cnt3)

        For lineNo = 1 To cnt3

            recvData2(1) = ""
            recvData2(2) = ""
            recvData2(3) = ""
            recvData3(1) = ""
            recvData3(2) = ""
            recvData3(3) = ""

            sep = ">"
            token(recvData(lineNo), sep, recvData2, cnt4)
            sep = "<"
            token(recvData2(3), sep, recvData3, cnt5)

            ' Same anchor and offsets as the margin version: quantity four lines below the label,
            ' and order and limit dates six lines below.
            If recvData3(1) = "返済数" Then

                '日付数
                sep = ">"
                token(recvData(lineNo + 4), sep, recvData2, cnt4)
                sep = "<"
                token(recvData2(2), sep, recvData3, cnt5)

                If IsNumeric(recvData3(1)) Then
                    Positionrepay(cnt).quotValue = recvData3(1)

                Else
                    Positionrepay(cnt).quotValue = CStr(0)

                End If

                '注文日付
                sep = ">"
                token(recvData(lineNo + 6), sep, recvData2, cnt4)
                sep = "<"
                token(recvData2(2), sep, recvData3, cnt5)

                If IsDate(recvData3(1)) Then
                    Positionrepay(cnt).Orderday = recvData3(1)

                Else

                End If

                '注文期限
                sep = "<"
                token(recvData2(3), sep, recvData3, cnt5)

                If IsDate(recvData3(1)) Then
                    Positionrepay(cnt).limitday = recvData3(1)

                Else

                End If

                ' This form has no methodKbn lookup; the kind is always 先物.
                Positionrepay(cnt).MgnMaturityCd = "先物"

                Exit For

            Else

            End If

        Next lineNo

        ' Returns 1 even when no 返済数 label was found.
        Return 1
    End Function

End Class
