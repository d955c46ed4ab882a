Namespace StockGridView
    ''' <summary>
    ''' The cell store and painter that StockGridList and clsGridList share. Row 0 of the store is the
    ''' header and data rows follow from 1. Callers address rows and columns from their own base: the
    ''' header is row StepFirstRow - 1 and the first column is StepFirstCol, read at every access.
    ''' </summary>
    Public MustInherit Class GridListBase

        ''' <summary>
        ''' One cell's text and look. BackColor starts Empty, meaning "use the grid's BackColor".
        ''' MergeCol and MergeRow count the following columns and rows joined to the cell.
        ''' CustomDraw hands the cell to OnCustomDraw after it is painted.
        ''' </summary>
        Friend Class GridCell
            Friend Text As String = ""
            Friend ForeColor As Color = Color.White
            Friend BackColor As Color = Color.Empty
            Friend Align As Integer
            Friend Bold As Boolean
            Friend Underline As Boolean
            Friend Format As String = ""
            Friend MergeCol As Integer
            Friend MergeRow As Integer
            Friend CustomDraw As Boolean
            Friend Flash As Boolean
        End Class

        ''' <summary>
        ''' Store row 0 is the header. AddColumn and AddItem keep every inner list exactly as long
        ''' as m_Columns, which the painting and hit-test loops index without checks.
        ''' </summary>
        Friend m_Rows As New List(Of List(Of GridCell))
        Friend m_Columns As New List(Of clsColumn)
        ''' <summary>
        ''' With both at their default of 1, caller row 0 is the header, caller row 1 the first data
        ''' row and caller column 1 store column 0.
        ''' </summary>
        Friend m_StepFirstRow As Integer = 1
        Friend m_StepFirstCol As Integer = 1
        ''' <summary>
        ''' The number of data rows scrolled off the top. Store row i (i &gt;= 1) shows data index i
        ''' - 1.
        ''' </summary>
        Friend m_StartRow As Integer
        ''' <summary>
        ''' Rebuilt whenever FontName or FontSize changes, so RowHeight and every row position
        ''' follow the font.
        ''' </summary>
        Private m_Font As Font
        ' The store indexes of the cell under the mouse, -1 when none.
        Private m_OverRow As Integer = -1
        Private m_OverCol As Integer = -1

        Public Event MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single)
        Public Event MouseLeave(ByVal Row As Long, ByVal Col As Long)

        Public Sub New()
            ' The header row exists before any column, so m_Rows.Count is never below 1 and row 0
            ' can always be indexed.
            Me.m_Rows.Add(New List(Of GridCell))
            Me.m_Font = New Font(Me._FontName, Me._FontSize)
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Also the colour of every cell whose own BackColor is Empty.
        ''' </summary>
        Private _BackColor As Color = Color.White
        Public Property BackColor() As Color
            Get
                Return Me._BackColor
            End Get
            Set(ByVal value As Color)
                Me._BackColor = value
            End Set
        End Property

        Private _Border As Boolean = True
        Public Property Border() As Boolean
            Get
                Return Me._Border
            End Get
            Set(ByVal value As Boolean)
                Me._Border = value
            End Set
        End Property

        Private _BorderColor As Color = Color.Gray
        Public Property BorderColor() As Color
            Get
                Return Me._BorderColor
            End Get
            Set(ByVal value As Color)
                Me._BorderColor = value
            End Set
        End Property

        Private _ColumnHeaderVisible As Boolean = True
        Public Property ColumnHeaderVisible() As Boolean
            Get
                Return Me._ColumnHeaderVisible
            End Get
            Set(ByVal value As Boolean)
                Me._ColumnHeaderVisible = value
            End Set
        End Property

        Private _FontName As String = "Microsoft Sans Serif"
        Public Property FontName() As String
            Get
                Return Me._FontName
            End Get
            Set(ByVal value As String)
                Me._FontName = value
                ' Replacing the font changes RowHeight, which moves every row below the header.
                Me.m_Font = New Font(Me._FontName, Me._FontSize)
            End Set
        End Property

        Private _FontSize As Integer = 8
        Public Property FontSize() As Integer
            Get
                Return Me._FontSize
            End Get
            Set(ByVal value As Integer)
                Me._FontSize = value
                Me.m_Font = New Font(Me._FontName, Me._FontSize)
            End Set
        End Property

        Private _TopPos As Integer
        Public Property TopPos() As Integer
            Get
                Return Me._TopPos
            End Get
            Set(ByVal value As Integer)
                Me._TopPos = value
            End Set
        End Property

        Private _LeftPos As Integer
        Public Property LeftPos() As Integer
            Get
                Return Me._LeftPos
            End Get
            Set(ByVal value As Integer)
                Me._LeftPos = value
            End Set
        End Property

        ''' <summary>
        ''' The bottom edge of the table: TopPos, the header if shown and the data rows in view.
        ''' </summary>
        Public ReadOnly Property Height() As Integer
            Get
                ' Example: TopPos 10 and RowHeight 19, with the header shown and 5 rows in view,
                ' give 10 + 19 + 5 * 19 = 124.
                Return Me._TopPos + Me.HeaderHeight() + Me.VisibleDataRows() * Me.RowHeight
            End Get
        End Property

        Public ReadOnly Property RowHeight() As Integer
            Get
                ' 6 pixels of padding over the font's line height. All rows, the header included,
                ' share this height.
                Return Me.m_Font.Height + 6
            End Get
        End Property

        ''' <summary>
        ''' The index of the last row.
        ''' </summary>
        Public ReadOnly Property Rows() As Integer
            Get
                ' Example: StepFirstRow 1 with a header and 3 data rows (Count 4) gives 1 - 1 + 4
                ' - 1 = 3, the caller index of the last data row. With only the header it gives 0.
                Return Me.m_StepFirstRow - 1 + Me.m_Rows.Count - 1
            End Get
        End Property

        ''' <summary>
        ''' The index of the last column.
        ''' </summary>
        Public ReadOnly Property Cols() As Integer
            Get
                ' Example: StepFirstCol 1 and 3 columns give 3. With no columns it gives 0.
                Return Me.m_StepFirstCol - 1 + Me.m_Columns.Count
            End Get
        End Property

        ''' <summary>
        ''' Set only by OnMouseDown, in caller numbering. It stays 0 until a click lands on a cell.
        ''' </summary>
        Private _RowSel As Integer
        Public ReadOnly Property RowSel() As Integer
            Get
                Return Me._RowSel
            End Get
        End Property

        Private _ColSel As Integer
        Public ReadOnly Property ColSel() As Integer
            Get
                Return Me._ColSel
            End Get
        End Property
#End Region

#Region "Cell matrices"
        ''' <summary>
        ''' The cell at a caller's row and column, or Nothing outside the table.
        ''' </summary>
        Friend Function GetCell(ByVal Row As Integer, ByVal Col As Integer) As GridCell
            ' Caller to store: Row - StepFirstRow + 1 puts the header at 0, and Col - StepFirstCol
            ' puts the first column at 0. With both steps at 1, caller (0, 1) is store (0, 0), the
            ' first header cell.
            Dim i As Integer = Row - Me.m_StepFirstRow + 1
            Dim j As Integer = Col - Me.m_StepFirstCol
            ' A Nothing result makes every matrix setter below ignore writes outside the table,
            ' and every getter return a neutral value.
            If i < 0 OrElse i >= Me.m_Rows.Count OrElse j < 0 OrElse j >= Me.m_Columns.Count Then
                Return Nothing
            End If
            Return Me.m_Rows(i)(j)
        End Function

        Public Property TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell Is Nothing Then Return ""
                Return cell.Text
            End Get
            Set(ByVal value As String)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                ' Nothing is stored as "", so a cell's Text is never Nothing.
                If cell IsNot Nothing Then cell.Text = If(value, "")
            End Set
        End Property

        Public Property ForeColorMatrix(ByVal Row As Integer, ByVal Col As Integer) As Color
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell Is Nothing Then Return Color.Empty
                Return cell.ForeColor
            End Get
            Set(ByVal value As Color)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' A cell never given a colour reads and paints as the grid's BackColor.
        ''' </summary>
        Public Property BackColorMatrix(ByVal Row As Integer, ByVal Col As Integer) As Color
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell Is Nothing Then Return Color.Empty
                ' Empty marks a cell never coloured. Writing Color.Empty back makes the cell
                ' follow the grid's BackColor again.
                If cell.BackColor.IsEmpty Then Return Me._BackColor
                Return cell.BackColor
            End Get
            Set(ByVal value As Color)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' 0 left, 1 centre, 2 right; each facade types it with its own TextAlign.
        ''' </summary>
        Friend Property AlignMatrix(ByVal Row As Integer, ByVal Col As Integer) As Integer
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                ' Outside the table this reads as 0, the left alignment.
                If cell Is Nothing Then Return 0
                Return cell.Align
            End Get
            Set(ByVal value As Integer)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.Align = value
            End Set
        End Property

        Public Property FontBoldMatrix(ByVal Row As Integer, ByVal Col As Integer) As Boolean
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                Return cell IsNot Nothing AndAlso cell.Bold
            End Get
            Set(ByVal value As Boolean)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.Bold = value
            End Set
        End Property

        Public Property TextUnderlineMatrix(ByVal Row As Integer, ByVal Col As Integer) As Boolean
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                Return cell IsNot Nothing AndAlso cell.Underline
            End Get
            Set(ByVal value As Boolean)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.Underline = value
            End Set
        End Property

        ''' <summary>
        ''' A .NET number format applied to numeric text when the cell is painted; the text itself is
        ''' kept as written.
        ''' </summary>
        Public Property FormatStringMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell Is Nothing Then Return ""
                Return cell.Format
            End Get
            Set(ByVal value As String)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.Format = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' The number of following columns joined to the cell, cut at the last column.
        ''' </summary>
        Public Property MergeColumnMatrix(ByVal Row As Integer, ByVal Col As Integer) As Integer
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                ' LastMergeCol treats a negative value as 0.
                If cell Is Nothing Then Return 0
                Return cell.MergeCol
            End Get
            Set(ByVal value As Integer)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.MergeCol = value
            End Set
        End Property

        Public Property ColumnWidth(ByVal Col As Integer) As Integer
            Get
                ' Only the column step applies. A width change moves the left edge of every column
                ' after this one, since ColLeft sums widths.
                Dim j As Integer = Col - Me.m_StepFirstCol
                If j < 0 OrElse j >= Me.m_Columns.Count Then Return 0
                Return Me.m_Columns(j).Width
            End Get
            Set(ByVal value As Integer)
                Dim j As Integer = Col - Me.m_StepFirstCol
                If j >= 0 AndAlso j < Me.m_Columns.Count Then Me.m_Columns(j).Width = value
            End Set
        End Property
#End Region

#Region "Rows and columns"
        ''' <summary>
        ''' Appends a column captioned Name. Rows that already exist gain a cell.
        ''' </summary>
        Public Sub AddColumn(ByVal Name As String, ByVal Width As Integer)
            Dim column As New clsColumn
            column.Name = Name
            column.Width = Width
            Me.m_Columns.Add(column)
            For Each row As List(Of GridCell) In Me.m_Rows
                row.Add(New GridCell)
            Next
            ' The caption goes into the header row's new last cell. Cells added to rows that
            ' already existed keep Align 0 rather than the column's Align.
            Me.m_Rows(0)(Me.m_Columns.Count - 1).Text = Name
        End Sub

        ''' <summary>
        ''' Appends a data row; Item holds its first texts, separated by tabs. The cells take their
        ''' column's alignment.
        ''' </summary>
        Public Sub AddItem(ByVal Item As String)
            Dim row As New List(Of GridCell)
            ' Example: "A" & vbTab & "B" with 3 columns gives "A", "B" and "". Texts beyond the
            ' column count are dropped, and Nothing becomes one empty text.
            Dim texts() As String = Split(If(Item, ""), vbTab)
            For j As Integer = 0 To Me.m_Columns.Count - 1
                Dim cell As New GridCell
                ' The alignment is copied when the row is added, so later changes to the column's
                ' Align do not reach existing rows.
                cell.Align = Me.m_Columns(j).Align
                If j <= UBound(texts) Then cell.Text = texts(j)
                row.Add(cell)
            Next
            Me.m_Rows.Add(row)
        End Sub
