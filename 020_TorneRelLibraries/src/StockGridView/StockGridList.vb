Namespace StockGridView
    ''' <summary>
    ''' A table painted on a PictureBox the host hands over. The grid hooks the box's Paint and mouse
    ''' events itself and adds a vertical scroll bar to it. The host forwards only the hit test
    ''' (OnMouseDown) and the wheel (OnMouseWheel). The header is row StepFirstRow - 1, the first
    ''' AddItem row is StepFirstRow and the first column is StepFirstCol.
    ''' </summary>
    Public Class StockGridList
        Inherits GridListBase

        ''' <summary>
        ''' Horizontal alignment, text centred vertically. The widgets name the three values each in
        ''' their own way.
        ''' </summary>
        Public Enum TextAlign
            Left = 0
            LeftMiddle = 0
            TA_LEFT = 0
            AlignLeft_Center = 0
            MiddleLeft = 0
            eLeft = 0
            OezLeft = 0
            taLeftCenter = 0
            Center = 1
            CentreMiddle = 1
            TA_CENTER = 1
            AlignCenter_Center = 1
            MiddleCenter = 1
            eCenter = 1
            OezCenter = 1
            taCenterCenter = 1
            Right = 2
            RightMiddle = 2
            TA_RIGHT = 2
            AlignRight_Center = 2
            eRight = 2
        End Enum

        ''' <summary>
        ''' The data type a column sorts by; the unsorted names leave the rows as they are.
        ''' </summary>
        Public Enum TypeColumnSort
            None = -1
            NoSort = -1
            NoCheck = -1
            OezUnsorted = -1
            TypeString = 0
            Symbol = 0
            Sector = 0
            TypeValue = 1
            Number = 1
            NumberNoComma = 1
            TypeDate = 2
        End Enum

        ''' <summary>
        ''' The sort direction and the way the header marker points; the default (0) is ascending.
        ''' </summary>
        Public Enum TypeSort
            DownTrend = 1
            Des = 1
            TypeSortIN = 1
            desc = 1
        End Enum

        Public Event CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As Rectangle, ByRef G As Graphics)

        Private WithEvents m_VScrollBar As VScrollBar
        Private WithEvents m_FlashTimer As New Timer With {.Interval = 500}
        Private m_FlashCells As New List(Of GridCell)

