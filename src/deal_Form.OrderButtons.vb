' Handles the order panel's buttons, the repay-date combo and clicks on the position grid, sending
' each action to one of four broker routines chosen by calvafencompanyid (1 to 4). Long actions
' freeze window painting with LockWindowUpdate and show the wait cursor, then release both once
' the routine returns. A grid click records PositionlistClickIndex, clears two-step-auth flags,
' checks the sell quantity and opens that broker's position order form. Both the grid click and
' the search button recompute the shared OneTick from a code box and a price box. The order
' buttons ask for confirmation unless AutoDealMsgControl is set; in that case they place the order
' at once and keep the MultisystemId already in autodealdata.
Option Strict Off
Option Explicit On

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------
    '        MSFlexGrid2 mouse down event
    '-----------------------------------------------------------------------------------------
    Private Sub MSFlexGrid2_MouseDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSFlexGridLib.DMSFlexGridEvents_MouseDownEvent) Handles MSFlexGrid2.MouseDownEvent

        ' Quantity handed to the position order form, as a string; it stays empty unless one of
        ' the quantity paths fills it.
        Dim LimitValue As String = ""

        ' Button 1 is the left button. The branch for button 2 is empty, so a right click does
        ' nothing.
        If eventArgs.Button = 1 Then
            ' Rows 0 and 1 are never treated as positions. Data rows start at grid row 2, which
            ' maps to Positionlist(VScroll2.Value + 1) through VScroll2.Value + Row - 1 below.
            If MSFlexGrid2.Row >= 2 Then
                ' Setting Col to 0 makes Text return column 0 of the clicked row. Only rows whose
                ' first cell starts with "https" go on, so blank rows do nothing. That whole cell
                ' text is the first argument to every ShowPositionOrderForm call.
                MSFlexGrid2.Col = 0
                If Mid(MSFlexGrid2.Text, 1, 5) = "https" Then

                    'オートログイン走行中のリトライカウンター更新
                    PositionOrderRetryCount = 0

                    '２段階認証 初期化
                    If Deal2_Option(0).Checked = True Then
                        ' Deal2_Option picks which auth flags to clear. Options 0 and 2 both clear
                        ' the stk_mgn0 pair, option 1 clears the stk_mgn1 pair and option 3 clears
                        ' account_futures. With no option checked, no flag is cleared.
                        account0_stk_mgn0 = False
                        account1_stk_mgn0 = False
                    ElseIf Deal2_Option(1).Checked = True Then
                        account0_stk_mgn1 = False
                        account1_stk_mgn1 = False
                    ElseIf Deal2_Option(2).Checked = True Then
                        account0_stk_mgn0 = False
                        account1_stk_mgn0 = False
                    ElseIf Deal2_Option(3).Checked = True Then
                        account_futures = False
                    End If
                    ' Grid clicks drop DDE channel 1 before the order form opens. The search
                    ' button drops channel 0 instead.
                    DdeDisConnect(1)

                    'クリックした列の記録
                    PositionlistClickIndex = VScroll2.Value + MSFlexGrid2.Row - 1

                    '建玉一覧（検索結果）のクリックでログアウト抑止を一時停止
                    If administratorpasscheck = True Then
                        ' Administrator mode asks this on every qualifying click. Yes sets
                        ' LogoutControlActionStop, relabels search2_Command and clears all five
                        ' auth flags whatever Deal2_Option says. No clears the stop flag and
                        ' restores the label.
                        If MsgBox("ログアウト抑止の処理を一時停止しますか？", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "株てくおーと") = MsgBoxResult.Yes Then
                            LogoutControlActionStop = True
                            Me.search2_Command.Text = "停止"
                            '２段階認証 初期化
                            account0_stk_mgn0 = False
                            account1_stk_mgn0 = False
                            account0_stk_mgn1 = False
                            account1_stk_mgn1 = False
                            account_futures = False
                        Else
                            LogoutControlActionStop = False
                            Me.search2_Command.Text = "検索"
                        End If
                    End If

                    ' calvafencompanyid picks the broker path 1 to 4. Any other value opens no
                    ' order form, but the tick size below is still recomputed.
                    If calvafencompanyid = 1 Then
                        ' On path 1 only the futures option (3) asks for a quantity. Every other
                        ' option sends the whole positionValue without checking waitValue.
                        If Deal2_Option(3).Checked = True Then
                            '返済注文可能口数がある場合
                            If (Positionlist(PositionlistClickIndex).positionValue - Positionlist(PositionlistClickIndex).waitValue) >= 1 Then
                                ' The prompt appears only when at least one unit is free, that is
                                ' positionValue minus waitValue is at least 1. Cancelling the box
                                ' gives an empty string, which fails IsNumeric and shows the "not
                                ' entered" message.
                                LimitValue = InputBox("売却数量を入力して下さい。", "株てくおーと")
                                If IsNumeric(LimitValue) = True Then
                                    ' Worked example: positionValue 10 and waitValue 3 leave 7
                                    ' free. Input 5 gives 10 - 3 - 5 = 2, which is at least 0, so
                                    ' the form opens. Input 8 gives -1 and shows the "too many"
                                    ' message.
                                    If (Positionlist(PositionlistClickIndex).positionValue - Positionlist(PositionlistClickIndex).waitValue - CDbl(LimitValue)) >= 0 Then
                                        ' LockWindowUpdate with the active window's handle stops
                                        ' its redraw while the form is built. The matching
                                        ' LockWindowUpdate(0) after the call lets it repaint.
                                        LockWindowUpdate(GetActiveWindow())
                                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                                        ' The quantity goes in as the typed string. All four paths
                                        ' pass -1 as the last argument.
                                        ShowPositionOrderForm(MSFlexGrid2.Text, LimitValue, -1)
                                        LockWindowUpdate(0)
                                        Me.Cursor = System.Windows.Forms.Cursors.Default
                                    Else
                                        Call MsgBox("売却数量が多すぎます。", MsgBoxStyle.Exclamation, "株てくおーと")
                                    End If
                                Else
                                    Call MsgBox("売却数量が入力されていません。", MsgBoxStyle.Exclamation, "株てくおーと")
                                End If
                            Else
                                Call MsgBox("返済注文を依頼中です。", MsgBoxStyle.Exclamation, "株てくおーと")
                            End If
                        Else
                            LockWindowUpdate(GetActiveWindow())
                            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                            ' The full position size is passed here, even if part of it is already
                            ' waiting on a repay order.
                            ShowPositionOrderForm(MSFlexGrid2.Text, Positionlist(PositionlistClickIndex).positionValue, -1)
                            LockWindowUpdate(0)
                            Me.Cursor = System.Windows.Forms.Cursors.Default
                        End If
                    ElseIf calvafencompanyid = 2 Then
                        LockWindowUpdate(GetActiveWindow())
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        ' Path 2 also passes the row's meigaracode. It runs no quantity check
                        ' before opening the form.
                        ShowPositionOrderForm2(MSFlexGrid2.Text, Positionlist(PositionlistClickIndex).positionValue, Positionlist(PositionlistClickIndex).meigaracode, -1)
                        LockWindowUpdate(0)
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    ElseIf calvafencompanyid = 3 Then
                        LockWindowUpdate(GetActiveWindow())
                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                        ' Path 3 passes the full positionValue, with no prompt and no check.
                        ShowPositionOrderForm3(MSFlexGrid2.Text, Positionlist(PositionlistClickIndex).positionValue, -1)
                        LockWindowUpdate(0)
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    ElseIf calvafencompanyid = 4 Then
                        'モバイルサイトの銘柄コードは固定値（6501＞1000，2914，1000＞1001）なので
                        If Login4mobile = True And (Positionlist(PositionlistClickIndex).meigaracode = "1000" Or Positionlist(PositionlistClickIndex).meigaracode = "1001") Then
                            ' This block runs before the free-quantity test, so a blocked code
                            ' never reaches the quantity checks.
                            Call MsgBox("モバイルサイトで日経先物の売買はできません。", MsgBoxStyle.Exclamation, "株てくおーと")
                        Else
                            '返済注文可能口数がある場合
                            If (Positionlist(PositionlistClickIndex).positionValue - Positionlist(PositionlistClickIndex).waitValue) >= 1 Then
                                ' Only the mobile login prompts for a quantity. Otherwise
                                ' LimitValue is set to exactly the free amount, so the numeric and
                                ' "too many" checks below always pass. For example, 10 held and 3
                                ' waiting gives "7", and 10 - 3 - 7 = 0.
                                If Login4mobile = True Then
                                    LimitValue = InputBox("売却数量を入力して下さい。", "株てくおーと")
                                Else
                                    LimitValue = CStr(Positionlist(PositionlistClickIndex).positionValue - Positionlist(PositionlistClickIndex).waitValue)
                                End If
                                If IsNumeric(LimitValue) = True Then
                                    If (Positionlist(PositionlistClickIndex).positionValue - Positionlist(PositionlistClickIndex).waitValue - CDbl(LimitValue)) >= 0 Then
                                        LockWindowUpdate(GetActiveWindow())
                                        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                                        ' Path 4 passes both the chosen quantity and the row's
                                        ' meigaracode.
                                        Call ShowPositionOrderForm4(MSFlexGrid2.Text, LimitValue, Positionlist(PositionlistClickIndex).meigaracode, -1)
                                        LockWindowUpdate(0)
                                        Me.Cursor = System.Windows.Forms.Cursors.Default
                                    Else
                                        Call MsgBox("売却数量が多すぎます。", MsgBoxStyle.Exclamation, "株てくおーと")
                                    End If
                                Else
                                    Call MsgBox("売却数量が入力されていません。", MsgBoxStyle.Exclamation, "株てくおーと")
                                End If
                            Else
                                Call MsgBox("返済注文を依頼中です。", MsgBoxStyle.Exclamation, "株てくおーと")
                            End If
                        End If
                    End If

                    ' OneTick is rebuilt after any path has run. It reads the current
                    ' meigara_code2 and kakaku2_Text(3) boxes, not the clicked row's data, and a
                    ' non-numeric code gives 1.
                    If IsNumeric(meigara_code2.Text) = False Then
                        OneTick = 1
                    Else
                        ' Codes 1005 to 1009 get a fixed OneTick whatever the price is. Every
                        ' other numeric code falls through to the price bands.
                        If CInt(meigara_code2.Text) = 1005 Then
                            OneTick = 5
                        ElseIf CInt(meigara_code2.Text) = 1006 Then
                            OneTick = 10
                        ElseIf CInt(meigara_code2.Text) = 1007 Then
                            OneTick = 0.5
                        ElseIf CInt(meigara_code2.Text) = 1008 Then
                            OneTick = 0.5
                        ElseIf CInt(meigara_code2.Text) = 1009 Then
                            OneTick = 0.5
                        ElseIf IsNumeric(kakaku2_Text(3).Text) = False Then
                            OneTick = 1
                        Else
                            ' Each band includes its upper bound, and the first true test in this
                            ' rising ElseIf chain wins. For example, 3000 gives 1, 3000.5 gives 5,
                            ' 30000 gives 10 and 50001 gives 100. The last test, above 50000000,
                            ' is always true when it is reached.
                            If CDbl(kakaku2_Text(3).Text) <= 3000 Then
                                OneTick = 1
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 5000 Then
                                OneTick = 5
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 30000 Then
                                OneTick = 10
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 50000 Then
                                OneTick = 50
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 300000 Then
                                OneTick = 100
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 500000 Then
                                OneTick = 500
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 3000000 Then
                                OneTick = 1000
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 5000000 Then
                                OneTick = 5000
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 30000000 Then
                                OneTick = 10000
                            ElseIf CDbl(kakaku2_Text(3).Text) <= 50000000 Then
                                OneTick = 50000
                            ElseIf CDbl(kakaku2_Text(3).Text) > 50000000 Then
                                OneTick = 100000
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf eventArgs.Button = 2 Then
        End If

    End Sub

    '-----------------------------------------------------------------------------------------
    '        oder コマンドボタンクリック
    '-----------------------------------------------------------------------------------------
    Private Sub oder_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oder_Command.Click

        ' With AutoDealMsgControl off, a person must confirm. DefaultButton2 makes No the default,
        ' so pressing Enter cancels the order.
        If AutoDealMsgControl = False Then

            Select Case MsgBox("新規注文を発注しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと")
                Case MsgBoxResult.Yes
                    LockWindowUpdate(GetActiveWindow())
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    ' A manual order always carries system ID 0. The automatic branch below leaves
                    ' the ID that autodealdata already holds.
                    autodealdata.MultisystemId = 0
                    '管理者モードでシステムIDと発注日時を表示
                    If administratorpasscheck = True Then
                        NewOrderDateTime_Label.Visible = True
                        ' Simulation mode stamps the simulated tick time instead of the clock, so
                        ' the label matches the replayed data.
                        If TickDataSimulationMode = True Then
                            NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss")
                        Else
                            NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss")
                        End If
                    End If

                    If calvafencompanyid = 1 Then
                        ' Each subOder1x routine places the new order for its broker. With an
                        ' unknown company ID, only the lock and cursor change.
                        Call subOder11()
                    ElseIf calvafencompanyid = 2 Then
                        Call subOder12()
                    ElseIf calvafencompanyid = 3 Then
                        Call subOder13()
                    ElseIf calvafencompanyid = 4 Then
                        Call subOder14()
                    End If

                    LockWindowUpdate(0)
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                ' Choosing No does nothing; the lock and wait cursor were never set on that
                ' branch.
                Case MsgBoxResult.No

            End Select
        Else
            ' The automatic branch skips confirmation and places the order immediately.
            LockWindowUpdate(GetActiveWindow())
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            '管理者モードでシステムIDと発注日時を表示
            If administratorpasscheck = True Then
                NewOrderDateTime_Label.Visible = True
                If TickDataSimulationMode = True Then
                    ' The automatic label adds the system name and its ID padded to three digits,
                    ' so ID 7 shows as "007".
                    NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss") & "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）"
                Else
                    NewOrderDateTime_Label.Text = "新規注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss") & "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）"
                End If
            End If

            If calvafencompanyid = 1 Then
                Call subOder11()
            ElseIf calvafencompanyid = 2 Then
                Call subOder12()
            ElseIf calvafencompanyid = 3 Then
                Call subOder13()
            ElseIf calvafencompanyid = 4 Then
                Call subOder14()
            End If

            LockWindowUpdate(0)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    '-----------------------------------------------------------------------------------------
    '        oder2 コマンドボタンクリック
    '-----------------------------------------------------------------------------------------
    Private Sub oder2_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles oder2_Command.Click

        If AutoDealMsgControl = False Then
            ' This is the repay counterpart of oder_Command_Click and has the same confirm and
            ' automatic split.
            Select Case MsgBox("返済注文を発注しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.DefaultButton2, "株てくおーと")
                Case MsgBoxResult.Yes
                    LockWindowUpdate(GetActiveWindow())
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    ' Manual repay orders also reset MultisystemId to 0 before the label and
                    ' routine run.
                    autodealdata.MultisystemId = 0
                    '管理者モードでシステムIDと発注日時を表示
                    If administratorpasscheck = True Then
                        PositionOrderDateTime_Label.Visible = True
                        If TickDataSimulationMode = True Then
                            PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss")
                        Else
                            PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss")
                        End If
                    End If

                    If calvafencompanyid = 1 Then
                        Call subOoder21()
                        ' Only the manual path-1 repay clears PaymentDivision after its routine.
                        ' The automatic path-1 branch below leaves it untouched.
                        PaymentDivision = False
                    ElseIf calvafencompanyid = 2 Then
                        Call subOoder22()
                    ElseIf calvafencompanyid = 3 Then
                        Call subOoder23()
                    ElseIf calvafencompanyid = 4 Then
                        Call subOoder24()
                    End If

                    LockWindowUpdate(0)
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                Case MsgBoxResult.No

            End Select
        Else
            LockWindowUpdate(GetActiveWindow())
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            '管理者モードでシステムIDと口数と発注日時を表示
            If administratorpasscheck = True Then
                PositionOrderDateTime_Label.Visible = True
                If TickDataSimulationMode = True Then
                    ' The automatic repay label also shows autodealdata.OrderValue as the order
                    ' quantity.
                    PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(TickDataSimulationDateTime, "yyyy/MM/dd HH:mm:ss") & "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）　　口数 ： " & autodealdata.OrderValue
                Else
                    PositionOrderDateTime_Label.Text = "返済注文日時 ： " & Format(Now, "yyyy/MM/dd HH:mm:ss") & "　　 システム ： " & fncSystemName(autodealdata.MultisystemId) & "（" & Format(autodealdata.MultisystemId, "000") & "）　　口数 ： " & autodealdata.OrderValue
                End If
            End If

            If calvafencompanyid = 1 Then
                ' These are the same broker routines as in the confirmed branch, run here without
                ' a prompt.
                Call subOoder21()
            ElseIf calvafencompanyid = 2 Then
                Call subOoder22()
            ElseIf calvafencompanyid = 3 Then
                Call subOoder23()
            ElseIf calvafencompanyid = 4 Then
                Call subOoder24()
            End If

            LockWindowUpdate(0)
            Me.Cursor = System.Windows.Forms.Cursors.Default

        End If
    End Sub

    '-----------------------------------------------------------------------------------------
    '        OderDay2 コンボボックス選択変更
    '-----------------------------------------------------------------------------------------
    Private Sub OderDay2_Combo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OderDay2_Combo.SelectedIndexChanged

        Dim k As Short
        Dim wk() As String, s As String
        Dim i As Short
        Dim WaitValue As Decimal = 0

        ' Sizes the buffer that token fills when it splits the label text below.
        ReDim wk(10000)

        '注文中数量
        For i = 1 To Positionrepaycount
            ' Adds quotValue over Positionrepay entries 1 to Positionrepaycount (1-based) as
            ' Decimal to get the total on order. CDec raises an error if any quotValue is not
            ' numeric.
            WaitValue = WaitValue + CDec(Positionrepay(i).quotValue)
        Next

        orderWaitValue2_Label.Text = WaitValue & " 株"
        '返済可能数量
        If Positionrepaycount = OderDay2_Combo.SelectedIndex Then
            stockValue2_Label.Text = orderWaitValue2_Label.Text
        Else
            stockValue2_Label.Text = Positionrepay(OderDay2_Combo.SelectedIndex + 1).quotValue & " 株"
        End If

        s = stockValue2_Label.Text

        ' The label text, such as "5 株", is split on spaces and wk(1) is copied into
        ' orderValue2_Text. The quantity box therefore follows whatever the label shows.
        token(s, " ", wk, k)
        orderValue2_Text.Text = wk(1)

    End Sub

    '-----------------------------------------------------------------------------------------
    '        refresh コマンドボタンクリック
    '-----------------------------------------------------------------------------------------
    Private Sub refresh_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles refresh_Command.Click

        ' The button stays disabled until the refresh returns, so a second click cannot start an
        ' overlapping refresh.
        refresh_Command.Enabled = False
        LockWindowUpdate(GetActiveWindow())
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If calvafencompanyid = 1 Then
            ' subRefresh1x refreshes the new-order side for the chosen broker.
            Call subRefresh11()
        ElseIf calvafencompanyid = 2 Then
            Call subRefresh12()
        ElseIf calvafencompanyid = 3 Then
            Call subRefresh13()
        ElseIf calvafencompanyid = 4 Then
            Call subRefresh14()
        End If
        ' Focus goes back to the new-order button after the refresh.
        oder_Command.Focus()

        LockWindowUpdate(0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        refresh_Command.Enabled = True

    End Sub


    '-----------------------------------------------------------------------------------------
    '        refresh2 コマンドボタンクリック
    '-----------------------------------------------------------------------------------------
    Private Sub refresh2_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles refresh2_Command.Click

        ' Same disable, lock and dispatch pattern as refresh_Command_Click, but it calls the
        ' PositionRefreshCase2x routines and then focuses oder2_Command.
        refresh2_Command.Enabled = False
        LockWindowUpdate(GetActiveWindow())
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        If calvafencompanyid = 1 Then
            Call PositionRefreshCase21()
        ElseIf calvafencompanyid = 2 Then
            Call PositionRefreshCase22()
        ElseIf calvafencompanyid = 3 Then
            Call PositionRefreshCase23()
        ElseIf calvafencompanyid = 4 Then
            Call PositionRefreshCase24()
        End If
        oder2_Command.Focus()


        LockWindowUpdate(0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        refresh2_Command.Enabled = True

    End Sub

    '-----------------------------------------------------------------------------------------
    '        search コマンドボタンクリック
    '-----------------------------------------------------------------------------------------

    Private Sub search_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles search_Command.Click

        ' The button is disabled for the whole search and re-enabled at the end.
        search_Command.Enabled = False
        LockWindowUpdate(GetActiveWindow())
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Search drops DDE channel 0, while the grid click drops channel 1.
        DdeDisConnect(0)

        ' The search box text is passed on, but the OneTick calculation below reads meigara_code
        ' and kakaku_Text(3) as the search routine leaves them.
        Call search_Command_Click2(meigara_search_code_Text.Text)

        ' Uses the same code and price-band rules as the grid-click calculation, but applied to
        ' the first panel's fields.
        If IsNumeric(meigara_code.Text) = False Then
            OneTick = 1
        Else
            If CInt(meigara_code.Text) = 1005 Then
                OneTick = 5
            ElseIf CInt(meigara_code.Text) = 1006 Then
                OneTick = 10
            ElseIf CInt(meigara_code.Text) = 1007 Then
                OneTick = 0.5
            ElseIf CInt(meigara_code.Text) = 1008 Then
                OneTick = 0.5
            ElseIf CInt(meigara_code.Text) = 1009 Then
                OneTick = 0.5
            ElseIf IsNumeric(kakaku_Text(3).Text) = False Then
                OneTick = 1
            Else
                If CDbl(kakaku_Text(3).Text) <= 3000 Then
                    OneTick = 1
                ElseIf CDbl(kakaku_Text(3).Text) <= 5000 Then
                    OneTick = 5
                ElseIf CDbl(kakaku_Text(3).Text) <= 30000 Then
                    OneTick = 10
                ElseIf CDbl(kakaku_Text(3).Text) <= 50000 Then
                    OneTick = 50
                ElseIf CDbl(kakaku_Text(3).Text) <= 300000 Then
                    OneTick = 100
                ElseIf CDbl(kakaku_Text(3).Text) <= 500000 Then
                    OneTick = 500
                ElseIf CDbl(kakaku_Text(3).Text) <= 3000000 Then
                    OneTick = 1000
                ElseIf CDbl(kakaku_Text(3).Text) <= 5000000 Then
                    OneTick = 5000
                ElseIf CDbl(kakaku_Text(3).Text) <= 30000000 Then
                    OneTick = 10000
                ElseIf CDbl(kakaku_Text(3).Text) <= 50000000 Then
                    OneTick = 50000
                ElseIf CDbl(kakaku_Text(3).Text) > 50000000 Then
                    OneTick = 100000
                End If
            End If
        End If

        LockWindowUpdate(0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        search_Command.Enabled = True

    End Sub

    ''' <summary>
    ''' meigaracode is ByRef but is only read here. With Deal_Option(2) checked, each broker accepts
    ''' a fixed set of codes and sends anything else as "1005".
    ''' </summary>
    Private Sub search_Command_Click2(ByRef meigaracode As String)

        If calvafencompanyid = 1 Then
            ' Path 1 accepts 1006, 1005 and 1009. Paths 2 and 4 accept 1005 to 1009, and path 3
            ' accepts only 1005 and 1006.
            If Deal_Option(2).Checked = True Then

                ' Zero-padded HH:mm strings compare in time order. "16:00" lies in the window
                ' while "15:30" itself does not and "16:30" does, and the window needs sqevening
                ' to be set.
                If Format(TimeOfDay, "HH:mm") > "15:30" And Format(TimeOfDay, "HH:mm") <= "16:30" And sqevening = True Then
                    Futures_Option(1).Checked = True
                End If

                If meigaracode = "1006" Then
                    Call subSearch11("1006")
                ElseIf meigaracode = "1005" Then
                    Call subSearch11("1005")
                ElseIf meigaracode = "1009" Then
                    Call subSearch11("1009")
                Else
                    Call subSearch11("1005")
                End If
            Else

                ' An empty code becomes "6501" only in administrator mode. Otherwise the empty
                ' string is passed on unchanged.
                If meigaracode = "" Then
                    If administratorpasscheck = True Then
                        Call subSearch11("6501")
                    Else
                        Call subSearch11(meigaracode)
                    End If
                Else
                    Call subSearch11(meigaracode)
                End If

            End If

        ElseIf calvafencompanyid = 2 Then
            If Deal_Option(2).Checked = True Then
                If meigaracode = "1006" Then
                    Call subSearch12("1006")
                ElseIf meigaracode = "1005" Then
                    Call subSearch12("1005")
                ElseIf meigaracode = "1007" Then
                    Call subSearch12("1007")
                ElseIf meigaracode = "1008" Then
                    Call subSearch12("1008")
                ElseIf meigaracode = "1009" Then
                    Call subSearch12("1009")
                Else
                    Call subSearch12("1005")
                End If
            Else
                If meigaracode = "" Then
                    If administratorpasscheck = True Then
                        Call subSearch12("6501")
                    Else
                        Call subSearch12(meigaracode)
                    End If
                Else
                    Call subSearch12(meigaracode)
                End If
            End If
        ElseIf calvafencompanyid = 3 Then
            If Deal_Option(2).Checked = True Then
                ' Path 3 sends every code other than 1006 as "1005", including 1005 itself.
                If meigaracode = "1006" Then
                    Call subSearch13("1006")
                ElseIf meigaracode = "1005" Then
                    Call subSearch13("1005")
                Else
                    Call subSearch13("1005")
                End If
            Else
                If meigaracode = "" Then
                    If administratorpasscheck = True Then
                        Call subSearch13("6501")
                    Else
                        Call subSearch13(meigaracode)
                    End If
                Else
                    Call subSearch13(meigaracode)
                End If
            End If
        ElseIf calvafencompanyid = 4 Then
            If Deal_Option(2).Checked = True Then
                ' Path 4 maps codes the same way as path 2.
                If meigaracode = "1006" Then
                    Call subSearch14("1006")
                ElseIf meigaracode = "1005" Then
                    Call subSearch14("1005")
                ElseIf meigaracode = "1007" Then
                    Call subSearch14("1007")
                ElseIf meigaracode = "1008" Then
                    Call subSearch14("1008")
                ElseIf meigaracode = "1009" Then
                    Call subSearch14("1009")
                Else
                    Call subSearch14("1005")
                End If
            Else
                If meigaracode = "" Then
                    If administratorpasscheck = True Then
                        Call subSearch14("6501")
                    Else
                        Call subSearch14(meigaracode)
                    End If
                Else
                    Call subSearch14(meigaracode)
                End If
            End If
            'セッション、Cookieタイムアウトチェック処理をモバイルサイトのみ追加 2012/02/06
            If TimerAction = True Then
                If fncTimeOutLogoutCheck4(ObjWebResponse) = True Then
                    Call logout_Command_Click(logout_Command, New System.EventArgs())
                    Call login_Command_Click(login_Command, New System.EventArgs())
                End If
            End If
        End If

    End Sub


    '-----------------------------------------------------------------------------------------
    '        search2 コマンドボタンクリック
    '-----------------------------------------------------------------------------------------

    Private Sub search2_Command_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles search2_Command.Click

        ' Unlike the other search and refresh buttons, search2 is not disabled while its routine
        ' runs.
        LockWindowUpdate(GetActiveWindow())
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' subSearch2x fills the position list for the chosen broker. These are the rows the grid
        ' click later reads through Positionlist.
        If calvafencompanyid = 1 Then
            Call subSearch21()
        ElseIf calvafencompanyid = 2 Then
            Call subSearch22()
        ElseIf calvafencompanyid = 3 Then
            Call subSearch23()
        ElseIf calvafencompanyid = 4 Then
            Call subSearch24()
        End If

        LockWindowUpdate(0)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

End Class
