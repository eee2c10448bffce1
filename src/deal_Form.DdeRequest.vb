' Reads 38 quote items for one ticker over DDE and shows each one, formatted, in a text box on
' this form. Each call opens a new NDde DdeClient on the "RSS" service with the ticker as the
' topic. It requests every item in a fixed order, turns the reply bytes into display text, writes
' the text to the matching box, and disposes the client at the end. The id argument picks which
' set of boxes is filled: the new-order set (_kakaku_, _uri_, _kai_, _kehaine_) or the settlement
' set (the same names with "2"). The two branches run the same request and format steps and differ
' only in the client field and the target boxes.
Option Strict Off
Option Explicit On


Imports System.Math
Imports NDde.Client

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

#Region "DDEの値を取得する"


    ''' <summary>
    ''' Fills one whole panel in a single pass: open, high, low, current price, change, volume, then
    ''' eight ask quantities, eight bid quantities, eight ask prices and eight bid prices. Each item
    ''' that fails or is not numeric leaves an empty box rather than stopping the loop.
    ''' </summary>
    Private Sub DdeRequest(ByVal tickersymbol As String, ByVal id As Integer)
        ' Raw reply bytes for the current item; every case in the request Select assigns this
        ' before it is decoded.
        Dim b As Byte()
        Dim c As String
        ' Output buffer for token. The code reads only str(2), as the digits after the decimal
        ' point.
        Dim str(10) As String
        ' Field count set by token; a value above 1 is taken to mean the reply held a "."
        ' separator.
        Dim length As Short

        ' 0 selects the new-order boxes; any other value, including negatives, selects the
        ' settlement boxes.
        If id = 0 Then
            ' The client is created fresh on every call and kept in a form field, so after this
            ' method returns the field refers to a disposed client.
            NewDdeRequestClient = New DdeClient("RSS", tickersymbol)
            ' Connect sits outside the per-item Try, so a connection failure leaves the method
            ' before any box is changed and skips the Dispose below.
            NewDdeRequestClient.Connect()
            ' The loop counter is both the request item and the target box in the second Select,
            ' so the two Select blocks must keep the same numbering.
            For i As Integer = 1 To 38
                ' Each item has its own Try, so one bad reply or timeout blanks only its own box.
                Try
                    Select Case i
#Region "新規注文"
                        Case 1
                            ' For N225MSymbol and the listed FUT01/FUT02 .OS futures symbols,
                            ' open, high and low are not requested. An empty byte array is used in
                            ' their place.
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then

                                ' An empty array always ends as "". Either GetString(b, 0, -1)
                                ' throws and the Catch blanks the box, or the empty text fails
                                ' IsNumeric.
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                ' Format 1 is the standard CF_TEXT clipboard format. 60000 is the
                                ' request timeout in milliseconds, so one unanswered item can
                                ' stall this UI thread for up to a minute.
                                b = NewDdeRequestClient.Request("始値", 1, 60000)
                            End If
                        Case 2
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                b = NewDdeRequestClient.Request("高値", 1, 60000)
                            End If
                        Case 3
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                b = NewDdeRequestClient.Request("安値", 1, 60000)
                            End If
                        Case 4
                            ' Items 4 to 6 are requested for every ticker, futures included.
                            b = NewDdeRequestClient.Request("現在値", 1, 60000)
                        Case 5
                            b = NewDdeRequestClient.Request("前日比", 1, 60000)
                        Case 6
                            b = NewDdeRequestClient.Request("出来高", 1, 60000)
                        Case 7
                            ' Ask quantities are requested from level 8 down to level 1, so they
                            ' fill the boxes in on-screen order from the farthest ask to the best
                            ' ask.
                            b = NewDdeRequestClient.Request("最良売気配数量８", 1, 60000)
                        Case 8
                            b = NewDdeRequestClient.Request("最良売気配数量７", 1, 60000)
                        Case 9
                            b = NewDdeRequestClient.Request("最良売気配数量６", 1, 60000)
                        Case 10
                            b = NewDdeRequestClient.Request("最良売気配数量５", 1, 60000)
                        Case 11
                            b = NewDdeRequestClient.Request("最良売気配数量４", 1, 60000)
                        Case 12
                            b = NewDdeRequestClient.Request("最良売気配数量３", 1, 60000)
                        Case 13
                            b = NewDdeRequestClient.Request("最良売気配数量２", 1, 60000)
                        Case 14
                            b = NewDdeRequestClient.Request("最良売気配数量１", 1, 60000)
                        Case 15
                            ' Bid quantities run the other way, from level 1 to level 8,
                            ' continuing the ladder downward below the asks.
                            b = NewDdeRequestClient.Request("最良買気配数量１", 1, 60000)
                        Case 16
                            b = NewDdeRequestClient.Request("最良買気配数量２", 1, 60000)
                        Case 17
                            b = NewDdeRequestClient.Request("最良買気配数量３", 1, 60000)
                        Case 18
                            b = NewDdeRequestClient.Request("最良買気配数量４", 1, 60000)
                        Case 19
                            b = NewDdeRequestClient.Request("最良買気配数量５", 1, 60000)
                        Case 20
                            b = NewDdeRequestClient.Request("最良買気配数量６", 1, 60000)
                        Case 21
                            b = NewDdeRequestClient.Request("最良買気配数量７", 1, 60000)
                        Case 22
                            b = NewDdeRequestClient.Request("最良買気配数量８", 1, 60000)
                        Case 23
                            ' Ask prices follow the same 8-to-1 order as the ask quantities, so
                            ' each price box lines up with its quantity box.
                            b = NewDdeRequestClient.Request("最良売気配値８", 1, 60000)
                        Case 24
                            b = NewDdeRequestClient.Request("最良売気配値７", 1, 60000)
                        Case 25
                            b = NewDdeRequestClient.Request("最良売気配値６", 1, 60000)
                        Case 26
                            b = NewDdeRequestClient.Request("最良売気配値５", 1, 60000)
                        Case 27
                            b = NewDdeRequestClient.Request("最良売気配値４", 1, 60000)
                        Case 28
                            b = NewDdeRequestClient.Request("最良売気配値３", 1, 60000)
                        Case 29
                            b = NewDdeRequestClient.Request("最良売気配値２", 1, 60000)
                        Case 30
                            b = NewDdeRequestClient.Request("最良売気配値１", 1, 60000)
                        Case 31
                            ' Bid prices follow the same 1-to-8 order as the bid quantities.
                            b = NewDdeRequestClient.Request("最良買気配値１", 1, 60000)
                        Case 32
                            b = NewDdeRequestClient.Request("最良買気配値２", 1, 60000)
                        Case 33
                            b = NewDdeRequestClient.Request("最良買気配値３", 1, 60000)
                        Case 34
                            b = NewDdeRequestClient.Request("最良買気配値４", 1, 60000)
                        Case 35
                            b = NewDdeRequestClient.Request("最良買気配値５", 1, 60000)
                        Case 36
                            b = NewDdeRequestClient.Request("最良買気配値６", 1, 60000)
                        Case 37
                            b = NewDdeRequestClient.Request("最良買気配値７", 1, 60000)
                        Case 38
                            b = NewDdeRequestClient.Request("最良買気配値８", 1, 60000)
                        Case Else
                            b = NewDdeRequestClient.Request("始値", 1, 60000)
                    End Select
                    ' Exchange-rate tickers always get three decimal places and skip the
                    ' decimal-point check used for the other tickers.
                    If tickersymbol = "USD/JPY.T" Or tickersymbol = "USD/JPY.R" Or tickersymbol = "BID" Then
                        ' The last byte of the reply is dropped before parsing, since a CF_TEXT
                        ' reply ends with a terminating null. Encoding.Default is the system ANSI
                        ' code page, which matches CF_TEXT data.
                        If IsNumeric(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim) = True Then
                            ' Example: a reply of "110.5" plus a null shows as "110.500", and
                            ' "1234.5678" shows as "1,234.568" after rounding to three places.
                            c = Format(CDec(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim), "#,0.000")
                        Else : c = ""
                        End If
                    Else
                        ' Unlike the parse calls, this decodes the whole reply, trailing null
                        ' included, only so token can split it on ".".
                        Dim str1 As String = System.Text.Encoding.Default.GetString(b).ToString()
                        Dim str2 As String = "."
                        ' token gets the separator "." and fills str and length by reference.
                        Call token(str1, str2, str, length)
                        ' A fraction of all zeros ("00", "0000" or "000000", after fncchardel runs
                        ' with vbNullChar) sends the value to whole-number formatting. "And" is
                        ' not short-circuit, so fncchardel runs three times even when length is 1.
                        If length > 1 And (fncchardel(str(2), vbNullChar) <> "00" And fncchardel(str(2), vbNullChar) <> "0000" And fncchardel(str(2), vbNullChar) <> "000000") Then
                            ' Only replies with a non-zero fraction reach here. A fraction of
                            ' another width made only of zeros, such as "0", still takes this
                            ' branch.
                            If IsNumeric(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim) = True Then
                                ' The value is formatted with one or two decimal places. For example,
                                ' "21345.50" shows as "21,345.5".
                                c = Format(CDec(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim), "#,0.0#")
                            Else : c = ""
                            End If
                        Else
                            ' Whole-number path: the reply has no "." or only a zero fraction. The
                            ' full decoded string is tested here, not the trimmed one used above.
                            If IsNumeric(System.Text.Encoding.Default.GetString(b).ToString) = True Then
                                ' CInt rounds any fraction to the nearest whole number, ties to
                                ' even, and throws OverflowException above Int32's range
                                ' (2,147,483,647). The Catch turns that into an empty box. The
                                ' format adds thousands separators and shows no decimals.
                                c = Format(CDec(CInt(System.Text.Encoding.Default.GetString(b)).ToString), "#,0.")
                            Else : c = ""
                            End If
                        End If
                    End If

                Catch
                    ' Covers DDE timeouts and request errors, failed conversions and the
                    ' empty-array case. The box is cleared rather than left holding the previous
                    ' value.
                    c = ""
                End Try

                ' Writes c to the box for item i. This runs after the Try, so a failed item still
                ' overwrites its box with "".
                Select Case i
                    Case 1
                        ' Items 1 to 6 (open, high, low, current, change, volume) go to
                        ' _kakaku_Text_0 through _kakaku_Text_5 in the same order.
                        _kakaku_Text_0.Text = c
                    Case 2
                        _kakaku_Text_1.Text = c
                    Case 3
                        _kakaku_Text_2.Text = c
                    Case 4
                        _kakaku_Text_3.Text = c
                    Case 5
                        _kakaku_Text_4.Text = c
                    Case 6
                        _kakaku_Text_5.Text = c
                    Case 7
                        ' Ask quantities from level 8 to level 1 fill _uri_Text_0 to _uri_Text_7.
                        _uri_Text_0.Text = c
                    Case 8
                        _uri_Text_1.Text = c
                    Case 9
                        _uri_Text_2.Text = c
                    Case 10
                        _uri_Text_3.Text = c
                    Case 11
                        _uri_Text_4.Text = c
                    Case 12
                        _uri_Text_5.Text = c
                    Case 13
                        _uri_Text_6.Text = c
                    Case 14
                        _uri_Text_7.Text = c
                    Case 15
                        ' Bid quantities numbering starts at 8 (_kai_Text_8 to _kai_Text_15), so
                        ' the ask and bid boxes together read as one 16-row ladder.
                        _kai_Text_8.Text = c
                    Case 16
                        _kai_Text_9.Text = c
                    Case 17
                        _kai_Text_10.Text = c
                    Case 18
                        _kai_Text_11.Text = c
                    Case 19
                        _kai_Text_12.Text = c
                    Case 20
                        _kai_Text_13.Text = c
                    Case 21
                        _kai_Text_14.Text = c
                    Case 22
                        _kai_Text_15.Text = c
                    Case 23
                        ' All 16 price levels share _kehaine_Text_0 to _kehaine_Text_15. Indexes 0
                        ' to 7 hold asks 8 to 1 and 8 to 15 hold bids 1 to 8, matching the
                        ' quantity rows.
                        _kehaine_Text_0.Text = c
                    Case 24
                        _kehaine_Text_1.Text = c
                    Case 25
                        _kehaine_Text_2.Text = c
                    Case 26
                        _kehaine_Text_3.Text = c
                    Case 27
                        _kehaine_Text_4.Text = c
                    Case 28
                        _kehaine_Text_5.Text = c
                    Case 29
                        _kehaine_Text_6.Text = c
                    Case 30
                        _kehaine_Text_7.Text = c
                    Case 31
                        _kehaine_Text_8.Text = c
                    Case 32
                        _kehaine_Text_9.Text = c
                    Case 33
                        _kehaine_Text_10.Text = c
                    Case 34
                        _kehaine_Text_11.Text = c
                    Case 35
                        _kehaine_Text_12.Text = c
                    Case 36
                        _kehaine_Text_13.Text = c
                    Case 37
                        _kehaine_Text_14.Text = c
                    Case 38
                        _kehaine_Text_15.Text = c
                    Case Else
                        _kakaku_Text_0.Text = c
#End Region
                End Select
            Next
            ' Ends the DDE conversation once all 38 items are done. It is reached only if Connect
            ' succeeded, because per-item errors are caught inside the loop.
            NewDdeRequestClient.Dispose()
        Else
            ' The settlement panel uses its own client field, so a new-order fill and a settlement
            ' fill hold separate conversations.
            PositionDdeRequestClient = New DdeClient("RSS", tickersymbol)
            ' As in the first branch, a connection failure here escapes the method and skips the
            ' Dispose below.
            PositionDdeRequestClient.Connect()
            ' Same 38-item order as the new-order loop; the numbering must stay in step with the
            ' box Select further down.
            For i As Integer = 1 To 38

                Try
                    Select Case i
#Region "決済注文"
                        Case 1
                            ' The same futures symbol list skips open, high and low here. Any
                            ' change to that list must be made in both branches.
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then
                                ' Treated like the first branch: this item always ends with an
                                ' empty box.
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                b = PositionDdeRequestClient.Request("始値", 1, 60000)
                            End If
                        Case 2
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                b = PositionDdeRequestClient.Request("高値", 1, 60000)
                            End If
                        Case 3
                            If tickersymbol = N225MSymbol Or _
                            tickersymbol = "N225.FUT01.OS" Or _
                            tickersymbol = "TOPX.FUT01.OS" Or _
                            tickersymbol = "TOPXM.FUT01.OS" Or _
                            tickersymbol = "MOT.FUT01.OS" Or _
                            tickersymbol = "N225.FUT02.OS" Or _
                            tickersymbol = "TOPX.FUT02.OS" Or _
                            tickersymbol = "TOPXM.FUT02.OS" Or _
                            tickersymbol = "MOT.FUT02.OS" Then
                                b = System.Text.UTF8Encoding.UTF8.GetBytes("")
                            Else
                                b = PositionDdeRequestClient.Request("安値", 1, 60000)
                            End If
                        Case 4
                            ' Items 4 to 38 request the same DDE items, in the same order, as the
                            ' new-order branch.
                            b = PositionDdeRequestClient.Request("現在値", 1, 60000)
                        Case 5
                            b = PositionDdeRequestClient.Request("前日比", 1, 60000)
                        Case 6
                            b = PositionDdeRequestClient.Request("出来高", 1, 60000)
                        Case 7
                            b = PositionDdeRequestClient.Request("最良売気配数量８", 1, 60000)
                        Case 8
                            b = PositionDdeRequestClient.Request("最良売気配数量７", 1, 60000)
                        Case 9
                            b = PositionDdeRequestClient.Request("最良売気配数量６", 1, 60000)
                        Case 10
                            b = PositionDdeRequestClient.Request("最良売気配数量５", 1, 60000)
                        Case 11
                            b = PositionDdeRequestClient.Request("最良売気配数量４", 1, 60000)
                        Case 12
                            b = PositionDdeRequestClient.Request("最良売気配数量３", 1, 60000)
                        Case 13
                            b = PositionDdeRequestClient.Request("最良売気配数量２", 1, 60000)
                        Case 14
                            b = PositionDdeRequestClient.Request("最良売気配数量１", 1, 60000)
                        Case 15
                            b = PositionDdeRequestClient.Request("最良買気配数量１", 1, 60000)
                        Case 16
                            b = PositionDdeRequestClient.Request("最良買気配数量２", 1, 60000)
                        Case 17
                            b = PositionDdeRequestClient.Request("最良買気配数量３", 1, 60000)
                        Case 18
                            b = PositionDdeRequestClient.Request("最良買気配数量４", 1, 60000)
                        Case 19
                            b = PositionDdeRequestClient.Request("最良買気配数量５", 1, 60000)
                        Case 20
                            b = PositionDdeRequestClient.Request("最良買気配数量６", 1, 60000)
                        Case 21
                            b = PositionDdeRequestClient.Request("最良買気配数量７", 1, 60000)
                        Case 22
                            b = PositionDdeRequestClient.Request("最良買気配数量８", 1, 60000)
                        Case 23
                            b = PositionDdeRequestClient.Request("最良売気配値８", 1, 60000)
                        Case 24
                            b = PositionDdeRequestClient.Request("最良売気配値７", 1, 60000)
                        Case 25
                            b = PositionDdeRequestClient.Request("最良売気配値６", 1, 60000)
                        Case 26
                            b = PositionDdeRequestClient.Request("最良売気配値５", 1, 60000)
                        Case 27
                            b = PositionDdeRequestClient.Request("最良売気配値４", 1, 60000)
                        Case 28
                            b = PositionDdeRequestClient.Request("最良売気配値３", 1, 60000)
                        Case 29
                            b = PositionDdeRequestClient.Request("最良売気配値２", 1, 60000)
                        Case 30
                            b = PositionDdeRequestClient.Request("最良売気配値１", 1, 60000)
                        Case 31
                            b = PositionDdeRequestClient.Request("最良買気配値１", 1, 60000)
                        Case 32
                            b = PositionDdeRequestClient.Request("最良買気配値２", 1, 60000)
                        Case 33
                            b = PositionDdeRequestClient.Request("最良買気配値３", 1, 60000)
                        Case 34
                            b = PositionDdeRequestClient.Request("最良買気配値４", 1, 60000)
                        Case 35
                            b = PositionDdeRequestClient.Request("最良買気配値５", 1, 60000)
                        Case 36
                            b = PositionDdeRequestClient.Request("最良買気配値６", 1, 60000)
                        Case 37
                            b = PositionDdeRequestClient.Request("最良買気配値７", 1, 60000)
                        Case 38
                            b = PositionDdeRequestClient.Request("最良買気配値８", 1, 60000)
                        Case Else
                            b = PositionDdeRequestClient.Request("始値", 1, 60000)
                    End Select
                    ' Exchange-rate formatting is the same as in the first branch: three fixed
                    ' decimals after dropping the trailing null byte.
                    If tickersymbol = "USD/JPY.T" Or tickersymbol = "USD/JPY.R" Or tickersymbol = "BID" Then
                        If IsNumeric(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim) = True Then
                            c = Format(CDec(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim), "#,0.000")
                        Else : c = ""
                        End If
                    Else
                        ' The full reply, null included, is decoded only so token can split it.
                        Dim str1 As String = System.Text.Encoding.Default.GetString(b).ToString()
                        Dim str2 As String = "."
                        Call token(str1, str2, str, length)
                        ' A non-zero fraction gets one or two decimals. A missing or all-zero
                        ' fraction goes to whole-number formatting.
                        If length > 1 And (fncchardel(str(2), vbNullChar) <> "00" And fncchardel(str(2), vbNullChar) <> "0000" And fncchardel(str(2), vbNullChar) <> "000000") Then
                            If IsNumeric(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim) = True Then
                                c = Format(CDec(System.Text.Encoding.Default.GetString(b, 0, b.Length - 1).Trim), "#,0.0#")
                            Else : c = ""
                            End If
                        Else
                            If IsNumeric(System.Text.Encoding.Default.GetString(b).ToString) = True Then
                                ' The same CInt rounding and Int32 range limit apply; an overflow
                                ' becomes an empty box through the Catch.
                                c = Format(CDec(CInt(System.Text.Encoding.Default.GetString(b)).ToString), "#,0.")
                            Else : c = ""
                            End If
                        End If
                    End If
                Catch
                    ' Any failure clears the settlement box for this item.
                    c = ""
                End Try
                ' The item-to-box mapping mirrors the new-order one, using the _kakaku2_, _uri2_,
                ' _kai2_ and _kehaine2_ boxes.
                Select Case i
                    Case 1
                        _kakaku2_Text_0.Text = c
                    Case 2
                        _kakaku2_Text_1.Text = c
                    Case 3
                        _kakaku2_Text_2.Text = c
                    Case 4
                        _kakaku2_Text_3.Text = c
                    Case 5
                        _kakaku2_Text_4.Text = c
                    Case 6
                        _kakaku2_Text_5.Text = c
                    Case 7
                        _uri2_Text_0.Text = c
                    Case 8
                        _uri2_Text_1.Text = c
                    Case 9
                        _uri2_Text_2.Text = c
                    Case 10
                        _uri2_Text_3.Text = c
                    Case 11
                        _uri2_Text_4.Text = c
                    Case 12
                        _uri2_Text_5.Text = c
                    Case 13
                        _uri2_Text_6.Text = c
                    Case 14
                        _uri2_Text_7.Text = c
                    Case 15
                        ' Bid quantity boxes again start at index 8, continuing the 16-row ladder
                        ' after the eight ask rows.
                        _kai2_Text_8.Text = c
                    Case 16
                        _kai2_Text_9.Text = c
                    Case 17
                        _kai2_Text_10.Text = c
                    Case 18
                        _kai2_Text_11.Text = c
                    Case 19
                        _kai2_Text_12.Text = c
                    Case 20
                        _kai2_Text_13.Text = c
                    Case 21
                        _kai2_Text_14.Text = c
                    Case 22
                        _kai2_Text_15.Text = c
                    Case 23
                        ' Price boxes 0 to 7 take asks 8 to 1 and boxes 8 to 15 take bids 1 to 8.
                        _kehaine2_Text_0.Text = c
                    Case 24
                        _kehaine2_Text_1.Text = c
                    Case 25
                        _kehaine2_Text_2.Text = c
                    Case 26
                        _kehaine2_Text_3.Text = c
                    Case 27
                        _kehaine2_Text_4.Text = c
                    Case 28
                        _kehaine2_Text_5.Text = c
                    Case 29
                        _kehaine2_Text_6.Text = c
                    Case 30
                        _kehaine2_Text_7.Text = c
                    Case 31
                        _kehaine2_Text_8.Text = c
                    Case 32
                        _kehaine2_Text_9.Text = c
                    Case 33
                        _kehaine2_Text_10.Text = c
                    Case 34
                        _kehaine2_Text_11.Text = c
                    Case 35
                        _kehaine2_Text_12.Text = c
                    Case 36
                        _kehaine2_Text_13.Text = c
                    Case 37
                        _kehaine2_Text_14.Text = c
                    Case 38
                        _kehaine2_Text_15.Text = c
                    Case Else
                        _kakaku2_Text_0.Text = c
#End Region
                End Select
            Next
            ' Closes the settlement conversation after the last item; the field still refers to
            ' the disposed client afterwards.
            PositionDdeRequestClient.Dispose()
        End If
    End Sub
#End Region

End Class