#Region "Properties"
        Private WithEvents _PictureBox As PictureBox
        ''' <summary>
        ''' The surface the grid paints on and takes the mouse from. Setting it adds the scroll bar.
        ''' </summary>
        Public Property PictureBox() As PictureBox
            Get
                Return Me._PictureBox
            End Get
            Set(ByVal value As PictureBox)
                Me._PictureBox = value
                If Me.m_VScrollBar Is Nothing Then
                    Me.m_VScrollBar = New VScrollBar With {.Dock = DockStyle.Right, .Visible = False, .Minimum = 0, .Maximum = 0, .LargeChange = 1, .SmallChange = 1}
                End If
                If value IsNot Nothing Then
                    value.Controls.Add(Me.m_VScrollBar)
                    value.Invalidate()
                End If
            End Set
        End Property

        Public ReadOnly Property VScorllBar() As VScrollBar
            Get
                Return Me.m_VScrollBar
            End Get
        End Property

        Private _AutoScrollBar As Boolean
        Public Property AutoScrollBar() As Boolean
            Get
                Return Me._AutoScrollBar
            End Get
            Set(ByVal value As Boolean)
                Me._AutoScrollBar = value
            End Set
        End Property

        ''' <summary>
        ''' The first data row in view, counted from 0.
        ''' </summary>
        Public Property StartRow() As Integer
            Get
                Return Me.m_StartRow
            End Get
            Set(ByVal value As Integer)
                Me.m_StartRow = Math.Max(0, value)
            End Set
        End Property

        Public Property StepFirstRow() As Integer
            Get
                Return Me.m_StepFirstRow
            End Get
            Set(ByVal value As Integer)
                Me.m_StepFirstRow = value
            End Set
        End Property

        Public Property StepFirstCol() As Integer
            Get
                Return Me.m_StepFirstCol
            End Get
            Set(ByVal value As Integer)
                Me.m_StepFirstCol = value
            End Set
        End Property

        Private _SortStartRow As Integer
        ''' <summary>
        ''' The first data row, counted from 0, that takes part in sorting.
        ''' </summary>
        Public Property SortStartRow() As Integer
            Get
                Return Me._SortStartRow
            End Get
            Set(ByVal value As Integer)
                Me._SortStartRow = value
            End Set
        End Property

        Private _ColumnBorder As Boolean
        Public Property ColumnBorder() As Boolean
            Get
                Return Me._ColumnBorder
            End Get
            Set(ByVal value As Boolean)
                Me._ColumnBorder = value
            End Set
        End Property

        Private _ColumnBorderColor As Color = Color.Gray
        Public Property ColumnBorderColor() As Color
            Get
                Return Me._ColumnBorderColor
            End Get
            Set(ByVal value As Color)
                Me._ColumnBorderColor = value
            End Set
        End Property

        Private _ColumnBorder3D As Border3DStyle = Border3DStyle.Flat
        ''' <summary>
        ''' The header cells' border when ColumnBorder is off.
        ''' </summary>
        Public Property ColumnBorder3D() As Border3DStyle
            Get
                Return Me._ColumnBorder3D
            End Get
            Set(ByVal value As Border3DStyle)
                Me._ColumnBorder3D = value
            End Set
        End Property

        Private _CanSelectionRow As Boolean
        Public Property CanSelectionRow() As Boolean
            Get
                Return Me._CanSelectionRow
            End Get
            Set(ByVal value As Boolean)
                Me._CanSelectionRow = value
            End Set
        End Property

        Private _CanSwapColumn As Boolean
        Public Property CanSwapColumn() As Boolean
            Get
                Return Me._CanSwapColumn
            End Get
            Set(ByVal value As Boolean)
                Me._CanSwapColumn = value
            End Set
        End Property

        Private _CanResizeColumn As Boolean
        Public Property CanResizeColumn() As Boolean
            Get
                Return Me._CanResizeColumn
            End Get
            Set(ByVal value As Boolean)
                Me._CanResizeColumn = value
            End Set
        End Property

        Private _CanSortByColumn As Boolean = True
        Public Property CanSortByColumn() As Boolean
            Get
                Return Me._CanSortByColumn
            End Get
            Set(ByVal value As Boolean)
                Me._CanSortByColumn = value
            End Set
        End Property

        Private _PolygonColor As Color = Color.Black
        Public Property PolygonColor() As Color
            Get
                Return Me._PolygonColor
            End Get
            Set(ByVal value As Color)
                Me._PolygonColor = value
            End Set
        End Property

        Private _SortColor As Color = Color.Empty
        ''' <summary>
        ''' The header background of the column the rows are sorted by.
        ''' </summary>
        Public Property SortColor() As Color
            Get
                Return Me._SortColor
            End Get
            Set(ByVal value As Color)
                Me._SortColor = value
            End Set
        End Property

        Private _FlashColor As Color = Color.Coral
        Public Property FlashColor() As Color
            Get
                Return Me._FlashColor
            End Get
            Set(ByVal value As Color)
                Me._FlashColor = value
            End Set
        End Property

        Public ReadOnly Property Columns() As List(Of clsColumn)
            Get
                Return Me.m_Columns
            End Get
        End Property

        Private _CurrentColumnSort As clsColumn
        Public Property CurrentColumnSort() As clsColumn
            Get
                Return Me._CurrentColumnSort
            End Get
            Set(ByVal value As clsColumn)
                Me._CurrentColumnSort = value
            End Set
        End Property

        Private _TypeSorting As TypeSort
        Public Property TypeSorting() As TypeSort
            Get
                Return Me._TypeSorting
            End Get
            Set(ByVal value As TypeSort)
                Me._TypeSorting = value
            End Set
        End Property

        Public Property TextAlignMatrix(ByVal Row As Integer, ByVal Col As Integer) As TextAlign
            Get
                Return Me.AlignMatrix(Row, Col)
            End Get
            Set(ByVal value As TextAlign)
                Me.AlignMatrix(Row, Col) = value
            End Set
        End Property

        ''' <summary>
        ''' A custom-drawn cell is painted as usual and then handed to the CustomDraw handler.
        ''' </summary>
        Public Property CustomDrawMatrix(ByVal Row As Integer, ByVal Col As Integer) As Boolean
            Get
                Dim cell As GridCell = Me.GetCell(Row, Col)
                Return cell IsNot Nothing AndAlso cell.CustomDraw
            End Get
            Set(ByVal value As Boolean)
                Dim cell As GridCell = Me.GetCell(Row, Col)
                If cell IsNot Nothing Then cell.CustomDraw = value
            End Set
        End Property
