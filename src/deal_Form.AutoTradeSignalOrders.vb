Option Strict Off
Option Explicit On

Imports AxMSFlexGridLib
Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	
    ''' <summary>
    ''' Fills the order form from the incoming autodealdata request and returns True only when a
    ''' form was set up. OderType 0 goes to the new-order tab. OderType 1 with MsgId 1 or 2 finds a
    ''' held position and opens its closing form. OderType 1 with MsgId 3 fills the closing tab
    ''' without a position lookup. OderType 2 only selects the cancel tab. Each failure writes an
    ''' error message and a trace and leaves the result False.
    ''' </summary>
    Private Function fncMailslotStockDealShow() As Boolean
        ' token fills token_data from a unit label's text, with a space as separator. Element 1 is
        ' then read as the unit size in several places below.
        Dim token_data(10) As String
        Dim tokenindex As Short
        Dim ii As Short
        Dim meigaraindex As Short
        Dim Myzaimutanika As Single
        Dim zaimutanikabux As Single
        Dim mindivisionordervalue As Integer
        ' divisionordervalue is sized once the position count is known. Entry ii holds the share
        ' count of position ii when that position can cover the whole request, and stays 0
        ' otherwise.
        Dim divisionordervalue() As Integer

        ' OneTick is the price step used later to build the second limit price. Stock codes 1005
        ' to 1009 get a fixed step; every other code gets a step from the band its TickPrice falls
        ' in.
        If autodealdata.DscrCd = 1005 Then
            OneTick = 5
        ElseIf autodealdata.DscrCd = 1006 Then
            OneTick = 10
        ElseIf autodealdata.DscrCd = 1007 Then
            OneTick = 0.5
        ElseIf autodealdata.DscrCd = 1008 Then
            OneTick = 0.5
        ElseIf autodealdata.DscrCd = 1009 Then
            OneTick = 0.5
        Else
            ' Each band includes its upper bound. TickPrice 3000 gives a step of 1 and 3001 to
            ' 5000 gives 5, so 4500 gives 5 and 45000 gives 50.
            If autodealdata.TickPrice <= 3000 Then
                OneTick = 1
            ElseIf autodealdata.TickPrice <= 5000 Then
                OneTick = 5
            ElseIf autodealdata.TickPrice <= 30000 Then
                OneTick = 10
            ElseIf autodealdata.TickPrice <= 50000 Then
                OneTick = 50
            ElseIf autodealdata.TickPrice <= 300000 Then
                OneTick = 100
            ElseIf autodealdata.TickPrice <= 500000 Then
                OneTick = 500
            ElseIf autodealdata.TickPrice <= 3000000 Then
                OneTick = 1000
            ElseIf autodealdata.TickPrice <= 5000000 Then
                OneTick = 5000
            ElseIf autodealdata.TickPrice <= 30000000 Then
                OneTick = 10000
            ElseIf autodealdata.TickPrice <= 50000000 Then
                ' The last test catches every price above 50000000, which gets a step of 100000.
                OneTick = 50000
            ElseIf autodealdata.TickPrice > 50000000 Then
                OneTick = 100000
            End If
        End If

        ' The result starts False and is set True only at the success point of each branch, so
        ' every early Exit Function returns False.
        fncMailslotStockDealShow = False
        ' buttanbetu = True marks the request as unusable. The causes are an unsupported deal
        ' type, a deal type not allowed for this stock code, or, in the live closing path, no
        ' position to close.
        Dim buttanbetu As Boolean = False

        ' For codes 1005 and 1006, deal types are folded onto 6 and 7: 0, 2 and 6 become 6, and 1,
        ' 3 and 7 become 7. Later checks therefore only see 6 or 7 for these codes, and any other
        ' type is rejected.
        If autodealdata.DscrCd = 1006 Or autodealdata.DscrCd = 1005 Then
            ' And binds tighter than Or, so this reads as (company 1 with Login1mobile) or company
            ' 2, 3 or 4, or a tick-data simulation login. Any other login rejects the request for
            ' these codes.
            If calvafencompanyid = 1 And Login1mobile Or calvafencompanyid = 2 Or calvafencompanyid = 3 Or calvafencompanyid = 4 Or TickDataSimulationLogin Then
                If autodealdata.DealType = 0 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 1 Then
                    autodealdata.DealType = 7
                ElseIf autodealdata.DealType = 2 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 3 Then
                    autodealdata.DealType = 7
                ElseIf autodealdata.DealType = 6 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 7 Then
                    autodealdata.DealType = 7
                Else
                    buttanbetu = True
                End If
            Else
                buttanbetu = True
            End If
        ElseIf autodealdata.DscrCd = 1007 Or autodealdata.DscrCd = 1008 Then
            ' Codes 1007 and 1008 use the same folding, but only for company 4 with Login4mobile,
            ' or for a simulation login. Code 1009 is not tested here and falls to the Else below.
            If calvafencompanyid = 4 And Login4mobile Or TickDataSimulationLogin Then
                If autodealdata.DealType = 0 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 1 Then
                    autodealdata.DealType = 7
                ElseIf autodealdata.DealType = 2 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 3 Then
                    autodealdata.DealType = 7
                ElseIf autodealdata.DealType = 6 Then
                    autodealdata.DealType = 6
                ElseIf autodealdata.DealType = 7 Then
                    autodealdata.DealType = 7
                Else
                    buttanbetu = True
                End If
            Else
                buttanbetu = True
            End If
        Else
            ' For all other codes, types 6 and 7 are rejected, because only the branches above
            ' accept them. Types 0 to 5 pass through unchanged.
            If autodealdata.DealType = 6 Or autodealdata.DealType = 7 Then
                buttanbetu = True
            Else
            End If
        End If


        '********************************************************************
        '                オーダ種別による処理
        '                "0"=新規注文,"1"=返済注文(取引整理),"2"=取消注文
        '********************************************************************
        If autodealdata.OderType = 0 Then
            ' New-order path. The trace text differs only by whether TickDataSimulationMode is on.
            If TickDataSimulationMode = True Then PutModuleTrace("fncMailslotStockDealShow", "新規注文シミュレーション", "オーダ種別を解析") Else PutModuleTrace("fncMailslotStockDealShow", "新規注文", "オーダ種別を解析")
            SSTab1.SelectedIndex = 0

            '取引種別
            If autodealdata.DealType = 0 Then
                ' The deal type picks the new-order option: 0 selects option 0, 2 and 3 select
                ' option 1, and 6 and 7 select option 2. Types 1, 4 and 5 are not accepted here
                ' and mark the request invalid.
                Deal_Option(0).Checked = True
            ElseIf autodealdata.DealType = 2 Then
                Deal_Option(1).Checked = True
            ElseIf autodealdata.DealType = 3 Then
                Deal_Option(1).Checked = True
            ElseIf autodealdata.DealType = 6 Then
                Deal_Option(2).Checked = True
            ElseIf autodealdata.DealType = 7 Then
                Deal_Option(2).Checked = True
            Else
                buttanbetu = True
            End If

            '銘柄コード
            meigara_search_code_Text.Text = CStr(autodealdata.DscrCd)
            ' Go on only when the deal type passed both checks above. Otherwise the invalid-type
            ' error at the end of this branch is reported.
            If buttanbetu = False Then
                ' A simulation login takes the stock name from searchmeigarax and runs no search.
                ' Otherwise the search button's click handler is called directly, as a user click
                ' would call it.
                If TickDataSimulationLogin Then
                    meigara_code.Text = CStr(autodealdata.DscrCd)
                    meigaramei.Text = searchmeigarax
                Else
                    search_Command_Click(search_Command, New System.EventArgs()) ' 銘柄検索
                End If

                ' An empty code box after the lookup is treated as an unknown stock, and the
                ' function returns False.
                If meigara_search_code_Text.Text = "" Then
                    OutPrintErrInfomation("新規注文", "銘柄コードが不正です。")
                    PutModuleTrace("fncMailslotStockDealShow", "新規注文", "銘柄コードが不正です。")
                    Exit Function
                Else
                    '信用取引 一般・制度
                    '信用期日指定
                    If autodealdata.DealType = 0 Then
                        ' Types 0, 2 and 6 select trade option 0 (the 新規買建 label), and types 3 and
                        ' 7 select option 1 (新規売建). Both are set by index.
                        tradeType_Option(0).Checked = True ' 制度信用新規買建*
                    ElseIf autodealdata.DealType = 2 Then
                        tradeType_Option(0).Checked = True ' 制度信用新規買建*
                    ElseIf autodealdata.DealType = 3 Then
                        tradeType_Option(1).Checked = True ' 制度信用新規売建*
                    ElseIf autodealdata.DealType = 6 Then
                        tradeType_Option(0).Checked = True ' 制度信用新規買建*
                    ElseIf autodealdata.DealType = 7 Then
                        tradeType_Option(1).Checked = True ' 制度信用新規売建*
                    Else
                        buttanbetu = True
                    End If

                    '市場コード
                    If autodealdata.MarketCd = 0 Or autodealdata.MarketCd = 1 Or autodealdata.MarketCd = 2 Or autodealdata.MarketCd = 3 Then
                        ' Market codes 0 to 3 index marketCd_Option directly. Code 4 or any other
                        ' value leaves the current market choice unchanged. MgnMaturityCd,
                        ' ExecCondCd, AccountCd and MarketOrderKbn below are likewise used
                        ' directly as control indexes, so they must lie within those controls'
                        ' ranges.
                        marketCd_Option(autodealdata.MarketCd).Checked = True
                    ElseIf autodealdata.MarketCd = 4 Then
                    Else

                    End If


                    '信用期日
                    mgnMaturityCd_Option(autodealdata.MgnMaturityCd).Checked = True


                    ' A simulation login takes the unit size from searchzaimutanikabux. Otherwise
                    ' it comes from element 1 of the unit label's tokens.
                    If TickDataSimulationLogin Then
                        token_data(1) = searchzaimutanikabux
                    Else
                        '単元
                        token(tangen_Label.Text, " ", token_data, tokenindex)
                    End If
                    '発注数量
                    If IsNumeric(token_data(1)) Then
                        ' The order quantity is units times unit size: OrderValue 3 with a unit of
                        ' 100 puts 300 in the box. A non-numeric unit leaves the box empty.
                        orderValue_Text.Text = autodealdata.OrderValue * token_data(1)
                    Else
                        orderValue_Text.Text = ""
                    End If

                    '執行条件
                    execCondCd_Combo.SelectedIndex = autodealdata.ExecCondCd

                    '口座区分
                    accountCd_Option(autodealdata.AccountCd).Checked = True

                    '各極指定
                    marketOrderKbn_Option(autodealdata.MarketOrderKbn).Checked = True

                    'WEB画面からのパラメータ
                    Select Case autodealdata.OrderPriceId
                        ' OrderPriceId picks a rung of the quote ladder. Ids 8 down to 1 map to
                        ' kehaine_Text(0) to (7), 0 maps to kakaku_Text(3), and -1 down to -8 map
                        ' to kehaine_Text(8) to (15). For example, 3 reads kehaine_Text(5) and -2
                        ' reads kehaine_Text(9).
                        Case 8
                            marketOrderPrice_Text.Text = kehaine_Text(0).Text
                        Case 7
                            marketOrderPrice_Text.Text = kehaine_Text(1).Text
                        Case 6
                            marketOrderPrice_Text.Text = kehaine_Text(2).Text
                        Case 5
                            marketOrderPrice_Text.Text = kehaine_Text(3).Text
                        Case 4
                            marketOrderPrice_Text.Text = kehaine_Text(4).Text
                        Case 3
                            marketOrderPrice_Text.Text = kehaine_Text(5).Text
                        Case 2
                            marketOrderPrice_Text.Text = kehaine_Text(6).Text
                        Case 1
                            marketOrderPrice_Text.Text = kehaine_Text(7).Text
                        Case 0
                            marketOrderPrice_Text.Text = kakaku_Text(3).Text
                        Case -1
                            marketOrderPrice_Text.Text = kehaine_Text(8).Text
                        Case -2
                            marketOrderPrice_Text.Text = kehaine_Text(9).Text
                        Case -3
                            marketOrderPrice_Text.Text = kehaine_Text(10).Text
                        Case -4
                            marketOrderPrice_Text.Text = kehaine_Text(11).Text
                        Case -5
                            marketOrderPrice_Text.Text = kehaine_Text(12).Text
                        Case -6
                            marketOrderPrice_Text.Text = kehaine_Text(13).Text
                        Case -7
                            marketOrderPrice_Text.Text = kehaine_Text(14).Text
                        Case -8
                            marketOrderPrice_Text.Text = kehaine_Text(15).Text
                    End Select

                    ' Ids from 9 to 99, or from -99 to -9, skip the ladder and use TickPrice
                    ' itself, but only when TickPrice is positive. Ids outside all these ranges
                    ' leave the price box unchanged.
                    If ((autodealdata.OrderPriceId <= -9 And autodealdata.OrderPriceId >= -99) Or (autodealdata.OrderPriceId >= 9 And autodealdata.OrderPriceId <= 99)) And autodealdata.TickPrice > 0 Then
                        marketOrderPrice_Text.Text = autodealdata.TickPrice
                    Else
                    End If

                    ' In a simulation login, if marketOrderKbn option 0 is checked, the chosen
                    ' price is kept and copied into kakaku_Text(3). Any other choice replaces both
                    ' with TickDataSimulationPrice.
                    If TickDataSimulationLogin Then
                        If marketOrderKbn_Option(0).Checked Then
                            kakaku_Text(3).Text = marketOrderPrice_Text.Text
                        Else
                            marketOrderPrice_Text.Text = TickDataSimulationPrice
                            kakaku_Text(3).Text = TickDataSimulationPrice
                        End If
                    Else
                    End If

                    ' A price that is still not numeric falls back to TickDataSimulationPrice when
                    ' that is positive; otherwise the box is cleared.
                    If IsNumeric(marketOrderPrice_Text.Text) = True Then
                    Else
                        If TickDataSimulationPrice > 0 Then
                            marketOrderPrice_Text.Text = TickDataSimulationPrice
                            kakaku_Text(3).Text = TickDataSimulationPrice
                        Else
                            marketOrderPrice_Text.Text = ""
                        End If
                    End If

                    ' The second limit price steps back OrderPriceId ticks from the chosen price,
                    ' then forward WLimitPriceId ticks. For example, price 1002 with OrderPriceId
                    ' 2, WLimitPriceId -1 and OneTick 1 gives 1002 - 2 - 1 = 999. With
                    ' WLimitPriceId 0 or a non-numeric price, WLimitPrice is set to 0 and the
                    ' second box is left unchanged.
                    If WLimitPriceId <> 0 And IsNumeric(marketOrderPrice_Text.Text) = True Then
                        WLimitPrice = CSng(marketOrderPrice_Text.Text) - autodealdata.OrderPriceId * OneTick + WLimitPriceId * OneTick
                        wmarketOrderPrice_Text.Visible = True
                        wmarketOrderPrice_Text.Text = WLimitPrice
                    Else
                        WLimitPrice = 0
                    End If


                    ' Success for the new-order path. The trace text again reflects
                    ' TickDataSimulationMode.
                    fncMailslotStockDealShow = True
                    If TickDataSimulationMode = True Then PutModuleTrace("fncMailslotStockDealShow", "新規注文シミュレーション（fncMailslotStockDealShow）", "True") Else PutModuleTrace("fncMailslotStockDealShow", "新規注文（fncMailslotStockDealShow）", "True")
                    Exit Function

                End If
            Else
                '売買区分が不正なため
                OutPrintErrInfomation("新規注文", "取引種別が不正です。")
                PutModuleTrace("fncMailslotStockDealShow", "新規注文", "取引種別が不正です。")
                Exit Function
            End If
        ElseIf autodealdata.OderType = 1 And (autodealdata.MsgId = 1 Or autodealdata.MsgId = 2) Then
            ' Live closing path for MsgId 1 or 2: a held position is found in Positionlist and its
            ' closing form is opened.
            PutModuleTrace("fncMailslotStockDealShow", "返済注文", "オーダ種別を解析")
            SSTab1.SelectedIndex = 1

            '取引種別
            If autodealdata.DealType = 1 Then
                ' Closing types map onto the closing tab: 1 selects option 0, 2 and 3 select
                ' option 1, 4 and 5 select option 2, and 6 and 7 select option 3. Type 0 and any
                ' other value are invalid.
                Deal2_Option(0).Checked = True
            ElseIf autodealdata.DealType = 2 Then
                Deal2_Option(1).Checked = True
            ElseIf autodealdata.DealType = 3 Then
                Deal2_Option(1).Checked = True
            ElseIf autodealdata.DealType = 4 Then
                Deal2_Option(2).Checked = True
            ElseIf autodealdata.DealType = 5 Then
                Deal2_Option(2).Checked = True
            ElseIf autodealdata.DealType = 6 Then
                Deal2_Option(3).Checked = True
            ElseIf autodealdata.DealType = 7 Then
                Deal2_Option(3).Checked = True
            Else
                buttanbetu = True
            End If

            '口座区分
            accountCd2_Combo.SelectedIndex = autodealdata.AccountCd

            If buttanbetu = False Then
                ' Administrator or analysis sessions take the unit size from searchzaimutanikabux
                ' without searching. Other sessions search the stock, copy its unit label to the
                ' closing tab and use element 1 of its tokens, defaulting to 1 when it is not
                ' numeric.
                If administratorpasscheck Or analysispasscheck Then
                    Myzaimutanika = searchzaimutanikabux
                Else
                    '銘柄コード
                    meigara_search_code_Text.Text = CStr(autodealdata.DscrCd)
                    search_Command_Click(search_Command, New System.EventArgs()) ' 銘柄検索
                    tangen2_Label.Text = tangen_Label.Text
                    '単元
                    token(tangen2_Label.Text, " ", token_data, tokenindex)
                    '発注数量
                    If IsNumeric(token_data(1)) Then
                        Myzaimutanika = CSng(token_data(1))
                    Else
                        Myzaimutanika = 1
                    End If
                End If


                '返済対象建玉情報取得
                search2_Command_Simulation = True
                ' search2_Command_Simulation is set only around this call to the position-search
                ' handler and is cleared straight after. Positionlist and Positionlistcount are
                ' read right below.
                search2_Command_Click(search2_Command, New System.EventArgs())
                search2_Command_Simulation = False


                ' From here, buttanbetu means no suitable position has been found yet; each match
                ' clears it.
                buttanbetu = True

                ' The array is sized Positionlistcount + 1 because positions are read from index
                ' 1. Entries that no position fills stay 0.
                ReDim divisionordervalue(Positionlistcount + 1)
                ' First pass. A position qualifies when its code matches and its trade-type label
                ' fits the deal type (1 現物売り, 2 and 6 返済（買埋）, 3 and 7 返済（売埋）, 4 返済（現渡）, 5 返済（現引）).
                ' Its https field must also start with "https", and its share count must cover
                ' OrderValue times the unit size.
                For ii = 1 To Positionlistcount
                    If autodealdata.DscrCd = Positionlist(ii).meigaracode Then
                        '返済　現物売り
                        If autodealdata.DealType = 1 And Positionlist(ii).tradeType = "現物売り" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then

                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 2 And Positionlist(ii).tradeType = "返済（買埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 3 And Positionlist(ii).tradeType = "返済（売埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 4 And Positionlist(ii).tradeType = "返済（現渡）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 5 And Positionlist(ii).tradeType = "返済（現引）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 6 And Positionlist(ii).tradeType = "返済（買埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        ElseIf autodealdata.DealType = 7 And Positionlist(ii).tradeType = "返済（売埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" And autodealdata.OrderValue * Myzaimutanika <= Positionlist(ii).positionValue Then
                            buttanbetu = False
                            divisionordervalue(ii) = Positionlist(ii).positionValue
                        End If
                    End If
                Next ii

                If buttanbetu = False Then
                    ' Among qualifying positions, the smallest share count of at least 1 wins; the
                    ' search starts from 9999999. The strict < keeps the earliest on a tie: counts
                    ' 300, 200 and 200 at indexes 1, 2 and 3 select index 2.
                    mindivisionordervalue = 9999999
                    For ii = 1 To Positionlistcount
                        If divisionordervalue(ii) >= 1 And divisionordervalue(ii) < mindivisionordervalue Then
                            mindivisionordervalue = divisionordervalue(ii)
                            meigaraindex = ii
                        End If
                    Next

                Else
                    ' With no qualifying position the index is reset, and the fallback pass below
                    ' runs.
                    meigaraindex = 0
                End If

                ' Fallback when no single position covers the request. The first position with a
                ' matching code, type label and https prefix is taken whatever its size, and the
                ' order is cut down to that position.
                If buttanbetu = True Then
                    buttanbetu = True
                    For ii = 1 To Positionlistcount
                        If autodealdata.DscrCd = Positionlist(ii).meigaracode Then
                            '返済　現物売り
                            If autodealdata.DealType = 1 And Positionlist(ii).tradeType = "現物売り" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 2 And Positionlist(ii).tradeType = "返済（買埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 3 And Positionlist(ii).tradeType = "返済（売埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 4 And Positionlist(ii).tradeType = "返済（現渡）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 5 And Positionlist(ii).tradeType = "返済（現引）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 6 And Positionlist(ii).tradeType = "返済（買埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            ElseIf autodealdata.DealType = 7 And Positionlist(ii).tradeType = "返済（売埋）" And Mid(Positionlist(ii).https, 1, 5) = "https" Then
                                meigaraindex = ii
                                buttanbetu = False
                                Exit For
                            End If
                        End If
                    Next
                    If buttanbetu = False Then
                        ' The order becomes the whole position in units, and
                        ' autodealdatadivision.OrderValue is reduced by that amount, with
                        ' PaymentDivision marking the split. For example, a unit of 100, a
                        ' 300-share position and a division value of 5 give OrderValue 3 and a
                        ' division value of 2.
                        autodealdata.OrderValue = Positionlist(meigaraindex).positionValue / Myzaimutanika
                        autodealdatadivision.OrderValue = (autodealdatadivision.OrderValue) - (autodealdata.OrderValue)
                        PaymentDivision = True
                    Else
                    End If
                Else
                End If

                ' A position was found by one of the passes. Its index goes to
                ' PositionlistClickIndex, and the unit size is reset to searchzaimutanikabux
                ' before the form call.
                If buttanbetu = False Then
                    PositionlistClickIndex = meigaraindex

                    Myzaimutanika = searchzaimutanikabux
                    tangen2_Label.Text = Myzaimutanika

                    ' calvafencompanyid selects which closing form is shown. Each form gets the
                    ' position's https value and the share count, OrderValue times the unit size;
                    ' for example, 3 units of 100 pass "300".
                    If calvafencompanyid = 1 Then
                        ShowPositionOrderForm(Positionlist(meigaraindex).https, CStr(autodealdata.OrderValue * Myzaimutanika), -1)
                        ' For company 1, when the order was split, the division value is
                        ' overwritten with PaymentRemainValue after the form call.
                        If PaymentDivision Then
                            autodealdatadivision.OrderValue = PaymentRemainValue
                        Else
                        End If
                    ElseIf calvafencompanyid = 2 Then
                        ShowPositionOrderForm2(Positionlist(meigaraindex).https, CStr(autodealdata.OrderValue * Myzaimutanika), Positionlist(meigaraindex).meigaracode, -1)
                    ElseIf calvafencompanyid = 3 Then
                        ShowPositionOrderForm3(Positionlist(meigaraindex).https, CStr(autodealdata.OrderValue * Myzaimutanika), -1)
                    ElseIf calvafencompanyid = 4 Then

                        ' Company 4 opens the form only when positionValue minus waitValue is at
                        ' least 1. For example, 300 held with 300 waiting gives 0, and the
                        ' already-requested message is shown instead.
                        If Positionlist(meigaraindex).positionValue - Positionlist(meigaraindex).waitValue >= 1 Then
                            Myzaimutanika = searchzaimutanikabux
                            tangen2_Label.Text = Myzaimutanika

                            ShowPositionOrderForm4(Positionlist(meigaraindex).https, CStr(autodealdata.OrderValue * Myzaimutanika), Positionlist(meigaraindex).meigaracode, -1)
                        Else
                            OutPrintErrInfomation("返済注文", "返済注文を依頼中です。")
                        End If
                    Else
                    End If
                    ' A visible closing-order button is taken as the sign that a closing form was
                    ' set up. If the button is hidden, the error below is reported and the result
                    ' stays False.
                    If oder2_Command.Visible = True Then
                        'ｗｅｂ画面からのパラメータセット

                        '市場コード
                        If autodealdata.DealType = 1 Then
                            ' For type 1, market codes 0 to 3 select the closing tab's market
                            ' directly; code 4 or any other value leaves it unchanged.
                            If autodealdata.MarketCd = 0 Or autodealdata.MarketCd = 1 Or autodealdata.MarketCd = 2 Or autodealdata.MarketCd = 3 Then
                                marketCd2_Option(autodealdata.MarketCd).Checked = True
                            ElseIf autodealdata.MarketCd = 4 Then
                            Else
                            End If

                            ' Company 4 takes the quantity from PositionOrderValue. The others
                            ' recompute units times the unit size read from tangen2_Label, falling
                            ' back to searchzaimutanikabux when that is not numeric.
                            If calvafencompanyid = 4 Then
                                orderValue2_Text.Text = PositionOrderValue
                            Else
                                '単元
                                token(tangen2_Label.Text, " ", token_data, tokenindex)
                                '発注数量
                                If IsNumeric(token_data(1)) Then
                                    Myzaimutanika = CSng(token_data(1))
                                Else
                                    Myzaimutanika = searchzaimutanikabux
                                End If
                                orderValue2_Text.Text = autodealdata.OrderValue * Myzaimutanika

                            End If
                        Else
                            If calvafencompanyid = 4 Then
                                orderValue2_Text.Text = PositionOrderValue
                            Else
                                '新規売返済買を同時発行して返済を取消された場合体制対応
                                If (calvafencompanyid = 1 Or calvafencompanyid = 3) And (autodealdata.DealType = 6 Or autodealdata.DealType = 7) Then
                                Else
                                    ' OrderDayType 0 picks the first order-day entry. Otherwise
                                    ' Positionrepaycount is the index when the combo has more
                                    ' items than that, and entry 0 when it does not. With 3 items,
                                    ' Positionrepaycount 2 selects entry 2, but 3 falls back to 0.
                                    If autodealdata.OrderDayType = 0 Then
                                        OderDay2_Combo.SelectedIndex = 0

                                    Else
                                        If OderDay2_Combo.Items.Count > Positionrepaycount Then
                                            OderDay2_Combo.SelectedIndex = Positionrepaycount
                                        Else
                                            OderDay2_Combo.SelectedIndex = 0
                                        End If
                                    End If
                                End If

                                '単元
                                token(tangen2_Label.Text, " ", token_data, tokenindex)
                                '発注数量
                                If IsNumeric(token_data(1)) Then
                                    Myzaimutanika = CSng(token_data(1))
                                Else
                                    Myzaimutanika = searchzaimutanikabux
                                End If
                                orderValue2_Text.Text = autodealdata.OrderValue * Myzaimutanika
                            End If
                        End If

                        '銘柄コード
                        meigara_code2.Text = CStr(autodealdata.DscrCd)

                        '執行条件
                        execCondCd2_Combo.SelectedIndex = autodealdata.ExecCondCd

                        '口座区分
                        accountCd2_Option(autodealdata.AccountCd).Checked = True

                        '各極指定
                        marketOrderKbn2_Option(autodealdata.MarketOrderKbn).Checked = True

                        'WEB画面からのパラメータ
                        Select Case autodealdata.OrderPriceId
                            ' This is the same ladder mapping as on the new-order tab, read from
                            ' the closing tab's kehaine2_Text and kakaku2_Text.
                            Case 8
                                marketOrderPrice2_Text.Text = kehaine2_Text(0).Text
                            Case 7
                                marketOrderPrice2_Text.Text = kehaine2_Text(1).Text
                            Case 6
                                marketOrderPrice2_Text.Text = kehaine2_Text(2).Text
                            Case 5
                                marketOrderPrice2_Text.Text = kehaine2_Text(3).Text
                            Case 4
                                marketOrderPrice2_Text.Text = kehaine2_Text(4).Text
                            Case 3
                                marketOrderPrice2_Text.Text = kehaine2_Text(5).Text
                            Case 2
                                marketOrderPrice2_Text.Text = kehaine2_Text(6).Text
                            Case 1
                                marketOrderPrice2_Text.Text = kehaine2_Text(7).Text
                            Case 0
                                marketOrderPrice2_Text.Text = kakaku2_Text(3).Text
                            Case -1
                                marketOrderPrice2_Text.Text = kehaine2_Text(8).Text
                            Case -2
                                marketOrderPrice2_Text.Text = kehaine2_Text(9).Text
                            Case -3
                                marketOrderPrice2_Text.Text = kehaine2_Text(10).Text
                            Case -4
                                marketOrderPrice2_Text.Text = kehaine2_Text(11).Text
                            Case -5
                                marketOrderPrice2_Text.Text = kehaine2_Text(12).Text
                            Case -6
                                marketOrderPrice2_Text.Text = kehaine2_Text(13).Text
                            Case -7
                                marketOrderPrice2_Text.Text = kehaine2_Text(14).Text
                            Case -8
                                marketOrderPrice2_Text.Text = kehaine2_Text(15).Text

                        End Select

                        ' Ids from 9 to 99, or from -99 to -9, use a positive TickPrice directly,
                        ' as on the new-order tab.
                        If ((autodealdata.OrderPriceId <= -9 And autodealdata.OrderPriceId >= -99) Or (autodealdata.OrderPriceId >= 9 And autodealdata.OrderPriceId <= 99)) And autodealdata.TickPrice > 0 Then
                            marketOrderPrice2_Text.Text = autodealdata.TickPrice
                        Else
                        End If

                        ' This path has no simulation-login price override; only the non-numeric
                        ' fallback applies.
                        If IsNumeric(marketOrderPrice2_Text.Text) = True Then
                        Else
                            If TickDataSimulationPrice > 0 Then
                                marketOrderPrice2_Text.Text = TickDataSimulationPrice
                                kakaku2_Text(3).Text = TickDataSimulationPrice
                            Else
                                marketOrderPrice2_Text.Text = ""
                            End If
                        End If


                        ' The second limit price uses the same tick formula as on the new-order
                        ' tab, applied to the closing tab's price.
                        If WLimitPriceId <> 0 And IsNumeric(marketOrderPrice2_Text.Text) = True Then
                            WLimitPrice = CSng(marketOrderPrice2_Text.Text) - autodealdata.OrderPriceId * OneTick + WLimitPriceId * OneTick
                            wmarketOrderPrice2_Text.Visible = True
                            wmarketOrderPrice2_Text.Text = WLimitPrice
                        Else
                            WLimitPrice = 0
                        End If


                        ' Success for the live closing path.
                        fncMailslotStockDealShow = True
                        PutModuleTrace("fncMailslotStockDealShow", "返済注文（fncMailslotStockDealShow）", "True")
                    Else
                        OutPrintErrInfomation("返済注文", "返済注文フォームが表示されませんでした。")
                        PutModuleTrace("fncMailslotStockDealShow", "返済注文", "返済注文フォームが表示されませんでした。")
                    End If
                Else
                    ' Neither pass found a position for this code and deal type.
                    OutPrintErrInfomation("返済注文", "該当する返済銘柄が見つかりません。")
                    PutModuleTrace("fncMailslotStockDealShow", "返済注文", "該当する返済銘柄が見つかりません。")
                End If
            Else
                '売買区分が不正なため
                OutPrintErrInfomation("返済注文", "取引種別が不正です。")
                PutModuleTrace("fncMailslotStockDealShow", "返済注文", "取引種別が不正です。")
                Exit Function
            End If
        ElseIf autodealdata.OderType = 1 And autodealdata.MsgId = 3 Then
            ' Simulation closing path for MsgId 3. No position is looked up; the closing tab is
            ' filled from the request and from the new-order tab's values.
            PutModuleTrace("fncMailslotStockDealShow", "返済注文シミュレーション", "オーダ種別を解析")
            SSTab1.SelectedIndex = 1


            '取引種別
            If autodealdata.DealType = 1 Then
                ' Each type checks both the closing-tab and new-order-tab options. It also writes
                ' the trade-type label directly, using the same labels the live path matches in
                ' Positionlist.
                Deal2_Option(0).Checked = True
                Deal_Option(0).Checked = True
                tradeType2_Label.Text = "現物売り"
            ElseIf autodealdata.DealType = 2 Then
                Deal2_Option(1).Checked = True
                Deal_Option(1).Checked = True
                tradeType2_Label.Text = "返済（買埋）"
            ElseIf autodealdata.DealType = 3 Then
                Deal2_Option(1).Checked = True
                Deal_Option(1).Checked = True
                tradeType2_Label.Text = "返済（売埋）"
            ElseIf autodealdata.DealType = 4 Then
                Deal2_Option(2).Checked = True
                Deal_Option(1).Checked = True
                tradeType2_Label.Text = "返済（現渡）"
            ElseIf autodealdata.DealType = 5 Then
                Deal2_Option(2).Checked = True
                Deal_Option(1).Checked = True
                tradeType2_Label.Text = "返済（現引）"
            ElseIf autodealdata.DealType = 6 Then
                Deal2_Option(3).Checked = True
                Deal_Option(2).Checked = True
                tradeType2_Label.Text = "返済（買埋）"
            ElseIf autodealdata.DealType = 7 Then
                Deal2_Option(3).Checked = True
                Deal_Option(2).Checked = True
                tradeType2_Label.Text = "返済（売埋）"
            Else
                buttanbetu = True
            End If


            '口座区分
            accountCd2_Combo.SelectedIndex = autodealdata.AccountCd

            ' An invalid type skips the whole fill and is reported by the check after this block.
            If buttanbetu = True Then
            Else
                '銘柄コード
                meigara_search_code_Text.Text = CStr(autodealdata.DscrCd)

                ' The stock lookup matches the new-order path. Outside a simulation login, the
                ' unit label is then copied to the closing tab.
                If TickDataSimulationLogin Then
                    meigara_code.Text = CStr(autodealdata.DscrCd)
                    meigaramei.Text = searchmeigarax
                Else
                    search_Command_Click(search_Command, New System.EventArgs()) ' 銘柄検索
                    tangen2_Label.Text = tangen_Label.Text
                End If

                ' An empty code box after the lookup ends the path with False.
                If meigara_search_code_Text.Text = "" Then
                    OutPrintErrInfomation("返済注文シミュレーション", "該当する返済銘柄が見つかりません。")
                    PutModuleTrace("fncMailslotStockDealShow", "返済注文シミュレーション", "該当する返済銘柄が見つかりません。")
                    Exit Function
                Else


                    ' The stock name shown on the new-order tab is reused for the closing tab.
                    meigaramei2.Text = meigaramei.Text

                    '銘柄コード
                    meigara_code2.Text = CStr(autodealdata.DscrCd)

                    '市場コード
                    If autodealdata.DealType = 1 Then
                        ' For type 1, codes 0 to 3 set the market directly. Code 4 copies
                        ' whichever new-order market option is checked, and other codes leave it
                        ' unchanged.
                        If autodealdata.MarketCd = 0 Or autodealdata.MarketCd = 1 Or autodealdata.MarketCd = 2 Or autodealdata.MarketCd = 3 Then
                            marketCd2_Option(autodealdata.MarketCd).Checked = True
                        ElseIf autodealdata.MarketCd = 4 Then
                            If marketCd_Option(0).Checked = True Then
                                marketCd2_Option(0).Checked = True
                            ElseIf marketCd_Option(1).Checked = True Then
                                marketCd2_Option(1).Checked = True
                            ElseIf marketCd_Option(2).Checked = True Then
                                marketCd2_Option(2).Checked = True
                            ElseIf marketCd_Option(3).Checked = True Then
                                marketCd2_Option(3).Checked = True
                            Else
                            End If
                        Else
                        End If

                        ' A simulation login takes the unit size from searchzaimutanikabux;
                        ' otherwise it comes from the closing tab's unit label. The quantity is
                        ' units times unit size, left empty when the unit size is not numeric.
                        If TickDataSimulationLogin Then
                            token_data(1) = searchzaimutanikabux
                        Else
                            '単元
                            token(tangen2_Label.Text, " ", token_data, tokenindex)
                        End If

                        '発注数量
                        If IsNumeric(token_data(1)) Then
                            orderValue2_Text.Text = autodealdata.OrderValue * token_data(1)
                        Else
                            orderValue2_Text.Text = ""
                        End If
                    Else

                        '市場コード
                        If autodealdata.MarketCd = 0 Or autodealdata.MarketCd = 1 Or autodealdata.MarketCd = 2 Or autodealdata.MarketCd = 3 Then
                            ' Types other than 1 get the same market handling as type 1, including
                            ' the copy for code 4.
                            marketCd2_Option(autodealdata.MarketCd).Checked = True
                        ElseIf autodealdata.MarketCd = 4 Then
                            If marketCd_Option(0).Checked = True Then
                                marketCd2_Option(0).Checked = True
                            ElseIf marketCd_Option(1).Checked = True Then
                                marketCd2_Option(1).Checked = True
                            ElseIf marketCd_Option(2).Checked = True Then
                                marketCd2_Option(2).Checked = True
                            ElseIf marketCd_Option(3).Checked = True Then
                                marketCd2_Option(3).Checked = True
                            Else
                            End If
                        Else
                        End If


                        If autodealdata.OrderDayType = 0 Then
                        Else
                        End If

                        If TickDataSimulationLogin Then
                            token_data(1) = searchzaimutanikabux
                        Else
                            '単元
                            token(tangen2_Label.Text, " ", token_data, tokenindex)
                        End If

                        '発注数量
                        If IsNumeric(token_data(1)) Then
                            ' This is the same quantity rule: OrderValue 2 with a unit of 100
                            ' gives 200.
                            orderValue2_Text.Text = autodealdata.OrderValue * token_data(1)
                        Else
                            orderValue2_Text.Text = ""
                        End If

                    End If

                    '執行条件
                    execCondCd2_Combo.SelectedIndex = autodealdata.ExecCondCd

                    '口座区分
                    accountCd2_Option(autodealdata.AccountCd).Checked = True

                    '各極指定
                    marketOrderKbn2_Option(autodealdata.MarketOrderKbn).Checked = True

                    'WEB画面からのパラメータ
                    kehaine2_Text(3).Text = kehaine_Text(3).Text
                    kehaine2_Text(4).Text = kehaine_Text(4).Text
                    kehaine2_Text(5).Text = kehaine_Text(5).Text
                    kehaine2_Text(6).Text = kehaine_Text(6).Text
                    kehaine2_Text(7).Text = kehaine_Text(7).Text
                    kakaku2_Text(3).Text = kakaku_Text(3).Text
                    kehaine2_Text(8).Text = kehaine_Text(8).Text
                    kehaine2_Text(9).Text = kehaine_Text(9).Text
                    kehaine2_Text(10).Text = kehaine_Text(10).Text
                    kehaine2_Text(11).Text = kehaine_Text(11).Text
                    kehaine2_Text(12).Text = kehaine_Text(12).Text

                    ' The price is chosen from the new-order tab's ladder with the same id mapping
                    ' as before, not from the closing-tab copies just made. Those copies cover
                    ' only rungs 3 to 12 and kakaku_Text(3).
                    Select Case autodealdata.OrderPriceId
                        Case 8
                            marketOrderPrice2_Text.Text = kehaine_Text(0).Text
                        Case 7
                            marketOrderPrice2_Text.Text = kehaine_Text(1).Text
                        Case 6
                            marketOrderPrice2_Text.Text = kehaine_Text(2).Text
                        Case 5
                            marketOrderPrice2_Text.Text = kehaine_Text(3).Text
                        Case 4
                            marketOrderPrice2_Text.Text = kehaine_Text(4).Text
                        Case 3
                            marketOrderPrice2_Text.Text = kehaine_Text(5).Text
                        Case 2
                            marketOrderPrice2_Text.Text = kehaine_Text(6).Text
                        Case 1
                            marketOrderPrice2_Text.Text = kehaine_Text(7).Text
                        Case 0
                            marketOrderPrice2_Text.Text = kakaku_Text(3).Text
                        Case -1
                            marketOrderPrice2_Text.Text = kehaine_Text(8).Text
                        Case -2
                            marketOrderPrice2_Text.Text = kehaine_Text(9).Text
                        Case -3
                            marketOrderPrice2_Text.Text = kehaine_Text(10).Text
                        Case -4
                            marketOrderPrice2_Text.Text = kehaine_Text(11).Text
                        Case -5
                            marketOrderPrice2_Text.Text = kehaine_Text(12).Text
                        Case -6
                            marketOrderPrice2_Text.Text = kehaine_Text(13).Text
                        Case -7
                            marketOrderPrice2_Text.Text = kehaine_Text(14).Text
                        Case -8
                            marketOrderPrice2_Text.Text = kehaine_Text(15).Text
                    End Select

                    ' A positive TickPrice replaces the ladder price for ids from 9 to 99 or from
                    ' -99 to -9.
                    If ((autodealdata.OrderPriceId <= -9 And autodealdata.OrderPriceId >= -99) Or (autodealdata.OrderPriceId >= 9 And autodealdata.OrderPriceId <= 99)) And autodealdata.TickPrice > 0 Then
                        marketOrderPrice2_Text.Text = autodealdata.TickPrice
                    Else
                    End If

                    ' As on the new-order path, a simulation login keeps the price only when
                    ' option 0 is checked. Otherwise it uses TickDataSimulationPrice for both
                    ' boxes.
                    If TickDataSimulationLogin Then
                        If marketOrderKbn2_Option(0).Checked Then
                            kakaku2_Text(3).Text = marketOrderPrice2_Text.Text
                        Else
                            marketOrderPrice2_Text.Text = TickDataSimulationPrice
                            kakaku2_Text(3).Text = TickDataSimulationPrice
                        End If
                    Else
                    End If

                    ' A non-numeric price falls back to a positive TickDataSimulationPrice, or is
                    ' cleared.
                    If IsNumeric(marketOrderPrice2_Text.Text) = True Then
                    Else
                        If TickDataSimulationPrice > 0 Then
                            marketOrderPrice2_Text.Text = TickDataSimulationPrice
                            kakaku2_Text(3).Text = TickDataSimulationPrice
                        Else
                            marketOrderPrice2_Text.Text = ""
                        End If
                    End If


                    ' The second limit price uses the same formula: price 500 with OrderPriceId
                    ' -1, WLimitPriceId 2 and OneTick 1 gives 500 + 1 + 2 = 503.
                    If WLimitPriceId <> 0 And IsNumeric(marketOrderPrice2_Text.Text) = True Then
                        WLimitPrice = CSng(marketOrderPrice2_Text.Text) - autodealdata.OrderPriceId * OneTick + WLimitPriceId * OneTick
                        wmarketOrderPrice2_Text.Visible = True
                        wmarketOrderPrice2_Text.Text = WLimitPrice
                    Else
                        WLimitPrice = 0
                    End If


                    ' Success for the simulation closing path.
                    fncMailslotStockDealShow = True
                    PutModuleTrace("fncMailslotStockDealShow", "返済注文シミュレーション（fncMailslotStockDealShow）", "True")
                End If
            End If
            ' An invalid deal type from above is reported here and returns False.
            If buttanbetu = True Then
                '売買区分が不正なため
                OutPrintErrInfomation("返済注文シミュレーション", "取引種別が不正です。")
                PutModuleTrace("fncMailslotStockDealShow", "返済注文シミュレーション", "取引種別が不正です。")
                Exit Function
            End If
        ElseIf autodealdata.OderType = 2 Then
            ' A cancel request only switches to the third tab and reports success; no fields are
            ' filled.
            PutModuleTrace("fncMailslotStockDealShow", "取り消し注文", "オーダ種別を解析")
            SSTab1.SelectedIndex = 2
            fncMailslotStockDealShow = True
            PutModuleTrace("fncMailslotStockDealShow", "取り消し注文（fncMailslotStockDealShow）", "True")
        Else
            ' Any other OderType is rejected, as is OderType 1 with a MsgId other than 1, 2 or 3;
            ' the result stays False.
            buttanbetu = True
            OutPrintErrInfomation("自動売買", "オーダー種別が不正です。")
        End If

    End Function
End Class
