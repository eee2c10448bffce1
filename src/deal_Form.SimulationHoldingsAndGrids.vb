' Keeps per-code holding files for simulated trades up to date, and draws two fixed 20-row grids:
' one for the request list and one for the position list. Both file routines read every line of a
' comma-separated holdings file and keep only rows that pass the same eight-column shape check.
' They buffer the kept rows in parallel 1-based arrays, then reopen the same path for output and
' write the buffer back, so rows that fail the check are dropped on every rewrite. showselect and
' showselect2 size and label their grid and scrollbar, then call showreqlst or showposition with
' zero to blank the data rows. Those fill routines page Requestlist or Positionlist into the grid,
' starting at the scrollbar's Value.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms

Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reduces or removes the holding row for meigaracode in filename and keeps other valid rows as
    ''' read. The output step runs even when the file was missing, so a missing file is created
    ''' empty.
    ''' </summary>
    Private Sub position_lst_output_simulation_del(ByRef filename As String, ByRef meigaracode As String)

        Dim items(100) As String
        Dim Items2(100) As String
        Dim line As String

        Dim p, j, k As Short

        ' The buffers are indexed from 1 to 1000, so one rewrite holds at most 1000 kept rows.
        Dim meigaracodelistdummy(1000) As String
        Dim meigaralistdummy(1000) As String
        Dim pricelistdummy(1000) As String
        Dim positionValuelistdummy(1000) As String
        Dim timelistdummy(1000) As String
        Dim datelistdummy(1000) As String
        Dim TradeSimulationModelistdummy(1000) As String
        Dim marketOrderKbnlistdummy(1000) As String
        Dim Positionlistcountdummy As Short
        Positionlistcountdummy = 0

        Dim iFileNumber As Integer
        Dim orderprice As Single
        ' Set after the first matching row is handled, so the order amount is applied to one row
        ' only.
        Dim Multisystemsimulation As Boolean
        Multisystemsimulation = False

        ' Dir returns an empty string for a missing path, which skips the read and leaves the
        ' buffer count at zero.
        If Dir(filename) <> "" Then
            iFileNumber = FreeFile()
            FileOpen(iFileNumber, filename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            ' The Finally closes the input handle even if a conversion throws, so the file is not
            ' left open.
            Try

            Do Until EOF(iFileNumber)
                line = LineInput(iFileNumber)
                ' Columns 1 to 8 are used in this order: code, name, price, position value, two
                ' date fields and two numeric fields. The rewrite below joins them back in the
                ' same order.
                token(line, ",", items, j)

                ' Every test must pass, for example a four-character code that is numeric and two
                ' parseable dates. A row like "123A,..." fails here, is never buffered, and so
                ' disappears from the file on rewrite.
                If Len(items(1)) = 4 And IsNumeric(items(1)) And IsNumeric(items(3)) And IsNumeric(items(4)) And IsDate(items(5)) And IsDate(items(6)) And IsNumeric(items(7)) And IsNumeric(items(8)) Then
                    If items(1) = meigaracode Then
                        ' In tick-data simulation the price always comes from
                        ' searchzaimutanikabux; otherwise the label text is tried first.
                        If TickDataSimulationLogin = True Then
                            orderprice = searchzaimutanikabux
                        Else
                            ' The label text is split on spaces and its first token is used when
                            ' numeric. For example, "1500 x" gives 1500, and any non-numeric first
                            ' token falls back to searchzaimutanikabux.
                            token((tangen2_Label.Text), " ", Items2, k)
                            If IsNumeric(Items2(1)) Then
                                orderprice = Items2(1)
                            Else
                                orderprice = searchzaimutanikabux
                            End If
                        End If
                        ' When OrderDayType is 1 or OderType is 2, nothing is buffered for a
                        ' matching row, so every row with this code is removed from the file.
                        If autodealdata.OrderDayType = 1 Or autodealdata.OderType = 2 Then
                            'Do nothing
                        Else
                            ' On the first matching row only, column 4 is reduced by OrderValue
                            ' times orderprice and the row is dropped when the result is zero or
                            ' less. For example, 1000 - 2*300 = 400 is kept, while 1000 - 2*600 =
                            ' -200 removes the row. CInt rounds a fractional value in column 4.
                            If Multisystemsimulation = False And CInt(items(4)) - (autodealdata.OrderValue * orderprice) <= 0 Then
                            Else
                                ' The first match keeps its code, name and price columns; only
                                ' column 4 may change.
                                Positionlistcountdummy = Positionlistcountdummy + 1
                                meigaracodelistdummy(Positionlistcountdummy) = items(1)
                                meigaralistdummy(Positionlistcountdummy) = items(2)
                                pricelistdummy(Positionlistcountdummy) = items(3)
                                If Multisystemsimulation = False And CInt(items(4)) - (autodealdata.OrderValue * orderprice) > 0 Then
                                    positionValuelistdummy(Positionlistcountdummy) = CInt(items(4)) - (autodealdata.OrderValue * orderprice)
                                Else
                                    ' Reached by every later row with this code, which keeps its
                                    ' column 4 text as read.
                                    positionValuelistdummy(Positionlistcountdummy) = items(4)
                                End If
                                timelistdummy(Positionlistcountdummy) = items(5)
                                datelistdummy(Positionlistcountdummy) = items(6)
                                TradeSimulationModelistdummy(Positionlistcountdummy) = items(7)
                                marketOrderKbnlistdummy(Positionlistcountdummy) = items(8)
                            End If
                            ' Once set, any later row with the same code is kept and written back
                            ' unchanged, so the order is taken from one row only.
                            Multisystemsimulation = True
                        End If
                    Else
                        ' Rows for other codes are copied through unchanged, so their order in the
                        ' file is preserved.
                        Positionlistcountdummy = Positionlistcountdummy + 1
                        meigaracodelistdummy(Positionlistcountdummy) = items(1)
                        meigaralistdummy(Positionlistcountdummy) = items(2)
                        pricelistdummy(Positionlistcountdummy) = items(3)
                        positionValuelistdummy(Positionlistcountdummy) = items(4)
                        timelistdummy(Positionlistcountdummy) = items(5)
                        datelistdummy(Positionlistcountdummy) = items(6)
                        TradeSimulationModelistdummy(Positionlistcountdummy) = items(7)
                        marketOrderKbnlistdummy(Positionlistcountdummy) = items(8)
                    End If
                Else
                End If
            Loop
            Finally
            FileClose(iFileNumber)
            End Try
        Else
        End If

        ' Output mode truncates the file, then each buffered row is written as one comma-joined
        ' line. With a count of zero the file ends up empty.
        iFileNumber = FreeFile()
        FileOpen(iFileNumber, filename, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        For p = 1 To Positionlistcountdummy
            line = meigaracodelistdummy(p) & "," & meigaralistdummy(p) & "," & pricelistdummy(p) & "," & positionValuelistdummy(p) & "," & timelistdummy(p) & "," & datelistdummy(p) & "," & TradeSimulationModelistdummy(p) & "," & marketOrderKbnlistdummy(p)
            PrintLine(iFileNumber, line)
        Next
        FileClose(iFileNumber)

    End Sub

    ''' <summary>
    ''' Removes every row for meigaracode from the holdings file chosen by trade type, the account
    ''' combo and MultisystemId, then rewrites that file.
    ''' </summary>
    Private Sub position_lst_output_simulation_del_manualcancel(ByRef tradeType As String, ByRef MultisystemId As Integer, ByRef meigaracode As String)

        Dim items(100) As String
        Dim Items2(100) As String
        Dim line As String

        Dim p, j As Short

        Dim meigaracodelistdummy(1000) As String
        Dim meigaralistdummy(1000) As String
        Dim pricelistdummy(1000) As String
        Dim positionValuelistdummy(1000) As String
        Dim timelistdummy(1000) As String
        Dim datelistdummy(1000) As String
        Dim TradeSimulationModelistdummy(1000) As String
        Dim marketOrderKbnlistdummy(1000) As String
        Dim Positionlistcountdummy As Short
        Positionlistcountdummy = 0

        Dim iFileNumber As Integer
        Dim logfilename As String
        Dim tradeTypeid As Integer
        Dim AccountCd As Integer

        ' The first two characters choose the product and the fourth the side. A closing trade
        ' maps to the opposite side's id: a closing margin buy gives 3, like an opening margin
        ' sell, so both touch the same file.
        If Mid(tradeType, 1, 2) = "現物" Then
            tradeTypeid = 0
        ElseIf Mid(tradeType, 1, 2) = "信新" And Mid(tradeType, 4, 1) = "買" Then
            tradeTypeid = 2
        ElseIf Mid(tradeType, 1, 2) = "信新" And Mid(tradeType, 4, 1) = "売" Then
            tradeTypeid = 3
        ElseIf Mid(tradeType, 1, 2) = "信返" And Mid(tradeType, 4, 1) = "買" Then
            tradeTypeid = 3
        ElseIf Mid(tradeType, 1, 2) = "信返" And Mid(tradeType, 4, 1) = "売" Then
            tradeTypeid = 2
        ElseIf Mid(tradeType, 1, 2) = "先新" And Mid(tradeType, 4, 1) = "買" Then
            tradeTypeid = 6
        ElseIf Mid(tradeType, 1, 2) = "先新" And Mid(tradeType, 4, 1) = "売" Then
            tradeTypeid = 7
        ElseIf Mid(tradeType, 1, 2) = "先返" And Mid(tradeType, 4, 1) = "買" Then
            tradeTypeid = 7
        ElseIf Mid(tradeType, 1, 2) = "先返" And Mid(tradeType, 4, 1) = "売" Then
            tradeTypeid = 6
        Else
            ' Any unmatched prefix is treated like the first case, id 0.
            tradeTypeid = 0
        End If
        ' SelectedIndex 0 picks the first file prefix; any other value, including -1 when nothing
        ' is selected, picks the second.
        AccountCd = accountCd3_Combo.SelectedIndex
        If tradeTypeid = 0 Or tradeTypeid = 1 Then
            If AccountCd = 0 Then
                ' Format with "000" pads the id to three digits. For example, MultisystemId 7 with
                ' index 0 gives apppath followed by the cash-holdings name ending in _007.txt.
                logfilename = apppath & "一般口座_持ち株情報_現物_" & Format(MultisystemId, "000") & ".txt"
            Else
                logfilename = apppath & "特定口座_持ち株情報_現物_" & Format(MultisystemId, "000") & ".txt"
            End If
        ElseIf tradeTypeid = 2 Or tradeTypeid = 3 Then
            If AccountCd = 0 Then
                If tradeTypeid = 2 Then
                    logfilename = apppath & "一般口座_持ち株情報_信用買い_" & Format(MultisystemId, "000") & ".txt"
                Else
                    logfilename = apppath & "一般口座_持ち株情報_信用売り_" & Format(MultisystemId, "000") & ".txt"
                End If
            Else
                If tradeTypeid = 2 Then
                    logfilename = apppath & "特定口座_持ち株情報_信用買い_" & Format(MultisystemId, "000") & ".txt"
                Else
                    logfilename = apppath & "特定口座_持ち株情報_信用売り_" & Format(MultisystemId, "000") & ".txt"
                End If
            End If
        ElseIf tradeTypeid = 6 Or tradeTypeid = 7 Then
            ' Futures files ignore the account combo; only the side chooses between the two names.
            If tradeTypeid = 6 Then
                logfilename = apppath & "先物口座_持ち株情報_先物買い_" & Format(MultisystemId, "000") & ".txt"
            Else
                logfilename = apppath & "先物口座_持ち株情報_先物売り_" & Format(MultisystemId, "000") & ".txt"
            End If
        Else
            logfilename = apppath & "持ち株情報.txt"
        End If
        ' As in the other routine, a missing file skips the read and the output step below creates
        ' it empty.
        If Dir(logfilename) <> "" Then
            iFileNumber = FreeFile()
            FileOpen(iFileNumber, logfilename, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)

            Do Until EOF(iFileNumber)
                line = LineInput(iFileNumber)
                token(line, ",", items, j)
                If Len(items(1)) = 4 And IsNumeric(items(1)) And IsNumeric(items(3)) And IsNumeric(items(4)) And IsDate(items(5)) And IsDate(items(6)) And IsNumeric(items(7)) And IsNumeric(items(8)) Then
                    ' Unlike position_lst_output_simulation_del, every row with the matching code
                    ' is dropped, not only the first.
                    If items(1) = meigaracode Then
                    Else
                        Positionlistcountdummy = Positionlistcountdummy + 1
                        meigaracodelistdummy(Positionlistcountdummy) = items(1)
                        meigaralistdummy(Positionlistcountdummy) = items(2)
                        pricelistdummy(Positionlistcountdummy) = items(3)
                        positionValuelistdummy(Positionlistcountdummy) = items(4)
                        timelistdummy(Positionlistcountdummy) = items(5)
                        datelistdummy(Positionlistcountdummy) = items(6)
                        TradeSimulationModelistdummy(Positionlistcountdummy) = items(7)
                        marketOrderKbnlistdummy(Positionlistcountdummy) = items(8)
                    End If
                Else
                End If
            Loop
            FileClose(iFileNumber)
        Else
        End If

        ' The chosen file is rewritten from the buffer in read order.
        iFileNumber = FreeFile()
        FileOpen(iFileNumber, logfilename, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        For p = 1 To Positionlistcountdummy
            line = meigaracodelistdummy(p) & "," & meigaralistdummy(p) & "," & pricelistdummy(p) & "," & positionValuelistdummy(p) & "," & timelistdummy(p) & "," & datelistdummy(p) & "," & TradeSimulationModelistdummy(p) & "," & marketOrderKbnlistdummy(p)
            PrintLine(iFileNumber, line)
        Next
        FileClose(iFileNumber)

    End Sub

    ''' <summary>
    ''' Lays out MSFlexGrid1 as a header plus 20 data rows, sets the scrollbar range from
    ''' Requestlistcount, and blanks the data rows.
    ''' </summary>
    Sub showselect()
        Dim i As Short
        Dim i2 As Short

        MSFlexGrid1.Cols = 9
        MSFlexGrid1.Rows = 22
        MSFlexGrid1.FixedRows = 1
        MSFlexGrid1.FixedCols = 0

        ' Widths are fortieths of the grid width: 7+4+3+8+4+4+5+5 = 40, so columns 1 to 8 fill the
        ' width. Column 0 gets width 0, which hides the https value it holds.
        For i = 0 To MSFlexGrid1.Cols - 1
            ' Alignment code 4 is the flex grid's centre-centre setting, used here for every
            ' header cell.
            MSFlexGrid1.set_FixedAlignment(i, 4)
            If i = 0 Then
                MSFlexGrid1.set_ColWidth(i, 0)
            ElseIf i = 1 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 7)
            ElseIf i = 2 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 4)
            ElseIf i = 3 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 3)
            ElseIf i = 4 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 8)
            ElseIf i = 5 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 4)
            ElseIf i = 6 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 4)
            ElseIf i = 7 Then
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 5)
            Else
                MSFlexGrid1.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid1.Width) / 40 * 5)
            End If

        Next
        ' Each row gets the grid height divided by 21 (Rows - 1). For example, a 4200-twip grid
        ' gives 200-twip rows. The first assignment is immediately replaced by the second.
        For i = 0 To MSFlexGrid1.Rows - 1
            MSFlexGrid1.set_RowHeight(i, VB6.PixelsToTwipsY(MSFlexGrid1.Height) / (MSFlexGrid1.Rows - 1) - VB6.TwipsPerPixelY())
            MSFlexGrid1.set_RowHeight(i, VB6.PixelsToTwipsY(MSFlexGrid1.Height) / (MSFlexGrid1.Rows - 1))
        Next
        ' Row 1 is collapsed to zero height, so the header sits in row 0 and the 20 visible data
        ' rows are rows 2 to 21.
        MSFlexGrid1.set_RowHeight(1, 0)
        ' The grid is shrunk to 21 row heights plus 5 pixels, which fits the header and the 20
        ' data rows now that row 1 is hidden.
        MSFlexGrid1.Height = VB6.TwipsToPixelsY(MSFlexGrid1.get_RowHeight(0) * (MSFlexGrid1.Rows - 1) + VB6.TwipsPerPixelY() * 5)

        MSFlexGrid1.Row = 0
        MSFlexGrid1.Col = 0
        MSFlexGrid1.Text = "https"
        MSFlexGrid1.Col = 1
        MSFlexGrid1.Text = "日時"
        MSFlexGrid1.Col = 2
        MSFlexGrid1.Text = "状況"
        MSFlexGrid1.Col = 3
        MSFlexGrid1.Text = "code"
        MSFlexGrid1.Col = 4
        MSFlexGrid1.Text = "銘柄"
        MSFlexGrid1.Col = 5
        MSFlexGrid1.Text = "取引"
        MSFlexGrid1.Col = 6
        MSFlexGrid1.Text = "口座"
        MSFlexGrid1.Col = 7
        MSFlexGrid1.Text = "注文数"
        MSFlexGrid1.Col = 8
        MSFlexGrid1.Text = "注文値"

        ' Code 4 centres a column; column 7 uses 7, which right-aligns the order count.
        MSFlexGrid1.set_ColAlignment(0, 4)
        MSFlexGrid1.set_ColAlignment(1, 4)
        MSFlexGrid1.set_ColAlignment(2, 4)
        MSFlexGrid1.set_ColAlignment(3, 4)
        MSFlexGrid1.set_ColAlignment(4, 4)
        MSFlexGrid1.set_ColAlignment(5, 4)
        MSFlexGrid1.set_ColAlignment(6, 4)
        MSFlexGrid1.set_ColAlignment(7, 7)
        MSFlexGrid1.set_ColAlignment(8, 4)

        MSFlexGrid1.Rows = 22

        MSFlexGrid1.Visible = True

        ' After these steps Maximum is always Requestlistcount + 19 with LargeChange 20, whatever
        ' LargeChange was before. A .NET scrollbar's reachable Value is Maximum - LargeChange + 1.
        ' For example, 50 requests give Maximum 69 and Value 0 to 50.
        VScroll1.Height = MSFlexGrid1.Height
        VScroll1.Maximum = Requestlistcount + VScroll1.LargeChange - 1
        VScroll1.SmallChange = 1
        i2 = 20
        VScroll1.Maximum = VScroll1.Maximum + i2 - VScroll1.LargeChange
        VScroll1.LargeChange = i2
        ' A count of zero makes showreqlst blank all 20 data rows.
        showreqlst((0))

    End Sub
    ''' <summary>
    ''' Builds the position grid the same way as showselect, with its own headers and widths.
    ''' </summary>
    Sub showselect2()
        Dim i As Short
        Dim i2 As Short

        MSFlexGrid2.Cols = 9
        MSFlexGrid2.Rows = 22
        MSFlexGrid2.FixedRows = 1
        MSFlexGrid2.FixedCols = 0


        ' Fortieths again: 8+3+9+5+0+5+5+5 = 40. Column 5 gets 0 like column 0, so both are
        ' hidden.
        For i = 0 To MSFlexGrid2.Cols - 1
            MSFlexGrid2.set_FixedAlignment(i, 4)
            If i = 0 Then
                MSFlexGrid2.set_ColWidth(i, 0)
            ElseIf i = 1 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 8)
            ElseIf i = 2 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 3)
            ElseIf i = 3 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 9)
            ElseIf i = 4 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 5)
            ElseIf i = 5 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 0)
            ElseIf i = 6 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 5)
            ElseIf i = 7 Then
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 5)
            Else
                MSFlexGrid2.set_ColWidth(i, VB6.PixelsToTwipsX(MSFlexGrid2.Width) / 40 * 5)
            End If

        Next
        For i = 0 To MSFlexGrid2.Rows - 1
            MSFlexGrid2.set_RowHeight(i, VB6.PixelsToTwipsY(MSFlexGrid2.Height) / (MSFlexGrid2.Rows - 1) - VB6.TwipsPerPixelY())
            MSFlexGrid2.set_RowHeight(i, VB6.PixelsToTwipsY(MSFlexGrid2.Height) / (MSFlexGrid2.Rows - 1))
        Next
        MSFlexGrid2.set_RowHeight(1, 0)
        MSFlexGrid2.Height = VB6.TwipsToPixelsY(MSFlexGrid2.get_RowHeight(0) * (MSFlexGrid2.Rows - 1) + VB6.TwipsPerPixelY() * 5)

        MSFlexGrid2.Row = 0
        MSFlexGrid2.Col = 0
        MSFlexGrid2.Text = "https"
        MSFlexGrid2.Col = 1
        MSFlexGrid2.Text = "注文"
        MSFlexGrid2.Col = 2
        MSFlexGrid2.Text = "code"
        MSFlexGrid2.Col = 3
        MSFlexGrid2.Text = "銘柄"
        MSFlexGrid2.Col = 4
        MSFlexGrid2.Text = "保有株"
        MSFlexGrid2.Col = 5
        MSFlexGrid2.Text = "執行株"
        MSFlexGrid2.Col = 6
        MSFlexGrid2.Text = "現在値"
        MSFlexGrid2.Col = 7
        MSFlexGrid2.Text = "評価益"
        MSFlexGrid2.Col = 8
        MSFlexGrid2.Text = "評価率"

        MSFlexGrid2.set_ColAlignment(0, 4)
        MSFlexGrid2.set_ColAlignment(1, 4)
        MSFlexGrid2.set_ColAlignment(2, 4)
        MSFlexGrid2.set_ColAlignment(3, 4)
        ' Columns 4 to 8 use code 7, right-aligning the numeric values.
        MSFlexGrid2.set_ColAlignment(4, 7)
        MSFlexGrid2.set_ColAlignment(5, 7)
        MSFlexGrid2.set_ColAlignment(6, 7)
        MSFlexGrid2.set_ColAlignment(7, 7)
        MSFlexGrid2.set_ColAlignment(8, 7)

        MSFlexGrid2.Rows = 22
        MSFlexGrid2.Visible = True

        VScroll2.Height = MSFlexGrid2.Height
        ' Same range arithmetic as showselect, and also taken from Requestlistcount, so Maximum
        ' becomes Requestlistcount + 19.
        VScroll2.Maximum = Requestlistcount + VScroll2.LargeChange - 1
        VScroll2.SmallChange = 1
        i2 = 20
        VScroll2.Maximum = VScroll2.Maximum + i2 - VScroll2.LargeChange
        VScroll2.LargeChange = i2
        showposition((0))

    End Sub

    ''' <summary>
    ''' Writes up to 20 Requestlist entries, starting at the scrollbar position, into grid rows 2 to
    ''' 21 and blanks the rest. Requestlist is read from index 1.
    ''' </summary>
    Private Sub showreqlst(ByRef listcount As Short)
        Dim i2 As Short
        Dim j As Short
        Dim j2 As Short
        Dim strbuff As String


        If listcount >= 1 Then
            ' Repainting is suspended while the rows are rewritten, and resumed at the end.
            MSFlexGrid1.Redraw = False
            i2 = 0
            ' j2 is the first list index shown; Value 0 starts at Requestlist(1).
            j2 = VScroll1.Value + 1
            For j = 1 To listcount
                ' i2 counts the rows written and stops at 20 or at the end of the list. For
                ' example, listcount 25 and Value 10 give j2 = 11, entries 11 to 25 go into grid
                ' rows 2 to 16, and i2 ends at 15.
                If i2 < 20 And listcount > j2 + i2 - 1 Then
                    i2 = i2 + 1

                    MSFlexGrid1.Col = 0
                    MSFlexGrid1.Row = i2 + 1

                    ' Selecting columns 0 to 8 of one row lets a single Clip assignment fill all
                    ' nine cells from the tab-separated string.
                    MSFlexGrid1.ColSel = 8
                    MSFlexGrid1.RowSel = i2 + 1

                    ' Date and time share column 1, separated by a space, and status is cut to its
                    ' first three characters.
                    strbuff = Requestlist(j2 + i2 - 1).https & vbTab & Requestlist(j2 + i2 - 1).date_Renamed & " " & Requestlist(j2 + i2 - 1).time & vbTab & Mid(Requestlist(j2 + i2 - 1).status, 1, 3) & vbTab & Requestlist(j2 + i2 - 1).meigaracode & vbTab & Requestlist(j2 + i2 - 1).meigara & vbTab & Requestlist(j2 + i2 - 1).tradeType & vbTab & Requestlist(j2 + i2 - 1).AccountCd & vbTab & Requestlist(j2 + i2 - 1).OrderValue & vbTab & Requestlist(j2 + i2 - 1).OrderPrice & vbCr

                    MSFlexGrid1.Clip = strbuff
                Else
                End If
            Next
            ' j2 is reused as the first empty slot. A value of 21 after a full page makes the
            ' blanking loop run zero times; with the example above, slots 16 to 20 (grid rows 17
            ' to 21) are cleared.
            If i2 = 0 Then
                j2 = 1
            Else
                If i2 = 20 Then
                    j2 = 21
                Else
                    j2 = i2 + 1
                End If
            End If
            For i2 = j2 To 20
                MSFlexGrid1.Col = 0
                MSFlexGrid1.Row = i2 + 1
                MSFlexGrid1.ColSel = 8
                MSFlexGrid1.RowSel = i2 + 1
                strbuff = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbCr
                MSFlexGrid1.Clip = strbuff

            Next

            MSFlexGrid1.Redraw = True

        Else
            ' A count of zero or less clears all 20 data rows.
            MSFlexGrid1.Redraw = False
            j2 = 1
            For i2 = 1 To 20
                MSFlexGrid1.Col = 0
                MSFlexGrid1.Row = i2 + 1
                MSFlexGrid1.ColSel = 8
                MSFlexGrid1.RowSel = i2 + 1
                strbuff = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbCr
                MSFlexGrid1.Clip = strbuff

            Next
            MSFlexGrid1.Redraw = True
        End If

        ' The cursor is returned to the header cell after the selection changes above.
        MSFlexGrid1.Col = 0
        MSFlexGrid1.Row = 0

    End Sub

    ''' <summary>
    ''' Same paging as showreqlst, but over Positionlist into MSFlexGrid2 with position columns.
    ''' </summary>
    Private Sub showposition(ByRef listcount As Short)
        Dim i2 As Short, j As Short, j2 As Short
        Dim strbuff As String


        If listcount >= 1 Then
            MSFlexGrid2.Redraw = False
            i2 = 0
            j2 = VScroll2.Value + 1
            For j = 1 To listcount
                If i2 < 20 And listcount > j2 + i2 - 1 Then
                    i2 = i2 + 1

                    MSFlexGrid2.Col = 0
                    MSFlexGrid2.Row = i2 + 1

                    MSFlexGrid2.ColSel = 8
                    MSFlexGrid2.RowSel = i2 + 1

                    ' The profit rate is followed by a full-width space, which sits at the right
                    ' edge of the right-aligned last column.
                    strbuff = Positionlist(j2 + i2 - 1).https & vbTab & Positionlist(j2 + i2 - 1).tradeType & vbTab & Positionlist(j2 + i2 - 1).meigaracode & vbTab & Positionlist(j2 + i2 - 1).meigara & vbTab & Positionlist(j2 + i2 - 1).positionValue & vbTab & Positionlist(j2 + i2 - 1).waitValue & vbTab & Positionlist(j2 + i2 - 1).nowPrice & vbTab & Positionlist(j2 + i2 - 1).Profit & vbTab & Positionlist(j2 + i2 - 1).Profitrate & "　" & vbCr

                    MSFlexGrid2.Clip = strbuff
                Else
                End If
            Next
            If i2 = 0 Then
                j2 = 1
            Else
                If i2 = 20 Then
                    j2 = 21
                Else
                    j2 = i2 + 1
                End If
            End If
            ' Rows after the last written entry are blanked so leftovers from an earlier page or a
            ' longer list do not remain.
            For i2 = j2 To 20
                MSFlexGrid2.Col = 0
                MSFlexGrid2.Row = i2 + 1
                MSFlexGrid2.ColSel = 8
                MSFlexGrid2.RowSel = i2 + 1
                strbuff = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbCr
                MSFlexGrid2.Clip = strbuff
            Next
            MSFlexGrid2.Redraw = True


        Else
            MSFlexGrid2.Redraw = False
            j2 = 1
            For i2 = 1 To 20
                MSFlexGrid2.Col = 0
                MSFlexGrid2.Row = i2 + 1
                MSFlexGrid2.ColSel = 8
                MSFlexGrid2.RowSel = i2 + 1
                strbuff = "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbTab & "" & vbCr
                MSFlexGrid2.Clip = strbuff
            Next
            MSFlexGrid2.Redraw = True


        End If

        ' The cursor is returned to the header cell after the fill.
        MSFlexGrid2.Col = 0
        MSFlexGrid2.Row = 0

    End Sub

End Class
