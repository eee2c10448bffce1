' Parses position-list HTML pages into the shared Positionlist array. Two routines read cash
' holdings, two read margin holdings, and one only checks whether a page has enough lines. Each
' parser splits the input on line feeds with token, then splits chosen lines again on '>', '<',
' quotes or unit characters and copies the pieces into fields, either at fixed offsets or by
' counting matched table cells. Each parser sizes Positionlist to index 1 at the start, fills
' records from index 1 and moves to the next index after a record's last column. It returns that
' index minus one, so the result is the number of filled records and the final entry stays empty.
' The account combo or the Deal2_Option buttons decide which rows are read or how the trade type
' is labelled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    'ポジションリストの変数

    Private Function fncGetStkPositionlist3(ByRef inputdata As String) As Short

        ' Reads cash holdings for the account chosen in accountCd2_Combo. It waits for that
        ' account's marker line, then for the 注文 header cell, and then treats each following line
        ' containing <td as the next column of the current row. Eleven columns make one row, a
        ' cell whose class is c_ts3 ends the table, and only the first such table is read.
        Dim Source(10000) As String
        Dim bSource(1000) As String
        Dim xSource(1000) As String

        Dim buf As Short
        Dim n As Short
        Dim i As Integer
        Dim j As Integer

        Dim getprice_Buf As String = ""

        Dim tmpgarbage As String

        Dim t1 As Short
        Dim t2 As Short
        Dim t3 As Short
        ' Once the selected account's marker has been seen, rt stays True because nothing resets
        ' it, so the header search below starts only after that marker.
        Dim rt As Boolean

        Dim Source_Matchs As System.Text.RegularExpressions.Match

        rt = False

        buf = 1
        ' ReDim without Preserve discards the previous list; slot 0 is never filled and parsing
        ' starts at slot 1.
        ReDim Positionlist(0 To buf)
        n = 0

        Call token(inputdata, ControlChars.Lf, Source, t1)

        For i = 1 To t1

            bSource(1) = ""
            bSource(2) = ""
            bSource(3) = ""
            bSource(4) = ""
            bSource(5) = ""

            xSource(1) = ""
            xSource(2) = ""
            xSource(3) = ""

            Call token(Source(i), ">", bSource, t2)
            Call token(bSource(1), "<", xSource, t3)

            ' Index 0 looks for the 一般預り marker and index 1 for 特定預り; with any other selection rt
            ' never becomes True and the function returns 0.
            If accountCd2_Combo.SelectedIndex = 0 Then

                Source_Matchs = System.Text.RegularExpressions.Regex.Match(Source(i), ".*<div>.*alt=.*一般預り", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                If Source_Matchs.Success = True Then
                    rt = True
                Else

                End If

            ElseIf accountCd2_Combo.SelectedIndex = 1 Then

                Source_Matchs = System.Text.RegularExpressions.Regex.Match(Source(i), ".*<div>.*alt=.*特定預り", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                If Source_Matchs.Success = True Then
                    rt = True
                Else

                End If

            Else

            End If

            Source_Matchs = System.Text.RegularExpressions.Regex.Match(Source(i), ".*<td class=.*>注文</td>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If Source_Matchs.Success = True And rt = True Then
                ' j runs from the line after the header to the end of the page, and the Exit For
                ' after this loop ends the outer loop too.
                For j = i + 1 To t1

                    Source_Matchs = System.Text.RegularExpressions.Regex.Match(Source(j), ".*<td.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                    If Source_Matchs.Success = True Then

                        ' Splitting on double quotes puts the first attribute value, the cell
                        ' class, in bSource(2).
                        Call token(Source(j), Chr(34), bSource, t2)

                        If UCase(bSource(2)) = UCase("c_ts3") Then
                            Exit For
                        Else
                            ' n is the column number within the current row; columns 5, 9 and 10
                            ' read nothing, and column 7 reads a value that is not stored.
                            n = CShort(n + 1)
                            Select Case n
                                Case 1
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(3), "<", xSource, t3)

                                    ' The name is the text after the second '>', cut to 8
                                    ' characters; the code is the text between '[' and ']' on the
                                    ' next line, so a next line ending in [1234] gives 1234.
                                    Positionlist(buf).meigara = Mid(xSource(1), 1, 8)

                                    Call token(Source(j + 1), "]", bSource, t2)
                                    Call token(bSource(1), "[", xSource, t3)

                                    Positionlist(buf).meigaracode = xSource(2)
                                Case 2
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), "<", xSource, t3)
                                    Positionlist(buf).positionValue = xSource(1)

                                Case 3
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), "<", xSource, t3)
                                    Positionlist(buf).waitValue = xSource(1)

                                Case 4
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), "<", xSource, t3)
                                    ' getprice_Buf keeps the acquisition price for the profit-rate
                                    ' calculation in column 8.
                                    getprice_Buf = xSource(1)

                                    Positionlist(buf).getPrice = xSource(1)

                                Case 5
                                Case 6
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), "<", xSource, t3)
                                    Positionlist(buf).nowPrice = xSource(1)
                                Case 7
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), "<", xSource, t3)
                                    tmpgarbage = xSource(1)
                                Case 8
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(3), "<", xSource, t3)
                                    Positionlist(buf).Profit = xSource(1)

                                    ' With Option Strict Off the numeric strings convert
                                    ' implicitly. Example: Profit 5000, getPrice 1000 and
                                    ' positionValue 100 give 5000 / (1000 * 100) * 100 = 5, which
                                    ' goes to fncFourdownFiveup with 2 and is padded with two
                                    ' spaces; any non-numeric input gives "0  " instead.
                                    If IsNumeric(getprice_Buf) And IsNumeric(Positionlist(buf).positionValue) And IsNumeric(Positionlist(buf).Profit) Then

                                        Positionlist(buf).Profitrate = fncFourdownFiveup((Positionlist(buf).Profit / (getprice_Buf * Positionlist(buf).positionValue) * 100), 2) & "  "

                                    Else

                                        Positionlist(buf).Profitrate = 0 & "  "
                                    End If

                                Case 9
                                Case 10


                                Case 11
                                    Call token(Source(j), ">", bSource, t2)
                                    Call token(bSource(2), Chr(34), xSource, t3)

                                    ' Mid from position 5 for Len - 4 characters keeps the href
                                    ' value from its fifth character to the end, and basedir is
                                    ' prefixed.
                                    Positionlist(buf).https = basedir & Mid(xSource(2), 5, Len(xSource(2)) - 4)

                                    Positionlist(buf).tradeType = "現物売り"

                                    ' The eleventh column closes the row: buf moves to a new empty
                                    ' slot added by Preserve, and n restarts for the next row.
                                    buf = CShort(buf + 1)

                                    ReDim Preserve Positionlist(0 To buf)

                                    n = 0
                            End Select
                        End If
                    Else

                    End If
                Next

                Exit For

            End If

        Next


        ' Example: two complete rows leave buf at 3, so 2 is returned; a row cut off before its
        ' eleventh column stays in slot buf and is not counted.
        fncGetStkPositionlist3 = CShort(buf - 1)

    End Function

    ''' <summary>
    ''' Reads cash holdings from a page where, three lines below the 取引 header cell, all rows sit on
    ''' one line. That line is split on '&gt;' and each row is read at fixed offsets from j, 31
    ''' pieces per row. A row whose waitValue is shown in parentheses has one extra piece, tracked
    ''' in n, which shifts the later offsets of that row and the start of the next.
    ''' </summary>
    Private Function fncGetStkPositionlist4(ByRef inputdata As String) As Short

        Dim Source(10000) As String
        Dim bSource(1000) As String
        Dim xSource(1000) As String

        Dim buf As Short
        Dim i As Integer
        Dim j As Integer

        Dim n As Integer
        Dim getprice_Buf As String = ""

        Dim t1 As Short
        Dim t2 As Short
        Dim t3 As Short

        Dim Source_Matchs As System.Text.RegularExpressions.Match

        buf = 1
        n = 0
        ReDim Positionlist(0 To buf)

        Call token(inputdata, ControlChars.Lf, Source, t1)

        For i = 1 To t1

            Call token(Source(i), ">", bSource, t2)
            Call token(bSource(1), "<", xSource, t3)

            Source_Matchs = System.Text.RegularExpressions.Regex.Match(Source(i), ".*<td class=.m.*>取引</td>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If Source_Matchs.Success = True Then
                Call token(Source(i + 3), ">", bSource, t2)

                ' The bound t2 - 20 is evaluated once, and because j is changed inside the loop,
                ' each shift carries into later steps. Example: the first row has positionValue
                ' 100 and a parenthesized waitValue of 0, so n is 1; the next step starts at 31,
                ' and since 100 - 0 is not 0, j becomes 32. If the two values were equal, j would
                ' move back to 30.
                For j = 0 To t2 - 20 Step 31

                    If n = 0 Then
                    ElseIf buf = 1 Then
                    ElseIf n = 1 And Positionlist(buf - 1).positionValue - Positionlist(buf - 1).waitValue = 0 Then
                        j = j - n
                    Else
                        j = j + n
                    End If

                    ' n is cleared here and set again from this row's waitValue.
                    n = 0

                    'meigara 銘柄名
                    Call token(bSource(j + 9), "<", xSource, t3)
                    Positionlist(buf).meigara = Mid(xSource(1), 1, 8)

                    'meigaracode 銘柄コード
                    Call token(bSource(j + 10), "<", xSource, t3)
                    ' Characters 2 to 5 of the piece after the name give the code.
                    Positionlist(buf).meigaracode = Mid(xSource(1), 2, 4)

                    'positionValue 保有
                    Call token(bSource(j + 13), "株", xSource, t3)
                    ' A non-numeric holding is stored as "0", which also makes the profit rate
                    ' below "0  ".
                    If IsNumeric(xSource(1)) Then
                        Positionlist(buf).positionValue = xSource(1)
                    Else
                        Positionlist(buf).positionValue = "0"
                        '動作を併せるためのダミー
                    End If

                    'waitValue
                    Call token(bSource(j + 14), "株", xSource, t3)

                    ' The parentheses are removed before the numeric test; a numeric value sets n
                    ' to 1, so the later pieces of this row are read one position further on.
                    If IsNumeric(fncchardel(fncchardel(xSource(1), "("), ")")) Then
                        Positionlist(buf).waitValue = fncchardel(fncchardel(xSource(1), "("), ")")
                        n = 1
                    Else
                        Positionlist(buf).waitValue = "0"
                        n = 0
                    End If

                    'nowprice
                    Call token(bSource(j + 16 + n), "円", xSource, t3)

                    Positionlist(buf).nowPrice = xSource(1)

                    'getprice
                    Call token(bSource(j + 17 + n), "円", xSource, t3)

                    getprice_Buf = xSource(1)
                    Positionlist(buf).getPrice = xSource(1)

                    'Profit
                    Call token(bSource(j + 23 + n), "<", xSource, t3)

                    Positionlist(buf).Profit = xSource(1)

                    ' The Val check keeps a zero holding out of the division, and such a row gets
                    ' "0  ".
                    If IsNumeric(getprice_Buf) And IsNumeric(Positionlist(buf).positionValue) And IsNumeric(Positionlist(buf).Profit) AndAlso Val(Positionlist(buf).positionValue) <> 0 Then

                        Positionlist(buf).Profitrate = fncFourdownFiveup((Positionlist(buf).Profit / (getprice_Buf * Positionlist(buf).positionValue) * 100), 2) & "  "

                    Else

                        Positionlist(buf).Profitrate = 0 & "  "
                    End If

                    '建日時
                    Call token(bSource(j + 29 + n), "?", xSource, t3)

                    ' The text after '?' in piece 29 + n, with quotes removed, is appended as the
                    ' query to BrokerUrl(4) and the fixed path.
                    Positionlist(buf).https = BrokerUrl(4) & "/Members/Trade/KabuSell/SK01101.asp?" & fncchardel(xSource(2), Chr(34))
                    Positionlist(buf).tradeType = "現物売り"

                    buf = CShort(buf + 1)
                    ReDim Preserve Positionlist(buf)
                Next j
                Exit For

            End If

        Next i

        ' As in the other parsers, buf - 1 is the number of completed rows.
        fncGetStkPositionlist4 = CShort(buf - 1)

    End Function

    ''' <summary>
    ''' Treats a page as a position list only when it splits into at least 50 lines, so 49 lines
    ''' give False and 50 give True; the content itself is not checked.
    ''' </summary>
    Private Function fncCheckPositionlist(ByRef inputdata As String) As Boolean

        Dim Source(10000) As String
        Dim t1 As Short
        Call token(inputdata, ControlChars.Lf, Source, t1)

        If t1 < 50 Then
            fncCheckPositionlist = False
        Else
            fncCheckPositionlist = True
        End If

    End Function

    ''' <summary>
    ''' Reads margin holdings by counting cells whose opening tag starts with td class="ta1. Ten
    ''' such cells make one record, and k is the cell's position within it. Values are read from two
    ''' to five lines below the matched line, at fixed offsets.
    ''' </summary>
    Private Function fncGetMgnPositionlist(ByRef inputdata As String) As Short

        Dim Source(10000) As String
        Dim bSource(1000) As String
        Dim xSource(1000) As String
        Dim w_Source(1000) As String

        Dim buf As Short
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim t_code As String
        Dim t1 As Short
        Dim t2 As Short
        Dim t3 As Short
        Dim t4 As Short

        buf = 1
        ' Starts from a cleared array, as the cash parsers do.
        ReDim Positionlist(buf)
        k = 0

        Call token(inputdata, ControlChars.Lf, Source, t1)

        For i = 1 To t1

            bSource(1) = ""
            bSource(2) = ""
            bSource(3) = ""

            xSource(1) = ""
            xSource(2) = ""
            xSource(3) = ""

            Call token(Source(i), ">", bSource, t2)
            Call token(bSource(1), "<", xSource, t3)

            ' xSource(2) is the text between the line's first '<' and first '>', which is the
            ' opening tag without its brackets.
            If Mid(xSource(2), 1, 13) = "td class=""ta1" Then

                k = CShort(k + 1)
                Select Case k
                    Case 1
                        ' The link is searched for in lines i + 2 to i + 5. The first line with at
                        ' least four '>' pieces and a quote-free attribute text longer than seven
                        ' characters is used, and the first seven characters are dropped, so a
                        ' 12-character t_code keeps characters 8 to 12.
                        For j = i + 2 To i + 5
                            Call token(Source(j), ">", bSource, t2)
                            If t2 >= 4 Then
                                Call token(bSource(3), "<", xSource, t3)
                                t_code = fncchardel(xSource(2), """")
                                If Len(t_code) - 7 >= 1 Then
                                    Positionlist(buf).https = basedir & Mid(t_code, 8, Len(t_code) - 7)
                                    Call token(bSource(4), "<", xSource, t3)
                                    ' This tradeType is overwritten in cell 3 when an option is
                                    ' checked and the label is 買建 or 売建.
                                    Positionlist(buf).tradeType = xSource(1)
                                    Exit For
                                End If
                            Else
                            End If
                        Next
                    Case 2

                        Call token(Source(i + 2), ">", bSource, t2)
                        Call token(bSource(1), "<", xSource, t3)
                        ' Tabs and spaces are removed from the name; the code is the first four
                        ' characters of the second piece on line i + 3.
                        Positionlist(buf).meigara = spacealldel(fncchardel(xSource(1), vbTab))
                        Call token(Source(i + 3), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        Positionlist(buf).meigaracode = Mid(xSource(1), 1, 4)

                    Case 3

                        Call token(Source(i + 2), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)

                        ' Option 1 maps 買建 to 返済（売埋） and 売建 to 返済（買埋）; option 2 maps them to
                        ' 返済（現引） and 返済（現渡）. Any other label, or neither option checked, keeps the
                        ' tradeType from cell 1.
                        If Deal2_Option(CShort(1)).Checked Then
                            If xSource(1) = "買建" Then
                                Positionlist(buf).tradeType = "返済（売埋）"
                            ElseIf xSource(1) = "売建" Then
                                Positionlist(buf).tradeType = "返済（買埋）"
                            Else
                            End If
                        ElseIf Deal2_Option(CShort(2)).Checked Then
                            If xSource(1) = "買建" Then
                                Positionlist(buf).tradeType = "返済（現引）"
                            ElseIf xSource(1) = "売建" Then
                                Positionlist(buf).tradeType = "返済（現渡）"
                            Else
                            End If
                        Else
                        End If


                    ' Cells 4, 7, 8 and 9 only advance k.
                    Case 4

                    Case 5
                        Call token(Source(i + 2), ">", bSource, t2)
                        ' Holding and waiting quantities are the text before the first space on
                        ' lines i + 2 and i + 3.
                        Call token(bSource(2), " ", xSource, t3)

                        Positionlist(buf).positionValue = xSource(1)

                        Call token(Source(i + 3), ">", bSource, t2)
                        Call token(bSource(2), " ", xSource, t3)
                        Positionlist(buf).waitValue = xSource(1)


                    Case 6

                        Call token(Source(i + 3), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        Positionlist(buf).nowPrice = xSource(1)

                    Case 7

                    Case 8

                    Case 9

                    Case 10

                        ' The rate is not calculated here: it is read from the page, cut at the
                        ' first space and padded with two spaces.
                        Call token(Source(i + 3), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        Positionlist(buf).Profit = xSource(1)

                        Call token(Source(i + 4), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        Call token(xSource(1), " ", w_Source, t4)

                        Positionlist(buf).Profitrate = w_Source(1) & "  "

                        ' The tenth cell closes the record; buf advances and k restarts, so the
                        ' next ta1 cell is column 1 again.
                        buf = CShort(buf + 1)
                        ReDim Preserve Positionlist(buf)
                        k = 0
                End Select
            Else
            End If
        Next

        fncGetMgnPositionlist = CShort(buf - 1)

    End Function

    ''' <summary>
    ''' Reads margin holdings from a layout whose cells begin with one of three case-sensitive TD
    ''' align and valign prefixes. Eleven such cells make one record, and each value is read from
    ''' the matched line itself.
    ''' </summary>
    Private Function fncGetMgnPositionlist2(ByRef inputdata As String) As Short

        Dim Source(10000) As String
        Dim bSource(1000) As String
        Dim xSource(1000) As String

        Dim i As Short
        Dim k As Short
        Dim t1 As Short
        Dim t2 As Short
        Dim t3 As Short

        Dim buf As Short
        Dim getprice_Buf As String = ""

        buf = 1
        ' With Preserve, slots 0 and 1 keep what an earlier parse left there until this parse
        ' overwrites them, and entries above 1 are dropped.
        ReDim Preserve Positionlist(buf)

        k = 0

        Call token(inputdata, ControlChars.Lf, Source, t1)

        For i = 1 To t1

            bSource(1) = ""
            bSource(2) = ""
            bSource(3) = ""
            bSource(4) = ""
            bSource(5) = ""

            xSource(1) = ""
            xSource(2) = ""
            xSource(3) = ""

            Call token(Source(i), ">", bSource, t2)
            Call token(bSource(1), "<", xSource, t3)

            ' Each prefix is compared over exactly its own length of 30, 33 or 32 characters.
            If Mid(xSource(2), 1, 30) = "TD align=""center"" valign=""top""" Or Mid(xSource(2), 1, 33) = "TD align=""center"" valign=""middle""" Or Mid(xSource(2), 1, 32) = "TD align=""right"" valign=""middle""" Then
                k = CShort(k + 1)
                Select Case k
                    Case 1
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), """", xSource, t3)

                        ' The address is the first quoted value in the second '>' piece, prefixed
                        ' with basedir; the fifth piece gives a tradeType that cell 4 may replace.
                        Positionlist(buf).https = basedir & xSource(2)

                        Call token(bSource(5), "<", xSource, t3)
                        Positionlist(buf).tradeType = xSource(1)

                    Case 2

                    Case 3
                        'meigara 銘柄(証券コード)
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(5), "<", xSource, t3)
                        ' Full-width parentheses and 株 are removed before the name is cut to 8
                        ' characters; the code is the last four characters of the seventh piece.
                        Positionlist(buf).meigara = Mid(fncchardel(fncchardel(fncchardel(xSource(1), "（"), "株"), "）"), 1, 8)
                        Call token(bSource(7), "<", xSource, t3)
                        Positionlist(buf).meigaracode = VB.Right(xSource(1), 4)
                        '銘柄コード
                        '銘柄
                    Case 4
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)

                        ' The same mapping as in fncGetMgnPositionlist.
                        If Deal2_Option(CShort(1)).Checked Then
                            If xSource(1) = "買建" Then
                                Positionlist(buf).tradeType = "返済（売埋）"
                            ElseIf xSource(1) = "売建" Then
                                Positionlist(buf).tradeType = "返済（買埋）"
                            Else
                            End If
                        ElseIf Deal2_Option(CShort(2)).Checked Then
                            If xSource(1) = "買建" Then
                                Positionlist(buf).tradeType = "返済（現引）"
                            ElseIf xSource(1) = "売建" Then
                                Positionlist(buf).tradeType = "返済（現渡）"
                            Else
                            End If
                        Else
                        End If
                        'tradetype 返済の種類（現引売建とか）
                    Case 5
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        Positionlist(buf).positionValue = xSource(1)
                        'positionValue 保有
                    Case 6
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)
                        ' Cell 6 comes before cell 9, so the profit rate there already has the
                        ' price and the holding it needs.
                        getprice_Buf = xSource(1)
                        Positionlist(buf).getPrice = xSource(1)
                        'getPrice 取得単価
                    Case 7

                    Case 8

                    Case 9
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)

                        ' When the second piece is not numeric, the value is taken from the third
                        ' piece instead.
                        If IsNumeric(xSource(1)) Then
                            Positionlist(buf).Profit = xSource(1)
                        Else
                            Call token(Source(i), ">", bSource, t2)
                            Call token(bSource(3), "<", xSource, t3)
                            Positionlist(buf).Profit = xSource(1)
                        End If

                        'Profit

                        If IsNumeric(getprice_Buf) And IsNumeric(Positionlist(buf).positionValue) And IsNumeric(Positionlist(buf).Profit) Then

                            ' The same formula as in fncGetStkPositionlist3, using getprice_Buf
                            ' from cell 6.
                            Positionlist(buf).Profitrate = fncFourdownFiveup((Positionlist(buf).Profit / (getprice_Buf * Positionlist(buf).positionValue) * 100), 2) & "  "

                        Else

                            Positionlist(buf).Profitrate = 0 & "  "
                        End If

                        'Profitrate
                    Case 10
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)

                        Positionlist(buf).nowPrice = xSource(1)

                        'nowprice
                    Case 11
                        Call token(Source(i), ">", bSource, t2)
                        Call token(bSource(2), "<", xSource, t3)

                        Positionlist(buf).waitValue = xSource(1)

                        ' waitValue is the last column, so the record is closed here.
                        buf = CShort(buf + 1)
                        ReDim Preserve Positionlist(buf)
                        k = 0

                        'waitvalue
                End Select
            Else
            End If
        Next

        ' Returns the number of completed records.
        fncGetMgnPositionlist2 = CShort(buf - 1)

    End Function
End Class
