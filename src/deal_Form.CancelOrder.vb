' Finds the pending order that matches the current automatic-trade record and opens a
' broker-specific cancel screen for it. SetCancelFormInfomation chooses a branch from
' autodealdata.DealType and autodealdata.AccountCd. It sets the search controls for the broker
' selected by calvafencompanyid, runs search3_Command_Click, then scans Requestlist from 1 to
' Requestlistcount for the first row whose code equals autodealdata.DscrCd. SubCancelExec turns
' that row into a log string and the AgentInfomation message, maps its trade-type prefix to a
' category, and dispatches to the cancel-form routine. The search always runs before the scan, so
' the scan reads Requestlist as it stands after the search.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

#Region ""



#End Region

#Region "注文取消"
    ''' <summary>
    ''' Builds the log record and the readable message for row id of Requestlist, then opens the
    ''' configured broker's cancel screen for it. The id must be a valid filled index. If
    ''' calvafencompanyid is not 1 to 4, only the two strings are set.
    ''' </summary>
    Private Sub SubCancelExec(ByVal id As Short)
        ' All six locals are Strings; TradeValue stays Nothing if no broker branch below runs.
        Dim https, TradeType, DealName, TradeValue, AccountCd, Infomation As String
        ' Pads the multisystem and analysis numbers to three digits with Format "000", so an id of
        ' 7 is written as "007". The order price passes through fncchardel with a comma argument
        ' before it is appended.
        Infomation = "マルチシステム番号：" & Format(autodealdata.MultisystemId, "000") & ",取引種別：取消注文" & ",銘柄コード：" & Requestlist(id).meigaracode & ",銘柄名：" & Requestlist(id).meigara & ",取引：" & Requestlist(id).tradeType & ",口座：" & Requestlist(id).AccountCd & ",注文数：" & Requestlist(id).OrderValue & ",注文値：" & fncchardel(Requestlist(id).OrderPrice, ",") & ",分析番号：" & Format(AutodealDataAnalysisNo, "000")                                                   '情報登録
        ' tradeType is read by position: characters 1–2 hold the category and character 4 the
        ' side, while character 3 is never examined. For example, a value whose first two
        ' characters are 信返 and whose fourth is 売 yields 信用返済売り.
        If Mid(Requestlist(id).tradeType, 1, 2) = "現物" And Mid(Requestlist(id).tradeType, 4, 1) = "買" Then
            DealName = "現物買い"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "現物" And Mid(Requestlist(id).tradeType, 4, 1) = "売" Then
            DealName = "現物売り"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "信新" And Mid(Requestlist(id).tradeType, 4, 1) = "買" Then
            DealName = "信用新規買い"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "信新" And Mid(Requestlist(id).tradeType, 4, 1) = "売" Then
            DealName = "信用新規売り"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "信返" And Mid(Requestlist(id).tradeType, 4, 1) = "買" Then
            DealName = "信用返済買い"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "信返" And Mid(Requestlist(id).tradeType, 4, 1) = "売" Then
            DealName = "信用返済売り"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "先新" And Mid(Requestlist(id).tradeType, 4, 1) = "買" Then
            DealName = "先物新規買い"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "先新" And Mid(Requestlist(id).tradeType, 4, 1) = "売" Then
            DealName = "先物新規売り"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "先返" And Mid(Requestlist(id).tradeType, 4, 1) = "買" Then
            DealName = "先物返済買い"
        ElseIf Mid(Requestlist(id).tradeType, 1, 2) = "先返" And Mid(Requestlist(id).tradeType, 4, 1) = "売" Then
            DealName = "先物返済売り"
        Else
            ' Any other prefix, including 現引 and 現渡, falls back to this label. The broker 3 and 4
            ' branches below give those two prefixes their own category.
            DealName = "現物信用"
        End If
        ' The unit word depends on the row's account code, not on its trade type. A 先物 account
        ' gives a count in 枚, and every other account gives 株.
        If Requestlist(id).AccountCd = "先物" Then
            AgentInfomation = "取引種別が　" & DealName & "である　" & Requestlist(id).meigara & "の　" & Requestlist(id).OrderValue & "枚を　取り消し注文しました。"
        Else
            AgentInfomation = "取引種別が　" & DealName & "である　" & Requestlist(id).meigara & "の　" & Requestlist(id).OrderValue & "株を　取り消し注文しました。"
        End If
        ' Copies the row's request id, account and trade type into locals before dispatch. Every
        ' cancel-form call below receives the same https, Infomation and AccountCd values.
        https = Requestlist(id).https                                      '要求ＩＤの読み込み
        AccountCd = Requestlist(id).AccountCd
        TradeType = Requestlist(id).tradeType
        ' Broker 1 chooses its screen from the form's current controls rather than from the row.
        ' The futures option button sends the order to the futures form. Otherwise the item data
        ' of the selected Deal3_Combo entry decides: 0 opens the stock form, and any other value
        ' opens the margin form.
        If calvafencompanyid = 1 Then
            ' Only the first two characters are checked here. Rows starting with 現引 or 現渡
            ' therefore get 現物信用 for this broker.
            If Mid(TradeType, 1, 2) = "現物" Then
                TradeValue = "現物"
            ElseIf Mid(TradeType, 1, 2) = "信新" Then
                TradeValue = "信用新規"
            ElseIf Mid(TradeType, 1, 2) = "信返" Then
                TradeValue = "信用返済"
            ElseIf Mid(TradeType, 1, 2) = "先新" Then
                TradeValue = "先物新規"
            ElseIf Mid(TradeType, 1, 2) = "先返" Then
                TradeValue = "先物返済"
            Else
                TradeValue = "現物信用"
            End If
            If Deal_Option.Item(2).Checked = True Then
                ShowFtCancelForm(https, Infomation, AccountCd, TradeValue)
            Else
                ' SetCancelFormInfomation sets Deal3_Combo.SelectedIndex to 6 or 7 before
                ' searching. The item data stored at that index therefore decides between the
                ' stock and margin cancel forms.
                If VB6.GetItemData(Deal3_Combo, Deal3_Combo.SelectedIndex) = 0 Then '現物=0，信用
                    ShowStkCancelForm(https, Infomation, AccountCd, TradeValue)
                Else
                    ShowMgnCancelForm(https, Infomation, AccountCd, TradeValue)
                End If
            End If
        ElseIf calvafencompanyid = 2 Then
            ' Broker 2 uses the same five-prefix mapping as broker 1 and opens one combined stock
            ' and margin screen.
            If Mid(TradeType, 1, 2) = "現物" Then
                TradeValue = "現物"
            ElseIf Mid(TradeType, 1, 2) = "信新" Then
                TradeValue = "信用新規"
            ElseIf Mid(TradeType, 1, 2) = "信返" Then
                TradeValue = "信用返済"
            ElseIf Mid(TradeType, 1, 2) = "先新" Then
                TradeValue = "先物新規"
            ElseIf Mid(TradeType, 1, 2) = "先返" Then
                TradeValue = "先物返済"
            Else
                TradeValue = "現物信用"
            End If
            ShowStkMgnCancelForm2(https, Infomation, AccountCd, TradeValue)
        ElseIf calvafencompanyid = 3 Then
            ' Broker 3 also recognises 現引 and 現渡 and maps them to 信用現引 and 信用現渡 before falling
            ' back to 現物信用.
            If Mid(TradeType, 1, 2) = "現物" Then
                TradeValue = "現物"
            ElseIf Mid(TradeType, 1, 2) = "信新" Then
                TradeValue = "信用新規"
            ElseIf Mid(TradeType, 1, 2) = "信返" Then
                TradeValue = "信用返済"
            ElseIf Mid(TradeType, 1, 2) = "現引" Then
                TradeValue = "信用現引"
            ElseIf Mid(TradeType, 1, 2) = "現渡" Then
                TradeValue = "信用現渡"
            ElseIf Mid(TradeType, 1, 2) = "先新" Then
                TradeValue = "先物新規"
            ElseIf Mid(TradeType, 1, 2) = "先返" Then
                TradeValue = "先物返済"
            Else
                TradeValue = "現物信用"
            End If
            ShowStkMgnCancelForm3(https, Infomation, AccountCd, TradeValue)
        ElseIf calvafencompanyid = 4 Then
            If Mid(TradeType, 1, 2) = "現物" Then
                TradeValue = "現物"
            ElseIf Mid(TradeType, 1, 2) = "信新" Then
                TradeValue = "信用新規"
            ElseIf Mid(TradeType, 1, 2) = "信返" Then
                TradeValue = "信用返済"
            ElseIf Mid(TradeType, 1, 2) = "現引" Then
                TradeValue = "信用現引"
            ElseIf Mid(TradeType, 1, 2) = "現渡" Then
                TradeValue = "信用現渡"
            ElseIf Mid(TradeType, 1, 2) = "先新" Then
                TradeValue = "先物新規"
            ElseIf Mid(TradeType, 1, 2) = "先返" Then
                TradeValue = "先物返済"
            Else
                TradeValue = "現物信用"
            End If
            ShowStkMgnCancelForm4(https, Infomation, AccountCd, TradeValue, Requestlist(id).meigaracode)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Cancels at most one order for the current auto-trade record. The five outer conditions test
    ''' disjoint combinations of DealType and AccountCd, so for given values only one branch
    ''' applies. Inside it, the loop stops at the first row whose code matches DscrCd. DealType
    ''' values other than 0, 1, 2, 3, 6 and 7, and AccountCd values other than 0 and 1 for the stock
    ''' types, do nothing.
    ''' </summary>
    Private Sub SetCancelFormInfomation()
        ' Requestlist is scanned as a 1-based array up to Requestlistcount, so element 0 is never
        ' read. A count of 0 skips every loop.
        Dim id As Short
        '現物買い(現物グリッドから)
        If (autodealdata.DealType = 0 Or autodealdata.DealType = 1) And autodealdata.AccountCd = 0 Then
            ' Broker 1 sets account 0, period 0 and deal filter 6 on its combos, then clears the
            ' code box before searching. With the box empty, the code filter does not narrow the
            ' search, and the match on DscrCd happens in the loop below.
            If calvafencompanyid = 1 Then
                accountCd3_Combo.SelectedIndex = 0
                Period3_Combo.SelectedIndex = 0
                Deal3_Combo.SelectedIndex = 6
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    ' For broker 1, only rows in one of these five statuses are candidates; a row
                    ' in any other status is skipped even if its code matches.
                    If Requestlist(id).status = "執行待" Or
                       Requestlist(id).status = "執行中" Or
                       Requestlist(id).status = "取消中" Or
                       Requestlist(id).status = "訂正中" Or
                       Requestlist(id).status = "待機中" Then
                        ' CDbl turns the code text into a number, so "07203" and 7203 compare
                        ' equal. A row whose code is not numeric raises an InvalidCastException
                        ' here and ends the scan.
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            ' Exit For keeps later rows with the same code from being cancelled in
                            ' the same call.
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 2 Then
                ' Broker 2 sets its status filter to entry 4 and then filters rows by account
                ' text. Account code 0 matches rows marked 一般, and code 1 matches rows marked 特定.
                Status3_Combo.SelectedIndex = 4
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "一般" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 3 Then
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    ' Broker 3 also requires the trade type to start with 現 for the buy branches.
                    ' That prefix test also accepts rows whose type begins with 現引 or 現渡.
                    If Requestlist(id).AccountCd = "一般" And Mid(Requestlist(id).tradeType, 1, 1) = "現" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 4 Then
                meigara_search_code3_Text.Text = ""
                ' Broker 4 selects deal entry 0 for the buy branches and entry 1 for the sell
                ' branches, with sort entry 0 in both cases.
                Deal34_Combo.SelectedIndex = 0
                Sort34_Combo.SelectedIndex = 0
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "一般" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            Else
            End If
        End If
        '信用買い(信用グリッドから)
        If (autodealdata.DealType = 0 Or autodealdata.DealType = 1) And autodealdata.AccountCd = 1 Then
            If calvafencompanyid = 1 Then
                ' Account entry 1 selects the second account type in broker 1's search; deal entry
                ' 6 stays the same as in the account-0 buy branch.
                accountCd3_Combo.SelectedIndex = 1
                Period3_Combo.SelectedIndex = 0
                Deal3_Combo.SelectedIndex = 6
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).status = "執行待" Or
                       Requestlist(id).status = "執行中" Or
                       Requestlist(id).status = "取消中" Or
                       Requestlist(id).status = "訂正中" Or
                       Requestlist(id).status = "待機中" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 2 Then
                Status3_Combo.SelectedIndex = 4
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "特定" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 3 Then
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "特定" And Mid(Requestlist(id).tradeType, 1, 1) = "現" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 4 Then
                meigara_search_code3_Text.Text = ""
                Deal34_Combo.SelectedIndex = 0
                Sort34_Combo.SelectedIndex = 0
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "特定" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            Else
            End If
        End If
        '現物売り(現物グリッドから)
        If (autodealdata.DealType = 2 Or autodealdata.DealType = 3) And autodealdata.AccountCd = 0 Then
            If calvafencompanyid = 1 Then
                accountCd3_Combo.SelectedIndex = 0
                Period3_Combo.SelectedIndex = 0
                ' Deal entry 7 is also the index SubCancelExec's Deal3_Combo item-data lookup sees
                ' for these sells.
                Deal3_Combo.SelectedIndex = 7
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).status = "執行待" Or
                       Requestlist(id).status = "執行中" Or
                       Requestlist(id).status = "取消中" Or
                       Requestlist(id).status = "訂正中" Or
                       Requestlist(id).status = "待機中" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 2 Then
                Status3_Combo.SelectedIndex = 4
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "一般" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 3 Then
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    ' For the sell branches, broker 3 requires a trade type starting with 信, so
                    ' only margin rows under the 一般 account can match.
                    If Requestlist(id).AccountCd = "一般" And Mid(Requestlist(id).tradeType, 1, 1) = "信" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 4 Then
                meigara_search_code3_Text.Text = ""
                ' Deal entry 1 is the sell counterpart of the entry 0 used for buys on this
                ' broker.
                Deal34_Combo.SelectedIndex = 1
                Sort34_Combo.SelectedIndex = 0
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "一般" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            Else
            End If
        End If
        '信用売り(信用グリッドから)
        If (autodealdata.DealType = 2 Or autodealdata.DealType = 3) And autodealdata.AccountCd = 1 Then
            If calvafencompanyid = 1 Then
                accountCd3_Combo.SelectedIndex = 1
                Period3_Combo.SelectedIndex = 0
                Deal3_Combo.SelectedIndex = 7
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).status = "執行待" Or
                       Requestlist(id).status = "執行中" Or
                       Requestlist(id).status = "取消中" Or
                       Requestlist(id).status = "訂正中" Or
                       Requestlist(id).status = "待機中" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 2 Then
                Status3_Combo.SelectedIndex = 4
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "特定" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 3 Then
                meigara_search_code3_Text.Text = ""
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    ' The 信 prefix test here mirrors the account-0 sell branch, but it is applied
                    ' to rows marked 特定.
                    If Requestlist(id).AccountCd = "特定" And Mid(Requestlist(id).tradeType, 1, 1) = "信" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 4 Then
                meigara_search_code3_Text.Text = ""
                Deal34_Combo.SelectedIndex = 1
                Sort34_Combo.SelectedIndex = 0
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "特定" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            Else
            End If
        End If
        '先物(先物グリッドから)
        If autodealdata.DealType = 6 Or autodealdata.DealType = 7 Then
            If calvafencompanyid = 1 Then
                ' The futures checkbox stays checked only while the search runs and is cleared
                ' straight after. Its state therefore does not carry over into later searches.
                Ft_Check.CheckState = CheckState.Checked
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                Ft_Check.CheckState = CheckState.Unchecked
                For id = 1 To Requestlistcount
                    ' Broker 1 also skips futures rows with an empty request id, since that id is
                    ' what SubCancelExec hands to the cancel form.
                    If Requestlist(id).AccountCd = "先物" And Requestlist(id).https <> "" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 2 Then
                ' Broker 2 applies the same status entry 4 and cleared code box as in its stock
                ' branches before the futures search.
                Status3_Combo.SelectedIndex = 4
                meigara_search_code3_Text.Text = ""
                Ft_Check.CheckState = CheckState.Checked
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                Ft_Check.CheckState = CheckState.Unchecked
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "先物" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 3 Then
                ' The broker 3 futures branch leaves the code box as it was before the search.
                Ft_Check.CheckState = CheckState.Checked
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                Ft_Check.CheckState = CheckState.Unchecked
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "先物" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            ElseIf calvafencompanyid = 4 Then
                ' Broker 4 clears the code box but leaves its deal and sort combos as they were
                ' before this futures search.
                meigara_search_code3_Text.Text = ""
                Ft_Check.CheckState = CheckState.Checked
                Call search3_Command_Click(search3_Command, New System.EventArgs())
                Ft_Check.CheckState = CheckState.Unchecked
                For id = 1 To Requestlistcount
                    If Requestlist(id).AccountCd = "先物" Then
                        If CDbl(Requestlist(id).meigaracode) = autodealdata.DscrCd Then
                            SubCancelExec(id)
                            Exit For
                        End If
                    End If
                Next
            Else
            End If
        End If


    End Sub
#End Region
End Class
