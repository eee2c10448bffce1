' Stand-in for AxMSFlexGridLib (the MSFlexGrid ActiveX grid, not to be had here): a Windows Forms
' control that stores and draws its cells, with the members src/ calls.

Namespace AxMSFlexGridLib

    Public Class DMSFlexGridEvents_MouseDownEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single

        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class

    Public Delegate Sub DMSFlexGridEvents_MouseDownEventHandler(ByVal sender As Object, ByVal e As DMSFlexGridEvents_MouseDownEvent)

    Public Class AxMSFlexGrid
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' The fixed 15 twips per pixel holds only at 96 dots per inch. MSFlexGrid converts twips
        ''' by the display's actual resolution, so at other settings this grid lays cells out at
        ''' other sizes.
        ''' </summary>
        Private Const TwipsPerPixel As Integer = 15
        Private Const DefaultColWidth As Integer = 960
        Private Const DefaultRowHeight As Integer = 240

        Private cells As New List(Of List(Of String))
        Private colWidths As New List(Of Integer)
        Private colAlignments As New List(Of Integer)
        Private fixedAlignments As New List(Of Integer)
        Private rowHeights As New List(Of Integer)
        Private fixedRowCount As Integer = 1
        Private fixedColCount As Integer = 1
        Private currentRow As Integer
        Private currentCol As Integer
        Private selRow As Integer
        Private selCol As Integer
        Private redrawOn As Boolean = True

        Public Event MouseDownEvent As DMSFlexGridEvents_MouseDownEventHandler

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            BackColor = SystemColors.Window
            Rows = 2
            Cols = 2
        End Sub

        ''' <summary>The ActiveX control's saved state; the stand-in keeps it and uses none of it.</summary>
        Public Property OcxState As AxHost.State

        Public Property Rows As Integer
            Get
                Return cells.Count
            End Get
            Set(ByVal value As Integer)
                While cells.Count < value
                    cells.Add(NewRow())
                    rowHeights.Add(DefaultRowHeight)
                End While
                If cells.Count > value Then
                    cells.RemoveRange(value, cells.Count - value)
                    rowHeights.RemoveRange(value, rowHeights.Count - value)
                End If
                currentRow = Math.Min(currentRow, Math.Max(value - 1, 0))
                selRow = Math.Min(selRow, Math.Max(value - 1, 0))
                Changed()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return colWidths.Count
            End Get
            Set(ByVal value As Integer)
                While colWidths.Count < value
                    colWidths.Add(DefaultColWidth)
                    colAlignments.Add(0)
                    fixedAlignments.Add(0)
                End While
                If colWidths.Count > value Then
                    colWidths.RemoveRange(value, colWidths.Count - value)
                    colAlignments.RemoveRange(value, colAlignments.Count - value)
                    fixedAlignments.RemoveRange(value, fixedAlignments.Count - value)
                End If
                For Each r In cells
                    FitRow(r)
                Next
                currentCol = Math.Min(currentCol, Math.Max(value - 1, 0))
                selCol = Math.Min(selCol, Math.Max(value - 1, 0))
                Changed()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return fixedRowCount
            End Get
            Set(ByVal value As Integer)
                fixedRowCount = value
                Changed()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return fixedColCount
            End Get
            Set(ByVal value As Integer)
                fixedColCount = value
                Changed()
            End Set
        End Property

        ''' <summary>The current row; setting it also collapses the selection to it, as MSFlexGrid does.</summary>
        Public Property Row As Integer
            Get
                Return currentRow
            End Get
            Set(ByVal value As Integer)
                CheckRange(value, Rows, "Row")
                currentRow = value
                selRow = value
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return currentCol
            End Get
            Set(ByVal value As Integer)
                CheckRange(value, Cols, "Col")
                currentCol = value
                selCol = value
            End Set
        End Property

        Public Property RowSel As Integer
            Get
                Return selRow
            End Get
            Set(ByVal value As Integer)
                CheckRange(value, Rows, "RowSel")
                selRow = value
            End Set
        End Property

        Public Property ColSel As Integer
            Get
                Return selCol
            End Get
            Set(ByVal value As Integer)
                CheckRange(value, Cols, "ColSel")
                selCol = value
            End Set
        End Property

        ''' <summary>The text of the current cell.</summary>
        Public Overrides Property Text As String
            Get
                Return cells(currentRow)(currentCol)
            End Get
            Set(ByVal value As String)
                cells(currentRow)(currentCol) = If(value, "")
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' The selected block: cells separated by tabs, rows by carriage returns, filled from the
        ''' current cell to (RowSel, ColSel); a trailing carriage return ends the last row.
        ''' </summary>
        Public Property Clip As String
            Get
                Dim lines As New List(Of String)
                For r = Math.Min(currentRow, selRow) To Math.Max(currentRow, selRow)
                    lines.Add(String.Join(vbTab, cells(r).GetRange(Math.Min(currentCol, selCol), Math.Abs(selCol - currentCol) + 1)))
                Next
                Return String.Join(vbCr, lines)
            End Get
            Set(ByVal value As String)
                Dim lines = If(value, "").Split(CChar(vbCr))
                Dim top = Math.Min(currentRow, selRow), left = Math.Min(currentCol, selCol)
                For i = 0 To Math.Abs(selRow - currentRow)
                    If i >= lines.Length OrElse (i = lines.Length - 1 AndAlso lines(i) = "" AndAlso i > 0) Then Exit For
                    Dim fields = lines(i).Split(CChar(vbTab))
                    For j = 0 To Math.Min(fields.Length, Math.Abs(selCol - currentCol) + 1) - 1
                        cells(top + i)(left + j) = fields(j)
                    Next
                Next
                Changed()
            End Set
        End Property

        Public Property Redraw As Boolean
            Get
                Return redrawOn
            End Get
            Set(ByVal value As Boolean)
                redrawOn = value
                Changed()
            End Set
        End Property

        Public Function get_ColWidth(ByVal index As Integer) As Integer
            Return colWidths(index)
        End Function

        ''' <summary>Width in twips; 0 hides the column, whose text is still kept.</summary>
        Public Sub set_ColWidth(ByVal index As Integer, ByVal value As Integer)
            ' A negative width is clamped to 0 here, which hides the column. In MSFlexGrid, -1
            ' instead resets the column to its default width.
            colWidths(index) = Math.Max(value, 0)
            Changed()
        End Sub

        Public Function get_RowHeight(ByVal index As Integer) As Integer
            Return rowHeights(index)
        End Function

        ''' <summary>Height in twips; 0 hides the row.</summary>
        Public Sub set_RowHeight(ByVal index As Integer, ByVal value As Integer)
            ' A negative height is clamped to 0 and hides the row, while MSFlexGrid resets the row
            ' to its default height on -1.
            rowHeights(index) = Math.Max(value, 0)
            Changed()
        End Sub

        ''' <summary>0-2 left, 3-5 centre, 6-8 right (top, centre, bottom), 9 general.</summary>
        Public Sub set_ColAlignment(ByVal index As Integer, ByVal value As Short)
            colAlignments(index) = value
            Changed()
        End Sub

        Public Sub set_FixedAlignment(ByVal index As Integer, ByVal value As Short)
            fixedAlignments(index) = value
            Changed()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function NewRow() As List(Of String)
            Dim r As New List(Of String)
            FitRow(r)
            Return r
        End Function

        Private Sub FitRow(ByVal r As List(Of String))
            While r.Count < colWidths.Count
                r.Add("")
            End While
            If r.Count > colWidths.Count Then r.RemoveRange(colWidths.Count, r.Count - colWidths.Count)
        End Sub

        Private Shared Sub CheckRange(ByVal value As Integer, ByVal count As Integer, ByVal name As String)
            If value < 0 OrElse value >= count Then Throw New ArgumentOutOfRangeException(name, value, "Subscript out of range")
        End Sub

        Private Sub Changed()
            If redrawOn Then Invalidate()
        End Sub

        ''' <summary>The cell under a point in pixels, or -1 where there is none.</summary>
        Private Function HitTest(ByVal p As Point, ByRef hitRow As Integer, ByRef hitCol As Integer) As Boolean
            hitRow = Locate(p.Y, rowHeights)
            hitCol = Locate(p.X, colWidths)
            Return hitRow >= 0 AndAlso hitCol >= 0
        End Function

        Private Shared Function Locate(ByVal pixel As Integer, ByVal sizes As List(Of Integer)) As Integer
            Dim edge = 0
            For i = 0 To sizes.Count - 1
                Dim size = sizes(i) \ TwipsPerPixel
                If size > 0 AndAlso pixel >= edge AndAlso pixel < edge + size Then Return i
                edge += size
            Next
            Return -1
        End Function

        ''' <summary>Moves Row and Col to the clicked cell, then raises MouseDownEvent in twips.</summary>
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim r, c As Integer
            If HitTest(e.Location, r, c) Then
                currentRow = r : selRow = r
                currentCol = c : selCol = c
            End If
            Dim button As Short = 0
            If (e.Button And MouseButtons.Left) <> 0 Then button = button Or 1S
            If (e.Button And MouseButtons.Right) <> 0 Then button = button Or 2S
            If (e.Button And MouseButtons.Middle) <> 0 Then button = button Or 4S
            Dim shift As Short = 0
            If (ModifierKeys And Keys.Shift) <> 0 Then shift = shift Or 1S
            If (ModifierKeys And Keys.Control) <> 0 Then shift = shift Or 2S
            If (ModifierKeys And Keys.Alt) <> 0 Then shift = shift Or 4S
            RaiseEvent MouseDownEvent(Me, New DMSFlexGridEvents_MouseDownEvent(button, shift, e.X * TwipsPerPixel, e.Y * TwipsPerPixel))
        End Sub

        ''' <summary>
        ''' Every row is drawn from the control's top-left corner with no scroll bars, so cells past
        ''' the edge cannot be brought into view. The current cell and the selected block get no
        ''' highlight, unlike MSFlexGrid, which scrolls and shows the selection.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim y = 0
            For r = 0 To cells.Count - 1
                Dim h = rowHeights(r) \ TwipsPerPixel
                If h = 0 Then Continue For
                Dim x = 0
                For c = 0 To colWidths.Count - 1
                    Dim w = colWidths(c) \ TwipsPerPixel
                    If w = 0 Then Continue For
                    Dim cell As New Rectangle(x, y, w, h)
                    Dim isFixed = r < fixedRowCount OrElse c < fixedColCount
                    g.FillRectangle(If(isFixed, SystemBrushes.Control, SystemBrushes.Window), cell)
                    g.DrawRectangle(SystemPens.ControlDark, cell)
                    Dim align = If(isFixed, fixedAlignments(c), colAlignments(c))
                    Using format As New StringFormat()
                        ' Text is always centred vertically here, whereas MSFlexGrid places it at
                        ' the top, centre or bottom by the alignment value.
                        format.LineAlignment = StringAlignment.Center
                        ' Values 6-8 draw right, 3-5 centre and everything else left, so 9
                        ' (general) draws all text at the left. MSFlexGrid's general alignment
                        ' puts numbers at the right.
                        format.Alignment = If(align >= 6 AndAlso align <= 8, StringAlignment.Far, If(align >= 3 AndAlso align <= 5, StringAlignment.Center, StringAlignment.Near))
                        format.Trimming = StringTrimming.Character
                        g.DrawString(cells(r)(c), Font, SystemBrushes.ControlText, cell, format)
                    End Using
                    x += w
                Next
                y += h
            Next
        End Sub
    End Class
End Namespace
