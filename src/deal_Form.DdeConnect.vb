Option Strict Off
Option Explicit On
Imports NDde.Client
Imports NDde.Server
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens and tears down NDde client links to an "RSS" DDE server for two independent quote
    ''' panels, chosen by id: 0 drives the New* clients and text boxes, and any other id drives the
    ''' Position* ones. DdeConnect first calls DdeDisConnect for the same id. It then turns a code
    ''' into a topic string and probes candidate topics with a Request until one answers. After that
    ''' it attaches an Advise handler and starts hot links on 38 items, plus, optionally, one
    ''' exchange-rate item on a second client. NewDdeTickersymbol and PositionDdeTickersymbol hold
    ''' the connected topic, and DdeDisConnect checks them before stopping those same items and
    ''' clearing the panel.
    ''' </summary>
    Private Sub DdeConnect(ByVal meigaracode As String, ByVal id As Integer)
        Dim j As Integer, year As Integer, month As Integer, day As Integer
        Dim shorttime As String, shortmonth As String
        Dim Tickersymbol2 As String
        Dim i As Integer, fotune_num As Integer
        Dim value() As Byte
        Dim fxinputsymble As String

        ' Tearing down first means a failed or empty lookup below leaves this panel disconnected
        ' and blank instead of still showing the previous code; an empty meigaracode runs the loop
        ' four times with a blank topic and connects nothing.
        DdeDisConnect(id)

        ' id 0 reads Futures_Option and every other id reads Futures2_Option; item 0 checked gives
        ' "01", otherwise "02", which is spliced into continuous futures topics such as
        ' "N225.FUT01.OS".
        If id = 0 Then
            If Futures_Option.Item(0).Checked = True Then
                fxinputsymble = "01"

            Else
                fxinputsymble = "02"
            End If
        Else
            If Futures2_Option.Item(0).Checked = True Then
                fxinputsymble = "01"

            Else
                fxinputsymble = "02"
            End If
        End If
        ' Option Strict Off lets these formatted strings convert to Integer implicitly. shorttime
        ' is zero-padded 24-hour text, so the plain string comparison with "15:15" below orders
        ' times correctly.
        year = Format(Now(), "yyyy")
        month = Format(Now(), "MM")
        day = Format(Now(), "dd")
        shorttime = Format(Now(), "HH:mm")

        '日経先物ページ
        shortmonth = "16" & Mid(CStr(year - 1845), 3, 1)

        ' shortmonth, set just above, is "16" plus the third character of year - 1845: 185 gives
        ' "5" and so "165", and 186 gives "166". It is the prefix of the dated mini-future codes
        ' built in this branch.
        If meigaracode = "1005" Then                                    '日経平均先物(ミニ)
            ' fotune_num is how many topic candidates the loop at label 1006 tries: 1 for every
            ' futures code, 4 for anything else.
            fotune_num = 1

            ' With MonthlyContractMonth on, the continuous symbol is used and none of the month
            ' arithmetic below runs.
            If MonthlyContractMonth = True Then                         '先物銘柄月限設定がオンであれば
                N225MSymbol = "N225M.FUT" & fxinputsymble & ".OS"       '日経先物は常に第一限月を表示
                Tickersymbol2 = N225MSymbol
                GoTo 1006
            Else
                N225MSymbol = ""                                          '日経平均銘柄コードを初期化
                j = 0                                                     '日経平均先物2番限　ミニ
                ' Months 3, 6, 9 and 12 go through the Friday count and roll check; every other
                ' month takes the Else branch, which jumps straight to the next such month.
                If month Mod 3 = 0 Then
                    If year Mod 2 = 0 Then
                        N225MSymbol = "167"
                    Else
                        N225MSymbol = "166"
                    End If

                    ' From here the prefix is shortmonth, and N225MSymbol is extended in place
                    ' with a two-digit month and the "0019.OS" suffix.
                    N225MSymbol = shortmonth                              '日経平均銘柄コードを代入
                    ' j counts Fridays (Weekday 6 under the default Sunday-first week) from day 1
                    ' up to today before 15:15, or up to tomorrow at or after 15:15. After 15:15,
                    ' tomorrow's Friday therefore already counts toward the roll.
                    If shorttime < "15:15" Then
                        For i = 1 To day
                            If Weekday(Format(Now(), "yyyy/MM") & "/" & Format(i, "00")) = 6 Then
                                j = j + 1
                            Else
                            End If
                        Next
                    Else
                        For i = 1 To day + 1
                            ' IsDate drops day + 1 when today is the last day of the month, so
                            ' Weekday is never handed a day that does not exist.
                            If IsDate(Format(Now(), "yyyy/MM") & "/" & Format(i, "00")) = True Then
                                If Weekday(Format(Now(), "yyyy/MM") & "/" & Format(i, "00")) = 6 Then
                                    j = j + 1
                                Else
                                End If
                            Else

                            End If
                        Next
                    End If

                    ' Fewer than two Fridays keeps the current quarter month, because month \ 3 *
                    ' 3 equals month here. For example, June with one Friday so far and shortmonth
                    ' "165" gives "165060019.OS".
                    If j < 2 Then
                        N225MSymbol = N225MSymbol & Format(month \ 3 * 3, "00") & "0019.OS"
                    Else
                        ' Two or more Fridays roll to the next quarter month, (month \ 3 + 1) * 3:
                        ' 6 gives 9 and 12 gives 15. When that value is above NTP_REF_ID, the
                        ' symbol moves to the following prefix with month 03.
                        If (month \ 3 + 1) * 3 > NTP_REF_ID Then
                            If N225MSymbol = "166" Then
                                N225MSymbol = "167"
                            Else
                                N225MSymbol = "168"
                            End If
                            ' The prefix is rebuilt from shortmonth: "165" becomes 166, whose
                            ' third character gives "166", and "169" becomes 170, giving "160".
                            ' That is the same digit year - 1845 produces once it has risen by
                            ' one.
                            N225MSymbol = "16" & Mid(CStr(CInt(shortmonth) + 1), 3, 1)
                            N225MSymbol = N225MSymbol & Format(3, "00") & "0019.OS"
                        Else
                            ' Otherwise the next quarter month keeps the shortmonth prefix; for
                            ' example, June with two Fridays counted gives shortmonth & "09" &
                            ' "0019.OS".
                            N225MSymbol = N225MSymbol & Format((month \ 3 + 1) * 3, "00") & "0019.OS"
                        End If
                    End If

                    ' Tickersymbol2 carries the chosen topic into the connect loop, and the jump
                    ' bypasses the stock-code branch together with its fotune_num of 4.
                    Tickersymbol2 = N225MSymbol
                    GoTo 1006

                Else

                    If CInt(Format(Now(), "yyyy")) Mod 2 = 0 Then
                        N225MSymbol = "167"
                    Else
                        N225MSymbol = "166"
                    End If
                    N225MSymbol = N225MSymbol & Format((month \ 3 + 1) * 3, "00") & "0019.OS"
                    ' For a non-quarter month, (month \ 3 + 1) * 3 is the next quarter month in
                    ' the same year and never exceeds 12: 1 and 2 give 3, 4 gives 6, and 10 and 11
                    ' give 12. No prefix roll is needed, so the symbol comes straight from
                    ' shortmonth.
                    N225MSymbol = shortmonth & Format((month \ 3 + 1) * 3, "00") & "0019.OS"
                    Tickersymbol2 = N225MSymbol
                    GoTo 1006

                End If

            End If
        ElseIf meigaracode = "1006" Then                                    '日経平均先物
            fotune_num = 1
            ' The other futures codes use a fixed continuous-contract topic in which only
            ' fxinputsymble varies.
            Tickersymbol2 = "N225.FUT" & fxinputsymble & ".OS"
            GoTo 1006
        ElseIf meigaracode = "1007" Then                                    'TOPIX先物
            fotune_num = 1
            Tickersymbol2 = "TOPX.FUT" & fxinputsymble & ".OS"
            GoTo 1006
        ElseIf meigaracode = "1008" Then                                    'TOPIX先物ミニ
            fotune_num = 1
            Tickersymbol2 = "TOPXM.FUT" & fxinputsymble & ".OS"
            GoTo 1006
        ElseIf meigaracode = "1009" Then                                    '東証マザーズ先物
            fotune_num = 1
            Tickersymbol2 = "MOT.FUT" & fxinputsymble & ".OS"
            GoTo 1006
        Else
            ' Any code not listed above, including an empty one, is treated as a stock code tried
            ' on four exchange suffixes; the ".T" set here is reassigned on the loop's first pass.
            fotune_num = 4
            Tickersymbol2 = meigaracode & ".T"
        End If
