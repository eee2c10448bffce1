' Fills the new-order panel of deal_Form from server response text, in four variants: a futures
' variant fed by separate quote and board strings, a share-unit (株) variant, and two futures
' variants whose quote arrives in one response. Each one stores the raw text in
' NewOrderFormResponseText, calls new_order_deal_enabletrue, passes the text to a parsing helper
' that returns fields through ByRef strings, and copies them into the kakaku_Text, uri_Text,
' kehaine_Text and kai_Text control arrays and the labels. new_order_form_Changef rewrites the
' shared Futures1 position fields from Positionlist. new_order_form_Change4f and
' new_order_form_Change4fm only read those fields and FtNewMonth4, so those fields must be current
' before either is called.
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the panel for a futures issue from three inputs: inputdata supplies the buying-power
    ''' figure, kakakuinputdata the quote fields and maturity month, and itainputdata a six-row
    ''' board slice. It also recounts the month's open positions from Positionlist and writes the
    ''' Futures1 position fields that the other futures variants read. The ByRef parameters are only
    ''' read here.
    ''' </summary>
    Private Sub new_order_form_Changef(ByRef inputdata As String, ByRef meigaracode As String, ByRef kakakuinputdata As String, ByRef itainputdata As String)
        Dim wkuseRoomCddef() As String = New String(100) {}
        Dim wktangen As String
        Dim wkchasi As String
        Dim wksyubetu1 As String
        Dim wksebango1 As String
        Dim wksyubetu2 As String
        Dim wksebango2 As String
        Dim wkkakaku_text8 As String
        Dim wksyubetu5 As String
        Dim wksyubetu6 As String
        Dim wkmin_nedan As String
        Dim wkkehaine5 As String
        Dim wkuri5 As String
        Dim wkkehaine6 As String
        Dim wkuri6 As String
        Dim wkkehaine7 As String
        Dim wkuri7 As String
        Dim wkkehaine8 As String
        Dim wkkai8 As String
        Dim wkkehaine9 As String
        Dim wkkai9 As String
        Dim wkkehaine10 As String
        Dim wkkai10 As String
        Dim wkmaturityCd As String
        Dim wk_value As String
        Dim wkkakaku_text10 As String
        Dim str99 As Integer

        ' Stored before any parsing, so the field holds this response even if a helper below
        ' throws.
        NewOrderFormResponseText = inputdata
        new_order_deal_enabletrue()
        OrderMarket_Combo.Enabled = True
        meigara_code.Text = meigaracode
        ' These run after new_order_deal_enabletrue, so whatever that call sets, the
        ' margin-maturity and account options end up disabled for futures.
        mgnMaturityCd_Option(0).Enabled = False
        mgnMaturityCd_Option(1).Enabled = False
        accountCd_Option(0).Enabled = False
        accountCd_Option(1).Enabled = False
        ' Each output starts as a known value, so a field the helpers leave untouched shows as
        ' blank, or as the "1" and "-" placeholders set just below.
        wktangen = ""
        wkchasi = ""
        wksyubetu1 = ""
        wksebango1 = ""
        wksyubetu2 = ""
        wksebango2 = ""
        wkkakaku_text8 = ""
        ' wksyubetu5 is never passed to a helper, so the unit label in this variant always reads
        ' "1 枚".
        wksyubetu5 = "1"
        wksyubetu6 = "-"
        wkmin_nedan = "-"
        wkkehaine5 = ""
        wkuri5 = ""
        wkkehaine6 = ""
        wkuri6 = ""
        wkkehaine7 = ""
        wkuri7 = ""
        wkkehaine8 = ""
        wkkai8 = ""
        wkkehaine9 = ""
        wkkai9 = ""
        wkkehaine10 = ""
        wkkai10 = ""
        wk_value = ""
        wkkakaku_text10 = ""
        wkmaturityCd = ""

        ' Reset to "0" so an issue with no matching position shows zero rather than a count left
        ' over from an earlier issue.
        Futures1KaiPositionValue = "0"
        Futures1UriPositionValue = "0"
        Futures1MiniKaiPositionValue = "0"
        Futures1MiniUriPositionValue = "0"
        ' Fills the month code, quote fields, last-day text and price-range bounds. wkkehaine7 and
        ' wkkehaine8 are also handed to subGetIta1f below, which receives whatever this call left
        ' in them.
        subGetKabuka1f(kakakuinputdata, wkmaturityCd, wktangen, wkchasi, wksyubetu1, wksebango1, wksyubetu2, wksebango2, wkkehaine7, wkkehaine8, wkkakaku_text10, wksyubetu6, wkmin_nedan)
        ' The issue code picks the display name and the exact Positionlist label to match. 1009
        ' stores its counts in the Mini position fields, and any code other than 1006, 1005 and
        ' 1009 takes the same path as 1005.
        If meigara_code.Text = "1006" Then
            meigaramei.Text = "日経２２５先物（" & wkmaturityCd & "月）"
            ' Entries are scanned from index 1 through Positionlistcount. An entry counts only if
            ' its meigara equals the label plus month exactly, and a later match overwrites an
            ' earlier one, so the last match wins.
            For str99 = 1 To Positionlistcount
                ' The 返済（売埋） entry fills the Kai field and the 返済（買埋） entry fills the Uri field;
                ' entries with any other trade type are ignored.
                If Positionlist(str99).meigara = "225先物(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（売埋）" Then
                    Futures1KaiPositionValue = Positionlist(str99).positionValue
                ElseIf Positionlist(str99).meigara = "225先物(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（買埋）" Then
                    Futures1UriPositionValue = Positionlist(str99).positionValue
                Else

                End If
            Next str99
            ' Caption summary built from the scanned counts (still "0" when nothing matched) and
            ' the last-day text returned by subGetKabuka1f.
            wkkakaku_text8 = "買建：" & Futures1KaiPositionValue & "枚　売建：" & Futures1UriPositionValue & "枚　最終日：" & wkkakaku_text10
        ElseIf meigara_code.Text = "1005" Then
            meigaramei.Text = "日経２２５ミニ（" & wkmaturityCd & "月）"
            For str99 = 1 To Positionlistcount
                If Positionlist(str99).meigara = "225ミニ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（売埋）" Then
                    Futures1MiniKaiPositionValue = Positionlist(str99).positionValue
                ElseIf Positionlist(str99).meigara = "225ミニ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（買埋）" Then
                    Futures1MiniUriPositionValue = Positionlist(str99).positionValue
                Else

                End If
            Next str99
            wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & wkkakaku_text10
        ElseIf meigara_code.Text = "1009" Then

            meigaramei.Text = "東証マザーズ（" & wkmaturityCd & "月）"
            For str99 = 1 To Positionlistcount
                If Positionlist(str99).meigara = "東証ﾏ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（売埋）" Then
                    Futures1MiniKaiPositionValue = Positionlist(str99).positionValue
                ElseIf Positionlist(str99).meigara = "東証ﾏ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（買埋）" Then
                    Futures1MiniUriPositionValue = Positionlist(str99).positionValue
                Else

                End If
            Next str99
            wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & wkkakaku_text10
        Else
            ' Unlisted codes are shown and counted with the 225ミニ label, exactly like 1005.
            meigaramei.Text = "日経２２５ミニ（" & wkmaturityCd & "月）"
            For str99 = 1 To Positionlistcount
                If Positionlist(str99).meigara = "225ミニ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（売埋）" Then
                    Futures1MiniKaiPositionValue = Positionlist(str99).positionValue
                ElseIf Positionlist(str99).meigara = "225ミニ(" & wkmaturityCd & "月)" And Positionlist(str99).tradeType = "返済（買埋）" Then
                    Futures1MiniUriPositionValue = Positionlist(str99).positionValue
                Else

                End If
            Next str99

            wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & wkkakaku_text10
        End If
        ' Quote fields go to kakaku_Text slots 0 to 5 in a fixed order that does not follow the
        ' variable numbering: wksyubetu1 lands in slot 2, wksebango2 in slot 4 and wksyubetu2 in
        ' slot 5.
        kakaku_Text(0).Text = wktangen
        kakaku_Text(1).Text = wkchasi
        kakaku_Text(2).Text = wksyubetu1
        kakaku_Text(3).Text = wksebango1
        kakaku_Text(4).Text = wksebango2

        ' Colours slot 4 by sign: OLE colour &HFF is red, &HFF0000 is blue and &H80000008 is the
        ' system window-text colour. For example "+15" gives red, "-20" blue, and "0" or
        ' non-numeric text such as "" the default colour. IsNumeric is tested first, so CDec only
        ' runs on text it can convert.
        If IsNumeric(wksebango2) = True Then
            If CDec(wksebango2) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(wksebango2) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = wksyubetu2
        ' Board slice: uri_Text fills rows 5 to 7 and kai_Text rows 8 to 10, each row paired with
        ' its kehaine_Text. This method does not write rows 0 to 4 or 11 and above.
        subGetIta1f(itainputdata, wkkehaine5, wkuri5, wkkehaine6, wkuri6, wkkehaine7, wkuri7, wkkehaine8, wkkai8, wkkehaine9, wkkai9, wkkehaine10, wkkai10)
        uri_Text(5).Text = wkuri5
        kehaine_Text(5).Text = wkkehaine5

        uri_Text(6).Text = wkuri6
        kehaine_Text(6).Text = wkkehaine6
        uri_Text(7).Text = wkuri7
        kehaine_Text(7).Text = wkkehaine7

        kai_Text(8).Text = wkkai8
        kehaine_Text(8).Text = wkkehaine8
        kai_Text(9).Text = wkkai9
        kehaine_Text(9).Text = wkkehaine9

        kai_Text(10).Text = wkkai10
        kehaine_Text(10).Text = wkkehaine10

        ' Every branch above fills wkkakaku_text8, so in this variant the bracketed caption is the
        ' one shown.
        If wkkakaku_text8 = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【　" & wkkakaku_text8 & "　 】"
        End If
        tangen_Label.Text = wksyubetu5 & " 枚"

        ' Only code 1009 shows its price range in points ("pt") with a Ｐ unit label; every other
        ' code uses yen.
        If meigara_code.Text = "1009" Then
            nehaba_Label.Text = wksyubetu6 & " pt ～　" & wkmin_nedan & " pt"
            Label1(10).Text = "Ｐ"
        Else
            nehaba_Label.Text = wksyubetu6 & " 円 ～　" & wkmin_nedan & " 円"
            Label1(10).Text = "円"

        End If

        ' The buying-power figure is parsed from inputdata rather than from the quote or board
        ' strings, and it is the last field written.
        subGetyoryoku1f(inputdata, wk_value)
        yoryoku_Label.Text = wk_value & " 円"
    End Sub

    ''' <summary>
    ''' Fills the panel for an issue traded in shares (株) from one response: the name, the tradable
    ''' markets, quote fields, a sixteen-row board, and the unit and price-range labels. Unlike the
    ''' futures variants, it takes the issue code from meigara_code.Text as it already stands and
    ''' does not touch any position field.
    ''' </summary>
    Private Sub new_order_form_Change4(ByRef inputdata As String)
        Dim wkmarketCdlist As String
        Dim wkdata() As String = New String(100) {}
        Dim i As Integer
        Dim wkstart As Integer
        Dim datacount As Short
        Dim wksyubetu1 As String
        Dim wksebango1 As String
        Dim wksyubetu2 As String
        Dim wksebango2 As String
        Dim wksyubetu3 As String
        Dim wksebango3 As String
        Dim wkoshirase As String
        Dim wk_value As String
        Dim wktangen As String
        Dim wkmin_nedan As String
        Dim wkmax_nedan As String
        Dim wkuri() As String = New String(16) {}
        Dim wkkehaine() As String = New String(16) {}
        Dim wkkai() As String = New String(16) {}
        Dim wkmarketCd As String

        NewOrderFormResponseText = inputdata
        new_order_deal_enabletrue()
        meigaramei.Text = fncGetDscrNm4(inputdata)
        wkmarketCdlist = ""
        ' Returns the default market code and fills wkmarketCdlist, through its ByRef argument,
        ' with a comma-separated list of codes. The list is cleared first, so it is empty here
        ' when the helper finds none.
        wkmarketCd = fncGetMarketCd4(inputdata, wkmarketCdlist)
        ' All four market options start disabled and are re-enabled only for codes found below,
        ' mapping 1, 2, 4 and 16 to options 0, 1, 2 and 3.
        marketCd_Option(0).Enabled = False
        marketCd_Option(1).Enabled = False
        marketCd_Option(2).Enabled = False
        marketCd_Option(3).Enabled = False
        If wkmarketCdlist <> "" Then
            ' token splits the list into wkdata starting at index 1 and sets datacount. For
            ' example, "1,4" enables options 0 and 2, and unknown codes are skipped.
            token(wkmarketCdlist, ",", wkdata, datacount)
            For i = 1 To datacount
                If wkdata(i) = "1" Then
                    marketCd_Option(0).Enabled = True
                ElseIf wkdata(i) = "2" Then
                    marketCd_Option(1).Enabled = True
                ElseIf wkdata(i) = "4" Then
                    marketCd_Option(2).Enabled = True
                ElseIf wkdata(i) = "16" Then
                    marketCd_Option(3).Enabled = True
                Else

                End If
            Next i
        Else
            ' With no list, the market comes from a send parameter instead. parm and parmcount
            ' must be set before fncGetSendParm4 runs, and the code is then taken from the first
            ' comma-separated part of outvalue(1), replacing the function's return value.
            parm(1) = "OrderMarket"
            parmcount = 1
            wkmarketCd = fncGetSendParm4(inputdata)
            token(outvalue(1), ",", wkdata, datacount)
            wkmarketCd = wkdata(1)
            If wkmarketCd = "1" Then
                marketCd_Option(0).Enabled = True
            ElseIf wkmarketCd = "2" Then
                marketCd_Option(1).Enabled = True
            ElseIf wkmarketCd = "4" Then
                marketCd_Option(2).Enabled = True
            ElseIf wkmarketCd = "16" Then
                marketCd_Option(3).Enabled = True
            Else

            End If
        End If
        ' Exactly one option is checked for the chosen code. An empty or unrecognised code falls
        ' back to option 0, even if that option was left disabled above.
        If wkmarketCd = "1" Then
            marketCd_Option(0).Checked = True
        ElseIf wkmarketCd = "2" Then
            marketCd_Option(1).Checked = True
        ElseIf wkmarketCd = "4" Then
            marketCd_Option(2).Checked = True
        ElseIf wkmarketCd = "16" Then
            marketCd_Option(3).Checked = True
        Else
            marketCd_Option(0).Checked = True
        End If
        ' When Deal_Option(0) is checked, tradeType_Option(1) and the margin-maturity options are
        ' disabled; otherwise the account options are disabled instead.
        If Deal_Option(0).Checked = True Then
            tradeType_Option(1).Enabled = False
            mgnMaturityCd_Option(0).Enabled = False
            mgnMaturityCd_Option(1).Enabled = False
        Else
            accountCd_Option(0).Enabled = False
            accountCd_Option(1).Enabled = False
        End If
        wksyubetu1 = ""
        wksebango1 = ""
        wksyubetu2 = ""
        wksebango2 = ""
        wksyubetu3 = ""
        wksebango3 = ""
        wkoshirase = ""
        wk_value = ""
        wktangen = ""
        wkmin_nedan = ""
        wkmax_nedan = ""
        ' meigara_code.Text is passed as the issue code, so it must already hold the code before
        ' this method is called.
        subGetKabuka4(inputdata, meigara_code.Text, wksyubetu1, wksebango1, wksyubetu2, wksebango2, wksyubetu3, wksebango3, wkoshirase, wk_value, wktangen, wkmin_nedan, wkmax_nedan)
        kakaku_Text(0).Text = wksyubetu1
        kakaku_Text(1).Text = wksebango1
        kakaku_Text(2).Text = wksyubetu2
        kakaku_Text(3).Text = wksebango2
        kakaku_Text(4).Text = wksebango3

        ' Same sign colouring as in new_order_form_Changef, applied here to wksebango3.
        If IsNumeric(wksebango3) = True Then
            If CDec(wksebango3) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(wksebango3) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = wksyubetu3
        ' Fills the three parallel board arrays, which the loops below read from index 1 upward.
        subGetKehaine4(inputdata, wkuri, wkkehaine, wkkai)
        ' Counts the non-empty wkuri entries among indexes 1 to 15. When the filled entries come
        ' first, this places the last of them on row 7, just above row 8.
        wkstart = 0
        For i = 1 To 15
            If wkuri(i) <> "" Then
                wkstart = wkstart + 1
            Else

            End If
        Next i
        ' Eight or more filled entries start the board at row 0; fewer shift it down. For example,
        ' 3 entries give wkstart 5, so i runs 1 to 11 into rows 5 to 15 and entries 1 to 3 fill
        ' rows 5 to 7. With none, wkstart is 8 and rows 8 to 15 receive entries 1 to 8.
        If wkstart >= 8 Then
            wkstart = 0
        Else
            wkstart = 8 - wkstart
        End If
        ' The last row written is always 15, since i - 1 + wkstart reaches 15 when i is 16 -
        ' wkstart. Rows below wkstart are not written by this method.
        For i = 1 To 16 - wkstart
            uri_Text(CShort(i - 1 + wkstart)).Text = wkuri(i)
            kehaine_Text(CShort(i - 1 + wkstart)).Text = wkkehaine(i)
            kai_Text(CShort(i - 1 + wkstart)).Text = wkkai(i)
        Next i
        ' A non-empty notice string from subGetKabuka4 is shown inside the frame caption; with
        ' none, the caption stays plain.
        If wkoshirase = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【銘柄に関するお知らせ：" & wkoshirase & " 】"
        End If
        ' The unit is shown in shares (株), and the price range uses the min and max bounds from
        ' subGetKabuka4, always in yen.
        tangen_Label.Text = wktangen & " 株"
        nehaba_Label.Text = wkmin_nedan & " 円 ～　" & wkmax_nedan & " 円"
        Label1(10).Text = "円"
        yoryoku_Label.Text = wk_value & " 円"
    End Sub

    ''' <summary>
    ''' Fills the panel for a futures issue whose quote, top board rows and limits all arrive in
    ''' inputdata; meigaracode is passed on to subGetKabuka4f as well. The month and the caption's
    ''' position counts and last day are not parsed here. They come from FtNewMonth4 and the shared
    ''' Futures1 or Futures2 fields, and Futures_Option(0) selects the Futures1 set.
    ''' </summary>
    Private Sub new_order_form_Change4f(ByRef inputdata As String, ByRef meigaracode As String)
        Dim wkdata() As String = New String(100) {}
        Dim datacount As Short
        Dim wksyubetu1 As String
        Dim wksebango1 As String
        Dim wksyubetu2 As String
        Dim wksebango2 As String
        Dim wksyubetu3 As String
        Dim wksebango3 As String
        Dim wkkakaku_text8 As String
        Dim wk_value As String
        Dim wksyubetu5 As String
        Dim wksyubetu6 As String
        Dim wkmin_nedan As String
        Dim wksyubetu4 As String
        Dim wkkakaku_text10 As String
        Dim wksebango4 As String
        Dim wkkakaku_text9 As String
        Dim wkmaturityCd As String
        Dim tokenn As String
        NewOrderFormResponseText = inputdata
        new_order_deal_enabletrue()
        OrderMarket_Combo.Enabled = True
        meigara_code.Text = meigaracode
        ' These run after new_order_deal_enabletrue, so the margin-maturity and account options
        ' end up disabled regardless of what that call sets.
        mgnMaturityCd_Option(0).Enabled = False
        mgnMaturityCd_Option(1).Enabled = False
        accountCd_Option(0).Enabled = False
        accountCd_Option(1).Enabled = False
        wksyubetu1 = ""
        wksebango1 = ""
        wksyubetu2 = ""
        wksebango2 = ""
        wksyubetu3 = ""
        wksebango3 = ""
        wkkakaku_text8 = ""
        wk_value = ""
        wksyubetu5 = ""
        wksyubetu6 = ""
        wkmin_nedan = ""
        wksyubetu4 = ""
        wkkakaku_text10 = ""
        wksebango4 = ""
        wkkakaku_text9 = ""
        ' Returns fourteen fields through ByRef arguments; the placeholders above stay blank for
        ' any field it does not set.
        subGetKabuka4f(inputdata, wksyubetu1, wksebango1, wksyubetu2, wksebango2, wksyubetu3, wksebango3, wksyubetu4, wksebango4, wkkakaku_text10, wkkakaku_text9, wk_value, wksyubetu5, wksyubetu6, wkmin_nedan, meigaracode)
        tokenn = "/"
        token(wkkakaku_text8, tokenn, wkdata, datacount)
        ' The month shown in the name comes from FtNewMonth4, not from inputdata.
        wkmaturityCd = FtNewMonth4
        ' A code outside 1005 to 1009 leaves meigaramei unchanged and wkkakaku_text8 empty, so the
        ' plain caption is shown. Codes 1007, 1008 and 1009 read the Mini position fields, just as
        ' 1005 does.
        If meigara_code.Text = "1006" Then
            meigaramei.Text = "日経２２５先物（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1KaiPositionValue & "枚　売建：" & Futures1UriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2KaiPositionValue & "枚　売建：" & Futures2UriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1005" Then
            meigaramei.Text = "日経２２５ミニ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1007" Then
            meigaramei.Text = "ＴＯＰＩＸ先物（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1008" Then
            meigaramei.Text = "ＴＯＰＩＸミニ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1009" Then
            meigaramei.Text = "東証マザーズ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        End If
        ' Slots 0 to 5 take the same order as in new_order_form_Change4, with wksebango3 as the
        ' change value that is colour-coded below.
        kakaku_Text(0).Text = wksyubetu1
        kakaku_Text(1).Text = wksebango1
        kakaku_Text(2).Text = wksyubetu2
        kakaku_Text(3).Text = wksebango2
        kakaku_Text(4).Text = wksebango3

        If IsNumeric(wksebango3) = True Then
            If CDec(wksebango3) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(wksebango3) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = wksyubetu3
        ' Only board rows 7 and 8 are written: row 7 from wksebango4 and wksyubetu4, and row 8
        ' from wkkakaku_text10 and wkkakaku_text9. Other rows keep whatever they held before.
        uri_Text(7).Text = wksebango4
        kehaine_Text(7).Text = wksyubetu4
        kehaine_Text(8).Text = wkkakaku_text10
        kai_Text(8).Text = wkkakaku_text9
        If wkkakaku_text8 = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【　" & wkkakaku_text8 & "　 】"
        End If
        tangen_Label.Text = wksyubetu5 & " 枚"


        ' Codes 1007, 1008 and 1009 show the price range and unit label in points (Ｐ); 1005, 1006
        ' and any other code show yen.
        If (meigara_code.Text = "1007" Or meigara_code.Text = "1008" Or meigara_code.Text = "1009") Then
            nehaba_Label.Text = wksyubetu6 & " Ｐ ～　" & wkmin_nedan & " Ｐ"
            Label1(10).Text = "Ｐ"
        Else
            nehaba_Label.Text = wksyubetu6 & " 円 ～　" & wkmin_nedan & " 円"
            Label1(10).Text = "円"
        End If

        ' The buying-power value here comes from the same subGetKabuka4f call, not from a separate
        ' helper.
        yoryoku_Label.Text = wk_value & " 円"

    End Sub
    ''' <summary>
    ''' Same flow as new_order_form_Change4f, except that the response is parsed by subGetKabuka4m,
    ''' which is not given the issue code. The issue branching, the use of shared fields, the writes
    ''' to board rows 7 and 8, and the unit choice are the same.
    ''' </summary>
    Private Sub new_order_form_Change4fm(ByRef inputdata As String, ByRef meigaracode As String)
        Dim wkdata() As String = New String(100) {}
        Dim datacount As Short
        Dim wksyubetu1 As String
        Dim wksebango1 As String
        Dim wksyubetu2 As String
        Dim wksebango2 As String
        Dim wksyubetu3 As String
        Dim wksebango3 As String
        Dim wkkakaku_text8 As String
        Dim wk_value As String
        Dim wksyubetu5 As String
        Dim wksyubetu6 As String
        Dim wkmin_nedan As String
        Dim wksyubetu4 As String
        Dim wkkakaku_text10 As String
        Dim wksebango4 As String
        Dim wkkakaku_text9 As String
        Dim wkmaturityCd As String
        Dim tokenn As String
        NewOrderFormResponseText = inputdata
        new_order_deal_enabletrue()
        OrderMarket_Combo.Enabled = True
        meigara_code.Text = meigaracode
        mgnMaturityCd_Option(0).Enabled = False
        mgnMaturityCd_Option(1).Enabled = False
        accountCd_Option(0).Enabled = False
        accountCd_Option(1).Enabled = False
        wksyubetu1 = ""
        wksebango1 = ""
        wksyubetu2 = ""
        wksebango2 = ""
        wksyubetu3 = ""
        wksebango3 = ""
        wkkakaku_text8 = ""
        wksyubetu4 = ""
        wkkakaku_text10 = ""
        wksebango4 = ""
        wkkakaku_text9 = ""
        wk_value = ""
        wksyubetu5 = ""
        wksyubetu6 = ""
        wkmin_nedan = ""
        ' Fills the same fourteen outputs in the same order as subGetKabuka4f, but without
        ' meigaracode.
        subGetKabuka4m(inputdata, wksyubetu1, wksebango1, wksyubetu2, wksebango2, wksyubetu3, wksebango3, wksyubetu4, wksebango4, wkkakaku_text10, wkkakaku_text9, wk_value, wksyubetu5, wksyubetu6, wkmin_nedan)
        tokenn = "/"
        token(wkkakaku_text8, tokenn, wkdata, datacount)
        ' As in new_order_form_Change4f, the month and the caption figures come from shared
        ' fields, so those fields must be current before this method runs.
        wkmaturityCd = FtNewMonth4
        If meigara_code.Text = "1006" Then
            meigaramei.Text = "日経２２５先物（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1KaiPositionValue & "枚　売建：" & Futures1UriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2KaiPositionValue & "枚　売建：" & Futures2UriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1005" Then
            meigaramei.Text = "日経２２５ミニ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1007" Then
            meigaramei.Text = "ＴＯＰＩＸ先物（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1008" Then
            meigaramei.Text = "ＴＯＰＩＸミニ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        ElseIf meigara_code.Text = "1009" Then
            meigaramei.Text = "東証マザーズ（" & wkmaturityCd & "月）"
            If Futures_Option(0).Checked = True Then
                wkkakaku_text8 = "買建：" & Futures1MiniKaiPositionValue & "枚　売建：" & Futures1MiniUriPositionValue & "枚　最終日：" & Futures1Limitday
            Else
                wkkakaku_text8 = "買建：" & Futures2MiniKaiPositionValue & "枚　売建：" & Futures2MiniUriPositionValue & "枚　最終日：" & Futures2Limitday
            End If
        End If
        ' Slot order and the sign colouring of slot 4 match new_order_form_Change4f.
        kakaku_Text(0).Text = wksyubetu1
        kakaku_Text(1).Text = wksebango1
        kakaku_Text(2).Text = wksyubetu2
        kakaku_Text(3).Text = wksebango2
        kakaku_Text(4).Text = wksebango3

        If IsNumeric(wksebango3) = True Then
            If CDec(wksebango3) > 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            ElseIf CDec(wksebango3) = 0 Then
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            Else
                kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If
        Else
            kakaku_Text(4).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
        End If
        kakaku_Text(5).Text = wksyubetu3
        ' Only board rows 7 and 8 receive values here; all other rows are left untouched.
        uri_Text(7).Text = wksebango4
        kehaine_Text(7).Text = wksyubetu4
        kehaine_Text(8).Text = wkkakaku_text10
        kai_Text(8).Text = wkkakaku_text9
        If wkkakaku_text8 = "" Then
            deal_Frame.Text = "売買条件"
        Else
            deal_Frame.Text = "売買条件　　【　" & wkkakaku_text8 & "　 】"
        End If
        tangen_Label.Text = wksyubetu5 & " 枚"
        ' Point units apply to codes 1007, 1008 and 1009; all other codes use yen.
        If (meigara_code.Text = "1007" Or meigara_code.Text = "1008" Or meigara_code.Text = "1009") Then
            nehaba_Label.Text = wksyubetu6 & " Ｐ ～　" & wkmin_nedan & " Ｐ"
            Label1(10).Text = "Ｐ"
        Else
            nehaba_Label.Text = wksyubetu6 & " 円 ～　" & wkmin_nedan & " 円"
            Label1(10).Text = "円"
        End If
        yoryoku_Label.Text = wk_value & " 円"
    End Sub
End Class