#End Region

#Region "Columns and rows"
        ''' <summary>
        ''' Appends a column with its header colours and the alignment its cells take.
        ''' </summary>
        Public Overloads Sub AddColumn(ByVal Name As String, ByVal Width As Integer, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal Align As TextAlign)
            Me.AddColumn(Name, Width)
            Dim j As Integer = Me.m_Columns.Count - 1
            Me.m_Columns(j).Align = Align
            For Each row As List(Of GridCell) In Me.m_Rows
                row(j).Align = Align
            Next
            Me.m_Rows(0)(j).ForeColor = ForeColor
            Me.m_Rows(0)(j).BackColor = BackColor
        End Sub

        ''' <summary>
        ''' Sets the data type of the column added under Name. The width the widgets pass along is
        ''' the one AddColumn already gave; it does not change the column.
        ''' </summary>
        Public Sub InitialEditColumn(ByVal Name As String, ByVal Width As Integer, Optional ByVal Type As TypeColumnSort = TypeColumnSort.None)
            Dim column As clsColumn = Me.GetColumnByName(Name)
            If column IsNot Nothing Then column.TypeColumn = Type
        End Sub

        Public Function GetColumnByName(ByVal Name As String) As clsColumn
            For Each column As clsColumn In Me.m_Columns
                If column.Name = Name Then Return column
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Deletes the data rows; the columns and the header row keep their settings.
        ''' </summary>
        Public Sub RemoveAllItem()
            Me.m_Rows.RemoveRange(1, Me.m_Rows.Count - 1)
            Me.m_StartRow = 0
            Me.m_FlashCells.Clear()
        End Sub
#End Region

#Region "Sorting"
        ''' <summary>
        ''' Sorts the data rows from SortStartRow by the column, as its TypeColumn reads the text, in
        ''' the TypeSorting direction. Whole rows move with their styles; rows with equal keys keep
        ''' their order.
        ''' </summary>
        Public Sub SortProcess(ByVal col As clsColumn)
            Dim j As Integer = Me.m_Columns.IndexOf(col)
            If j < 0 OrElse Not col.CanSort OrElse col.TypeColumn = TypeColumnSort.None Then Exit Sub
            Dim first As Integer = Math.Max(1, Me._SortStartRow + 1)
            If first >= Me.m_Rows.Count Then Exit Sub
            Dim part As List(Of List(Of GridCell)) = Me.m_Rows.GetRange(first, Me.m_Rows.Count - first)
            Dim sorted As List(Of List(Of GridCell))
            If Me._TypeSorting = TypeSort.desc Then
                sorted = part.OrderByDescending(Function(r) r(j).Text, New SortComparer(col.TypeColumn)).ToList()
            Else
                sorted = part.OrderBy(Function(r) r(j).Text, New SortComparer(col.TypeColumn)).ToList()
            End If
            Me.m_Rows.RemoveRange(first, part.Count)
            Me.m_Rows.AddRange(sorted)
            Me._CurrentColumnSort = col
            For Each column As clsColumn In Me.m_Columns
                column.DrawPolygon = column Is col
            Next
            col.TypeDrawPolygon = Me._TypeSorting
        End Sub

        ''' <summary>
        ''' Forgets the sorted column and its header marker; the rows stay where they are.
        ''' </summary>
        Public Sub UnSorted()
            Me._CurrentColumnSort = Nothing
            For Each column As clsColumn In Me.m_Columns
                column.DrawPolygon = False
            Next
        End Sub

        ''' <summary>
        ''' Compares cell texts as dates, numbers or strings. Text that is not a date or number sorts
        ''' below every one that is.
        ''' </summary>
        Private Class SortComparer
            Implements IComparer(Of String)

            Private m_Type As TypeColumnSort

            Public Sub New(ByVal Type As TypeColumnSort)
                Me.m_Type = Type
            End Sub

            Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
                Select Case Me.m_Type
                    Case TypeColumnSort.TypeDate
                        Return Me.DateKey(x).CompareTo(Me.DateKey(y))
                    Case TypeColumnSort.TypeValue
                        Return Me.ValueKey(x).CompareTo(Me.ValueKey(y))
                    Case Else
                        Return String.Compare(x, y, StringComparison.CurrentCulture)
                End Select
            End Function

            Private Function DateKey(ByVal s As String) As Date
                If IsDate(s) Then Return CDate(s)
                Return Date.MinValue
            End Function

            Private Function ValueKey(ByVal s As String) As Double
                If IsNumeric(s) Then Return CDbl(s)
                Return Double.MinValue
            End Function
        End Class
