' Resets the order form's two entry panels and pulls values out of downloaded HTML pages. The two
' reset routines put the new-order and position-order panels back into a cleared, mostly disabled
' state with default radio choices, and the init methods wrap them. Every parser takes a whole
' page as one string and splits it into lines on LF with the token helper. Each then either walks
' the tag text piece by piece or runs a regular expression per line or over the whole page. The
' extractors fall back to an empty string, zero or False when their pattern is absent. The
' futures-URL finder reads Futures_Option, whose default the new-order reset sets, and stores the
' month it picks in FtNewMonth4.
Option Strict Off
Option Explicit On
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the new-order panel into its idle state. The market options, price ladder and order
    ''' inputs are cleared and disabled, while the futures options and OrderMarket_Combo stay
    ''' enabled, so only those selectors can be used until the panel is filled again.
    ''' </summary>
    Private Sub new_order_deal_enablefalse()
        Dim i As Short
        ' Unchecking all four market options leaves none preselected after the reset.
        For i = 0 To 3
            marketCd_Option(i).Enabled = False
            marketCd_Option(i).Checked = False
        Next i
        ' All futures options are unchecked first and then option 0 is checked, so exactly one
        ' ends up checked whatever the previous state was. fncGetNFutureHttp4 reads this choice
        ' and picks the first qualifying contract while option 0 is checked.
        For i = 0 To 1
            Futures_Option(i).Enabled = True
            Futures_Option(i).Checked = False
        Next i
        Futures_Option(0).Checked = True
        OrderMarket_Combo.Enabled = True
        ' Six price boxes and sixteen rows of three boxes each are emptied and disabled. The loop
        ' bounds must match the sizes of these control arrays, or the indexing throws.
        For i = 0 To 5
            kakaku_Text(i).Enabled = False
            kakaku_Text(i).Text = ""
        Next i
        For i = 0 To 15
            uri_Text(i).Enabled = False
            uri_Text(i).Text = ""
            kehaine_Text(i).Enabled = False
            kehaine_Text(i).Text = ""
            kai_Text(i).Enabled = False
            kai_Text(i).Text = ""
        Next i
        For i = 0 To 1
            tradeType_Option(i).Enabled = False
        Next i
        tradeType_Option(0).Checked = True
        For i = 0 To 1
            mgnMaturityCd_Option(i).Enabled = False
        Next i
        mgnMaturityCd_Option(0).Checked = True
        orderValue_Text.Enabled = False
        orderValue_Text.Text = ""
        For i = 0 To 1
            marketOrderKbn_Option(i).Enabled = False
        Next i
        marketOrderKbn_Option(0).Checked = True
        marketOrderPrice_Text.Enabled = False
        marketOrderPrice_Text.Text = ""
        execCondCd_Combo.Enabled = False
        ' Setting SelectedIndex to 0 needs the combo to hold at least one item, otherwise the
        ' assignment throws.
        execCondCd_Combo.SelectedIndex = 0
        For i = 0 To 1
            accountCd_Option(i).Enabled = False
        Next i
        accountCd_Option(1).Checked = True
        ' This label, the frame caption and the first order-kind option's text and colour are set
        ' back to fixed values, so whatever text they held before does not carry into the next
        ' order.
        accountCd_Option(1).Text = "特定"
        ' Both buttons stay disabled until the panel is filled, so nothing can be sent with the
        ' blank fields set above.
        refresh_Command.Enabled = False
        oder_Command.Enabled = False
        If TickDataSimulationLogin Then
        Else
        End If
        meigaramei.Text = ""
        tangen_Label.Text = ""
        nehaba_Label.Text = ""
        deal_Frame.Text = "売買条件"
        _marketOrderKbn_Option_0.Text = "指し値"
        _marketOrderKbn_Option_0.ForeColor = System.Drawing.Color.Black
        wmarketOrderPrice_Text.Text = ""
        wmarketOrderPrice_Text.Visible = False
        ' WLimitOption is form-level state that the position-order reset also sets to 0, so either
        ' reset clears it for both panels.
        WLimitOption = 0
        ' DoEvents lets the form repaint the cleared controls before the caller goes on.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Performs the same reset for the position-order panel's "2" controls. This panel has no
    ''' futures, trade-type or order-market controls to keep enabled, so every input touched here
    ''' ends up disabled.
    ''' </summary>
    Private Sub position_order_deal_enablefalse()
        Dim i As Short
        For i = 0 To 3
            marketCd2_Option(i).Enabled = False
            marketCd2_Option(i).Checked = False
        Next i
        For i = 0 To 5
            kakaku2_Text(i).Enabled = False
            kakaku2_Text(i).Text = ""
        Next i
        For i = 0 To 15
            uri2_Text(i).Enabled = False
            uri2_Text(i).Text = ""
            kehaine2_Text(i).Enabled = False
            kehaine2_Text(i).Text = ""
            kai2_Text(i).Enabled = False
            kai2_Text(i).Text = ""
        Next i
        For i = 0 To 1
            mgnMaturityCd2_Option(i).Enabled = False
        Next i
        ' After being disabled, each option group gets a fixed default: option 0 here and for the
        ' order kind, option 1 for the account.
        mgnMaturityCd2_Option(0).Checked = True
        orderValue2_Text.Enabled = False
        orderValue2_Text.Text = ""
        For i = 0 To 1
            marketOrderKbn2_Option(i).Enabled = False
        Next i
        marketOrderKbn2_Option(0).Checked = True
        marketOrderPrice2_Text.Enabled = False
        marketOrderPrice2_Text.Text = ""
        execCondCd2_Combo.Enabled = False
        ' execCondCd2_Combo must contain at least one item for index 0 to be valid.
        execCondCd2_Combo.SelectedIndex = 0
        For i = 0 To 1
            accountCd2_Option(i).Enabled = False
        Next i
        accountCd2_Option(1).Checked = True
        accountCd2_Option(1).Text = "特定"
        refresh2_Command.Enabled = False
        oder2_Command.Enabled = False
        If TickDataSimulationLogin Then
        Else
        End If
        meigaramei2.Text = ""
        tangen2_Label.Text = ""
        nehaba2_Label.Text = ""
        deal2_Frame.Text = "売買条件"
        _marketOrderKbn2_Option_0.Text = "指し値"
        _marketOrderKbn2_Option_0.ForeColor = System.Drawing.Color.Black
        wmarketOrderPrice2_Text.Visible = False
        wmarketOrderPrice2_Text.Text = ""
        ' This clears the same WLimitOption that the new-order reset clears.
        WLimitOption = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Also empties the search code box before the full panel reset. Calling
    ''' new_order_deal_enablefalse directly keeps the search text.
    ''' </summary>
    Private Sub new_order_deal_init()
        meigara_search_code_Text.Text = ""
        new_order_deal_enablefalse()
    End Sub

    ''' <summary>
    ''' Runs in a fixed order: reset the controls, select the first account entry (the combo must
    ''' not be empty), then run position_order_deal_visiblefalse.
    ''' </summary>
    Private Sub position_order_deal_init()
        position_order_deal_enablefalse()
        accountCd2_Combo.SelectedIndex = 0
        position_order_deal_visiblefalse()
    End Sub

    ''' <summary>
    ''' Finds the select named marketCd and reads up to five following lines as its options. It
    ''' returns the selected option's value (1, 2, 5 or 9) and fills MarketCd with a comma list of
    ''' every recognised option.
    ''' </summary>
    Private Function fncGetMarketCd(ByRef inputdata As String, ByRef MarketCd As String) As Short
        Dim Mc_rc As Short
        Dim Mc_value(10000) As String
        Dim Mc_value_1(1000) As String
        Dim Mc_value_2(1000) As String
        Dim Mc_rtn As Short
        Dim Mc_cnt As Short
        Dim Mc_end As Integer
        Dim Mc_mid As Integer
        Dim Mc_top As Short
        Mc_rc = 0
        MarketCd = ""
        ' The loops read token's output from index 1 up to the count it returns, here Mc_top.
        Call token(inputdata, vbLf, Mc_value, Mc_top)
        For Mc_mid = 1 To Mc_top
            ' Each line is cut at ">" and its first piece is cut at "<". For a line such as
            ' <select name="marketCd"> the second piece is the tag text without brackets, and that
            ' is what the prefix test compares.
            Call token(Mc_value(Mc_mid), ">", Mc_value_1, Mc_rtn)
            Call token(Mc_value_1(1), "<", Mc_value_2, Mc_cnt)
            If Mid(Mc_value_2(2), 1, 22) = "select name=""marketCd""" Then
                ' The select is not followed by Exit For, so a later select with the same name
                ' would append its options to the same list.
                For Mc_end = Mc_mid + 1 To Mc_mid + 5

                    Call token(Mc_value(Mc_end), ">", Mc_value_1, Mc_rtn)
                    Call token(Mc_value_1(1), "<", Mc_value_2, Mc_cnt)
                    ' Only exact lowercase markup with selected="selected" counts as selected, and
                    ' values other than 1, 2, 5 and 9 are ignored by both tests.
                    If Mc_value_2(2) = "option value=""1"" selected=""selected""" Then
                        Mc_rc = 1
                    ElseIf Mc_value_2(2) = "option value=""2"" selected=""selected""" Then
                        Mc_rc = 2
                    ElseIf Mc_value_2(2) = "option value=""5"" selected=""selected""" Then
                        Mc_rc = 5
                    ElseIf Mc_value_2(2) = "option value=""9"" selected=""selected""" Then
                        Mc_rc = 9
                    Else
                    End If

                    ' The 16-character prefix is exactly option value="1", so a selected option is
                    ' listed too. Example: options 1, 2 (selected) and 5 give a return of 2 and
                    ' MarketCd "1,2,5".
                    If Mid(Mc_value_2(2), 1, 16) = "option value=""1""" Then
                        If MarketCd = "" Then
                            MarketCd = "1"
                        Else
                            MarketCd = MarketCd + ",1"
                        End If
                    ElseIf Mid(Mc_value_2(2), 1, 16) = "option value=""2""" Then
                        If MarketCd = "" Then
                            MarketCd = "2"
                        Else
                            MarketCd = MarketCd + ",2"
                        End If
                    ElseIf Mid(Mc_value_2(2), 1, 16) = "option value=""5""" Then
                        If MarketCd = "" Then
                            MarketCd = "5"
                        Else
                            MarketCd = MarketCd + ",5"
                        End If
                    ElseIf Mid(Mc_value_2(2), 1, 16) = "option value=""9""" Then
                        If MarketCd = "" Then
                            MarketCd = "9"
                        Else
                            MarketCd = MarketCd + ",9"
                        End If
                    Else
                    End If
                Next Mc_end
            Else
            End If

        Next Mc_mid
        ' Returns 0 when no select or no selected option is found. MarketCd stays "" when the
        ' select is absent.
        fncGetMarketCd = Mc_rc
    End Function

    ''' <summary>
    ''' Finds the first line holding a td tag with class text containing c2_h and reads a code from
    ''' the eighth line after it. The existing notes below list what the codes mean. Returns "" when
    ''' no line matches.
    ''' </summary>
    Private Function fncGetTradeType3(ByRef inputdata As String) As String
        Dim ClTrdTyp3_rc As String
        Dim ClTrdTyp3_top As Short
        Dim ClTrdTyp3_value(10000) As String
        Dim ClTrdTyp3_value_1(1000) As String
        Dim ClTrdTyp3_value_2(10) As String
        Dim ClTrdTyp3_end As Short
        Dim ClTrdTyp3_cnt As Short
        Dim ClTrdTyp3_sta As Short
        Dim ClTrdTyp3_res As System.Text.RegularExpressions.Match
        ClTrdTyp3_rc = ""

        Call token(inputdata, vbLf, ClTrdTyp3_value, ClTrdTyp3_top)
        For ClTrdTyp3_sta = 1 To ClTrdTyp3_top
            ClTrdTyp3_res = System.Text.RegularExpressions.Regex.Match(ClTrdTyp3_value(ClTrdTyp3_sta), ".*<td class.*c2_h.*", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If ClTrdTyp3_res.Success Then
                ' The second ">" piece is the text after the first tag, and its part before "<" is
                ' the code. Example: <td>8</td> splits into "<td", "8</td" and "", which gives
                ' "8".
                Call token(ClTrdTyp3_value(ClTrdTyp3_sta + 8), ">", ClTrdTyp3_value_1, ClTrdTyp3_end)
                Call token(ClTrdTyp3_value_1(2), "<", ClTrdTyp3_value_2, ClTrdTyp3_cnt)
                'ClTrdTyp3_value_2(1) = "1"のときは現物
                'ClTrdTyp3_value_2(1) = "2"のときは新規信用売
                'ClTrdTyp3_value_2(1) = "8"のときは新規信用買
                ClTrdTyp3_rc = ClTrdTyp3_value_2(1)
                Exit For
            End If
        Next ClTrdTyp3_sta

        fncGetTradeType3 = ClTrdTyp3_rc
    End Function

    ''' <summary>
    ''' Finds the first "txt-code" on the page, skips past the next two "&gt;" characters and
    ''' captures the text up to the following "&lt;". Singleline lets the match span lines. Example:
    ''' &lt;span class="txt-code"&gt;1234&lt;/span&gt; ABC&lt; captures " ABC".
    ''' </summary>
    Private Function fncGetDscrNm3(ByRef inputdata As String) As String
        Dim GDsNm3_rc As String
        Dim GDsNm3_exp As String = "txt-code.*?>.*?>(?<meigaraname>.*?)<"
        Dim GDsNm3_reg As New System.Text.RegularExpressions.Regex(GDsNm3_exp, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim GDsNm3_res As System.Text.RegularExpressions.Match

        GDsNm3_res = GDsNm3_reg.Match(inputdata)

        GDsNm3_rc = ""
        If GDsNm3_res.Success Then
            Dim GDsNm3_vl As String
            GDsNm3_vl = GDsNm3_res.Groups("meigaraname").Value
            ' The captured text goes through fncchardel five times, once each for a half-width
            ' space, a full-width space, a tab, CRLF and LF.
            GDsNm3_rc = fncchardel(GDsNm3_vl, " ")
            GDsNm3_rc = fncchardel(GDsNm3_rc, "　")
            GDsNm3_rc = fncchardel(GDsNm3_rc, vbTab)
            GDsNm3_rc = fncchardel(GDsNm3_rc, vbCrLf)
            GDsNm3_rc = fncchardel(GDsNm3_rc, vbLf)
        Else
        End If

        fncGetDscrNm3 = GDsNm3_rc
    End Function

    ''' <summary>
    ''' Turns HTML into plain text line by line. For each line, it keeps the text before the "&lt;"
    ''' in every "&gt;"-piece, which is the content between tags, and joins the pieces.
    ''' </summary>
    Private Function fncFromHtmlToText(ByRef inputdata As String) As String
        Dim Cp1_value(100000) As String
        Dim Cp1_value_2(1000) As String
        Dim Cp1_value_3(1000) As String
        Dim Cp1_value_4(1000) As String
        Dim Cp1_rc As String
        Dim Cp1_value_1 As String
        Dim Cp1_work As String
        Dim Cp1_mid2 As Short
        Dim Cp1_mid3 As Short
        Dim Cp1_end As Short
        Dim Cp1_sta As Short
        Dim Cp1_mid As Short
        Dim Cp1_cnt3 As Short
        Dim Cp1_cnt4 As Short

        Cp1_rc = ""
        ' This array allows up to 100000 lines, ten times the other parsers' limit.
        Call token(inputdata, vbLf, Cp1_value, Cp1_end)
        For Cp1_sta = 1 To Cp1_end
            Cp1_value_1 = ""
            Call token(Cp1_value(Cp1_sta), ">", Cp1_value_2, Cp1_mid)
            For Cp1_mid2 = 1 To Cp1_mid
                Call token(Cp1_value_2(Cp1_mid2), "<", Cp1_value_3, Cp1_cnt3)
                ' Each text run goes through spacealldel and a tab pass. It is then split on "&"
                ' so entity fragments can be handled separately.
                Call token(fncchardel(spacealldel(Cp1_value_3(1)), vbTab), "&", Cp1_value_4, Cp1_cnt4)
                Cp1_work = ""
                For Cp1_mid3 = 1 To Cp1_cnt4
                    ' A fragment starting with "nbsp;" loses those five characters, and a bare
                    ' "nbsp;" adds nothing. Example: <td>12&nbsp;300</td> gives the fragments "12"
                    ' and "nbsp;300", which produce "12300". Other fragments are kept as they are,
                    ' without their "&".
                    If Mid(Cp1_value_4(Cp1_mid3), 1, 5) = "nbsp;" Then
                        If Len(Cp1_value_4(Cp1_mid3)) > 5 Then
                            Cp1_work = Cp1_work + Mid(Cp1_value_4(Cp1_mid3), 6, Len(Cp1_value_4(Cp1_mid3)) - 5)
                        Else
                        End If
                    Else
                        Cp1_work = Cp1_work + Cp1_value_4(Cp1_mid3)
                    End If
                Next Cp1_mid3
                Cp1_value_1 = Cp1_value_1 + Cp1_work
            Next Cp1_mid2

            ' Lines that produce no text are dropped. The rest are joined with vbNewLine, and the
            ' result ends with a trailing newline.
            If Cp1_value_1 = "" Then
            Else
                Cp1_rc = Cp1_rc & Cp1_value_1 & vbNewLine
            End If
        Next Cp1_sta

        fncFromHtmlToText = Cp1_rc
    End Function

    Private Function fncGetDscrCd4(ByRef inputdata As String) As String
        Dim GDsCd4_rc As String
        Dim GDsCd4_res As System.Text.RegularExpressions.Match
        Dim GDsCd4_value(10000) As String
        Dim GDsCd4_sta As Short
        Dim GDsCd4_end As Short

        GDsCd4_rc = ""
        Call token(inputdata, vbLf, GDsCd4_value, GDsCd4_end)

        For GDsCd4_sta = 1 To GDsCd4_end
            ' The greedy .* makes the last StockCode= followed by four digits on the line win, and
            ' exactly four digits are taken. Example:
            ' /TradeTool/StockDetail?StockCode=1234&Market=1 gives "1234". Only the first matching
            ' line is used.
            GDsCd4_res = System.Text.RegularExpressions.Regex.Match(GDsCd4_value(GDsCd4_sta), ".*/TradeTool/StockDetail.*StockCode=(\d\d\d\d)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If GDsCd4_res.Success Then
                GDsCd4_rc = GDsCd4_res.Result("$1")
                Exit For
            End If
        Next GDsCd4_sta

        fncGetDscrCd4 = GDsCd4_rc
    End Function

    ''' <summary>
    ''' Uses the same line walk as fncGetDscrCd4 but takes the single digit after Market=. The
    ''' example there gives "1". Returns "" when no line matches.
    ''' </summary>
    Private Function fncGetDscrMt4(ByRef inputdata As String) As String
        Dim GDsMt4_rc As String
        Dim GDsMt4_res As System.Text.RegularExpressions.Match
        Dim GDsMt4_value(10000) As String
        Dim GDsMt4_sta As Short
        Dim GDsMt4_end As Short

        GDsMt4_rc = ""
        Call token(inputdata, vbLf, GDsMt4_value, GDsMt4_end)

        For GDsMt4_sta = 1 To GDsMt4_end
            GDsMt4_res = System.Text.RegularExpressions.Regex.Match(GDsMt4_value(GDsMt4_sta), ".*/TradeTool/StockDetail.*Market=(\d)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If GDsMt4_res.Success Then
                GDsMt4_rc = GDsMt4_res.Result("$1")
                Exit For
            End If
        Next GDsMt4_sta

        fncGetDscrMt4 = GDsMt4_rc
    End Function

    ''' <summary>
    ''' Finds the first line whose third "&gt;"-piece is exactly &lt;FONT size="+2" and takes the
    ''' text of the fourth piece up to its "&lt;". The whole page goes through a tab pass before
    ''' splitting, so the piece positions are counted on that result.
    ''' </summary>
    Private Function fncGetDscrNm(ByRef inputdata As String) As String
        Dim GDsNm_value(10000) As String
        Dim GDsNm_value_1(1000) As String
        Dim GDsNm_value_2(1000) As String
        Dim GDsNm_end As Short
        Dim GDsNm_sta As Short
        Dim GDsNm_top As Short
        Dim GDsNm_top2 As Short
        Dim GDsNmall As String

        fncGetDscrNm = ""
        GDsNmall = fncchardel(inputdata, vbTab)
        Call token(GDsNmall, vbLf, GDsNm_value, GDsNm_end)

        For GDsNm_sta = 1 To GDsNm_end
            Call token(GDsNm_value(GDsNm_sta), ">", GDsNm_value_1, GDsNm_top)
            If GDsNm_value_1(3) = "<FONT size=""+2""" Then
                Call token(GDsNm_value_1(4), "<", GDsNm_value_2, GDsNm_top2)
                ' After passes for "（", "株" and "）", Mid keeps at most the first eight characters.
                ' Returns "" when no line matches.
                fncGetDscrNm = fncchardel(GDsNm_value_2(1), "（")
                fncGetDscrNm = fncchardel(fncGetDscrNm, "株")
                fncGetDscrNm = Mid(fncchardel(fncGetDscrNm, "）"), 1, 8)

                Exit For
            End If
        Next GDsNm_sta
    End Function

    ''' <summary>
    ''' Works like fncGetMarketCd but looks for the uppercase SELECT named marketCDInfo and
    ''' uppercase OPTION tags. The tab pass runs before the page is split into lines, so that
    ''' indented lines are tested.
    ''' </summary>
    Private Function fncGetMarketCd2(ByRef inputdata As String, ByRef MarketCd2 As String) As Short
        Dim Mc2_rc As Short               '=1~9
        Dim Mc2_value(10000) As String
        Dim Mc2_value_1(1000) As String
        Dim Mc2_value_2(1000) As String
        Dim Mc2_rtn As Short
        Dim Mc2_cnt As Short
        Dim Mc2_end As Integer
        Dim Mc2_mid As Integer
        Dim Mc2_top As Short

        Mc2_rc = 0
        MarketCd2 = ""
        Call token(fncchardel(inputdata, vbTab), vbLf, Mc2_value, Mc2_top) '取引市場の設定部切出し
        For Mc2_mid = 1 To Mc2_top
            Call token(Mc2_value(Mc2_mid), ">", Mc2_value_1, Mc2_rtn)
            Call token(Mc2_value_1(1), "<", Mc2_value_2, Mc2_cnt)
            ' The 26-character prefix is exactly SELECT name="marketCDInfo".
            If Mid(Mc2_value_2(2), 1, 26) = "SELECT name=""marketCDInfo""" Then
                For Mc2_end = Mc2_mid + 1 To Mc2_mid + 5
                    Call token(Mc2_value(Mc2_end), ">", Mc2_value_1, Mc2_rtn)
                    Call token(Mc2_value_1(1), "<", Mc2_value_2, Mc2_cnt)
                    ' Both selected="selected" and a bare selected mark the chosen option.
                    ' Example: OPTION value="5" selected returns 5.
                    If Mc2_value_2(2) = "OPTION value=""1"" selected=""selected""" Or Mc2_value_2(2) = "OPTION value=""1"" selected" Then
                        Mc2_rc = 1
                    ElseIf Mc2_value_2(2) = "OPTION value=""2"" selected=""selected""" Or Mc2_value_2(2) = "OPTION value=""2"" selected" Then
                        Mc2_rc = 2
                    ElseIf Mc2_value_2(2) = "OPTION value=""5"" selected=""selected""" Or Mc2_value_2(2) = "OPTION value=""5"" selected" Then
                        Mc2_rc = 5
                    ElseIf Mc2_value_2(2) = "OPTION value=""9"" selected=""selected""" Or Mc2_value_2(2) = "OPTION value=""9"" selected" Then
                        Mc2_rc = 9
                    Else
                    End If

                    ' As in fncGetMarketCd, every recognised option is appended whether selected
                    ' or not. Example: 1, 2 and 9 give "1,2,9".
                    If Mid(Mc2_value_2(2), 1, 16) = "OPTION value=""1""" Then
                        If MarketCd2 = "" Then
                            MarketCd2 = "1"
                        Else
                            MarketCd2 = MarketCd2 + ",1"
                        End If
                    ElseIf Mid(Mc2_value_2(2), 1, 16) = "OPTION value=""2""" Then
                        If MarketCd2 = "" Then
                            MarketCd2 = "2"
                        Else
                            MarketCd2 = MarketCd2 + ",2"
                        End If
                    ElseIf Mid(Mc2_value_2(2), 1, 16) = "OPTION value=""5""" Then
                        If MarketCd2 = "" Then
                            MarketCd2 = "5"
                        Else
                            MarketCd2 = MarketCd2 + ",5"
                        End If
                    ElseIf Mid(Mc2_value_2(2), 1, 16) = "OPTION value=""9""" Then
                        If MarketCd2 = "" Then
                            MarketCd2 = "9"
                        Else
                            MarketCd2 = MarketCd2 + ",9"
                        End If
                    Else
                    End If
                Next Mc2_end
            Else
            End If
        Next Mc2_mid
        fncGetMarketCd2 = Mc2_rc
    End Function

    ''' <summary>
    ''' Reads the exchange_code select and returns the selected exchange code, TKY, NGY, NDJ or OTC,
    ''' as a string. It fills MarketCd3 with every recognised code.
    ''' </summary>
    Private Function fncGetMarketCd3(ByRef inputdata As String, ByRef MarketCd3 As String) As String
        Dim Mc3_rc As String
        Dim Mc3_value(10000) As String
        Dim Mc3_value_1(1000) As String
        Dim Mc3_value_2(1000) As String
        Dim Mc3_end As Integer
        Dim Mc3_mid As Integer
        Dim Mc3_top As Short
        Dim Mc3_cnt1 As Short
        Dim Mc3_cnt2 As Short

        Mc3_rc = ""
        MarketCd3 = ""
        Call token(inputdata, vbLf, Mc3_value, Mc3_top)
        For Mc3_mid = 1 To Mc3_top
            Call token(Mc3_value(Mc3_mid), ">", Mc3_value_1, Mc3_cnt1)
            Call token(Mc3_value_1(1), "<", Mc3_value_2, Mc3_cnt2)
            ' Both capitalisations of the select tag are accepted. The options must all sit on the
            ' single line after it.
            If Mid(Mc3_value_2(2), 1, 27) = "SELECT name=""exchange_code""" Or Mid(Mc3_value_2(2), 1, 27) = "select name=""exchange_code""" Then
                ' That line is cut at every ">" and each piece is cut at "<", so each option tag
                ' is tested in turn. Only lowercase option tags with a bare selected are
                ' recognised as selected.
                Call token(Mc3_value(Mc3_mid + 1), ">", Mc3_value_1, Mc3_cnt1)
                For Mc3_end = 1 To Mc3_cnt1
                    Call token(Mc3_value_1(Mc3_end), "<", Mc3_value_2, Mc3_cnt2)
                    If Mc3_value_2(2) = "option value=""TKY"" selected" Then
                        Mc3_rc = "TKY"
                    ElseIf Mc3_value_2(2) = "option value=""NGY"" selected" Then
                        Mc3_rc = "NGY"
                    ElseIf Mc3_value_2(2) = "option value=""NDJ"" selected" Then
                        Mc3_rc = "NDJ"
                    ElseIf Mc3_value_2(2) = "option value=""OTC"" selected" Then
                        Mc3_rc = "OTC"
                    Else
                    End If

                    ' The four checks are separate Ifs on an 18-character prefix such as option
                    ' value="TKY". Example: TKY then NGY (selected) returns "NGY" with MarketCd3
                    ' "TKY,NGY".
                    If Mid(Mc3_value_2(2), 1, 18) = "option value=""TKY""" Then
                        If MarketCd3 = "" Then
                            MarketCd3 = "TKY"
                        Else
                            MarketCd3 = MarketCd3 + ",TKY"
                        End If
                    Else
                    End If
                    If Mid(Mc3_value_2(2), 1, 18) = "option value=""NGY""" Then
                        If MarketCd3 = "" Then
                            MarketCd3 = "NGY"
                        Else
                            MarketCd3 = MarketCd3 + ",NGY"
                        End If
                    Else
                    End If
                    If Mid(Mc3_value_2(2), 1, 18) = "option value=""NDJ""" Then
                        If MarketCd3 = "" Then
                            MarketCd3 = "NDJ"
                        Else
                            MarketCd3 = MarketCd3 + ",NDJ"
                        End If
                    Else
                    End If
                    If Mid(Mc3_value_2(2), 1, 18) = "option value=""OTC""" Then
                        If MarketCd3 = "" Then
                            MarketCd3 = "OTC"
                        Else
                            MarketCd3 = MarketCd3 + ",OTC"
                        End If
                    Else
                    End If
                Next Mc3_end
                ' When the select is found but no code is selected or listed, both values default
                ' to TKY. When there is no select at all, both stay "".
                If Mc3_rc = "" Then Mc3_rc = "TKY"
                If MarketCd3 = "" Then MarketCd3 = "TKY"
                Exit For
            End If
        Next Mc3_mid
        fncGetMarketCd3 = Mc3_rc
    End Function

    ''' <summary>
    ''' Like fncGetDscrCd4 but without the StockDetail path, so the first line with StockCode=
    ''' followed by four digits anywhere wins. The last such code on that line is taken.
    ''' </summary>
    Private Function fncGetStockCode4(ByRef inputdata As String) As String
        Dim GSkCd4_rc As String
        Dim GSkCd4_res As System.Text.RegularExpressions.Match
        Dim GSkCd4_value(10000) As String
        Dim GSkCd4_sta As Short
        Dim GSkCd4_end As Short

        GSkCd4_rc = ""
        Call token(inputdata, vbLf, GSkCd4_value, GSkCd4_end)

        For GSkCd4_sta = 1 To GSkCd4_end
            GSkCd4_res = System.Text.RegularExpressions.Regex.Match(GSkCd4_value(GSkCd4_sta), ".*StockCode=(\d\d\d\d)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If GSkCd4_res.Success Then
                GSkCd4_rc = GSkCd4_res.Result("$1")
                Exit For
            End If
        Next GSkCd4_sta

        fncGetStockCode4 = GSkCd4_rc
    End Function

    ''' <summary>
    ''' Returns True as soon as any line holds INPUT TYPE, then PASSWORD, then SsLogonPassword, in
    ''' that order and ignoring case. That is a password input with this name. Returns False
    ''' otherwise, including for empty input.
    ''' </summary>
    Private Function fncTimeOutLogoutCheck4(ByRef inputdata As String) As Boolean
        Dim TOLgtCck4_rc As Boolean
        Dim TOLgtCck4_res As System.Text.RegularExpressions.Match
        Dim TOLgtCck4_value(10000) As String
        Dim TOLgtCck4_sta As Short
        Dim TOLgtCck4_end As Short

        TOLgtCck4_rc = False
        Call token(inputdata, vbLf, TOLgtCck4_value, TOLgtCck4_end)

        For TOLgtCck4_sta = 1 To TOLgtCck4_end
            TOLgtCck4_res = System.Text.RegularExpressions.Regex.Match(TOLgtCck4_value(TOLgtCck4_sta), ".*<INPUT TYPE.*PASSWORD.*SsLogonPassword", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If TOLgtCck4_res.Success Then
                TOLgtCck4_rc = True
                Exit For
            End If
        Next TOLgtCck4_sta

        fncTimeOutLogoutCheck4 = TOLgtCck4_rc
    End Function

    Private Function fncGetNFutureMonth4(ByRef inputdata As String) As String
        Dim GNFtMt4_rc As String
        Dim GNFtMt4_res As System.Text.RegularExpressions.Match
        Dim GNFtMt4_value(10000) As String
        Dim GNFtMt4_sta As Short
        Dim GNFtMt4_end As Short

        GNFtMt4_rc = ""
        Call token(inputdata, vbLf, GNFtMt4_value, GNFtMt4_end)

        For GNFtMt4_sta = 1 To GNFtMt4_end
            ' On each line a two-digit Month= value closing the href quote is tried first, then a
            ' one-digit value. The first line that matches either pattern supplies the result, and
            ' "" is returned if none does.
            GNFtMt4_res = System.Text.RegularExpressions.Regex.Match(GNFtMt4_value(GNFtMt4_sta), ".*<a href=.*Month=(\d\d)"">.*[ボード]", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If GNFtMt4_res.Success Then
                GNFtMt4_rc = GNFtMt4_res.Result("$1")
                Exit For
            End If
            GNFtMt4_res = System.Text.RegularExpressions.Regex.Match(GNFtMt4_value(GNFtMt4_sta), ".*<a href=.*Month=(\d)"">.*[ボード]", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If GNFtMt4_res.Success Then
                GNFtMt4_rc = GNFtMt4_res.Result("$1")
                Exit For
            End If
        Next GNFtMt4_sta

        fncGetNFutureMonth4 = GNFtMt4_rc
    End Function

    Private Function fncGetNFutureLastDay4(ByRef inputdata As String) As String
        Dim GNFtLtD4_rc As String
        ' The lazy prefix matches nothing, so the group captures everything after the label and
        ' its space up to the first ")". Singleline lets this span lines. Returns "" when the
        ' label is absent.
        Dim GNFtLtD4_exp As String = "最終売買日 .*?(?<lastday>.*?)\)"
        Dim GNFtLtD4_reg As New System.Text.RegularExpressions.Regex(GNFtLtD4_exp, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
        Dim GNFtLtD4_res As System.Text.RegularExpressions.Match

        GNFtLtD4_res = GNFtLtD4_reg.Match(inputdata)

        GNFtLtD4_rc = ""
        If GNFtLtD4_res.Success Then
            Dim GDsNm3_vl As String
            GDsNm3_vl = GNFtLtD4_res.Groups("lastday").Value
            GNFtLtD4_rc = GDsNm3_vl
        Else
        End If

        fncGetNFutureLastDay4 = GNFtLtD4_rc
    End Function

    ''' <summary>
    ''' Walks the futures rows of a page and returns the URL of the first or second contract that
    ''' has the product code for meigaracode and an acceptable month. Futures_Option decides which
    ''' one. Returns "" and leaves FtNewMonth4 unchanged when too few rows qualify.
    ''' </summary>
    Private Function fncGetNFutureHttp4(ByRef inputdata As String, ByRef meigaracode As String) As String
        Dim GNFtHt4_rc As Short, GNFtHt4_end As Short
        Dim GNFtHt4_exp As String, GNFtHt4_res As System.Text.RegularExpressions.Match
        Dim GNFtHt4_value(10000) As String, GNFtHt4_reg As System.Text.RegularExpressions.Regex
        Dim cccc As Boolean
        fncGetNFutureHttp4 = ""
        ' Login4mobile chooses the pattern. One expects a month cell with SIZE=2 and a link
        ' followed by an image alt. The other expects a td of class "s b2" and a single-quoted
        ' href before the link text.
        If Login4mobile Then
            GNFtHt4_exp = "<td bgcolor="""" align=""center"" nowrap>.*?SIZE=2>(?<yyyymm>.*?)月.*?a href=""(?<url>.*?)"">.*?<img.*?alt=""先物新規建玉"
            GNFtHt4_reg = New System.Text.RegularExpressions.Regex(GNFtHt4_exp, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            GNFtHt4_res = GNFtHt4_reg.Match(inputdata)
        Else
            GNFtHt4_exp = "<td class=""s b2"" align=""center"">(?<yyyymm>.*?)月.*?href='(?<url>.*?)'>新規"
            GNFtHt4_reg = New System.Text.RegularExpressions.Regex(GNFtHt4_exp, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)
            GNFtHt4_res = GNFtHt4_reg.Match(inputdata)
        End If
        ' GNFtHt4_end counts the qualifying rows seen so far, in page order.
        GNFtHt4_end = 0
        Do While GNFtHt4_res.Success
            Dim GNFtHt4_rsurl As String, GNFtHt4_rsyymm_check As String
            GNFtHt4_rsurl = GNFtHt4_res.Groups("url").Value
            If Login4mobile Then
            Else
            End If
            ' The month text loses CR, LF, tab and space through nested fncchardel calls, and
            ' IsDate must accept the result.
            GNFtHt4_rsyymm_check = fncchardel(fncchardel(fncchardel(fncchardel(GNFtHt4_res.Groups("yyyymm").Value, vbCr), vbLf), vbTab), " ")
            ' With MonthlyContractMonth every parseable month qualifies. Otherwise only months
            ' divisible by 3 qualify, so 3, 6, 9 and 12 pass and 2 fails.
            If MonthlyContractMonth Then
                cccc = IsDate(GNFtHt4_rsyymm_check)
            Else
                If IsDate(GNFtHt4_rsyymm_check) Then
                    If CShort(Format(CDate(GNFtHt4_rsyymm_check), "MM")) Mod 3 = 0 Then '==0のときは満期月
                        cccc = True
                    Else
                        cccc = False
                    End If
                Else
                    cccc = False
                End If
            End If
            ' The URL is split on "=". Characters 6 to 9 of the second piece must equal the code
            ' mapped from meigaracode below.
            Call token(GNFtHt4_rsurl, "=", GNFtHt4_value, GNFtHt4_rc)
            ' A meigaracode not in this list never raises the counter, so the function returns "".
            If meigaracode = "1006" And cccc Then '東糖　
                If Mid(GNFtHt4_value(2), 6, 4) = "0018" Then
                    GNFtHt4_end = GNFtHt4_end + 1
                Else
                End If
            ElseIf meigaracode = "1005" And cccc Then '白金
                If Mid(GNFtHt4_value(2), 6, 4) = "0019" Then
                    GNFtHt4_end = GNFtHt4_end + 1
                Else
                End If
            ElseIf meigaracode = "1007" And cccc Then 'ovx
                If Mid(GNFtHt4_value(2), 6, 4) = "0005" Then
                    GNFtHt4_end = GNFtHt4_end + 1
                Else
                End If
            ElseIf meigaracode = "1008" And cccc Then 'ovn
                If Mid(GNFtHt4_value(2), 6, 4) = "0006" Then
                    GNFtHt4_end = GNFtHt4_end + 1
                Else
                End If
            ElseIf meigaracode = "1009" And cccc Then '日経225miniが0011
                If Mid(GNFtHt4_value(2), 6, 4) = "0011" Then
                    GNFtHt4_end = GNFtHt4_end + 1
                Else
                End If
            End If
            ' Example: in quarterly mode with rows for months 2, 3 and 6 and matching codes, month
            ' 2 is skipped, 3 counts as 1 and 6 as 2. With Futures_Option(1) checked, the URL of
            ' the month 6 row is returned.
            If Futures_Option(0).Checked And GNFtHt4_end = 1 Then   '月決1回目新規建玉のとき
                fncGetNFutureHttp4 = GNFtHt4_rsurl
                ' FtNewMonth4 receives the chosen month as two digits, for example "06", and is
                ' written only when a URL is returned.
                FtNewMonth4 = Format(CDate(GNFtHt4_rsyymm_check), "MM")
                Exit Do
            ElseIf Futures_Option(1).Checked And GNFtHt4_end = 2 Then   '月決2回目新規建玉のとき
                fncGetNFutureHttp4 = GNFtHt4_rsurl
                FtNewMonth4 = Format(CDate(GNFtHt4_rsyymm_check), "MM")
                Exit Do
            End If
            GNFtHt4_res = GNFtHt4_res.NextMatch()
        Loop
    End Function
End Class
