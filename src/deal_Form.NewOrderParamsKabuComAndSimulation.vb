' Adds order parameters to the form-level query string sendparm for two kinds of conditional new
' orders, reads expiry-date choices out of an order page's HTML, and records a simulated new order
' in a local position file. subNewOderFormSendParm4f2 handles a single trigger-price (stop) order
' and subNewOderFormSendParm4fw a two-price order. Each branches on the issue code: codes 1007 and
' 1008 get a DealType/Amount/TempPriceCondition scheme, and every other code gets a
' BuySell/Qty/FrontOrderType view-model scheme. Both sub's take the fetched page text so
' fncGetLimit_in4 can pull the expiry date from it. They only append, so the caller must start
' sendparm with its own fields first. subNewOderSimulation sends nothing: it builds one
' comma-separated record from the form and the tick clock and appends it to the file that matches
' the account and product.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports AxMSFlexGridLib
Imports System.Text.RegularExpressions

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form
#Region "define"

#End Region
#Region "処理メソッド群"

    ''' <summary>
    ''' Appends trigger-order fields to sendparm, taking prices from marketOrderPrice_Text, or from
    ''' kakaku_Text(3) when ReverseLimitOperationId is 2. Side, quantity, expiry and market come
    ''' from the form controls. inputdata is used only to look up the expiry date.
    ''' </summary>
    Private Sub subNewOderFormSendParm4f2(ByVal inputdata As String)
        ' Issue codes 1007 and 1008 use a different field vocabulary (DealType, Amount,
        ' TempPriceCondition=31, TimeLimit) from all other codes, so every rule below is written
        ' twice.
        If meigara_code.Text = "1007" Or meigara_code.Text = "1008" Then '1007 1008

            ' tradeType_Option(0) checked is sent as 2 and anything else as 1. The same 2/1
            ' mapping is used for TrgSign31, BuySell and UnderOrOver further down.
            If Me.tradeType_Option(0).Checked = True Then
                sendparm = sendparm & "&DealType=2"
            Else
                sendparm = sendparm & "&DealType=1"
            End If
            sendparm = sendparm & "&Amount=" & fncchardel(Me.orderValue_Text.Text, ",")

            ' ReverseLimitOperationId picks what happens once the trigger is hit. With 0, or any
            ' value other than 1 and 2, PriceCondition31=1 is sent with no price. With 1 or 2,
            ' PriceCondition31=2 is sent with a Price31 value.
            If ReverseLimitOperationId = 0 Then
                sendparm = sendparm & "&TempPriceCondition=31&TrgPriceType31=1&TrgPrice31=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")

                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&TrgSign31=2"
                Else
                    sendparm = sendparm & "&TrgSign31=1"
                End If
                sendparm = sendparm & "&PriceCondition31=1"
            ElseIf ReverseLimitOperationId = 1 Then
                ' Case 1 sends the same marketOrderPrice_Text value as both the trigger price and
                ' the Price31 value that follows it.
                sendparm = sendparm & "&TempPriceCondition=31&TrgPriceType31=1&TrgPrice31=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")

                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&TrgSign31=2"
                Else
                    sendparm = sendparm & "&TrgSign31=1"
                End If
                sendparm = sendparm & "&PriceCondition31=2&Price31=" & fncchardel(Me.marketOrderPrice_Text.Text, ",") & _
                             "&Condition99_3=-1"
            ElseIf ReverseLimitOperationId = 2 Then
                sendparm = sendparm & "&TempPriceCondition=31&TrgPriceType31=1&TrgPrice31=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")

                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&TrgSign31=2"
                Else
                    sendparm = sendparm & "&TrgSign31=1"
                End If
                ' Case 2 keeps marketOrderPrice_Text as the trigger but takes Price31 from
                ' kakaku_Text(3), so the two prices can differ.
                sendparm = sendparm & "&PriceCondition31=2&Price31=" & fncchardel(Me.kakaku_Text.Item(3).Text, ",") & _
                            "&Condition99_3=-1"
            Else
                sendparm = sendparm & "&TempPriceCondition=31&TrgPriceType31=1&TrgPrice31=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")

                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&TrgSign31=2"
                Else
                    sendparm = sendparm & "&TrgSign31=1"
                End If
                sendparm = sendparm & "&PriceCondition31=1"
            End If
            ' Only execCondCd_Combo index 1 gives TimeLimit=2 with the sixth date option from the
            ' page. Every other index gives TimeLimit=1 with the first option.
            If Me.execCondCd_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&TimeLimit=2&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
            Else
                sendparm = sendparm & "&TimeLimit=1&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
            End If
            sendparm = sendparm & "&BuyKabuOption=0"
        Else
            ' The mobile-site branch and the branch after Else append the same field names and
            ' values.
            If Login4mobile Then '携帯版サイト
                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&BuySell=2"
                Else
                    sendparm = sendparm & "&BuySell=1"
                End If
                ' For codes 1005 and 1006, execCondCd_Combo indices 2–4 are reset to 0 on the form
                ' itself. This runs before the expiry check below, so such an order is sent with
                ' the index-0 expiry (first date option), and the user sees the combo change.
                If (Me.execCondCd_Combo.SelectedIndex = 2 Or Me.execCondCd_Combo.SelectedIndex = 3 Or Me.execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
                    Me.execCondCd_Combo.SelectedIndex = 0
                Else

                End If
                sendparm = sendparm & "&Qty=" & fncchardel(Me.orderValue_Text.Text, ",")

                ' ReverseLimitOperationId 0 and the fallback case both send
                ' AfterHitFrontOrderType=1 and no AfterHitPrice. Cases 1 and 2 send type 2 with a
                ' price.
                If ReverseLimitOperationId = 0 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")

                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=1"
                ElseIf ReverseLimitOperationId = 1 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=2"
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                ElseIf ReverseLimitOperationId = 2 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=2"
                    ' As in the branch above, case 2 takes the after-hit price from kakaku_Text(3)
                    ' rather than from the trigger box.
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitPrice=" & fncchardel(Me.kakaku_Text.Item(3).Text, ",")
                Else
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=1"
                End If

                ' Here index 0 maps to EffectiveDayIsSpecified=2 with the first date option, and
                ' every other index maps to 1 with the sixth option. This is inverted compared
                ' with the TimeLimit rule of the 1007/1008 branch.
                If Me.execCondCd_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
                Else
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
                End If
                ' OrderMarket_Combo index 0 sends market code 23, and any other index sends 24.
                If Me.OrderMarket_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&selectedMarket=23"
                Else
                    sendparm = sendparm & "&selectedMarket=24"
                End If
                sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
            Else
                ' Same field set as the mobile branch, including the execCondCd_Combo reset for
                ' codes 1005 and 1006.
                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&BuySell=2"
                Else
                    sendparm = sendparm & "&BuySell=1"
                End If
                If (Me.execCondCd_Combo.SelectedIndex = 2 Or Me.execCondCd_Combo.SelectedIndex = 3 Or Me.execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
                    Me.execCondCd_Combo.SelectedIndex = 0
                Else

                End If
                sendparm = sendparm & "&Qty=" & fncchardel(Me.orderValue_Text.Text, ",")

                If ReverseLimitOperationId = 0 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=1"
                ElseIf ReverseLimitOperationId = 1 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=2"
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                ElseIf ReverseLimitOperationId = 2 Then
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=2"
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitPrice=" & fncchardel(Me.kakaku_Text.Item(3).Text, ",")
                Else
                    sendparm = sendparm & "&FrontOrderType=30&gyakuSashineViewModel.TriggerPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                    If Me.tradeType_Option(0).Checked = True Then
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=2"
                    Else
                        sendparm = sendparm & "&gyakuSashineViewModel.UnderOrOver=1"
                    End If
                    sendparm = sendparm & "&gyakuSashineViewModel.AfterHitFrontOrderType=1"
                End If

                If Me.execCondCd_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
                Else
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
                End If
                If Me.OrderMarket_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&selectedMarket=23"
                Else
                    sendparm = sendparm & "&selectedMarket=24"
                End If
                sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
            End If

        End If
    End Sub
    ''' <summary>
    ''' Appends two-price order fields to sendparm. marketOrderPrice_Text gives the price used
    ''' before the trigger and wmarketOrderPrice_Text gives the trigger price. With WLimitOption 3,
    ''' the mobile branch also shifts the after-hit price by 20 ticks.
    ''' </summary>
    Private Sub subNewOderFormSendParm4fw(ByVal inputdata As String)
        ' Starts at 0 as a Double, so it stays 0 unless WLimitOption is 3 on a path that sets it.
        Dim spPrice As Double
        If meigara_code.Text = "1007" Or meigara_code.Text = "1008" Then '1007 1008
            If Me.tradeType_Option(0).Checked = True Then
                ' The offset is +20 ticks for tradeType_Option(0) and −20 ticks otherwise. For
                ' example, with OneTick 5 it is +100 or −100.
                If WLimitOption = 3 Then
                    spPrice = 1 * OneTick * 20
                Else
                    spPrice = 0
                End If
                sendparm = sendparm & "&DealType=2"
            Else
                If WLimitOption = 3 Then
                    spPrice = -1 * OneTick * 20
                Else
                    spPrice = 0
                End If
                sendparm = sendparm & "&DealType=1"
            End If
            sendparm = sendparm & "&Amount=" & fncchardel(Me.orderValue_Text.Text, ",")

            ' The price fields are added only for execCondCd_Combo index 0 or 1.
            ' marketOrderKbn_Option(0) sends condition 11 with the price box, and option(1) sends
            ' condition 1 with Price11 left blank. Any other index adds no price condition at all.
            If Me.marketOrderKbn_Option(0).Checked = True And (Me.execCondCd_Combo.SelectedIndex = 0 Or Me.execCondCd_Combo.SelectedIndex = 1) Then
                sendparm = sendparm & "&TempPriceCondition=11&Price11=" & fncchardel(Me.marketOrderPrice_Text.Text, ",") & _
                                        "&OtherTempPriceCondition=-1" & _
                                        "&Price99="
            ElseIf Me.marketOrderKbn_Option(1).Checked = True And (Me.execCondCd_Combo.SelectedIndex = 0 Or Me.execCondCd_Combo.SelectedIndex = 1) Then
                sendparm = sendparm & "&TempPriceCondition=1" & _
                                        "&Price11=" & _
                                        "&OtherTempPriceCondition=-1" & _
                                        "&Price99="
            Else
                '何もしない
            End If
            ' Same expiry rule as the 1007/1008 branch of the trigger-order method: index 1 gives
            ' TimeLimit=2 with the sixth date, and any other index gives TimeLimit=1 with the
            ' first.
            If Me.execCondCd_Combo.SelectedIndex = 1 Then
                sendparm = sendparm & "&TimeLimit=2&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
            Else
                sendparm = sendparm & "&TimeLimit=1&LimitDate=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
            End If
            sendparm = sendparm & "&BuyKabuOption=0"

        Else
            If Login4mobile Then '携帯版サイト
                If Me.tradeType_Option(0).Checked = True Then
                    ' The single-line If leaves spPrice at 0 whenever WLimitOption is not 3.
                    If WLimitOption = 3 Then spPrice = 1 * OneTick * 20
                    sendparm = sendparm & "&BuySell=2"
                Else
                    If WLimitOption = 3 Then spPrice = -1 * OneTick * 20
                    sendparm = sendparm & "&BuySell=1"
                End If

                ' Same form-side reset as in the trigger-order method; it changes which expiry
                ' branch runs below.
                If (Me.execCondCd_Combo.SelectedIndex = 2 Or Me.execCondCd_Combo.SelectedIndex = 3 Or Me.execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
                    Me.execCondCd_Combo.SelectedIndex = 0
                Else

                End If
                sendparm = sendparm & "&Qty=" & fncchardel(Me.orderValue_Text.Text, ",")
                ' FrontOrderType=40 carries both prices: marketOrderPrice_Text as the pre-trigger
                ' price and wmarketOrderPrice_Text as TriggerPrice.
                sendparm = sendparm & "&FrontOrderType=40&wSashineViewModel_BeforeTriggerHitPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                sendparm = sendparm & "&wSashineViewModel.TriggerPrice=" & fncchardel(Me.wmarketOrderPrice_Text.Text, ",")

                ' Direction comes from comparing the two prices, not from the buy/sell side. For
                ' example, with a pre-trigger price of 1000 and a trigger of 1050, 1000 < 1050
                ' sends 2. Equal prices, or a trigger below the pre-trigger price, send 1.
                If Val(fncchardel(Me.marketOrderPrice_Text.Text, ",")) < Val(fncchardel(Me.wmarketOrderPrice_Text.Text, ",")) Then
                    sendparm = sendparm & "&wSashineViewModel.UnderOrOver=2"
                Else
                    sendparm = sendparm & "&wSashineViewModel.UnderOrOver=1"
                End If
                ' The after-hit price is the trigger price plus spPrice. For example, a buy with
                ' WLimitOption 3, OneTick 5 and trigger 1050 sends 1150. Unlike the other prices,
                ' this one uses CDbl on the raw text instead of fncchardel.
                sendparm = sendparm & "&wSashineViewModel.AfterHitPrice=" & CDbl(Me.wmarketOrderPrice_Text.Text) + spPrice

                If Me.execCondCd_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
                Else
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
                End If
                If Me.OrderMarket_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&selectedMarket=23"
                Else
                    sendparm = sendparm & "&selectedMarket=24"
                End If
                sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
            Else
                ' The non-mobile branch never sets spPrice, so no tick offset applies here.
                If Me.tradeType_Option(0).Checked = True Then
                    sendparm = sendparm & "&BuySell=2"
                Else
                    sendparm = sendparm & "&BuySell=1"
                End If

                If (Me.execCondCd_Combo.SelectedIndex = 2 Or Me.execCondCd_Combo.SelectedIndex = 3 Or Me.execCondCd_Combo.SelectedIndex = 4) And (meigara_code.Text = "1005" Or meigara_code.Text = "1006") Then
                    Me.execCondCd_Combo.SelectedIndex = 0
                Else

                End If
                sendparm = sendparm & "&Qty=" & fncchardel(Me.orderValue_Text.Text, ",")
                sendparm = sendparm & "&FrontOrderType=40&wSashineViewModel_BeforeTriggerHitPrice=" & fncchardel(Me.marketOrderPrice_Text.Text, ",")
                sendparm = sendparm & "&wSashineViewModel.TriggerPrice=" & fncchardel(Me.wmarketOrderPrice_Text.Text, ",")
                ' Same price-comparison rule for UnderOrOver as in the mobile branch.
                If Val(fncchardel(Me.marketOrderPrice_Text.Text, ",")) < Val(fncchardel(Me.wmarketOrderPrice_Text.Text, ",")) Then
                    sendparm = sendparm & "&wSashineViewModel.UnderOrOver=2"
                Else
                    sendparm = sendparm & "&wSashineViewModel.UnderOrOver=1"
                End If

                ' Here the after-hit price equals the trigger price, with no tick offset.
                sendparm = sendparm & "&wSashineViewModel.AfterHitPrice=" & fncchardel(Me.wmarketOrderPrice_Text.Text, ",")
                If Me.execCondCd_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=2&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 1))
                Else
                    sendparm = sendparm & "&effectiveDayViewModel.EffectiveDayIsSpecified=1&effectiveDayViewModel.EffectiveEndDay_Specified=" & UrlEncode(fncGetLimit_in4(inputdata, 6))
                End If
                If Me.OrderMarket_Combo.SelectedIndex = 0 Then
                    sendparm = sendparm & "&selectedMarket=23"
                Else
                    sendparm = sendparm & "&selectedMarket=24"
                End If

                sendparm = sendparm & "&specialConditionViewModel.SpecialCondition=0"
            End If
        End If
    End Sub
   
    ''' <summary>
    ''' Finds the first line whose text after its first "&lt;" starts with SELECT name="limit_in"
    ''' (only all-upper or all-lower SELECT matches). It then returns the text between the first
    ''' pair of double quotes in the seventh "&gt;"-separated piece of the following line, or "" if
    ''' no line matches.
    ''' </summary>
    Private Function fncGetLimit_in3(ByRef inputdata As String) As String
        Dim rt As String
        Dim workStr1(10000) As String
        Dim workStr2(1000) As String
        Dim workStr3(1000) As String
        Dim workStr5(1000) As String
        Dim j As Integer
        Dim workStrMaxId1, workStrMaxId2, workStrMaxId3, workStrMaxId5 As Short
        rt = ""

        ' The page is split on line feeds, and the pieces are read from index 1 up to the count
        ' that token returns.
        token(inputdata, vbLf, workStr1, workStrMaxId1)
        For j = 1 To workStrMaxId1
            token(workStr1(j), ">", workStr2, workStrMaxId2)
            token(workStr2(1), "<", workStr3, workStrMaxId3)
            ' The 22-character prefix covers exactly SELECT, a space, name=, and the quoted
            ' limit_in. Attribute order or spacing that differs from this fails the match.
            If Mid(workStr3(2), 1, 22) = "SELECT name=" & Chr(34) & "limit_in" & Chr(34) Or Mid(workStr3(2), 1, 22) = "select name=" & Chr(34) & "limit_in" & Chr(34) Then
                ' The value is taken from the line after the matching select tag, so it depends on
                ' that line's layout: seventh ">" piece, then second "<" piece, then second
                ' quote-delimited piece.
                token(workStr1(j + 1), ">", workStr2, workStrMaxId2)
                token(workStr2(7), "<", workStr3, workStrMaxId3)
                token(workStr3(2), Chr(34), workStr5, workStrMaxId5)
                rt = workStr5(2)
                Exit For

            End If
        Next j

        fncGetLimit_in3 = rt
    End Function
    ''' <summary>
    ''' Returns the value attribute of the first (id = 1) or the sixth (any other id) option after
    ''' the effectiveDayViewModel_EffectiveEndDay_Specified marker. If no match is found, it returns
    ''' today's date as yyyyMMdd.
    ''' </summary>
    Private Function fncGetLimit_in4(ByRef inputdata As String, ByVal id As Integer) As String
        Dim rt As String = ""
        Dim mc1 As Match
        ' Without RegexOptions.Singleline, "." does not cross line breaks. So the marker and all
        ' six option tags must sit on one line of inputdata, and fewer than six options means no
        ' match. IgnoreCase also lets upper-case tags match.
        Dim rex As New Regex(".*effectiveDayViewModel_EffectiveEndDay_Specified.*?<option value=""(?<yymmdd1>.*?)"".*?<option value=""(?<yymmdd2>.*?)"".*?<option value=""(?<yymmdd3>.*?)"".*?<option value=""(?<yymmdd4>.*?)"".*?<option value=""(?<yymmdd5>.*?)"".*?<option value=""(?<yymmdd6>.*?)""", RegexOptions.IgnoreCase)
        mc1 = rex.Match(inputdata)
        If mc1.Success Then
            If id = 1 Then
                rt = mc1.Groups("yymmdd1").Value
            Else
                rt = mc1.Groups("yymmdd6").Value
            End If
        Else
            ' The fallback uses the local clock rather than fncTickDateTime, so it gives a real
            ' calendar date even in tick simulation.
            rt = Format(Now(), "yyyyMMdd")
        End If
        Return rt
    End Function

    ''' <summary>
    ''' Records a simulated new order. It chooses a price from the form, builds a comma-separated
    ''' record, shows a success message, and appends the record to a holdings file chosen by
    ''' product, account and side when autodealdata.MultisystemId is 0.
    ''' </summary>
    Private Sub subNewOderSimulation()
        Dim id As String = Me.meigara_code.Text
        Dim meiname As String = Me.meigaramei.Text
        Dim orderPrice As String
        Dim orderNum As String
        Dim orderTime As String
        Dim orderDay As String
        Dim reminiSendata As String
        Dim filepath As String
        Dim marketOrderKbnss As String
        ' The record's last field is "1" when marketOrderKbn_Option(0) is checked and "0"
        ' otherwise. The same option also decides how the price is chosen below.
        If Me.marketOrderKbn_Option.Item(0).Checked = True Then marketOrderKbnss = "1" Else marketOrderKbnss = "0"
        If Me.marketOrderKbn_Option.Item(0).Checked Then
            ' ReverseLimitOperationId 2 takes the price from kakaku_Text(3), like the after-hit
            ' price of the live trigger order. Every other value uses marketOrderPrice_Text.
            If ReverseLimitOperationId = 0 Then
                orderPrice = fncchardel(Me.marketOrderPrice_Text.Text, ",")
            ElseIf ReverseLimitOperationId = 1 Then
                orderPrice = fncchardel(Me.marketOrderPrice_Text.Text, ",")
            ElseIf ReverseLimitOperationId = 2 Then
                orderPrice = fncchardel(Me.kakaku_Text.Item(3).Text, ",")
            Else
                orderPrice = fncchardel(Me.marketOrderPrice_Text.Text, ",")
            End If
        Else
            ' Without option(0), a tick-data simulation login prices from kakaku_Text(3).
            ' Otherwise the price is kehaine_Text(7) for tradeType_Option(0) and kehaine_Text(8)
            ' for the other side.
            If TickDataSimulationLogin = True Then
                'マーケットでオーダー価格はオーダー板から取得
                orderPrice = fncchardel(Me.kakaku_Text.Item(3).Text, ",")
            Else


                If Me.tradeType_Option(0).Checked = True Then
                    orderPrice = fncchardel(Me.kehaine_Text.Item(7).Text, ",")
                Else
                    orderPrice = fncchardel(Me.kehaine_Text.Item(8).Text, ",")
                End If

            End If
        End If
        orderNum = fncchardel(Me.orderValue_Text.Text, ",")
        ' Time and date come from fncTickDateTime rather than the system clock, so orders placed
        ' while replaying tick data carry the replay time.
        orderTime = Format(fncTickDateTime, "HH:mm:ss")
        orderDay = Format(fncTickDateTime, "yyyy/MM/dd")
        ' Field order is code, name, price, quantity, HH:mm:ss, yyyy/MM/dd, TradeSimulationMode,
        ' then the 1/0 flag. For example, a limit buy of 100 at 1500 starts 'code,name,1500,100,'.
        ' The name field is not escaped, so a comma in the name adds a column.
        reminiSendata = id & "," & meiname & "," & orderPrice & "," & orderNum & "," & orderTime & "," & orderDay & "," & TradeSimulationMode & "," & marketOrderKbnss
        ' Deal_Option(0) selects the cash-holdings file and Deal_Option(1) the margin file, split
        ' into buy and sell. Any other state falls to the futures file. accountCd_Option(0) picks
        ' the general-account file over the specific-account one, and calvafencompanyid ends every
        ' file name.
        If Me.Deal_Option(0).Checked Then
            If Me.accountCd_Option(0).Checked Then
                filepath = apppath & "一般口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            Else
                filepath = apppath & "特定口座_持ち株情報_現物_証券会社_" & calvafencompanyid & ".txt"
            End If
        ElseIf Me.Deal_Option(1).Checked Then
            If Me.accountCd_Option(0).Checked Then
                If Me.tradeType_Option(0).Checked Then
                    filepath = apppath & "一般口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                Else
                    filepath = apppath & "一般口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                End If
            Else
                If Me.tradeType_Option(0).Checked Then
                    filepath = apppath & "特定口座_持ち株情報_信用買い_証券会社_" & calvafencompanyid & ".txt"
                Else
                    filepath = apppath & "特定口座_持ち株情報_信用売り_証券会社_" & calvafencompanyid & ".txt"
                End If
            End If
        Else
            If Me.tradeType_Option(0).Checked Then
                filepath = apppath & "先物口座_持ち株情報_先物買い_証券会社_" & calvafencompanyid & ".txt"
            Else
                filepath = apppath & "先物口座_持ち株情報_先物売り_証券会社_" & calvafencompanyid & ".txt"
            End If
        End If
        ' Futures orders get their message text from fncNewOderFormInfomationf and all others from
        ' fncNewOderFormInfomation. The message is shown even when the record is not written
        ' below.
        If Me.Deal_Option(2).Checked Then
            OutPrintSuccessInfomation("新規注文シミュレーション," & Me.fncNewOderFormInfomationf, "注文を受け付けました。")
        Else
            OutPrintSuccessInfomation("新規注文シミュレーション," & Me.fncNewOderFormInfomation(), "注文を受け付けました。")
        End If

        ' The simulated position is appended only when MultisystemId is 0. For any other value,
        ' nothing is written to the holdings file.
        If autodealdata.MultisystemId = 0 Then
            position_lst_output_simulation_add(filepath, reminiSendata)
        Else
        End If
    End Sub


#End Region
End Class
