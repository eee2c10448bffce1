' Parses futures holdings out of brokerage HTML in three different page layouts, filling the
' form's Positionlist array with one entry per open position and returning how many were stored.
' Each parser writes entries from index 1 upward, so callers read Positionlist(1) through
' Positionlist(result) and index 0 goes unused. All three map a buy holding to 返済（売埋） and a sell
' holding to 返済（買埋）, and label the contract 225先物 with code 1006 or 225ミニ with code 1005, plus its
' month. Option Strict Off lets the quantity and price strings take part in subtraction and
' division directly.
Option Strict Off
Option Explicit On

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
		
    ''' <summary>
    ''' Scans with one regex per position block, using lazy groups and Singleline so a block may
    ''' span lines. Each match is cleaned and appended to Positionlist, and the running return value
    ''' doubles as the index of the entry being filled.
    ''' </summary>
    Private Function fncGetFtPositionlist1(ByRef inputdata As String) As Short
        Dim deleteBuf(100) As String
        Dim deleteBufcount As Short

        ' Each value group starts after the first '>' following its label and ends at its unit (枚,
        ' 円, %), so a capture can still hold inner tags; the later '>' splits strip them.
        Dim regex As String = "\].*?<a href=""(?<url>.*?)"".*?銘柄名:(?<meigara>.*?)<br>.*?売買:(?<baibai>.*?)<br>.*?建玉数量:.*?>(?<positionValue>.*?)枚.*?転売･買戻可能数量:.*?>(?<PossibleValue>.*?)枚.*?平均建単価:.*?>(?<getPrice>.*?)円.*?現在値:.*?>(?<nowPrice>.*?)円.*?評価損益額:.*?>(?<Profit>.*?)円.*?評価損益率:.*?>(?<Profitrate>.*?)%"

        Dim r As New System.Text.RegularExpressions.Regex( _
              regex, _
              System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
              System.Text.RegularExpressions.RegexOptions.Singleline _
            )

        Dim m As System.Text.RegularExpressions.Match = r.Match(inputdata)
        ' Starting at zero means a page with no matching block returns 0 and leaves Positionlist
        ' as it was.
        fncGetFtPositionlist1 = 0
        Do While m.Success
            Dim wurl As String
            Dim wMeigara As String
            Dim wBaibai As String
            Dim wPositionValue As String
            Dim wPossibleValue As String
            Dim wgetPrice As String
            Dim wnowPrice As String
            Dim wProfit As String
            Dim wProfitrate As String

            wurl = m.Groups("url").Value
            ' The href is rebuilt from its "&" pieces with any leading "amp;" removed. Example:
            ' "p?a=1&amp;b=2" becomes "p?a=1&b=2". A bare "amp;" piece is dropped.
            Call token(wurl, "&", deleteBuf, deleteBufcount)

            Dim i As Short
            For i = 1 To deleteBufcount
                If i = 1 Then
                    wurl = deleteBuf(i)
                Else
                    If Mid(deleteBuf(i), 1, 4) = "amp;" Then
                        If Len(deleteBuf(i)) > 4 Then
                            wurl = wurl & "&" & Mid(deleteBuf(i), 5, Len(deleteBuf(i)) - 4)
                        Else
                        End If
                    Else
                        wurl = wurl & "&" & deleteBuf(i)
                    End If
                End If
            Next i

            wMeigara = m.Groups("meigara").Value
            wBaibai = m.Groups("baibai").Value
            wPositionValue = m.Groups("positionValue").Value
            wPossibleValue = m.Groups("PossibleValue").Value
            wgetPrice = m.Groups("getPrice").Value
            wnowPrice = m.Groups("nowPrice").Value
            wProfit = m.Groups("Profit").Value
            ' Profit and rate may carry an extra tag. When the '>' split gives more than one
            ' piece, the second piece is kept, and the split further down then takes the last
            ' piece of what remains.
            Call token(wProfit, ">", deleteBuf, deleteBufcount)
            If (deleteBufcount > 1) Then
                wProfit = deleteBuf(2)
            Else
            End If
            wProfitrate = m.Groups("Profitrate").Value
            Call token(wProfitrate, ">", deleteBuf, deleteBufcount)
            If (deleteBufcount > 1) Then
                wProfitrate = deleteBuf(2)
            Else
            End If

            fncGetFtPositionlist1 = fncGetFtPositionlist1 + 1
            ' The array grows before it is filled, and Preserve keeps the entries stored earlier
            ' in this loop.
            ReDim Preserve Positionlist(fncGetFtPositionlist1)

            Positionlist(fncGetFtPositionlist1).https = basedir & wurl

            Call token(wPositionValue, ">", deleteBuf, deleteBufcount)
            ' The last '>' piece is the bare number. Example: "<b>3" splits into "<b" and "3", so
            ' "3" is stored.
            Positionlist(fncGetFtPositionlist1).positionValue = deleteBuf(deleteBufcount)

            Call token(wPossibleValue, ">", deleteBuf, deleteBufcount)
            ' Pending quantity is the held quantity minus the closable quantity. Example: 5 held
            ' and 3 closable gives 2.
            Positionlist(fncGetFtPositionlist1).waitValue = Positionlist(fncGetFtPositionlist1).positionValue - deleteBuf(deleteBufcount)

            Call token(wgetPrice, ">", deleteBuf, deleteBufcount)
            Positionlist(fncGetFtPositionlist1).getPrice = deleteBuf(deleteBufcount)

            Call token(wnowPrice, ">", deleteBuf, deleteBufcount)
            Positionlist(fncGetFtPositionlist1).nowPrice = deleteBuf(deleteBufcount)

            Call token(wProfit, ">", deleteBuf, deleteBufcount)
            Positionlist(fncGetFtPositionlist1).Profit = deleteBuf(deleteBufcount)

            Call token(wProfitrate, ">", deleteBuf, deleteBufcount)
            Positionlist(fncGetFtPositionlist1).Profitrate = deleteBuf(deleteBufcount)

            ' Any other direction text leaves tradeType unset for this entry.
            If (wBaibai = "買建") Then
                Positionlist(fncGetFtPositionlist1).tradeType = "返済（売埋）"
            ElseIf wBaibai = "売建" Then
                Positionlist(fncGetFtPositionlist1).tradeType = "返済（買埋）"
            Else
            End If

            ' The month is the first two characters after the first '-'. Example: a name whose
            ' text after '-' starts with "06" gives 225ミニ(06月).
            Call token(wMeigara, "-", deleteBuf, deleteBufcount)
            If (Mid(wMeigara, 1, 7) = "日経225ミニ") Then
                Positionlist(fncGetFtPositionlist1).meigara = "225ミニ(" & Mid(deleteBuf(2), 1, 2) & "月)"
                Positionlist(fncGetFtPositionlist1).meigaracode = "1005"
            ElseIf (Mid(wMeigara, 1, 7) = "日経225先物") Then
                Positionlist(fncGetFtPositionlist1).meigara = "225先物(" & Mid(deleteBuf(2), 1, 2) & "月)"
                Positionlist(fncGetFtPositionlist1).meigaracode = "1006"
            Else
                ' Any other contract is dropped by undoing the increment and shrinking the array,
                ' so the return value counts only 日経225 mini and large positions.
                fncGetFtPositionlist1 = fncGetFtPositionlist1 - 1
                ReDim Preserve Positionlist(fncGetFtPositionlist1)
            End If

            m = m.NextMatch()
        Loop
    End Function

    ''' <summary>
    ''' Walks the page line by line instead of by regex, counting qualifying TD cells in
    ''' factloadcount. Cells 1 to 9 of a row feed fields of the current entry, and the return value
    ''' is the index of the entry being filled, kept one ahead of the finished ones.
    ''' </summary>
    Private Function fncGetFtPositionlist2(ByRef inputdata As String) As Short
        Dim deleteBufc(10000) As String
        Dim deleteBuf(1000) As String
        Dim deleteBuf2(1000) As String
        Dim tmpValue As String
        Dim lccount As Short
        Dim count As Short
        Dim deleteBufcount As Short
        Dim deleteBufcount2 As Short
        Dim factloadcount As Short

        tmpValue = ""
        ' Slot 1 is opened up front and each completed row opens the next slot, which is why one
        ' is subtracted at the end.
        fncGetFtPositionlist2 = 1
        ReDim Preserve Positionlist(fncGetFtPositionlist2)
        factloadcount = 0

        ' Tabs are removed and the text is split at line feeds, so each element is one source line
        ' and only the first tag on each line is inspected.
        Call token(fncchardel(inputdata, Chr(&H9)), Chr(&HA), deleteBufc, lccount)

        For count = 1 To lccount
            ' Resetting these slots means a line with fewer pieces is tested against empty strings
            ' rather than against values left from the previous line.
            deleteBuf(1) = ""
            deleteBuf(2) = ""
            deleteBuf(3) = ""
            deleteBuf(4) = ""
            deleteBuf(5) = ""
            deleteBuf2(1) = ""
            deleteBuf2(2) = ""
            deleteBuf2(3) = ""
            Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
            ' deleteBuf2(2) is the first tag on the line without its '<', for example TD
            ' align="center" valign="top".
            Call token(deleteBuf(1), "<", deleteBuf2, deleteBufcount2)
            ' Only cells with one of these exact attribute orders count. Other tags are skipped
            ' and do not advance factloadcount.
            If ((Mid(deleteBuf2(2), 1, 30) = "TD align=""center"" valign=""top""") Or _
               (Mid(deleteBuf2(2), 1, 30) = "TD valign=""top"" align=""center""") Or _
               (Mid(deleteBuf2(2), 1, 33) = "TD align=""center"" valign=""middle""") Or _
               (Mid(deleteBuf2(2), 1, 33) = "TD valign=""middle"" align=""center""") Or _
               (Mid(deleteBuf2(2), 1, 32) = "TD align=""right"" valign=""middle""") Or _
               (Mid(deleteBuf2(2), 1, 32) = "TD valign=""middle"" align=""right""")) Then
                factloadcount = factloadcount + 1

                Select Case factloadcount
                    ' For cell 1, the link is the text between the first pair of double quotes
                    ' after the first '>'. The fifth '>' piece, cut at '<', becomes a provisional
                    ' tradeType that case 3 overwrites for 買建 or 売建.
                    Case 1
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), """", deleteBuf2, deleteBufcount2)
                        Positionlist(fncGetFtPositionlist2).https = basedir & deleteBuf2(2)
                        Call token(deleteBuf(5), "<", deleteBuf2, deleteBufcount2)
                        Positionlist(fncGetFtPositionlist2).tradeType = deleteBuf2(1)
                    Case 2
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        ' The comparison uses full-width digits, and any other name is treated as
                        ' the mini. The month is characters 4 and 5 of the sixth piece.
                        If Mid(deleteBuf(5), 1, 7) = "日経２２５先物" Then
                            Positionlist(fncGetFtPositionlist2).meigara = "225先物(" & Mid(deleteBuf(6), 4, 2) & "月)"
                            Positionlist(fncGetFtPositionlist2).meigaracode = "1006"
                        Else
                            Positionlist(fncGetFtPositionlist2).meigara = "225ミニ(" & Mid(deleteBuf(6), 4, 2) & "月)"
                            Positionlist(fncGetFtPositionlist2).meigaracode = "1005"
                        End If

                    Case 3
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        If deleteBuf2(1) = "買建" Then
                            Positionlist(fncGetFtPositionlist2).tradeType = "返済（売埋）"
                        ElseIf deleteBuf2(1) = "売建" Then
                            Positionlist(fncGetFtPositionlist2).tradeType = "返済（買埋）"
                        Else
                        End If
                    Case 4
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        Positionlist(fncGetFtPositionlist2).positionValue = deleteBuf2(1)
                    Case 5
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        ' Cell 5 holds the price, which is kept only to compute the rate in cell
                        ' 7. Cell 6 is counted but ignored.
                        tmpValue = deleteBuf2(1)
                    Case 6
                    Case 7
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        ' When the second piece is not a number, the value sits one tag deeper, so
                        ' the third piece is used instead.
                        If IsNumeric(deleteBuf2(1)) Then
                            Positionlist(fncGetFtPositionlist2).Profit = deleteBuf2(1)
                        Else
                            Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                            Call token(deleteBuf(3), "<", deleteBuf2, deleteBufcount2)
                            Positionlist(fncGetFtPositionlist2).Profit = deleteBuf2(1)
                        End If

                        ' All three values must be numeric, or the rate is set to 0 instead of
                        ' converting empty or text cells.
                        If IsNumeric(tmpValue) And IsNumeric(Positionlist(fncGetFtPositionlist2).positionValue) And IsNumeric(Positionlist(fncGetFtPositionlist2).Profit) Then
                            ' Rate = profit / (price × quantity × multiplier) × 100, rounded to 2
                            ' places, with ×1000 for the large contract and ×100 for the mini.
                            ' Example: 50000 / (20000 × 1 × 1000) × 100 = 0.25.
                            Positionlist(fncGetFtPositionlist2).Profitrate = fncFourdownFiveup((Positionlist(fncGetFtPositionlist2).Profit / (tmpValue * Positionlist(fncGetFtPositionlist2).positionValue * If(Positionlist(fncGetFtPositionlist2).meigaracode = "1006", 1000, 100))) * 100, 2)
                        Else
                            Positionlist(fncGetFtPositionlist2).Profitrate = 0
                        End If
                    Case 8
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        Positionlist(fncGetFtPositionlist2).nowPrice = deleteBuf2(1)
                    Case 9
                        Call token(deleteBufc(count), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        Positionlist(fncGetFtPositionlist2).waitValue = deleteBuf2(1)
                        ' Cell 9 closes the row: it stores the pending quantity and opens the next
                        ' slot.
                        fncGetFtPositionlist2 = fncGetFtPositionlist2 + 1
                        ReDim Preserve Positionlist(fncGetFtPositionlist2)
                        deleteBuf(2) = ""
                        deleteBuf2(1) = ""
                        ' Looks three lines ahead. A number there means another row for the same
                        ' contract follows, so the identifying fields are copied and factloadcount
                        ' is set to 3, making the next qualifying cell read as quantity (cell 4).
                        ' Otherwise the next cell starts a new contract at cell 1.
                        Call token(deleteBufc(count + 3), ">", deleteBuf, deleteBufcount)
                        Call token(deleteBuf(2), "<", deleteBuf2, deleteBufcount2)
                        If IsNumeric(deleteBuf2(1)) Then
                            Positionlist(fncGetFtPositionlist2).https = Positionlist(fncGetFtPositionlist2 - 1).https
                            Positionlist(fncGetFtPositionlist2).meigara = Positionlist(fncGetFtPositionlist2 - 1).meigara
                            Positionlist(fncGetFtPositionlist2).meigaracode = Positionlist(fncGetFtPositionlist2 - 1).meigaracode
                            Positionlist(fncGetFtPositionlist2).tradeType = Positionlist(fncGetFtPositionlist2 - 1).tradeType
                            factloadcount = 3
                        Else
                            factloadcount = 0
                        End If
                End Select

            Else
            End If
        Next count
        ' Drops the slot that was opened but never filled. With no complete rows, this gives 0.
        fncGetFtPositionlist2 = fncGetFtPositionlist2 - 1
    End Function

    ''' <summary>
    ''' Matches one block per close-order link and strips CR, LF and tabs from every captured field.
    ''' The profit rate and current price are computed from order price, quantity and profit rather
    ''' than read from the page.
    ''' </summary>
    Private Function fncGetFtPositionlist3(ByRef inputdata As String) As Short
        Dim deleteBuf(100) As String
        Dim deleteBufcount As Short

        Dim targetContractKey As String
        Dim meigara As String
        Dim tradetype As String
        Dim getyyyymmdd As String
        Dim positionValue As String
        Dim possibleValue As String
        Dim orderPrice As String
        Dim Profit As String

        Dim regex As String = "javascript:doCloseOrder.*?'(?<targetContractKey>.*?)'.*?決済.*?<td.*?>(?<meigara>.*?)<.*?<td>.*?>(?<tradetype>.*?)<.*?<td.*?>(?<positionValue>.*?)<.*?<td.*?>(?<possibleValue>.*?)<.*?<td class=""number"">.*?>(?<orderPrice>.*?)<.*?<td.*?>(?<getyyyymmdd>.*?)<.*?<td class=""number"">.*?>(?<Profit>.*?)<"
        Dim r As New System.Text.RegularExpressions.Regex( _
          regex, _
          System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
          System.Text.RegularExpressions.RegexOptions.Singleline _
        )

        Dim m As System.Text.RegularExpressions.Match = r.Match(inputdata)
        fncGetFtPositionlist3 = 0
        Do While m.Success

            fncGetFtPositionlist3 = fncGetFtPositionlist3 + 1
            ' The first match uses ReDim without Preserve, discarding any earlier entries, and
            ' later matches keep theirs. With no matches, the array is left untouched and 0 is
            ' returned.
            If fncGetFtPositionlist3 = 1 Then ReDim Positionlist(fncGetFtPositionlist3) Else ReDim Preserve Positionlist(fncGetFtPositionlist3)

            targetContractKey = m.Groups("targetContractKey").Value
            targetContractKey = fncchardel(fncchardel(fncchardel(targetContractKey, Chr(13)), Chr(10)), Chr(9))
            meigara = m.Groups("meigara").Value
            meigara = fncchardel(fncchardel(fncchardel(meigara, Chr(13)), Chr(10)), Chr(9))
            tradetype = m.Groups("tradetype").Value
            tradetype = fncchardel(fncchardel(fncchardel(tradetype, Chr(13)), Chr(10)), Chr(9))
            getyyyymmdd = m.Groups("getyyyymmdd").Value
            getyyyymmdd = fncchardel(fncchardel(fncchardel(getyyyymmdd, Chr(13)), Chr(10)), Chr(9))
            positionValue = m.Groups("positionValue").Value
            positionValue = fncchardel(fncchardel(fncchardel(positionValue, Chr(13)), Chr(10)), Chr(9))
            possibleValue = m.Groups("possibleValue").Value
            possibleValue = fncchardel(fncchardel(fncchardel(possibleValue, Chr(13)), Chr(10)), Chr(9))
            orderPrice = m.Groups("orderPrice").Value
            ' The price also loses its 円 and Ｐ marks so that it can be used in arithmetic.
            orderPrice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(orderPrice, Chr(13)), Chr(10)), Chr(9)), "円"), "Ｐ")
            Profit = m.Groups("Profit").Value
            Profit = fncchardel(fncchardel(fncchardel(Profit, Chr(13)), Chr(10)), Chr(9))

            ' The link is "https" followed by the contract key taken from the doCloseOrder
            ' argument.
            Positionlist(fncGetFtPositionlist3).https = "https" & targetContractKey

            Call token(meigara, "/", deleteBuf, deleteBufcount)

            ' The month is the whole piece after the first '/'. A name matching neither prefix
            ' leaves meigara and meigaracode unset, and the later steps then use the multiplier of
            ' 100.
            If (Mid(deleteBuf(1), 1, 7) = "日経225先物") Then
                Positionlist(fncGetFtPositionlist3).meigara = "225先物(" & deleteBuf(2) & "月)"
                Positionlist(fncGetFtPositionlist3).meigaracode = "1006"
            ElseIf (Mid(deleteBuf(1), 1, 9) = "日経225mini") Then
                Positionlist(fncGetFtPositionlist3).meigara = "225ミニ(" & deleteBuf(2) & "月)"
                Positionlist(fncGetFtPositionlist3).meigaracode = "1005"
            End If

            ' Only the exact value 買 counts as a buy. Every other value, including empty, is
            ' treated as a sell.
            If tradetype = "買" Then
                Positionlist(fncGetFtPositionlist3).tradeType = "返済（売埋）"
            Else
                Positionlist(fncGetFtPositionlist3).tradeType = "返済（買埋）"
            End If
            Positionlist(fncGetFtPositionlist3).getyyyymmdd = getyyyymmdd
            Positionlist(fncGetFtPositionlist3).positionValue = positionValue
            ' Pending quantity is held minus closable. Example: 4 held and 1 closable gives 3.
            Positionlist(fncGetFtPositionlist3).waitValue = Positionlist(fncGetFtPositionlist3).positionValue - possibleValue
            Positionlist(fncGetFtPositionlist3).getPrice = orderPrice
            Positionlist(fncGetFtPositionlist3).Profit = Profit

            If Positionlist(fncGetFtPositionlist3).meigaracode = "1006" Then
                ' Rate = profit / quantity / (price × multiplier) × 100, rounded to 3 places.
                ' Example: 50000 / 2 / (20000 × 1000) × 100 = 0.125.
                Positionlist(fncGetFtPositionlist3).Profitrate = fncFourdownFiveup((Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / (orderPrice * 1000)) * 100, 3)
            Else
                Positionlist(fncGetFtPositionlist3).Profitrate = fncFourdownFiveup((Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / (orderPrice * 100)) * 100, 3)
            End If

            If Positionlist(fncGetFtPositionlist3).meigaracode = "1006" Then
                '当面の現在値は計算でだす
                If tradetype = "買" Then
                    ' Current price = order price plus or minus profit per contract divided by the
                    ' multiplier; a buy adds and a sell subtracts. Example: 20000 + 50000 / 2 /
                    ' 1000 = 20025 for a buy, and 19975 for a sell.
                    Positionlist(fncGetFtPositionlist3).nowPrice = orderPrice + (Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / 1000)
                Else
                    Positionlist(fncGetFtPositionlist3).nowPrice = orderPrice - (Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / 1000)
                End If
            Else
                If tradetype = "買" Then
                    ' The mini uses a multiplier of 100. Example: 20000 + 5000 / 1 / 100 = 20050
                    ' for a buy.
                    Positionlist(fncGetFtPositionlist3).nowPrice = orderPrice + (Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / 100)
                Else
                    Positionlist(fncGetFtPositionlist3).nowPrice = orderPrice - (Positionlist(fncGetFtPositionlist3).Profit / Positionlist(fncGetFtPositionlist3).positionValue / 100)
                End If
            End If

            m = m.NextMatch()
        Loop

    End Function

End Class