#End Region

#Region "Layout"
        Friend Function HeaderHeight() As Integer
            If Me._ColumnHeaderVisible Then Return Me.RowHeight
            Return 0
        End Function

        ''' <summary>
        ''' How many data rows fit the drawing surface; the whole table when there is none.
        ''' </summary>
        Friend Overridable Function VisibleRowCapacity() As Integer
            ' The base has no surface and reports unlimited room. Derived grids override this, and
            ' VisibleDataRows still limits it by the rows that remain.
            Return Integer.MaxValue
        End Function

        Friend Function VisibleDataRows() As Integer
            ' Example: 20 data rows (Count 21), StartRow 15 and capacity 10 give Min(5, 10) = 5. A
            ' StartRow beyond the data gives a negative count, which is clamped to 0.
            Return Math.Max(0, Math.Min(Me.m_Rows.Count - 1 - Me.m_StartRow, Me.VisibleRowCapacity()))
        End Function

        Friend Function IsRowVisible(ByVal i As Integer) As Boolean
            ' The header's visibility depends only on ColumnHeaderVisible, never on scrolling.
            If i = 0 Then Return Me._ColumnHeaderVisible
            ' Example: StartRow 2 and capacity 3 put store rows 3, 4 and 5 in view.
            Return i - 1 >= Me.m_StartRow AndAlso i - 1 - Me.m_StartRow < Me.VisibleRowCapacity()
        End Function

        ''' <summary>
        ''' Sums the widths of columns 0 to j - 1. j may equal the column count, which gives the
        ''' table's right edge. The loop runs on each call, so the cost grows with j.
        ''' </summary>
        Friend Function ColLeft(ByVal j As Integer) As Integer
            Dim x As Integer = Me._LeftPos
            For k As Integer = 0 To j - 1
                x += Me.m_Columns(k).Width
            Next
            Return x
        End Function

        Friend Function RowTop(ByVal i As Integer) As Integer
            If i = 0 Then Return Me._TopPos
            ' Rows are measured from below the header and shifted up by StartRow rows. Example:
            ' TopPos 0, RowHeight 19, header shown, StartRow 2 and i = 3 give 19 + 0 = 19, the
            ' first slot.
            Return Me._TopPos + Me.HeaderHeight() + (i - 1 - Me.m_StartRow) * Me.RowHeight
        End Function

        Public Function GetCellLeft(ByVal Row As Integer, ByVal Col As Integer) As Integer
            ' The column is clamped to 0..Count, so a column past the end gives the right edge.
            ' The result depends on Col alone.
            Return Me.ColLeft(Math.Max(0, Math.Min(Col - Me.m_StepFirstCol, Me.m_Columns.Count)))
        End Function

        Public Function GetCellTop(ByVal Row As Integer, ByVal Col As Integer) As Integer
            ' The row is clamped at the header (store 0). It is not checked against the last row.
            Return Me.RowTop(Math.Max(0, Row - Me.m_StepFirstRow + 1))
        End Function

        ''' <summary>
        ''' For every cell, the store position (X column, Y row) of the cell whose merge covers it;
        ''' a cell no merge covers owns itself.
        ''' </summary>
        Friend Function MergeOwners() As Point(,)
            ' The second dimension is at least 0, so the array can be built even with no columns.
            ' It is rebuilt on every PaintRows, DrawCell and HitTest call.
            Dim owners(Me.m_Rows.Count - 1, Math.Max(0, Me.m_Columns.Count - 1)) As Point
            For i As Integer = 0 To Me.m_Rows.Count - 1
                For j As Integer = 0 To Me.m_Columns.Count - 1
                    owners(i, j) = New Point(j, i)
                Next
            Next
            ' The scan runs from top-left to bottom-right. A cell still owning itself claims its
            ' whole merged block, and cells already claimed are skipped, so an earlier merge wins
            ' over any later one that overlaps it. Example: store (1, 0) with MergeCol 2 makes (1,
            ' 0), (1, 1) and (1, 2) all point to Point(0, 1).
            For i As Integer = 0 To Me.m_Rows.Count - 1
                For j As Integer = 0 To Me.m_Columns.Count - 1
                    If owners(i, j) = New Point(j, i) Then
                        Dim lastRow As Integer = Me.LastMergeRow(i, j)
                        Dim lastCol As Integer = Me.LastMergeCol(i, j)
                        For a As Integer = i To lastRow
                            For b As Integer = j To lastCol
                                owners(a, b) = New Point(j, i)
                            Next
                        Next
                    End If
                Next
            Next
            Return owners
        End Function

        Private Function LastMergeCol(ByVal i As Integer, ByVal j As Integer) As Integer
            ' Example: j = 2 and MergeCol 5 in a 4-column grid give Min(7, 3) = 3.
            Return Math.Min(j + Math.Max(0, Me.m_Rows(i)(j).MergeCol), Me.m_Columns.Count - 1)
        End Function

        Private Function LastMergeRow(ByVal i As Integer, ByVal j As Integer) As Integer
            ' The header never joins the data rows below it.
            If i = 0 Then Return 0
            ' Merges are cut at the last row.
            Return Math.Min(i + Math.Max(0, Me.m_Rows(i)(j).MergeRow), Me.m_Rows.Count - 1)
        End Function

        Friend Function CellRect(ByVal i As Integer, ByVal j As Integer) As Rectangle
            Dim lastCol As Integer = Me.LastMergeCol(i, j)
            Dim x As Integer = Me.ColLeft(j)
            ' The width runs from the owner's left edge to the right edge of its last merged
            ' column. Example: widths 50, 60 and 70, LeftPos 0, j = 0 and MergeCol 1 give x = 0
            ' and w = 50 + 60 - 0 = 110.
            Dim w As Integer = Me.ColLeft(lastCol) + Me.m_Columns(lastCol).Width - x
            ' RowTop is used unclamped, so a scrolled-off row gets a rectangle above the visible
            ' rows.
            Return New Rectangle(x, Me.RowTop(i), w, (Me.LastMergeRow(i, j) - i + 1) * Me.RowHeight)
        End Function

        ''' <summary>
        ''' Finds the cell at (x, y) in store indexes, a merged cell answering for the cells it
        ''' covers.
        ''' </summary>
        Friend Function HitTest(ByVal x As Integer, ByVal y As Integer, ByRef i As Integer, ByRef j As Integer) As Boolean
            j = -1
            For k As Integer = 0 To Me.m_Columns.Count - 1
                ' The ranges are half-open, so a boundary pixel belongs to the column on its
                ' right. A point left of LeftPos or past the last column leaves j at -1.
                If x >= Me.ColLeft(k) AndAlso x < Me.ColLeft(k) + Me.m_Columns(k).Width Then j = k
            Next
            If j < 0 OrElse y < Me._TopPos Then Return False
            ' With the header hidden, HeaderHeight is 0 and this band is empty.
            If y < Me._TopPos + Me.HeaderHeight() Then
                i = 0
            Else
                ' Example: TopPos 0, header 19, RowHeight 19 and y = 50 give (50 - 19) \ 19 = 1,
                ' the second row in view, so i = 2 + StartRow.
                Dim k As Integer = (y - Me._TopPos - Me.HeaderHeight()) \ Me.RowHeight
                ' Points below the last row in view are a miss, even when they are inside the
                ' drawing surface.
                If k >= Me.VisibleDataRows() Then Return False
                i = k + 1 + Me.m_StartRow
            End If
            ' A point on any covered cell answers with the merge's top-left cell.
            Dim owner As Point = Me.MergeOwners()(i, j)
            i = owner.Y
            j = owner.X
            Return True
        End Function
#End Region

#Region "Mouse"
        ''' <summary>
        ''' The hit test: True when (x, y) is on a cell, the header included, which becomes RowSel and
        ''' ColSel.
        ''' </summary>
        Public Function OnMouseDown(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim i, j As Integer
            If Not Me.HitTest(x, y, i, j) Then Return False
            ' Store to caller numbering, the inverse of GetCell's conversion.
            Me._RowSel = i + Me.m_StepFirstRow - 1
            Me._ColSel = j + Me.m_StepFirstCol
            Return True
        End Function

        ''' <summary>
        ''' Raises MouseLeave for the cell the pointer has left and MouseOver for the cell under it.
        ''' </summary>
        Friend Sub TrackMouse(ByVal x As Integer, ByVal y As Integer)
            Dim i, j As Integer
            ' Moving off the table ends the hover.
            If Not Me.HitTest(x, y, i, j) Then
                Me.TrackLeave()
                Exit Sub
            End If
            ' MouseLeave for the previous cell comes before the new MouseOver. MouseOver is raised
            ' on every move, not only on entering a cell.
            If i <> Me.m_OverRow OrElse j <> Me.m_OverCol Then Me.TrackLeave()
            Me.m_OverRow = i
            Me.m_OverCol = j
            RaiseEvent MouseOver(i + Me.m_StepFirstRow - 1, j + Me.m_StepFirstCol, x, y)
        End Sub

        Friend Sub TrackLeave()
            ' -1 means nothing is hovered, so repeated calls raise MouseLeave only once.
            If Me.m_OverRow >= 0 Then
                RaiseEvent MouseLeave(Me.m_OverRow + Me.m_StepFirstRow - 1, Me.m_OverCol + Me.m_StepFirstCol)
            End If
            Me.m_OverRow = -1
            Me.m_OverCol = -1
        End Sub
