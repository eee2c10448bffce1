' Fills the repay order panel from the position the user clicked, and refreshes the order-request
' and position lists from broker response text. The three position_order_form_Change variants copy
' fields of Positionlist(PositionlistClickIndex) into the panel. They then take quotes and price
' limits from market data and show them, with the net change coloured by its sign. The list
' refreshers parse response text into the shared Requestlist or Positionlist arrays, store the
' count, size the matching scrollbar and redraw. Two helpers turn page HTML into a next-page URL
' and into orderNominal_ parameters that split a repay quantity across lots.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills the repay panel for the position at PositionlistClickIndex, which must already point
    ''' at a valid entry. Unlike the 4f variants, it fetches market data itself with a second HTTP
    ''' request, and the quantity stays read-only.
    ''' </summary>
    Private Sub position_order_form_Change3f(ByRef inputdata As String, ByRef Value As String, ByRef OderDay2ComboListIndex As Short)
        PositionOrderFormResponseText = inputdata
        position_order_deal_enabletrue()
        '------------------------------銘柄------------------------------
        meigara_code2.Text = Positionlist(PositionlistClickIndex).meigaracode
        ' The month shown is the two characters at position 9 of the position's https field; any
        ' code other than "1006" gets the mini label.
        If meigara_code2.Text = "1006" Then
            meigaramei2.Text = "日経２２５先物（" & Mid(Positionlist(PositionlistClickIndex).https, 9, 2) & "月）"
        Else
            meigaramei2.Text = "日経２２５ミニ（" & Mid(Positionlist(PositionlistClickIndex).https, 9, 2) & "月）"
        End If

        '------------------------------board------------------------------
        Futures2_Option(0).Enabled = False
        Futures2_Option(1).Enabled = False
        Futures2_Option(0).Checked = False
        Futures2_Option(1).Checked = False

        mgnMaturityCd2_Option(0).Enabled = False
        mgnMaturityCd2_Option(1).Enabled = False
        accountCd2_Option(0).Enabled = False
        accountCd2_Option(1).Enabled = False

        ' The open date comes from the position, so a fixed label replaces the date combo.
        OderDay2_Label.Visible = True
        OderDay2_Combo.Visible = False
        OderDay2_Label.Text = "建日：" & Positionlist(PositionlistClickIndex).getyyyymmdd

        '------------------------------deal------------------------------
        If Positionlist(PositionlistClickIndex).tradeType = "返済（売埋）" Then
            tradeType2_Label.Text = "返済（売埋）"
        ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（買埋）" Then
            tradeType2_Label.Text = "返済（買埋）"
        Else

        End If
        stockorderWaitValue2_Label.Text = "建玉数，返済中数:"
        stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & "枚"
        orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & "枚"

        '------------------------------数量------------------------------
        orderValue2_Text.ReadOnly = True
        orderValue2_Text.Text = Value

        '------------------------------株価------------------------------
        Dim hajimene As String = ""
        Dim takane As String = ""
        Dim yasune As String = ""
        Dim last As String = ""
        Dim SP As String = ""
        Dim newhigh As String = ""
        Dim newlow As String = ""
        Dim kaikehaine As String = ""
        Dim urikehaine As String = ""
        Dim estimation As String = ""
        Dim bidqty As String = ""
        Dim askqty As String = ""
        Dim turnover As String = ""
        Dim baseprice As String = ""
        Dim dekidaka As String = ""
        Dim Name As String = ""

        ' The product code is requested by name through parm and parmcount, then read back from
        ' outvalue(1) after fncGetSendParm parses inputdata.
        parm(1) = "productCode"
        parmcount = 1
        Dim productCode As String = fncGetSendParm(inputdata)
        productCode = outvalue(1)
        strURI = BrokerUrl(3) & "/fopwebpresen/json/MarketData.do?productCode=" & productCode
        ' GetoHttp leaves its response in ObjWebResponse, which subGetKabuka3f parses into the
        ' quote strings passed ByRef.
        GetoHttp(strURI, "Get_先物株価表示")
        subGetKabuka3f(ObjWebResponse, hajimene, takane, yasune, last, dekidaka, baseprice, urikehaine, kaikehaine)
        ' inputdata is ByRef, so this hands the caller back the response text saved on entry,
        ' after the parsing and request above.
        inputdata = PositionOrderFormResponseText
        ' The change is computed only when both prices are numeric; with Option Strict Off the
        ' strings convert, e.g. last "18500" and baseprice "18400" give SP "100". Otherwise "-" is
        ' shown.
        If IsNumeric(last) And IsNumeric(baseprice) Then
            SP = last - baseprice
        Else
            SP = "-"
        End If

        kakaku2_Text(0).Text = hajimene
        kakaku2_Text(1).Text = takane
        kakaku2_Text(2).Text = yasune
        kakaku2_Text(3).Text = last
        kakaku2_Text(4).Text = SP
        ' One colour marks a positive change, another marks zero or a non-numeric value such as
        ' "-", and a third marks a negative change.
        If IsNumeric(SP) Then
            If CDec(SP) > 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
            ElseIf CDec(SP) = 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku2_Text(5).Text = dekidaka

        uri2_Text(7).Text = askqty
        kehaine2_Text(7).Text = urikehaine
        kehaine2_Text(8).Text = kaikehaine
        kai2_Text(8).Text = bidqty

        ' With no name the frame shows only the heading; otherwise the name is appended in
        ' brackets.
        If Name = "" Then
            deal2_Frame.Text = "売買条件"
        Else
            deal2_Frame.Text = "売買条件　　【　" & Name & "　 】"
        End If
        tangen2_Label.Text = "－－ 枚"
        nehaba2_Label.Text = newlow & " 円 ～　" & newhigh & " 円"
    End Sub

    ''' <summary>
    ''' Same panel fill as position_order_form_Change3f, with three differences. The product code
    ''' comes from the caller, and the quotes are parsed from inputdata by subGetKabuka4f instead of
    ''' being fetched. The quantity box is left editable, so a different amount can be entered.
    ''' </summary>
    Private Sub position_order_form_Change4f(ByRef inputdata As String, ByRef Value As String, ByRef meigaracode As String, ByRef OderDay2ComboListIndex As Short)
        ' This local outvalue receives the pieces from token, and i receives their count as used
        ' below.
        Dim outvalue(100) As String
        Dim i As Short
        PositionOrderFormResponseText = inputdata
        position_order_deal_enabletrue()
        '------------------------------銘柄------------------------------
        meigara_code2.Text = meigaracode
        ' The position name is split on "(" and the first two characters of the second piece are
        ' shown as the month. A code outside the five listed leaves meigaramei2 unchanged.
        token(Positionlist(PositionlistClickIndex).meigara, "(", outvalue, i)
        If meigara_code2.Text = "1006" Then
            meigaramei2.Text = "日経２２５先物（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1005" Then
            meigaramei2.Text = "日経２２５ミニ（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1007" Then
            meigaramei2.Text = "ＴＯＰＩＸ先物（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1008" Then
            meigaramei2.Text = "ＴＯＰＩＸミニ（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1009" Then
            meigaramei2.Text = "東証マザーズ（" & Mid(outvalue(2), 1, 2) & "月）"
        End If

        '------------------------------board------------------------------
        Futures2_Option(0).Enabled = False
        Futures2_Option(1).Enabled = False
        Futures2_Option(0).Checked = False
        Futures2_Option(1).Checked = False

        mgnMaturityCd2_Option(0).Enabled = False
        mgnMaturityCd2_Option(1).Enabled = False
        accountCd2_Option(0).Enabled = False
        accountCd2_Option(1).Enabled = False

        OderDay2_Label.Visible = True
        OderDay2_Combo.Visible = False
        OderDay2_Label.Text = "建日：" & Positionlist(PositionlistClickIndex).getyyyymmdd

        '------------------------------deal------------------------------
        If Positionlist(PositionlistClickIndex).tradeType = "返済（売埋）" Then
            tradeType2_Label.Text = "返済（売埋）"
        ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（買埋）" Then
            tradeType2_Label.Text = "返済（買埋）"
        Else

        End If
        stockorderWaitValue2_Label.Text = "建玉数，返済中数:"
        stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & "枚"
        orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & "枚"

        '------------------------------数量------------------------------
        orderValue2_Text.Text = Value
        ' The quantity is prefilled with Value, then unlocked so the user can change it.
        orderValue2_Text.ReadOnly = False

        '------------------------------株価,平均気配単価------------------------------
        Dim hajimene As String = ""
        Dim takane As String = ""
        Dim yasune As String = ""
        Dim last As String = ""
        Dim SP As String = ""
        Dim urikehaine As String = ""
        Dim kaikehaine As String = ""
        Dim upperlimit As String = ""
        Dim lowerlimit As String = ""

        Dim yoryoku As String = ""
        Dim bidqty As String = ""
        Dim askqty As String = ""
        Dim tangenkabu As String = ""
        Dim dekidaka As String = ""
        Dim Name As String = ""

        ' Every quote field, including SP and the price limits, comes back from subGetKabuka4f
        ' through ByRef arguments; SP is shown as given rather than computed here.
        subGetKabuka4f(inputdata, hajimene, takane, yasune, last, dekidaka, SP, urikehaine, askqty, kaikehaine, bidqty, yoryoku, tangenkabu, lowerlimit, upperlimit, meigaracode)
        token(Name, "/", outvalue, i)
        kakaku2_Text(0).Text = hajimene
        kakaku2_Text(1).Text = takane
        kakaku2_Text(2).Text = yasune
        kakaku2_Text(3).Text = last
        kakaku2_Text(4).Text = SP
        If IsNumeric(SP) Then
            If CDec(SP) > 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
            ElseIf CDec(SP) = 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku2_Text(5).Text = dekidaka

        uri2_Text(7).Text = askqty
        kehaine2_Text(7).Text = urikehaine
        kehaine2_Text(8).Text = kaikehaine
        kai2_Text(8).Text = bidqty

        If Name = "" Then
            deal2_Frame.Text = "売買条件"
        Else
            deal2_Frame.Text = "売買条件　　【　" & Name & "　 】"
        End If
        tangen2_Label.Text = "1 枚"
        ' Codes "1007", "1008" and "1009" show the price range and the unit label Label1(26) in Ｐ;
        ' every other code uses 円.
        If meigara_code2.Text = "1007" Or meigara_code2.Text = "1008" Or meigara_code2.Text = "1009" Then
            nehaba2_Label.Text = lowerlimit & " Ｐ ～　" & upperlimit & " Ｐ"
            Label1(26).Text = "Ｐ"
        Else
            nehaba2_Label.Text = lowerlimit & " 円 ～　" & upperlimit & " 円"
            Label1(26).Text = "円"
        End If
    End Sub

    ''' <summary>
    ''' Variant of position_order_form_Change4f that parses inputdata with subGetKabuka4m2, which
    ''' takes no product code, and keeps the quantity read-only.
    ''' </summary>
    Private Sub position_order_form_Change4fm(ByRef inputdata As String, ByRef Value As String, ByRef meigaracode As String, ByRef OderDay2ComboListIndex As Short)
        Dim outvalue(100) As String
        Dim i As Short
        PositionOrderFormResponseText = inputdata
        position_order_deal_enabletrue()
        '------------------------------銘柄------------------------------
        meigara_code2.Text = meigaracode
        token(Positionlist(PositionlistClickIndex).meigara, "(", outvalue, i)
        If meigara_code2.Text = "1006" Then
            meigaramei2.Text = "日経２２５先物（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1005" Then
            meigaramei2.Text = "日経２２５ミニ（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1007" Then
            meigaramei2.Text = "ＴＯＰＩＸ先物（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1008" Then
            meigaramei2.Text = "ＴＯＰＩＸミニ（" & Mid(outvalue(2), 1, 2) & "月）"
        ElseIf meigara_code2.Text = "1009" Then
            meigaramei2.Text = "東証マザーズ（" & Mid(outvalue(2), 1, 2) & "月）"
        End If
        '------------------------------board------------------------------
        Futures2_Option(0).Enabled = False
        Futures2_Option(1).Enabled = False
        Futures2_Option(0).Checked = False
        Futures2_Option(1).Checked = False

        mgnMaturityCd2_Option(0).Enabled = False
        mgnMaturityCd2_Option(1).Enabled = False
        accountCd2_Option(0).Enabled = False
        accountCd2_Option(1).Enabled = False

        OderDay2_Label.Visible = True
        OderDay2_Combo.Visible = False
        OderDay2_Label.Text = "建日：" & Positionlist(PositionlistClickIndex).getyyyymmdd
        '------------------------------deal------------------------------
        If Positionlist(PositionlistClickIndex).tradeType = "返済（売埋）" Then
            tradeType2_Label.Text = "返済（売埋）"
        ElseIf Positionlist(PositionlistClickIndex).tradeType = "返済（買埋）" Then
            tradeType2_Label.Text = "返済（買埋）"
        Else

        End If
        stockorderWaitValue2_Label.Text = "建玉数，返済中数:"
        stockValue2_Label.Text = Positionlist(PositionlistClickIndex).positionValue & "枚"
        orderWaitValue2_Label.Text = Positionlist(PositionlistClickIndex).waitValue & "枚"

        '------------------------------数量------------------------------
        orderValue2_Text.Text = Value
        orderValue2_Text.ReadOnly = True

        '------------------------------株価,平均気配単価------------------------------
        Dim hajimene As String = ""
        Dim takane As String = ""
        Dim yasune As String = ""
        Dim last As String = ""
        Dim SP As String = ""
        Dim urikehaine As String = ""
        Dim kaikehaine As String = ""
        Dim upperlimit As String = ""
        Dim lowerlimit As String = ""

        Dim yoryoku As String = ""
        Dim bidqty As String = ""
        Dim askqty As String = ""
        Dim tangenkabu As String = ""
        Dim dekidaka As String = ""
        Dim Name As String = ""

        subGetKabuka4m2(inputdata, hajimene, takane, yasune, last, dekidaka, SP, urikehaine, askqty, kaikehaine, bidqty, yoryoku, tangenkabu, lowerlimit, upperlimit)
        token(Name, "/", outvalue, i)
        kakaku2_Text(0).Text = hajimene
        kakaku2_Text(1).Text = takane
        kakaku2_Text(2).Text = yasune
        kakaku2_Text(3).Text = last
        kakaku2_Text(4).Text = SP
        If IsNumeric(SP) Then
            If CDec(SP) > 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
            ElseIf CDec(SP) = 0 Then
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku2_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku2_Text(5).Text = dekidaka

        uri2_Text(7).Text = askqty
        kehaine2_Text(7).Text = urikehaine
        kehaine2_Text(8).Text = kaikehaine
        kai2_Text(8).Text = bidqty

        If Name = "" Then
            deal2_Frame.Text = "売買条件"
        Else
            deal2_Frame.Text = "売買条件　　【　" & Name & "　 】"
        End If
        tangen2_Label.Text = "1 枚"
        If meigara_code2.Text = "1007" Or meigara_code2.Text = "1008" Or meigara_code2.Text = "1009" Then
            nehaba2_Label.Text = lowerlimit & " Ｐ ～　" & upperlimit & " Ｐ"
            Label1(26).Text = "Ｐ"
        Else
            nehaba2_Label.Text = lowerlimit & " 円 ～　" & upperlimit & " 円"
            Label1(26).Text = "円"
        End If
    End Sub
    ''' <summary>
    ''' Parses the order-request list with a parser chosen by the ItemData of the selected
    ''' Deal3_Combo entry: 0 selects fncGetStkRequestlist, and any other value selects
    ''' fncGetMgnRequestlist.
    ''' </summary>
    Private Sub req_lst_form_Change(ByRef inputdata As String)
        If VB6.GetItemData(Deal3_Combo, Deal3_Combo.SelectedIndex) = 0 Then
            Requestlistcount = fncGetStkRequestlist(inputdata)
        Else '2009.4.12
            Requestlistcount = fncGetMgnRequestlist(inputdata)
        End If
        ' A WinForms scrollbar can only reach Maximum - LargeChange + 1, so adding LargeChange - 1
        ' makes the highest reachable Value equal the count. For example, 30 entries with
        ' LargeChange 10 give Maximum 39 and a top Value of 30.
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub
    ''' <summary>
    ''' Merges several futures request-list pages, inputdata(1) to inputdata(number), into one
    ''' Requestlist. Each fncGetFtRequestlist1 call refills Requestlist from index 1 and returns its
    ''' count. Each page is therefore copied into plddata at the running offset before the next
    ''' parse overwrites it.
    ''' </summary>
    Private Sub req_lst_form_Change1f(ByVal inputdata() As String, ByVal number As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim count As Integer
        ' Holds the merged entries from index 1; the combined count must stay within its upper
        ' bound of 1000.
        Dim plddata(1000) As requestlisttype
        count = 0
        For i = 1 To number
            Requestlistcount = fncGetFtRequestlist1(inputdata(i))
            ' Reset before each page so the value left by one page's parse does not carry into the
            ' next.
            SameBeforeStatusidCount = 0
            For j = 1 To Requestlistcount
                ' Example: pages of 3 and 2 entries land in plddata(1..3) and plddata(4..5).
                plddata(j + count) = Requestlist(j)
            Next
            count = count + Requestlistcount
        Next
        Requestlistcount = count
        ' Requestlist is resized to the merged count and refilled from index 1 for showreqlst.
        ' When number is 0, the count stays 0 and nothing is copied.
        ReDim Preserve Requestlist(Requestlistcount)
        For j = 1 To Requestlistcount
            Requestlist(j) = plddata(j)
        Next
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub
    ''' <summary>
    ''' Returns the URL of the link whose text begins with 次の, with HTML &amp;amp; turned back into
    ''' &amp;. Returns "" when there is no such link.
    ''' </summary>
    Private Function fncGetFtNextRequestList(ByRef inputdata As String) As String
        Dim outvalue(100) As String
        Dim i As Short
        Dim getnextURL As String
        ' The match starts at the first <a href=" in the page, and the lazy group stretches to the
        ' first "> followed by 次の. The group can therefore span earlier anchors, and only the text
        ' after its last double quote is the wanted URL.
        Const regpattern As String = ".*?<a href=""(?<nextlist>.*?)"">次の"
        Dim myRegEx As New System.Text.RegularExpressions.Regex(regpattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim myMatch As System.Text.RegularExpressions.Match = myRegEx.Match(inputdata)
        fncGetFtNextRequestList = ""
        If myMatch.Success Then
            ' token splits on the quote character, and outvalue(i) is the last piece.
            token(myMatch.Groups("nextlist").Value, """", outvalue, i)
            getnextURL = outvalue(i)
            ' Rejoining on & drops the amp; prefix from each later piece, so list.do?a=1&amp;b=2
            ' becomes list.do?a=1&b=2. A piece that is exactly amp; adds nothing, and a piece
            ' without the prefix is kept with its &.
            token(getnextURL, "&", outvalue, i)
            For k As Short = 1 To i
                If k = 1 Then
                    getnextURL = outvalue(k)
                Else
                    If Mid(outvalue(k), 1, 4) = "amp;" Then
                        If Len(outvalue(k)) > 4 Then
                            getnextURL = getnextURL & "&" & Mid(outvalue(k), 5, Len(outvalue(k)) - 4)
                        End If
                    Else
                        getnextURL = getnextURL & "&" & outvalue(k)
                    End If
                End If
            Next
            fncGetFtNextRequestList = getnextURL
        Else
        End If
    End Function
    ''' <summary>
    ''' Builds the orderNominal_ query parameters that repay value units from the lots listed in the
    ''' page. Each regex match yields a lot id after orderNominal_ and that lot's maximum from its
    ''' MAXDATA value. If one lot can hold the whole quantity, the first such lot is used alone;
    ''' otherwise lots are filled in page order. Returns "" when there are no lots or their total is
    ''' below value.
    ''' </summary>
    Private Function fncGetFtPositionValueNumber(ByRef inputdata As String, ByRef value As Short) As String
        Dim i As Short
        Dim j As Short
        Dim count As Short
        Dim c(100) As Short
        Dim plddata As Short
        Dim s(100) As String
        Const regpattern As String = ".*?btn_down.*?orderNominal_(?<parmid>.*?)'.*?MAXDATA.*?value:""(?<maxvalue>.*?)"""
        Dim myRegEx As New System.Text.RegularExpressions.Regex(regpattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim myMatch As System.Text.RegularExpressions.Match = myRegEx.Match(inputdata)
        fncGetFtPositionValueNumber = ""
        count = 0
        i = 0
        Do While myMatch.Success
            count = count + 1
            s(count) = myMatch.Groups("parmid").Value
            ' With Option Strict Off, the matched string converts to Short; i keeps the running
            ' total of the maxima seen so far.
            c(count) = myMatch.Groups("maxvalue").Value
            i = i + c(count)
            ' The first lot whose maximum covers value ends the search, and the non-empty result
            ' skips the split below.
            If c(count) >= value Then
                fncGetFtPositionValueNumber = "&orderNominal_" & s(count) & "=" & value
                Exit Do
            End If
            myMatch = myMatch.NextMatch
        Loop
        plddata = value
        ' Example: with maxima 2 and 3 and value 4, neither lot covers 4 but the total 5 does. The
        ' loop then emits the first lot's id with 2 and the second lot's id with the remaining 2.
        If count >= 1 And fncGetFtPositionValueNumber = "" Then
            If i >= value Then
                For j = 1 To count
                    ' A lot smaller than the remainder is taken in full; the first lot that can
                    ' hold the remainder takes just that amount and ends the loop.
                    If plddata > c(j) Then
                        fncGetFtPositionValueNumber = fncGetFtPositionValueNumber & "&orderNominal_" & s(j) & "=" & c(j)
                        plddata = plddata - c(j)
                    Else
                        fncGetFtPositionValueNumber = fncGetFtPositionValueNumber & "&orderNominal_" & s(j) & "=" & plddata
                        plddata = plddata - c(j)
                        Exit For
                    End If
                Next j
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Refreshes the request list from inputdata with fncGetStkRequestlist2, sizing VScroll1 as
    ''' req_lst_form_Change does.
    ''' </summary>
    Private Sub req_lst_form_Change2(ByRef inputdata As String)
        Requestlistcount = fncGetStkRequestlist2(inputdata)
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub
    ''' <summary>
    ''' Same refresh for the futures page, using fncGetFtRequestlist2.
    ''' </summary>
    Private Sub req_lst_form_Change2f(ByRef inputdata As String)
        Requestlistcount = fncGetFtRequestlist2(inputdata)
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        showreqlst(Requestlistcount)
    End Sub
    ''' <summary>
    ''' Refreshes the position list for the product type chosen in Deal2_Option and passes it to
    ''' position_lst_output under file names built from apppath, the account prefix and
    ''' calvafencompanyid. Option 0 uses the stock parser with one file. Option 1 uses the margin
    ''' parser with two files for the buy-back and sell-back repay types. Any other option uses the
    ''' margin parser with files labelled 返済（現引） and 返済（現渡）.
    ''' </summary>
    Private Sub position_lst_form_Change(ByRef inputdata As String, ByRef Success As Boolean)
        Dim filename As String
        Dim filename1 As String         '2009.3.12 
        ' Account combo index 0 selects the 一般口座_ prefix; any other index selects 特定口座_.
        If accountCd2_Combo.SelectedIndex = 0 Then
            filename1 = "一般口座_"
        Else
            filename1 = "特定口座_"
        End If
        If Deal2_Option(0).Checked Then
            ' When Success is False, the count is set to 0 but the output calls and the redraw
            ' still run.
            If Success Then
                Positionlistcount = fncGetStkPositionlist(inputdata)
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "現物売り")
        ElseIf Deal2_Option(1).Checked Then
            If Success Then
                Positionlistcount = fncGetMgnPositionlist(inputdata)
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（売埋）") '2008.12.26 修正
            filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（買埋）") '2008.12.26 修正
        Else
            If Success Then
                Positionlistcount = fncGetMgnPositionlist(inputdata)
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（現引）") '2008.12.26 修正
            filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（現渡）") '2008.12.26 修正
        End If
        ' VScroll2 is sized the same way as VScroll1 for the request list.
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        showposition(Positionlistcount)
    End Sub
    ''' <summary>
    ''' Futures counterpart of position_lst_form_Change: it always uses the 先物口座_ prefix and
    ''' fncGetFtPositionlist1, and writes the buy and sell files with the two repay trade types.
    ''' </summary>
    Private Sub position_lst_form_Changef(ByRef inputdata As String, ByRef Success As Boolean)
        Dim filename As String
        Dim filename1 As String = "先物口座_"
        If Success Then
            Positionlistcount = fncGetFtPositionlist1(inputdata)
        Else
            Positionlistcount = 0
        End If
        filename = apppath & filename1 & "持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
        position_lst_output(filename, "返済（売埋）")
        filename = apppath & filename1 & "持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
        position_lst_output(filename, "返済（買埋）")
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        showposition(Positionlistcount)
    End Sub
    ''' <summary>
    ''' Works like position_lst_form_Change, except that a response failing fncCheckPositionlist is
    ''' not parsed. The last accepted text for that product type is parsed again instead, so a
    ''' rejected page keeps showing the previous list. Options 1 and 2 share PositionMgnListText,
    ''' and the futures branch runs when none of options 0 to 2 is checked.
    ''' </summary>
    Private Sub position_lst_form_Change2(ByRef inputdata As String, ByRef Success As Boolean)
        Dim filename As String
        Dim filename1 As String
        If accountCd2_Combo.SelectedIndex = 0 Then
            filename1 = "一般口座_"
        Else
            filename1 = "特定口座_"
        End If
        If Deal2_Option(0).Checked Then
            If Success Then
                ' Only text that passes the check replaces the saved PositionStkListText.
                If fncCheckPositionlist(inputdata) Then
                    PositionStkListText = inputdata
                    Positionlistcount = fncGetStkPositionlist2(inputdata)
                Else
                    Positionlistcount = fncGetStkPositionlist2(PositionStkListText)
                End If
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "現物売り")
        ElseIf Deal2_Option(1).Checked Then
            If Success Then
                If fncCheckPositionlist(inputdata) Then
                    PositionMgnListText = inputdata
                    Positionlistcount = fncGetMgnPositionlist2(inputdata)
                Else
                    Positionlistcount = fncGetMgnPositionlist2(PositionMgnListText)
                End If
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（売埋）") '2008.12.26 修正
            filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（買埋）") '2008.12.26 修正
        ElseIf Deal2_Option(2).Checked Then
            If Success Then
                If fncCheckPositionlist(inputdata) Then
                    PositionMgnListText = inputdata
                    Positionlistcount = fncGetMgnPositionlist2(inputdata)
                Else
                    Positionlistcount = fncGetMgnPositionlist2(PositionMgnListText)
                End If
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（現引）") '2008.12.26 修正
            filename = apppath & filename1 & "持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（現渡）") '2008.12.26 修正
        Else
            ' The futures branch ignores the account combo and always uses the 先物口座_ prefix.
            filename1 = "先物口座_"
            If Success Then
                If fncCheckPositionlist(inputdata) Then
                    ' The futures branch keeps its own last accepted text in PositionFtListText.
                    ' The fallback therefore reparses the last accepted futures page.
                    PositionFtListText = inputdata
                    Positionlistcount = fncGetFtPositionlist2(inputdata)
                Else
                    Positionlistcount = fncGetFtPositionlist2(PositionFtListText)
                End If
            Else
                Positionlistcount = 0
            End If
            filename = apppath & filename1 & "持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（売埋）") '2008.12.26 修正
            filename = apppath & filename1 & "持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
            position_lst_output(filename, "返済（買埋）") '2008.12.26 修正
        End If
        VScroll2.Maximum = Positionlistcount + VScroll2.LargeChange - 1
        showposition(Positionlistcount)
    End Sub
End Class
