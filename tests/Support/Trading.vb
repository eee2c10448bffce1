''' <summary>
''' The trading tabs' tests (issues 4-6): a form logged in to one broker of the stand-in, the tabs'
''' searches and orders through their buttons, and on Dispose the form closed and the logs and
''' holdings files that the program wrote deleted.
''' </summary>
Public MustInherit Class TradingTest
    Implements IDisposable

    ' Friend: deal_Form is not public.
    Friend form As deal_Form
    Protected companyId As Integer

    Protected Sub LogIn(ByVal id As Integer)
        DeleteFiles()
        companyId = id
        form = Session.LoggedIn(id)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then Harness.Close(form)
        DeleteFiles()
    End Sub

    Private Shared Sub DeleteFiles()
        For Each pattern In {"AUTO_DEAL_*", "*持ち株情報*", "カブドットコム証券_*.txt"}
            For Each f In Directory.GetFiles(Harness.AppFolder, pattern)
                File.Delete(f)
            Next
        Next
    End Sub

    ''' <summary>The lines the program logged today in its AUTO_DEAL_SUCCESS or AUTO_DEAL_ERROR file.</summary>
    Protected Function Logged(Optional ByVal kind As String = "SUCCESS") As String()
        Dim f = Path.Combine(Harness.AppFolder, "AUTO_DEAL_" & kind & "_" & companyId & "_" & Date.Now.ToString("yyyyMMdd") & ".txt")
        Return If(File.Exists(f), File.ReadAllLines(f), New String() {})
    End Function

    ''' <summary>A number as this broker's tab shows it: with separators, but plain at Rakuten, and at Nomura too for plainFor3 (its last price, order book, futures board).</summary>
    Protected Function Yen(ByVal value As Integer, Optional ByVal plainFor3 As Boolean = False) As String
        Return If(companyId = 1 OrElse (companyId = 3 AndAlso plainFor3), CStr(value), value.ToString("#,0"))
    End Function

    ''' <summary>A stock order's kind and side as the order list shows them: 現物　買 at Rakuten, 現物:買 elsewhere.</summary>
    Protected Function Deal(ByVal kind As String, ByVal side As String) As String
        Return kind & If(companyId = 1, "　", ":") & side
    End Function

    ''' <summary>The month (a pattern) of the futures contract that this broker's board lists first: this quarter's at kabu.com, the next open one elsewhere.</summary>
    Protected Function Month() As String
        If companyId <> 4 Then Return "(03|06|09|12)"
        Dim m = Date.Today.Month
        Return (m + (3 - m Mod 3) Mod 3).ToString("00")
    End Function

    Protected Function Text(ByVal control As Control) As String
        Return Ui.Run(Function() control.Text)
    End Function

    ''' <summary>新規注文 tab: a code searched as 0 現物, 1 信用 or 2 先物.</summary>
    Protected Sub Search(ByVal code As String, Optional ByVal deal As Integer = 0)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 0
                   form.Deal_Option(deal).Checked = True
                   form.meigara_search_code_Text.Text = code
               End Sub)
        Harness.Click(form.search_Command)
    End Sub

    ''' <summary>An order on the searched issue (price "" for a market order), 注文 clicked and confirmed.</summary>
    Protected Sub Order(ByVal buy As Boolean, ByVal quantity As String, ByVal price As String)
        Ui.Run(Sub()
                   form.tradeType_Option(If(buy, 0, 1)).Checked = True
                   form.orderValue_Text.Text = quantity
                   form.marketOrderKbn_Option(If(price = "", 1, 0)).Checked = True
                   form.marketOrderPrice_Text.Text = price
                   form.execCondCd_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder_Command)
    End Sub

    ''' <summary>
    ''' The price kind picked as a user picks it: Ctrl+Shift and a right press on a tab's 指し値 button,
    ''' its questions (逆指値? Ｗ指値? 成行 after the target?) answered in turn.
    ''' </summary>
    Protected Sub PickPriceKind(ByVal button As Control, ByVal ParamArray answers() As Object)
        Harness.HoldKeys(Keys.Control Or Keys.Shift)
        Ui.Reply(answers)
        Harness.MouseDown(button, MouseButtons.Right)
        Harness.HoldKeys(Keys.None)
    End Sub

    ''' <summary>A page of the stand-in fetched in the program's session (an order's detail, by its link in the list).</summary>
    Protected Function Page(ByVal url As String) As String
        Harness.Invoke(form, "GetoHttp", url, "Test")
        Return CStr(Logs.Shared("ObjWebResponse"))
    End Function

    ''' <summary>返済注文 tab: deal 0 現物売, 1 信用返, 2 現引渡, 3 先物; account 0 一般, 1 特定.</summary>
    Protected Sub Holdings(ByVal deal As Integer, ByVal account As Integer)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 1
                   form.Deal2_Option(deal).Checked = True
                   form.accountCd2_Combo.SelectedIndex = account
               End Sub)
        Harness.Click(form.search2_Command)
    End Sub

    ''' <summary>A repay order on the open panel (quantity Nothing keeps the shown one, price "" for a market order), confirmed.</summary>
    Protected Sub Repay(ByVal quantity As String, ByVal price As String)
        Ui.Run(Sub()
                   If quantity IsNot Nothing Then form.orderValue2_Text.Text = quantity
                   form.marketOrderKbn2_Option(If(price = "", 1, 0)).Checked = True
                   form.marketOrderPrice2_Text.Text = price
                   form.execCondCd2_Combo.SelectedIndex = 0
               End Sub)
        Ui.Reply(DialogResult.Yes)
        Harness.Click(form.oder2_Command)
    End Sub

    ''' <summary>
    ''' 注文照会 tab: the stock (cash, or margin where the broker lists them apart) or futures orders,
    ''' all accounts and states, today, newest first.
    ''' </summary>
    Protected Sub Orders(Optional ByVal margin As Boolean = False, Optional ByVal futures As Boolean = False)
        Ui.Run(Sub()
                   form.SSTab1.SelectedIndex = 2
                   form.Ft_Check.Checked = futures
                   form.accountCd3_Combo.SelectedIndex = 2
                   form.Deal3_Combo.SelectedIndex = If(margin, 7, 6)
                   form.Deal34_Combo.SelectedIndex = If(margin, 1, 0)
                   form.Status3_Combo.SelectedIndex = 0
                   form.Sort3_Combo.SelectedIndex = 0
                   form.meigara_search_code3_Text.Text = ""
               End Sub)
        Harness.Click(form.search3_Command)
    End Sub

    ''' <summary>The grid row (2-21) of the order list that shows these cells (column, text, column, text...), or -1.</summary>
    Protected Function OrderRow(ByVal ParamArray cells() As Object) As Integer
        For r = 2 To 21
            Dim row = r
            If Enumerable.Range(0, cells.Length \ 2).All(Function(i) Cell(form.MSFlexGrid1, row, CInt(cells(2 * i))) = CStr(cells(2 * i + 1))) Then Return r
        Next
        Return -1
    End Function

    Protected Shared Function Cell(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal col As Integer) As String
        Return Ui.Run(Function()
                          grid.Row = row
                          grid.Col = col
                          Return grid.Text
                      End Function)
    End Function

    Protected Shared Function Cells(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer, ByVal ParamArray cols() As Integer) As String()
        Return cols.Select(Function(c) Cell(grid, row, c)).ToArray()
    End Function

    ''' <summary>A real left press in column 1 of a grid row, through the grid's OnMouseDown.</summary>
    Protected Shared Sub ClickRow(ByVal grid As AxMSFlexGridLib.AxMSFlexGrid, ByVal row As Integer)
        Dim p = Ui.Run(Function() New Drawing.Point(grid.get_ColWidth(0) \ 15 + 2, Enumerable.Range(0, row).Sum(Function(r) grid.get_RowHeight(r) \ 15) + 2))
        Harness.MouseDown(grid, MouseButtons.Left, p.X, p.Y)
    End Sub

    ''' <summary>Runs an action while the stand-in's data file gives a quote another price and change.</summary>
    Protected Shared Sub WithQuote(ByVal code As String, ByVal price As Integer, ByVal change As Integer, ByVal action As Action)
        Dim original = File.ReadAllText(Sites.DataFile)
        Dim lines = original.Split(CChar(vbLf)).Select(Function(l)
                                                            Dim f = l.Split(CChar(vbTab))
                                                            If f.Length > 8 AndAlso f(0) = "quote" AndAlso f(1) = code Then
                                                                f(7) = CStr(price)
                                                                f(8) = CStr(change)
                                                            End If
                                                            Return String.Join(vbTab, f)
                                                        End Function)
        Try
            File.WriteAllText(Sites.DataFile, String.Join(vbLf, lines))
            action()
        Finally
            File.WriteAllText(Sites.DataFile, original)
        End Try
    End Sub
End Class