#End Region

#Region "Scrolling"
        Friend Overrides Function VisibleRowCapacity() As Integer
            If Me._PictureBox Is Nothing Then Return Integer.MaxValue
            Return Math.Max(0, (Me._PictureBox.ClientSize.Height - Me.TopPos - Me.HeaderHeight()) \ Me.RowHeight)
        End Function

        ''' <summary>
        ''' Shows the scroll bar when AutoScrollBar is on and the rows overflow the box; its range is
        ''' in rows.
        ''' </summary>
        Private Sub UpdateScrollBar()
            If Me.m_VScrollBar Is Nothing Then Exit Sub
            Dim hidden As Integer = Me.m_Rows.Count - 1 - Me.VisibleRowCapacity()
            If Me._AutoScrollBar AndAlso hidden > 0 Then
                Me.m_VScrollBar.Maximum = hidden
                Me.m_VScrollBar.Visible = True
            Else
                Me.m_VScrollBar.Visible = False
                If hidden <= 0 Then Me.m_StartRow = 0
            End If
        End Sub

        Public Sub SetDefaultScrollBar()
            Me.UpdateScrollBar()
            Me.m_StartRow = 0
            If Me.m_VScrollBar IsNot Nothing Then Me.m_VScrollBar.Value = 0
        End Sub

        ''' <summary>
        ''' Scrolls three rows a notch.
        ''' </summary>
        Public Sub OnMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim hidden As Integer = Math.Max(0, Me.m_Rows.Count - 1 - Me.VisibleRowCapacity())
            Me.m_StartRow = Math.Max(0, Math.Min(hidden, Me.m_StartRow - Math.Sign(e.Delta) * 3))
            If Me.m_VScrollBar IsNot Nothing AndAlso Me.m_VScrollBar.Visible Then Me.m_VScrollBar.Value = Math.Min(Me.m_StartRow, Me.m_VScrollBar.Maximum)
            If Me._PictureBox IsNot Nothing Then Me._PictureBox.Invalidate()
        End Sub

        Private Sub m_VScrollBar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_VScrollBar.ValueChanged
            Me.m_StartRow = Me.m_VScrollBar.Value
            If Me._PictureBox IsNot Nothing Then Me._PictureBox.Invalidate()
        End Sub
#End Region

#Region "Flash"
        ''' <summary>
        ''' Shows the cell on FlashColor for a moment; its own colours come back on the next tick.
        ''' </summary>
        Public Sub FlashActive(ByVal Row As Integer, ByVal Col As Integer)
            Dim cell As GridCell = Me.GetCell(Row, Col)
            If cell Is Nothing Then Exit Sub
            cell.Flash = True
            Me.m_FlashCells.Add(cell)
            If Me._PictureBox IsNot Nothing Then Me._PictureBox.Invalidate()
            Me.m_FlashTimer.Start()
        End Sub

        Private Sub m_FlashTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_FlashTimer.Tick
            Me.m_FlashTimer.Stop()
            For Each cell As GridCell In Me.m_FlashCells
                cell.Flash = False
            Next
            Me.m_FlashCells.Clear()
            If Me._PictureBox IsNot Nothing Then Me._PictureBox.Invalidate()
        End Sub