#End Region

#Region "Painting"
        ''' <summary>
        ''' Paints the header row (Header True) or the data rows in view, each merged block once.
        ''' Only the table's own cells are painted, so several grids can share one surface.
        ''' </summary>
        Friend Sub PaintRows(ByVal g As Graphics, ByVal Header As Boolean)
            ' With no columns there is nothing to paint, and MergeOwners would still be sized for
            ' one column.
            If Me.m_Columns.Count = 0 Then Exit Sub
            Dim owners(,) As Point = Me.MergeOwners()
            ' The header and the data are separate passes, so a caller can choose which one lands
            ' on top.
            Dim first As Integer = If(Header, 0, 1)
            Dim last As Integer = If(Header, 0, Me.m_Rows.Count - 1)
            For i As Integer = first To last
                If Me.IsRowVisible(i) Then
                    For j As Integer = 0 To Me.m_Columns.Count - 1
                        ' Only merge owners are painted, so each merged block is drawn once over
                        ' the whole of its rectangle.
                        If owners(i, j) = New Point(j, i) Then Me.PaintCell(g, i, j)
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Repaints one cell now (the merged block that covers it), if it is in view.
        ''' </summary>
        Public Sub DrawCell(ByVal Row As Integer, ByVal Col As Integer, ByVal g As Graphics)
            ' Checking the caller's cell first keeps the owners lookup within the array.
            If Me.GetCell(Row, Col) Is Nothing Then Exit Sub
            Dim owner As Point = Me.MergeOwners()(Row - Me.m_StepFirstRow + 1, Col - Me.m_StepFirstCol)
            If Me.IsRowVisible(owner.Y) Then Me.PaintCell(g, owner.Y, owner.X)
        End Sub

        Friend Sub PaintCell(ByVal g As Graphics, ByVal i As Integer, ByVal j As Integer)
            Dim cell As GridCell = Me.m_Rows(i)(j)
            Dim rect As Rectangle = Me.CellRect(i, j)
            ' The steps run in a fixed order: background, text, frame, then custom drawing. A
            ' custom drawing therefore lies over everything else in the cell.
            Using back As New SolidBrush(Me.CellBackColor(i, j))
                g.FillRectangle(back, rect)
            End Using
            Dim style As FontStyle = FontStyle.Regular
            If cell.Bold Then style = style Or FontStyle.Bold
            If cell.Underline Then style = style Or FontStyle.Underline
            Using f As New Font(Me.m_Font, style), fore As New SolidBrush(cell.ForeColor), sf As New StringFormat
                ' 2 is right, 1 centre and any other value left.
                sf.Alignment = If(cell.Align = 2, StringAlignment.Far, If(cell.Align = 1, StringAlignment.Center, StringAlignment.Near))
                sf.LineAlignment = StringAlignment.Center
                sf.FormatFlags = StringFormatFlags.NoWrap
                ' The text is inset 2 pixels on each side. NoWrap keeps it on one line, and the
                ' layout rectangle clips the overflow.
                g.DrawString(Me.DisplayText(cell), f, fore, New RectangleF(rect.X + 2, rect.Y, rect.Width - 4, rect.Height), sf)
            End Using
            Me.DrawCellFrame(g, i, j, rect)
            If cell.CustomDraw Then Me.OnCustomDraw(i, j, rect, g)
        End Sub

        ''' <summary>
        ''' The default matches BackColorMatrix: Empty falls back to the grid's BackColor.
        ''' </summary>
        Friend Overridable Function CellBackColor(ByVal i As Integer, ByVal j As Integer) As Color
            Dim back As Color = Me.m_Rows(i)(j).BackColor
            If back.IsEmpty Then Return Me._BackColor
            Return back
        End Function

        Friend Overridable Sub DrawCellFrame(ByVal g As Graphics, ByVal i As Integer, ByVal j As Integer, ByVal rect As Rectangle)
            If Me._Border Then
                Using p As New Pen(Me._BorderColor)
                    g.DrawRectangle(p, rect)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Does nothing here. PaintCell calls it only for cells whose CustomDraw is set.
        ''' </summary>
        Friend Overridable Sub OnCustomDraw(ByVal i As Integer, ByVal j As Integer, ByVal rect As Rectangle, ByVal g As Graphics)
        End Sub

        Friend Function DisplayText(ByVal cell As GridCell) As String
            ' IsNumeric and CDbl follow the current culture, so the same text may or may not be
            ' formatted depending on the machine's settings.
            If cell.Format <> "" AndAlso IsNumeric(cell.Text) Then Return CDbl(cell.Text).ToString(cell.Format)
            Return cell.Text
        End Function
#End Region

    End Class
End Namespace
