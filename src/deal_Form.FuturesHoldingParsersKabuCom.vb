' Parses the broker's futures holdings pages into position rows for the form.
' fncGetFtPositionlist4 and fncGetFtPositionlist4m run one regex over the page, choosing between
' the desktop and the mobile layout. They fill the shared Positionlist array from index 1 and
' shorten product names to labels with codes. They also turn the holding side into the matching
' closing-order label, compute a signed profit rate and return the row count. fncGetFtPosition4
' instead walks the page by lines and by '>'-split tokens at fixed offsets, keeps its rows in a
' local array, and publishes only per-month buy and sell tallies to form fields.
Imports System.Web.HttpUtility
Imports System.Text.RegularExpressions
Imports System.Math
Imports Calvafen.Module1


Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads every match of the row pattern in inputdata and writes one position each into
    ''' Positionlist entries 1 to the returned count; entry 0 is never written. The pattern is
    ''' chosen by Login4Mobile, and only the desktop pattern captures the detail link in the url
    ''' group. With no match the function returns 0 and Positionlist is not resized.
    ''' </summary>
    Private Function fncGetFtPositionlist4(ByRef inputdata As String) As Int16
        Dim i As Int16
        Dim j As Int16
        ' Receives the '&'-separated pieces of the detail URL, read below from index 1 up to
        ' spcount.
        Dim sp(100) As String
        Dim meigara As String
        Dim tradeType As String
        Dim getyyyymmdd As String
        Dim positionValue As String
        Dim nowprice As String
        Dim getPrice As String
        Dim Profit As String
        Dim http As String
        Dim spcount As Int16

        Dim r As Regex
        Dim m As Match
        Dim pattern2 As String
        ' Both patterns are lazy and run with Singleline so '.' crosses line breaks; the named
        ' groups must appear in the order written, so a row is only captured when every field is
        ' found in that sequence.
        If Login4Mobile = True Then
            pattern2 = "FuturesDetail.*?SecurityType.*?>(?<meigara>.*?)<.*?先物.*?<FONT COLOR.*?>(?<tradetype>.*?)<" &
                    ".*?<FONT SIZE.*?>(?<getyyyymmdd>.*?)<" &
                    ".*?<FONT SIZE.*?>(?<positionValue>.*?)枚" &
                    ".*?<FONT SIZE.*?>(?<nowPrice>.*?)<br>(?<getPrice>.*?)<" &
                    ".*?<FONT COLOR.*?>(?<Profit>.*?)<"
            r = New Regex(pattern2, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            m = r.Match(inputdata)
        Else
            ' Desktop layout: the date, quantity and price cells are found by their class
            ' attribute, and the trailing url group takes the first link after the profit cell.
            pattern2 = "FuturesDetail.*?SecurityType.*?>(?<meigara>.*?)<.*?先物.*?<FONT COLOR.*?>(?<tradetype>.*?)<" &
                   ".*?<td.*?class=""m b2"".*?>(?<getyyyymmdd>.*?)<" &
                   ".*?<td.*?class=""m b2"".*?>(?<positionValue>.*?)枚" &
                   ".*?<td.*?class=""m b2"".*?>(?<nowPrice>.*?)<.*?>(?<getPrice>.*?)<" &
                   ".*?<FONT COLOR.*?>(?<Profit>.*?)<" &
                   ".*?<a href=""(?<url>.*?)"""


            r = New Regex(pattern2, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            m = r.Match(inputdata)
        End If
        i = 0
        ' ReDim Preserve grows the shared array by one per match and keeps earlier rows, so index
        ' i is valid for the assignments below.
        Do While m.Success
            i = i + 1
            ReDim Preserve Positionlist(i)

            ' Each field goes through nested fncchardel calls, one per listed character: CR, LF,
            ' tab, half-width and full-width space. The date also passes '(' and ')', and the
            ' prices pass '円' and the full-width 'Ｐ', so the IsNumeric check below can accept
            ' them.
            meigara = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("meigara").Value, Chr(13)), Chr(10)), Chr(9)), " "), "　")
            tradeType = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("tradetype").Value, Chr(13)), Chr(10)), Chr(9)), " "), "　")
            getyyyymmdd = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("getyyyymmdd").Value, Chr(13)), Chr(10)), Chr(9)), "("), ")"), " "), "　")
            positionValue = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("positionValue").Value, Chr(13)), Chr(10)), Chr(9)), " "), "　")
            getPrice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("getPrice").Value, Chr(13)), Chr(10)), Chr(9)), "円"), "Ｐ"), " "), "　")
            nowprice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("nowPrice").Value, Chr(13)), Chr(10)), Chr(9)), "円"), "Ｐ"), " "), "　")
            Profit = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("Profit").Value, Chr(13)), Chr(10)), Chr(9)), " "), "　")
            ' Mobile rows have no captured link, so the URL is the literal "https"; desktop rows
            ' prefix the captured link with BrokerUrl(4).
            If Login4Mobile = True Then
                http = "https"
            Else
                http = BrokerUrl(4) & fncchardel(fncchardel(fncchardel(m.Groups.Item("url").Value, Chr(13)), Chr(10)), Chr(9))
            End If

            ' Splitting on "&" and dropping a leading "amp;" turns HTML "&amp;" back into "&". For
            ' example, "/p?a=1&amp;b=2" becomes "/p?a=1&b=2". A part that is exactly "amp;" adds
            ' nothing.
            token(http, "&", sp, spcount)
            For j = 1 To spcount

                If j = 1 Then
                    Positionlist(i).https = sp(j)
                Else
                    If Mid(sp(j), 1, 4) = "amp;" Then
                        If Len(sp(j)) > 4 Then
                            Positionlist(i).https = Positionlist(i).https & "&" & Mid(sp(j), 5, Len(sp(j)) - 4)
                        End If
                    Else
                        Positionlist(i).https = Positionlist(i).https & "&" & sp(j)
                    End If
                End If

            Next

            ' Product names are matched by prefix length, and the two characters after the prefix
            ' are taken as the month; e.g. "日経平均先物" followed by "09" becomes "225先物(09月)" with
            ' code 1006. Half-width and full-width spellings are both accepted for mini and TOPIX.
            ' A name matching none of the four leaves meigara and meigaracode unset for this row.
            If Mid(meigara, 1, 6) = "日経平均先物" Then
                Positionlist(i).meigara = "225先物(" & Mid(meigara, 7, 2) & "月)"
                Positionlist(i).meigaracode = "1006"
            ElseIf Mid(meigara, 1, 9) = "日経225mini" Or Mid(meigara, 1, 9) = "日経２２５ｍｉｎｉ" Then
                Positionlist(i).meigara = "225ミニ(" & Mid(meigara, 10, 2) & "月)"
                Positionlist(i).meigaracode = "1005"
            ElseIf Mid(meigara, 1, 7) = "TOPIX先物" Or Mid(meigara, 1, 7) = "ＴＯＰＩＸ先物" Then
                Positionlist(i).meigara = "TPX先物(" & Mid(meigara, 8, 2) & "月)"
                Positionlist(i).meigaracode = "1007"
            ElseIf Mid(meigara, 1, 9) = "ミニTOPIX先物" Or Mid(meigara, 1, 9) = "ミニＴＯＰＩＸ先物" Then
                Positionlist(i).meigara = "TPXミニ(" & Mid(meigara, 10, 2) & "月)"
                Positionlist(i).meigaracode = "1008"
            End If

            ' The stored tradeType is the closing order for the holding, not the holding side: a
            ' buy ("買") holding is closed by selling (返済（売埋）), anything else by buying.
            If tradeType = "買" Then
                Positionlist(i).tradeType = "返済（売埋）"
            Else
                Positionlist(i).tradeType = "返済（買埋）"
            End If
            Positionlist(i).getyyyymmdd = getyyyymmdd
            Positionlist(i).positionValue = positionValue
            Positionlist(i).waitValue = "0"
            Positionlist(i).nowprice = nowprice
            Positionlist(i).getPrice = getPrice
            Positionlist(i).Profit = Profit
            ' Profitrate is the percent change from the entry price, sign-flipped for short
            ' holdings, rounded through fncFourdownFiveup to 2 digits and padded with two spaces.
            ' Example: getPrice 30000 and nowprice 30300 give 1 for a buy and -1 for a sell. The
            ' string fields are converted implicitly for the arithmetic, and if either price is
            ' not numeric the rate is "0  ".
            If IsNumeric(Positionlist(i).nowprice) And IsNumeric(Positionlist(i).getPrice) Then
                If tradeType = "買" Then
                    Positionlist(i).Profitrate = fncFourdownFiveup((Positionlist(i).nowprice - Positionlist(i).getPrice) / Positionlist(i).getPrice * 100, 2) & "  "
                Else
                    Positionlist(i).Profitrate = fncFourdownFiveup(-1 * (Positionlist(i).nowprice - Positionlist(i).getPrice) / Positionlist(i).getPrice * 100, 2) & "  "
                End If
            Else
                Positionlist(i).Profitrate = 0 & "  "
            End If
            m = m.NextMatch
        Loop
        ' The Int16 result is the row count, equal to the highest filled index of Positionlist.
        fncGetFtPositionlist4 = i
        Exit Function

    End Function
    ''' <summary>
    ''' Mobile text-page variant of the same parse. Fields are located by their labels (売買, 建日, 数量,
    ''' 建単価, 基準値, 損益) after each dashed separator, and rows again fill the shared Positionlist from
    ''' index 1, returning the count. The current price here is the 基準値 value.
    ''' </summary>
    Private Function fncGetFtPositionlist4m(ByRef inputdata As String) As Int16
        Dim i As Int16
        Dim sp(100) As String
        Dim spcount As Int16
        Dim meigara As String
        Dim tradeType As String
        Dim getyyyymmdd As String
        Dim positionValue As String
        Dim nowprice As String
        Dim getPrice As String
        Dim Profit As String
        Dim r As Regex
        Dim m As Match
        Dim pattern2 As String

        pattern2 = "<br>---------------<BR>.*?(?<meigara>.*?)<br>売買:.*?(?<tradetype>.*?)<BR>建日:.*?(?<getyyyymmdd>.*?)<BR>.*?数量:(?<positionValue>.*?)枚.*?建単価:(?<getPrice>.*?)<.*?基準値:(?<nowPrice>.*?)<.*?損益:.*?>(?<Profit>.*?)<"

        r = New Regex(pattern2, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        m = r.Match(inputdata)
        i = 0
        Do While m.Success
            i = i + 1
            ReDim Preserve Positionlist(i)

            ' Spaces are kept in these fields because the name is split on a space below to
            ' separate product from month; prices drop '円' and the half-width 'P'.
            meigara = fncchardel(fncchardel(fncchardel(m.Groups.Item("meigara").Value, Chr(13)), Chr(10)), Chr(9))
            tradeType = fncchardel(fncchardel(fncchardel(m.Groups.Item("tradetype").Value, Chr(13)), Chr(10)), Chr(9))
            getyyyymmdd = fncchardel(fncchardel(fncchardel(m.Groups.Item("getyyyymmdd").Value, Chr(13)), Chr(10)), Chr(9))
            positionValue = fncchardel(fncchardel(fncchardel(m.Groups.Item("positionValue").Value, Chr(13)), Chr(10)), Chr(9))
            getPrice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("getPrice").Value, Chr(13)), Chr(10)), Chr(9)), "円"), "P")
            nowprice = fncchardel(fncchardel(fncchardel(fncchardel(fncchardel(m.Groups.Item("nowPrice").Value, Chr(13)), Chr(10)), Chr(9)), "円"), "P")
            Profit = fncchardel(fncchardel(fncchardel(m.Groups.Item("Profit").Value, Chr(13)), Chr(10)), Chr(9))
            ' No link is captured in this layout, so the URL is the fixed "https", as in the
            ' mobile branch of fncGetFtPositionlist4.
            Positionlist(i).https = "https"
            ' sp(1) is the product and sp(2) the month; e.g. "TOPIX先物 12" gives "TPX先物(12月)" with
            ' code 1007.
            token(meigara, " ", sp, spcount)

            If Mid(sp(1), 1, 6) = "日経平均先物" Then
                Positionlist(i).meigara = "225先物(" & sp(2) & "月)"
                Positionlist(i).meigaracode = "1006"
            ElseIf Mid(sp(1), 1, 9) = "日経225mini" Then
                Positionlist(i).meigara = "225ミニ(" & sp(2) & "月)"
                Positionlist(i).meigaracode = "1005"
            ElseIf Mid(sp(1), 1, 7) = "TOPIX先物" Then
                Positionlist(i).meigara = "TPX先物(" & sp(2) & "月)"
                Positionlist(i).meigaracode = "1007"
            ElseIf Mid(sp(1), 1, 9) = "ﾐﾆTOPIX先物" Then
                Positionlist(i).meigara = "TPXミニ(" & sp(2) & "月)"
                Positionlist(i).meigaracode = "1008"
            Else
                Positionlist(i).meigara = "225先物(" & sp(2) & "月)"
                Positionlist(i).meigaracode = "1006"
            End If

            ' This layout spells the buy side "買建"; any other text is treated as a short holding
            ' and gets the buy-to-close label.
            If tradeType = "買建" Then
                Positionlist(i).tradeType = "返済（売埋）"
            Else
                Positionlist(i).tradeType = "返済（買埋）"
            End If
            Positionlist(i).getyyyymmdd = getyyyymmdd
            Positionlist(i).positionValue = positionValue
            Positionlist(i).waitValue = "0"
            Positionlist(i).nowprice = nowprice
            Positionlist(i).getPrice = getPrice
            Positionlist(i).Profit = Profit
            If IsNumeric(Positionlist(i).nowprice) And IsNumeric(Positionlist(i).getPrice) Then
                If tradeType = "買建" Then
                    Positionlist(i).Profitrate = fncFourdownFiveup((Positionlist(i).nowprice - Positionlist(i).getPrice) / Positionlist(i).getPrice * 100, 2) & "  "
                Else
                    Positionlist(i).Profitrate = fncFourdownFiveup(-1 * (Positionlist(i).nowprice - Positionlist(i).getPrice) / Positionlist(i).getPrice * 100, 2) & "  "
                End If
            Else
                Positionlist(i).Profitrate = 0 & "  "
            End If
            m = m.NextMatch
        Loop
        fncGetFtPositionlist4m = i
    End Function
    ''' <summary>
    ''' Tallies the current holdings by contract month and side, stores the tallies in the form's
    ''' Futures*PositionValue fields, and returns the number of rows read. Rows are gathered into a
    ''' local Positionlist that shadows the shared one, so the shared array is not changed here.
    ''' </summary>
    Private Function fncGetFtPosition4(ByRef inputdata As String) As Int16
        Dim token2spcount As Int16
        Dim token3spcount As Int16
        Dim token4spcount As Int16
        Dim sp(10000) As String
        Dim sp2(1000) As String
        Dim sp3(1000) As String
        Dim maxline As Int16
        Dim addr As String
        Dim positionValue As String
        Dim tradeType As String
        Dim T1 As Int16
        Dim startchg As Int16
        Dim hitcount As Int16
        Dim Futures1UriPositionValue As Integer
        Dim Futures1KaiPositionValue As Integer
        Dim Futures2UriPositionValue As Integer
        Dim Futures2KaiPositionValue As Integer
        Dim Futures1KaiMiniPositionValue As Integer
        Dim Futures1UriMiniPositionValue As Integer
        Dim Futures2KaiMiniPositionValue As Integer
        Dim Futures2UriMiniPositionValue As Integer
        Dim mtch As Match
        ' Local array shadowing the form-level Positionlist. It is filled from index 1 and ends
        ' one slot longer than the rows read, because it is grown after each row.
        Dim Positionlist() As positionlisttype
        addr = ""
        tradeType = ""
        positionValue = ""
        Futures1UriPositionValue = 0
        Futures1KaiPositionValue = 0
        Futures2UriPositionValue = 0
        Futures2KaiPositionValue = 0
        Futures1UriMiniPositionValue = 0
        Futures1KaiMiniPositionValue = 0
        Futures2UriMiniPositionValue = 0
        Futures2KaiMiniPositionValue = 0

        T1 = 1
        startchg = 0
        hitcount = 0
        ReDim Positionlist(T1)
        ' The page is split into lines; the holdings table is read from the line three below the
        ' first line containing a ">返済<" cell.
        token(inputdata, vbLf, sp, token2spcount)

        For token2 = 1 To token2spcount
            token(sp(token2), ">", sp2, token3spcount)
            token(sp2(1), "<", sp3, token4spcount)
            mtch = Regex.Match(sp(token2), ".*>返済<.*", RegexOptions.IgnoreCase)

            If mtch.Success = True Then
                token(sp(token2 + 3), ">", sp2, token3spcount)
                ' In that line, split on '>', each holding takes 35 tokens starting at token 0,
                ' with fields at fixed offsets: +6 name, +NTP_REF_ID side, +17 date, +20 quantity.
                ' A record is read only while its +20 token lies within the token count.
                For token3 = 0 To token3spcount - 20 Step 35
                    If (hitcount = 0) Then
                    ElseIf (T1 = 1) Then
                    ElseIf (hitcount = 1 And Positionlist(T1 - 1).positionValue - Positionlist(T1 - 1).waitValue = 0) Then
                        token3 = token3 - hitcount
                    Else
                        token3 = token3 + hitcount
                    End If
                    hitcount = 0
                    token(sp2(token3 + 6), "<", sp3, token4spcount)
                    ' Only the large 225 contract is recognised by name; every other product is
                    ' counted as the mini with code 1005. The month is the last two characters of
                    ' the name.
                    If Mid(sp3(1), 1, 6) = "日経平均先物" Then
                        Positionlist(T1).meigara = "225先物(" & Strings.Right(sp3(1), 2) & "月)"
                        Positionlist(T1).meigaracode = "1006"
                    Else
                        Positionlist(T1).meigara = "225ミニ(" & Strings.Right(sp3(1), 2) & "月)"
                        Positionlist(T1).meigaracode = "1005"
                    End If
                    token(sp2(token3 + NTP_REF_ID), "<", sp3, token4spcount)
                    tradeType = sp3(1)
                    If tradeType = "買" Then
                        Positionlist(T1).tradeType = "買"
                    Else
                        Positionlist(T1).tradeType = "売"
                    End If
                    token(sp2(token3 + 17), "<", sp3, token4spcount)
                    Positionlist(T1).getyyyymmdd = sp3(1)
                    ' The quantity is the text before "枚"; non-numeric text is stored as "0".
                    token(sp2(token3 + 20), "枚", sp3, token4spcount)
                    If IsNumeric(sp3(1)) Then
                        Positionlist(T1).positionValue = sp3(1)
                    Else
                        Positionlist(T1).positionValue = "0"
                    End If
                    T1 = T1 + 1
                    startchg = startchg + 1
                    ReDim Preserve Positionlist(T1)
                Next
                ' Only the first ">返済<" line is processed.
                Exit For
            End If
        Next

        ' T1 was left one past the last row, so maxline is the number of rows read.
        maxline = T1 - 1
        If maxline >= 1 Then
            For T1 = 1 To maxline
                ' Rows dated Futures0Limitday count toward month 1 and all others toward month 2;
                ' Futures2Limitday ends up as the date of the last month-2 row. Each row adds 1
                ' whatever its quantity, e.g. two 1006 rows on the month-1 date, one bought and
                ' one sold, give 1 buy and 1 sell.
                If Futures0Limitday = Positionlist(T1).getyyyymmdd Then
                    Futures1Limitday = Positionlist(T1).getyyyymmdd
                    If Positionlist(T1).meigaracode = "1006" Then
                        If Positionlist(T1).tradeType = "買" Then
                            Futures1KaiPositionValue = Futures1KaiPositionValue + 1
                        Else
                            Futures1UriPositionValue = Futures1UriPositionValue + 1
                        End If
                    Else
                        If Positionlist(T1).tradeType = "買" Then
                            Futures1KaiMiniPositionValue = Futures1KaiMiniPositionValue + 1
                        Else
                            Futures1UriMiniPositionValue = Futures1UriMiniPositionValue + 1
                        End If
                    End If
                Else
                    Futures2Limitday = Positionlist(T1).getyyyymmdd
                    If Positionlist(T1).meigaracode = "1006" Then
                        If Positionlist(T1).tradeType = "買" Then
                            Futures2KaiPositionValue = Futures2KaiPositionValue + 1
                        Else
                            Futures2UriPositionValue = Futures2UriPositionValue + 1
                        End If
                    Else
                        If Positionlist(T1).tradeType = "買" Then
                            Futures2KaiMiniPositionValue = Futures2KaiMiniPositionValue + 1
                        Else
                            Futures2UriMiniPositionValue = Futures2UriMiniPositionValue + 1
                        End If
                    End If
                End If
            Next
            ' Me. is needed because the locals share these form fields' names; the mini fields
            ' have differently ordered names and need no qualifier.
            Me.Futures1UriPositionValue = Futures1UriPositionValue
            Me.Futures2UriPositionValue = Futures2UriPositionValue
            Me.Futures1KaiPositionValue = Futures1KaiPositionValue
            Me.Futures2KaiPositionValue = Futures2KaiPositionValue
            Futures1MiniUriPositionValue = Futures1UriMiniPositionValue
            Futures2MiniUriPositionValue = Futures2UriMiniPositionValue
            Futures1MiniKaiPositionValue = Futures1KaiMiniPositionValue
            Futures2MiniKaiPositionValue = Futures2KaiMiniPositionValue
        Else
            ' With no rows, the form tallies keep their earlier values and the function returns 0,
            ' the default of its Int16 result.
            Exit Function
        End If

        fncGetFtPosition4 = maxline
        Exit Function

    End Function
End Class