#End Region

#Region "Painting"
        Private Sub _PictureBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _PictureBox.Paint
            Me.UpdateScrollBar()
            Me.PaintRows(e.Graphics, True)
            Me.PaintRows(e.Graphics, False)
        End Sub

        Private Sub _PictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _PictureBox.MouseMove
            Me.TrackMouse(e.X, e.Y)
        End Sub

        ''' <summary>
        ''' A click on a header cell sorts by that column while CanSortByColumn is on; a second
        ''' click on the same column turns the direction round.
        ''' </summary>
        Private Sub _PictureBox_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _PictureBox.MouseClick
            Dim i, j As Integer
            If Not Me._CanSortByColumn OrElse e.Button <> MouseButtons.Left OrElse Not Me.HitTest(e.X, e.Y, i, j) OrElse i <> 0 Then Exit Sub
            If Me._CurrentColumnSort Is Me.m_Columns(j) AndAlso Me._TypeSorting <> TypeSort.desc Then
                Me._TypeSorting = TypeSort.desc
            Else
                Me._TypeSorting = CType(0, TypeSort)
            End If
            Me.SortProcess(Me.m_Columns(j))
            Me._PictureBox.Invalidate()
        End Sub

        Private Sub _PictureBox_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles _PictureBox.MouseLeave
            Me.TrackLeave()
        End Sub

        Private Sub _PictureBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles _PictureBox.Resize
            Me._PictureBox.Invalidate()
        End Sub

        Friend Overrides Function CellBackColor(ByVal i As Integer, ByVal j As Integer) As Color
            If Me.m_Rows(i)(j).Flash Then Return Me._FlashColor
            If i = 0 AndAlso Me._CurrentColumnSort Is Me.m_Columns(j) AndAlso Not Me._SortColor.IsEmpty Then Return Me._SortColor
            Return MyBase.CellBackColor(i, j)
        End Function

        ''' <summary>
        ''' Header cells take the column border (or the 3-D style) and the sort marker: a triangle
        ''' pointing down for a descending sort, up otherwise.
        ''' </summary>
        Friend Overrides Sub DrawCellFrame(ByVal g As Graphics, ByVal i As Integer, ByVal j As Integer, ByVal rect As Rectangle)
            If i <> 0 Then
                MyBase.DrawCellFrame(g, i, j, rect)
                Exit Sub
            End If
            If Me._ColumnBorder Then
                Using p As New Pen(Me._ColumnBorderColor)
                    g.DrawRectangle(p, rect)
                End Using
            Else
                ControlPaint.DrawBorder3D(g, rect, Me._ColumnBorder3D)
            End If
            Dim column As clsColumn = Me.m_Columns(j)
            If column.DrawPolygon Then
                Dim x As Integer = rect.Right - 12
                Dim y As Integer = rect.Top + rect.Height \ 2
                Dim points() As Point
                If column.TypeDrawPolygon = TypeSort.desc Then
                    points = {New Point(x, y - 2), New Point(x + 8, y - 2), New Point(x + 4, y + 3)}
                Else
                    points = {New Point(x, y + 3), New Point(x + 8, y + 3), New Point(x + 4, y - 2)}
                End If
                Using b As New SolidBrush(Me._PolygonColor)
                    g.FillPolygon(b, points)
                End Using
            End If
        End Sub

        Friend Overrides Sub OnCustomDraw(ByVal i As Integer, ByVal j As Integer, ByVal rect As Rectangle, ByVal g As Graphics)
            ' The handler gets the data row counted from 0.
            RaiseEvent CustomDraw(i - 1, j + Me.m_StepFirstCol, rect, g)
        End Sub
#End Region

    End Class
End Namespace