1006:
        '指定されたDDEサーバーに接続する
        For i = 1 To fotune_num
            ' Each pass builds one candidate topic. A Connect or Request that throws lands in the
            ' Catch, which blanks Tickersymbol2 so the test after the Try lets the loop move on to
            ' the next pass.
            Try

                If fotune_num = 4 Then
                    ' Suffix order decides which topic wins when a code answers on several: ".T"
                    ' first, then ".OS", ".OJ" and ".Q", and the first one that answers is kept.
                    Select Case i
                        Case 1
                            Tickersymbol2 = meigaracode & ".T" '東証
                        Case 2
                            Tickersymbol2 = meigaracode & ".OS" '大阪先物
                        Case 3
                            Tickersymbol2 = meigaracode & ".OJ" '大阪現物
                        Case 4
                            Tickersymbol2 = meigaracode & ".Q" '福岡証券取引所
                    End Select
                Else

                End If
                ' An empty code leaves Tickersymbol2 blank without touching any client, so every
                ' pass falls through and nothing is stored as connected.
                If meigaracode = "" Then
                    Tickersymbol2 = ""
                ElseIf id = 0 Then
                    ' The stored symbol is cleared before the attempt so it stays empty unless
                    ' this candidate succeeds.
                    NewDdeTickersymbol = ""
                    ' Passing Me as the synchronizing object makes NDde deliver this client's
                    ' events on the form's UI thread.
                    NewDdeClient = New NDde.Client.DdeClient("RSS", Tickersymbol2, Me)
                    NewDdeClient.Connect()

                    ' A Request for "現在値" in format 1 with a 60000 ms timeout tests whether the
                    ' server serves this topic; an unknown topic or a dead server ends in an
                    ' exception and the Catch.
                    value = NewDdeClient.Request("現在値", 1, 60000)
                Else
                    PositionDdeTickersymbol = ""
                    PositionDdeClient = New NDde.Client.DdeClient("RSS", Tickersymbol2, Me)
                    PositionDdeClient.Connect()

                    value = PositionDdeClient.Request("現在値", 1, 60000)
                End If

            Catch ex As Exception
                ' Blanking the topic is the only failure signal the code after the Try reads; the
                ' exception itself is discarded.
                Tickersymbol2 = ""
            End Try

            If Tickersymbol2 <> "" Then
                If id = 0 Then
                    ' Storing the topic marks this panel as connected, and DdeDisConnect tears
                    ' down only when this field is non-empty.
                    NewDdeTickersymbol = Tickersymbol2
                    '為替接続
                    If SecondBrandDde = True Then
                        ' fxddeserverid 1 selects service "MT4", topic "BID"; 0 and every other
                        ' value use "RSS", topic "USD/JPY.R". StartAdvise below and StopAdvise in
                        ' DdeDisConnect pick their item by the same test, so fxddeserverid and
                        ' DollDde must stay the same between connect and disconnect.
                        If fxddeserverid = 0 Then
                            NewDdeClient2 = New NDde.Client.DdeClient("RSS", "USD/JPY.R", Me)
                        ElseIf fxddeserverid = 1 Then
                            NewDdeClient2 = New NDde.Client.DdeClient("MT4", "BID", Me)
                        Else
                            NewDdeClient2 = New NDde.Client.DdeClient("RSS", "USD/JPY.R", Me)
                        End If

                        ' Without the exchange-rate server the stock's own feed still starts.
                        Try
                            NewDdeClient2.Connect()
                        Catch ex As Exception
                        End Try
                    Else
                    End If
                Else
                    PositionDdeTickersymbol = Tickersymbol2
                    '為替接続
                    If SecondBrandDde2 = True Then
                        ' Same server choice as the id 0 branch, gated by SecondBrandDde2 instead
                        ' of SecondBrandDde.
                        If fxddeserverid = 0 Then
                            PositionDdeClient2 = New NDde.Client.DdeClient("RSS", "USD/JPY.R", Me)
                        ElseIf fxddeserverid = 1 Then
                            PositionDdeClient2 = New NDde.Client.DdeClient("MT4", "BID", Me)
                        Else
                            PositionDdeClient2 = New NDde.Client.DdeClient("RSS", "USD/JPY.R", Me)
                        End If

                        ' Without the exchange-rate server the stock's own feed still starts.
                        Try
                            PositionDdeClient2.Connect()
                        Catch ex As Exception
                        End Try
                    Else
                    End If
                End If
                ' Exit For keeps the first topic that answered; for a stock code, later suffixes
                ' are not tried.
                Exit For
            End If


        Next

        ' Tickersymbol2 is non-empty here only when a pass succeeded, because every failure path
        ' and the empty-code path blank it.
        If Tickersymbol2 <> "" Then
            If id = 0 Then
                ' DdeRequest runs first, and then NewDdeClientChangeValue is attached to the
                ' client just created before any StartAdvise, so it is in place before any link is
                ' started.
                DdeRequest(Tickersymbol2, id)
                '呼び値をセットする
                AddHandler NewDdeClient.Advise, AddressOf NewDdeClientChangeValue

                '先物
                NewDdeClient.StartAdvise("始値", 1, True, 60000)
                ' Each link uses format 1, hot mode so the data arrives with each notification,
                ' and a 60000 ms timeout. DdeDisConnect stops these 38 items in the same order, so
                ' an item added or removed here must change there too.
                NewDdeClient.StartAdvise("高値", 1, True, 60000)
                NewDdeClient.StartAdvise("安値", 1, True, 60000)
                ' None of these calls is inside a Try, so a throwing StartAdvise leaves DdeConnect
                ' with the remaining items unadvised while the topic is already stored as
                ' connected.
                NewDdeClient.StartAdvise("現在値", 1, True, 60000)
                NewDdeClient.StartAdvise("前日比", 1, True, 60000)
                NewDdeClient.StartAdvise("出来高", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量８", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量７", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量６", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量５", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量４", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量３", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量２", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配数量１", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量１", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量２", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量３", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量４", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量５", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量６", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量７", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配数量８", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値８", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値７", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値６", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値５", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値４", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値３", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値２", 1, True, 60000)
                NewDdeClient.StartAdvise("最良売気配値１", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値１", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値２", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値３", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値４", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値５", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値６", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値７", 1, True, 60000)
                NewDdeClient.StartAdvise("最良買気配値８", 1, True, 60000)

                '現在値を呼ぶだけだと初回時に反応しないのでとりあえず逐一呼んでおくことにする

                If SecondBrandDde = True Then
                    ' The exchange-rate client raises its updates into the same
                    ' NewDdeClientChangeValue handler as the quote client. Its StartAdvise is not
                    ' guarded, unlike its Connect above.
                    AddHandler NewDdeClient2.Advise, AddressOf NewDdeClientChangeValue
                    If fxddeserverid = 0 Then
                        NewDdeClient2.StartAdvise("買気配値", 1, True, 60000)
                    ElseIf fxddeserverid = 1 Then
                        ' On the MT4 server the item is fxsimbleusd when DollDde is on and
                        ' fxsimbledj30m otherwise; DdeDisConnect repeats this choice so that it
                        ' stops the same item.
                        If DollDde = True Then
                            NewDdeClient2.StartAdvise(fxsimbleusd, 1, True, 60000)
                        Else
                            NewDdeClient2.StartAdvise(fxsimbledj30m, 1, True, 60000)
                        End If
                    Else
                        NewDdeClient2.StartAdvise("買気配値", 1, True, 60000)
                    End If

                Else
                End If
            Else
                ' Same sequence as the id 0 branch, on the Position* clients, with
                ' PositionDdeClientChangeValue as the handler.
                DdeRequest(Tickersymbol2, id)
                '呼び値をセットする
                AddHandler PositionDdeClient.Advise, AddressOf PositionDdeClientChangeValue

                '先物
                PositionDdeClient.StartAdvise("始値", 1, True, 60000)
                PositionDdeClient.StartAdvise("高値", 1, True, 60000)
                PositionDdeClient.StartAdvise("安値", 1, True, 60000)
                PositionDdeClient.StartAdvise("現在値", 1, True, 60000)
                PositionDdeClient.StartAdvise("前日比", 1, True, 60000)
                PositionDdeClient.StartAdvise("出来高", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量８", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量７", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量６", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量５", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量４", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量３", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量２", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配数量１", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量１", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量２", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量３", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量４", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量５", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量６", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量７", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配数量８", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値８", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値７", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値６", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値５", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値４", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値３", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値２", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良売気配値１", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値１", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値２", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値３", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値４", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値５", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値６", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値７", 1, True, 60000)
                PositionDdeClient.StartAdvise("最良買気配値８", 1, True, 60000)

                '現在値を呼ぶだけだと初回時に反応しないのでとりあえず逐一呼んでおくことにする

                If SecondBrandDde2 = True Then
                    ' Gated by SecondBrandDde2 and DollDde2, which DdeDisConnect reads again for
                    ' every id other than 0.
                    AddHandler PositionDdeClient2.Advise, AddressOf PositionDdeClientChangeValue
                    If fxddeserverid = 0 Then
                        PositionDdeClient2.StartAdvise("買気配値", 1, True, 60000)
                    ElseIf fxddeserverid = 1 Then
                        If DollDde2 = True Then
                            PositionDdeClient2.StartAdvise(fxsimbleusd, 1, True, 60000)
                        Else
                            PositionDdeClient2.StartAdvise(fxsimbledj30m, 1, True, 60000)
                        End If
                    Else
                        PositionDdeClient2.StartAdvise("買気配値", 1, True, 60000)
                    End If


                Else
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stops and disconnects the clients for one panel and then blanks that panel's text boxes; id
    ''' 0 selects the New* panel and any other id the Position* panel.
    ''' </summary>
    Private Sub DdeDisConnect(ByVal id As Integer)
        If id = 0 Then
            ' An empty NewDdeTickersymbol means no connect has succeeded since the last teardown,
            ' so no client is touched and only the text boxes are cleared.
            If NewDdeTickersymbol = "" Then
            Else
                ' The outer Try makes any failure, including a throwing Disconnect or a failed
                ' exchange-rate stop, fall through to clearing NewDdeTickersymbol, so the next
                ' DdeConnect starts from a disconnected state.
                Try
                    ' The 38 items that DdeConnect advised, in the same order. Should one stop
                    ' fail, the inner Try still lets Disconnect below run.
                    Try
                    NewDdeClient.StopAdvise("始値", 60000)
                    NewDdeClient.StopAdvise("高値", 60000)
                    NewDdeClient.StopAdvise("安値", 60000)
                    NewDdeClient.StopAdvise("現在値", 60000)
                    NewDdeClient.StopAdvise("前日比", 60000)
                    NewDdeClient.StopAdvise("出来高", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量８", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量７", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量６", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量５", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量４", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量３", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量２", 60000)
                    NewDdeClient.StopAdvise("最良売気配数量１", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量１", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量２", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量３", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量４", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量５", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量６", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量７", 60000)
                    NewDdeClient.StopAdvise("最良買気配数量８", 60000)
                    NewDdeClient.StopAdvise("最良売気配値８", 60000)
                    NewDdeClient.StopAdvise("最良売気配値７", 60000)
                    NewDdeClient.StopAdvise("最良売気配値６", 60000)
                    NewDdeClient.StopAdvise("最良売気配値５", 60000)
                    NewDdeClient.StopAdvise("最良売気配値４", 60000)
                    NewDdeClient.StopAdvise("最良売気配値３", 60000)
                    NewDdeClient.StopAdvise("最良売気配値２", 60000)
                    NewDdeClient.StopAdvise("最良売気配値１", 60000)
                    NewDdeClient.StopAdvise("最良買気配値１", 60000)
                    NewDdeClient.StopAdvise("最良買気配値２", 60000)
                    NewDdeClient.StopAdvise("最良買気配値３", 60000)
                    NewDdeClient.StopAdvise("最良買気配値４", 60000)
                    NewDdeClient.StopAdvise("最良買気配値５", 60000)
                    NewDdeClient.StopAdvise("最良買気配値６", 60000)
                    NewDdeClient.StopAdvise("最良買気配値７", 60000)
                    NewDdeClient.StopAdvise("最良買気配値８", 60000)
                    Catch ex As Exception
                    End Try
                    ' The quote client is disconnected before the exchange-rate client is touched,
                    ' so a failure on the second client cannot keep the first one open.
                    NewDdeClient.Disconnect()

                    ' SecondBrandDde, fxddeserverid and DollDde are read now, not as they were at
                    ' connect time. If any of them changed, this branch can stop an item that was
                    ' never advised or skip a client that is still connected.
                    If SecondBrandDde = True Then
                        If fxddeserverid = 0 Then
                            NewDdeClient2.StopAdvise("買気配値", 60000)
                        ElseIf fxddeserverid = 1 Then
                            If DollDde = True Then
                                NewDdeClient2.StopAdvise(fxsimbleusd, 60000)
                            Else
                                NewDdeClient2.StopAdvise(fxsimbledj30m, 60000)
                            End If
                        Else
                            NewDdeClient2.StopAdvise("買気配値", 60000)
                        End If
                        NewDdeClient2.Disconnect()
                    Else
                    End If

                Catch ex As Exception
                End Try
                ' Reached on every path through this block, whether or not the stops and
                ' disconnects succeeded.
                NewDdeTickersymbol = ""
            End If
            ' The boxes are blanked even when nothing was connected, so each DdeConnect call
            ' starts from an empty panel: _kakaku 0–5, _uri 0–7, _kai 8–15 and _kehaine 0–15.
            _kakaku_Text_0.Text = ""
            _kakaku_Text_1.Text = ""
            _kakaku_Text_2.Text = ""
            _kakaku_Text_3.Text = ""
            _kakaku_Text_4.Text = ""
            _kakaku_Text_5.Text = ""

            _uri_Text_0.Text = ""
            _uri_Text_1.Text = ""
            _uri_Text_2.Text = ""
            _uri_Text_3.Text = ""
            _uri_Text_4.Text = ""
            _uri_Text_5.Text = ""
            _uri_Text_6.Text = ""
            _uri_Text_7.Text = ""
            _kai_Text_8.Text = ""
            _kai_Text_9.Text = ""
            _kai_Text_10.Text = ""
            _kai_Text_11.Text = ""
            _kai_Text_12.Text = ""
            _kai_Text_13.Text = ""
            _kai_Text_14.Text = ""
            _kai_Text_15.Text = ""
            _kehaine_Text_0.Text = ""
            _kehaine_Text_1.Text = ""
            _kehaine_Text_2.Text = ""
            _kehaine_Text_3.Text = ""
            _kehaine_Text_4.Text = ""
            _kehaine_Text_5.Text = ""
            _kehaine_Text_6.Text = ""
            _kehaine_Text_7.Text = ""
            _kehaine_Text_8.Text = ""
            _kehaine_Text_9.Text = ""
            _kehaine_Text_10.Text = ""
            _kehaine_Text_11.Text = ""
            _kehaine_Text_12.Text = ""
            _kehaine_Text_13.Text = ""
            _kehaine_Text_14.Text = ""
            _kehaine_Text_15.Text = ""

        Else
            ' Same teardown as the id 0 branch, for the Position* clients, gated by
            ' PositionDdeTickersymbol and using SecondBrandDde2 and DollDde2.
            If PositionDdeTickersymbol = "" Then

            Else
                Try
                    ' The 38 items that DdeConnect advised, in the same order. Should one stop
                    ' fail, the inner Try still lets Disconnect below run.
                    Try
                    PositionDdeClient.StopAdvise("始値", 60000)
                    PositionDdeClient.StopAdvise("高値", 60000)
                    PositionDdeClient.StopAdvise("安値", 60000)
                    PositionDdeClient.StopAdvise("現在値", 60000)
                    PositionDdeClient.StopAdvise("前日比", 60000)
                    PositionDdeClient.StopAdvise("出来高", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量８", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量７", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量６", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量５", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量４", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量３", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量２", 60000)
                    PositionDdeClient.StopAdvise("最良売気配数量１", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量１", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量２", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量３", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量４", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量５", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量６", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量７", 60000)
                    PositionDdeClient.StopAdvise("最良買気配数量８", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値８", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値７", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値６", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値５", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値４", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値３", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値２", 60000)
                    PositionDdeClient.StopAdvise("最良売気配値１", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値１", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値２", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値３", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値４", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値５", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値６", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値７", 60000)
                    PositionDdeClient.StopAdvise("最良買気配値８", 60000)
                    Catch ex As Exception
                    End Try
                    ' As in the id 0 branch, the quote client is disconnected before the
                    ' exchange-rate client's stop, so a failure there cannot leave this one open.
                    PositionDdeClient.Disconnect()

                    If SecondBrandDde2 = True Then
                        If fxddeserverid = 0 Then
                            PositionDdeClient2.StopAdvise("買気配値", 60000)
                        ElseIf fxddeserverid = 1 Then
                            If DollDde2 = True Then
                                PositionDdeClient2.StopAdvise(fxsimbleusd, 60000)
                            Else
                                PositionDdeClient2.StopAdvise(fxsimbledj30m, 60000)
                            End If
                        Else
                            PositionDdeClient2.StopAdvise("買気配値", 60000)
                        End If
                        PositionDdeClient2.Disconnect()
                    Else
                    End If

                Catch ex As Exception
                End Try
                ' Clearing this field lets DdeConnect store a fresh topic for this panel, and
                ' makes a repeated DdeDisConnect skip the clients.
                PositionDdeTickersymbol = ""
            End If
            ' Mirrors the id 0 clearing on the *2 set of boxes, again regardless of whether
            ' anything was connected.
            _kakaku2_Text_0.Text = ""
            _kakaku2_Text_1.Text = ""
            _kakaku2_Text_2.Text = ""
            _kakaku2_Text_3.Text = ""
            _kakaku2_Text_4.Text = ""
            _kakaku2_Text_5.Text = ""

            _uri2_Text_0.Text = ""
            _uri2_Text_1.Text = ""
            _uri2_Text_2.Text = ""
            _uri2_Text_3.Text = ""
            _uri2_Text_4.Text = ""
            _uri2_Text_5.Text = ""
            _uri2_Text_6.Text = ""
            _uri2_Text_7.Text = ""
            _kai2_Text_8.Text = ""
            _kai2_Text_9.Text = ""
            _kai2_Text_10.Text = ""
            _kai2_Text_11.Text = ""
            _kai2_Text_12.Text = ""
            _kai2_Text_13.Text = ""
            _kai2_Text_14.Text = ""
            _kai2_Text_15.Text = ""
            _kehaine2_Text_0.Text = ""
            _kehaine2_Text_1.Text = ""
            _kehaine2_Text_2.Text = ""
            _kehaine2_Text_3.Text = ""
            _kehaine2_Text_4.Text = ""
            _kehaine2_Text_5.Text = ""
            _kehaine2_Text_6.Text = ""
            _kehaine2_Text_7.Text = ""
            _kehaine2_Text_8.Text = ""
            _kehaine2_Text_9.Text = ""
            _kehaine2_Text_10.Text = ""
            _kehaine2_Text_11.Text = ""
            _kehaine2_Text_12.Text = ""
            _kehaine2_Text_13.Text = ""
            _kehaine2_Text_14.Text = ""
            _kehaine2_Text_15.Text = ""
        End If

    End Sub

End Class
