Option Strict On
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
''' <summary>
''' The grid engine behind SmartGrid. It holds the columns and rows, keeps the header box, paints
''' the table and turns the mouse into cell selection and column resizing. Rects are kept
''' unscrolled; DisplayItemRect.X and Y are the scroll offset (0 or less). Column and row indexes
''' are 1-based, as in GridColumn.Index and GridRow.Index.
''' </summary>
Public Class GridTable

    Public Event OnColumnActiveChanged()
    Public Event OnColumnHeaderResizing(ByVal ColumnIndex As Integer)
    Public Event OnColumnReadyResize(ByVal ColumnIndex As Integer)
    Public Event OnColumnResizing(ByVal ColumnIndex As Integer)
    Public Event OnMouseClick(ByVal x As Integer, ByVal y As Integer, ByVal Row As GridRow)
    Public Event OnMouseClickOutsideTable(ByVal x As Integer, ByVal y As Integer)
    Public Event OnMouseOver(ByVal x As Integer, ByVal y As Integer, ByVal Row As GridRow)
    Public Event RequestRefreshScreen()

    Private _gDC As Graphics
    Private _Columns As New List(Of GridColumn)
    Private _Rows As New List(Of GridRow)
    Private _ActiveCell As GridCell
    Private _ActiveColumn As GridColumn
    Private _ActiveRow As GridRow
    Private _RowIndexFixedAllowEdit As Integer = -1
    Private _AllowFullRowSelect As Boolean = False
    Private _FullRowSelectColor As Color = Color.LightSteelBlue
    Private _BackColor As Color = Color.White
    Private _ForeColor As Color = Color.Black
    Private _GridColor As Color = Color.Silver
    Private _FontStyle As Font = Control.DefaultFont
    Private _HeaderFontStyle As Font = Control.DefaultFont
    Private _HeaderForeColor As Color = Color.Black
    Private _HeaderBackColor As Color = SystemColors.Control
    Private _HeaderPaddingSize As Integer = 2
    Private _DisplayRowHeader As Boolean = True
    Private _DisplayColumnHeader As Boolean = True
    Private _HeaderBoxRect As Rectangle
    Private _DisplayItemRect As Rectangle
    Private _Width As Integer
    Private _Height As Integer
    Private _VScrolling As Boolean
    Private _HScrolling As Boolean
    Private _ResizingColumnIndex As Integer = 0 '1-based, 0 while no column is being resized

#Region "Properties"
    Public ReadOnly Property gDC() As Graphics
        Get
            Return _gDC
        End Get
    End Property
    Public ReadOnly Property Columns() As List(Of GridColumn)
        Get
            Return _Columns
        End Get
    End Property
    Public ReadOnly Property Rows() As List(Of GridRow)
        Get
            Return _Rows
        End Get
    End Property
    Public Property ActiveCell() As GridCell
        Get
            Return _ActiveCell
        End Get
        Set(ByVal Value As GridCell)
            _ActiveCell = Value
        End Set
    End Property
    ''' <summary>
    ''' A new column raises OnColumnActiveChanged, whoever sets it, so the editor's list always
    ''' belongs to the active column.
    ''' </summary>
    Public Property ActiveColumn() As GridColumn
        Get
            Return _ActiveColumn
        End Get
        Set(ByVal Value As GridColumn)
            If Value IsNot _ActiveColumn Then
                _ActiveColumn = Value
                RaiseEvent OnColumnActiveChanged()
            End If
        End Set
    End Property
    Public Property ActiveRow() As GridRow
        Get
            Return _ActiveRow
        End Get
        Set(ByVal Value As GridRow)
            _ActiveRow = Value
        End Set
    End Property
    Public Property RowIndexFixedAllowEdit() As Integer
        Get
            Return _RowIndexFixedAllowEdit
        End Get
        Set(ByVal Value As Integer)
            _RowIndexFixedAllowEdit = Value
        End Set
    End Property
    Public Property AllowFullRowSelect() As Boolean
        Get
            Return _AllowFullRowSelect
        End Get
        Set(ByVal Value As Boolean)
            _AllowFullRowSelect = Value
        End Set
    End Property
    Public Property FullRowSelectColor() As Color
        Get
            Return _FullRowSelectColor
        End Get
        Set(ByVal Value As Color)
            _FullRowSelectColor = Value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return _BackColor
        End Get
        Set(ByVal Value As Color)
            _BackColor = Value
        End Set
    End Property
    Public Property ForeColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(ByVal Value As Color)
            _ForeColor = Value
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return _GridColor
        End Get
        Set(ByVal Value As Color)
            _GridColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The fonts, the padding and the two Display switches size the header box. Set them before
    ''' the first column: columns and rows already there keep their places.
    ''' </summary>
    Public Property FontStyle() As Font
        Get
            Return _FontStyle
        End Get
        Set(ByVal Value As Font)
            _FontStyle = Value
            SetHeaderBox()
        End Set
    End Property
    Public Property HeaderFontStyle() As Font
        Get
            Return _HeaderFontStyle
        End Get
        Set(ByVal Value As Font)
            _HeaderFontStyle = Value
            SetHeaderBox()
        End Set
    End Property
    Public Property HeaderPaddingSize() As Integer
        Get
            Return _HeaderPaddingSize
        End Get
        Set(ByVal Value As Integer)
            _HeaderPaddingSize = Value
            SetHeaderBox()
        End Set
    End Property
    Public Property DisplayRowHeader() As Boolean
        Get
            Return _DisplayRowHeader
        End Get
        Set(ByVal Value As Boolean)
            _DisplayRowHeader = Value
            SetHeaderBox()
        End Set
    End Property
    Public Property DisplayColumnHeader() As Boolean
        Get
            Return _DisplayColumnHeader
        End Get
        Set(ByVal Value As Boolean)
            _DisplayColumnHeader = Value
            SetHeaderBox()
        End Set
    End Property
    Public Property HeaderForeColor() As Color
        Get
            Return _HeaderForeColor
        End Get
        Set(ByVal Value As Color)
            _HeaderForeColor = Value
        End Set
    End Property
    Public Property HeaderBackColor() As Color
        Get
            Return _HeaderBackColor
        End Get
        Set(ByVal Value As Color)
            _HeaderBackColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The top-left box: its width is the row header (0 when hidden) and its height the column
    ''' header (0 when hidden). The first column starts at its right edge, the first row below it.
    ''' </summary>
    Public Property HeaderBoxRect() As Rectangle
        Get
            Return _HeaderBoxRect
        End Get
        Set(ByVal Value As Rectangle)
            _HeaderBoxRect = Value
        End Set
    End Property
    Public Property DisplayItemRect() As Rectangle
        Get
            Return _DisplayItemRect
        End Get
        Set(ByVal Value As Rectangle)
            _DisplayItemRect = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return _Width
        End Get
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _Height
        End Get
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
    End Property
    Public Property VScrolling() As Boolean
        Get
            Return _VScrolling
        End Get
        Set(ByVal Value As Boolean)
            _VScrolling = Value
        End Set
    End Property
    Public Property HScrolling() As Boolean
        Get
            Return _HScrolling
        End Get
        Set(ByVal Value As Boolean)
            _HScrolling = Value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' g is the drawing surface's Graphics. It is kept as gDC for measuring and for single-cell
    ''' repaints, and its visible size is the first Width and Height.
    ''' </summary>
    Public Sub New(ByVal g As Graphics)
        _gDC = g
        _Width = CInt(g.VisibleClipBounds.Width)
        _Height = CInt(g.VisibleClipBounds.Height)
        SetHeaderBox()
    End Sub

    ''' <summary>
    ''' Width of the row header: four digits of the header font plus the padding on both sides.
    ''' </summary>
    Public Function GetHeaderWidth() As Integer
        Return CInt(Math.Ceiling(gDC.MeasureString("0000", HeaderFontStyle).Width)) + 2 * HeaderPaddingSize
    End Function

    ''' <summary>
    ''' Height of the column header and of every row: the taller of the two fonts plus the padding
    ''' above and below.
    ''' </summary>
    Public Function GetHeaderHeight() As Integer
        Return Math.Max(FontStyle.Height, HeaderFontStyle.Height) + 2 * HeaderPaddingSize
    End Function

    Private Sub SetHeaderBox()
        Dim boxWidth As Integer = 0
        Dim boxHeight As Integer = 0
        If DisplayRowHeader Then
            boxWidth = GetHeaderWidth()
        End If
        If DisplayColumnHeader Then
            boxHeight = GetHeaderHeight()
        End If
        HeaderBoxRect = New Rectangle(0, 0, boxWidth, boxHeight)
    End Sub

    ''' <summary>
    ''' Rows first, then the column headers and the header box, so the pinned headers cover the
    ''' cells scrolled beneath them.
    ''' </summary>
    Public Sub Paint(ByVal g As Graphics)
        g.FillRectangle(New SolidBrush(Me.BackColor), 0, 0, Me.Width, Me.Height)
        For Each pRow As GridRow In Me.Rows
            pRow.Paint(g)
        Next
        For Each pColumn As GridColumn In Me.Columns
            pColumn.Paint(g)
        Next
        If DisplayRowHeader AndAlso DisplayColumnHeader Then
            g.FillRectangle(New SolidBrush(Me.HeaderBackColor), HeaderBoxRect)
            g.DrawRectangle(New Pen(Me.GridColor), HeaderBoxRect)
        End If
    End Sub

    ''' <summary>
    ''' A border whose colour differs from the grid's is drawn one pixel inside the cell, so the
    ''' neighbours, which paint over the shared right and bottom lines, leave it whole.
    ''' </summary>
    Public Sub DrawCellBorder(ByVal g As Graphics, ByVal rect As Rectangle, ByVal Color As Color, ByVal BorderModified As Boolean)
        If BorderModified Then
            g.DrawRectangle(New Pen(Color), rect.X, rect.Y, rect.Width - 1, rect.Height - 1)
        Else
            g.DrawRectangle(New Pen(Color), rect)
        End If
    End Sub

    ''' <summary>
    ''' Text that reads as a number is shown through Format when one is given (e.g. "#,##0.00");
    ''' other text as it is. One line, vertically centred, cut with an ellipsis.
    ''' </summary>
    Public Sub DrawCellText(ByVal g As Graphics, ByVal rect As Rectangle, ByVal Text As String, ByVal Font As Font, ByVal Color As Color, _
                            ByVal Align As GridCell.CellStringAlignment, ByVal Format As String)
        If String.IsNullOrEmpty(Text) Then
            Return
        End If
        Dim value As Double
        If Not String.IsNullOrEmpty(Format) AndAlso Double.TryParse(Text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, value) Then
            Text = value.ToString(Format, CultureInfo.InvariantCulture)
        End If
        Dim sf As New StringFormat(StringFormatFlags.NoWrap)
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        Select Case Align
            Case GridCell.CellStringAlignment.Left
                sf.Alignment = StringAlignment.Near
            Case GridCell.CellStringAlignment.Center
                sf.Alignment = StringAlignment.Center
            Case Else
                sf.Alignment = StringAlignment.Far
        End Select
        Dim textRect As New RectangleF(rect.X + HeaderPaddingSize, rect.Y, rect.Width - 2 * HeaderPaddingSize, rect.Height)
        g.DrawString(Text, Font, New SolidBrush(Color), textRect, sf)
    End Sub

    ''' <summary>
    ''' Index is 1-based. The column and its cells take the new width, never less than MinWidth,
    ''' and every later column moves right or left by the difference together with its cells.
    ''' </summary>
    Public Sub ResizeColumn(ByVal Index As Integer, ByVal NewWidth As Integer, ByVal MinWidth As Integer)
        Dim pColumn As GridColumn = Columns(Index - 1)
        Dim delta As Integer = Math.Max(NewWidth, MinWidth) - pColumn.Rect.Width
        Dim i As Integer
        pColumn.Rect = New Rectangle(pColumn.Rect.X, pColumn.Rect.Y, pColumn.Rect.Width + delta, pColumn.Rect.Height)
        For Each pCell As GridCell In pColumn.Items
            pCell.Rect = New Rectangle(pCell.Rect.X, pCell.Rect.Y, pCell.Rect.Width + delta, pCell.Rect.Height)
        Next
        For i = Index To Columns.Count - 1
            Columns(i).Rect = New Rectangle(Columns(i).Rect.X + delta, Columns(i).Rect.Y, Columns(i).Rect.Width, Columns(i).Rect.Height)
            For Each pCell As GridCell In Columns(i).Items
                pCell.Rect = New Rectangle(pCell.Rect.X + delta, pCell.Rect.Y, pCell.Rect.Width, pCell.Rect.Height)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The cell under a point of the drawing surface, and its row. The header bands are not part
    ''' of the table, even where scrolled cells lie beneath them.
    ''' </summary>
    Private Function CellAt(ByVal x As Integer, ByVal y As Integer, ByRef Row As GridRow) As GridCell
        Row = Nothing
        If x < HeaderBoxRect.Right Or y < HeaderBoxRect.Bottom Then
            Return Nothing
        End If
        For Each pRow As GridRow In Me.Rows
            Dim pCell As GridCell = pRow.ContainCell(x, y)
            If pCell IsNot Nothing Then
                Row = pRow
                Return pCell
            End If
        Next
        Return Nothing
    End Function

    Private Function ColumnResizeAreaAt(ByVal x As Integer, ByVal y As Integer) As GridColumn
        For Each pColumn As GridColumn In Me.Columns
            If pColumn.ContainColumnResizeArea(x, y) Then
                Return pColumn
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A cell makes its row, itself and its column the active ones; anywhere else is outside the
    ''' table.
    ''' </summary>
    Public Sub MouseClick(ByVal x As Integer, ByVal y As Integer)
        Dim pRow As GridRow = Nothing
        Dim pCell As GridCell = CellAt(x, y, pRow)
        If pCell Is Nothing Then
            RaiseEvent OnMouseClickOutsideTable(x, y)
        Else
            ActiveRow = pRow
            ActiveCell = pCell
            ActiveColumn = Columns(CInt(pCell.ColumnIndex) - 1)
            RaiseEvent OnMouseClick(x, y, pRow)
        End If
    End Sub

    ''' <summary>
    ''' Pressing on a column's resize area starts resizing that column.
    ''' </summary>
    Public Sub MouseDown(ByVal x As Integer, ByVal y As Integer)
        Dim pColumn As GridColumn = ColumnResizeAreaAt(x, y)
        If pColumn IsNot Nothing Then
            _ResizingColumnIndex = pColumn.Index
            RaiseEvent OnColumnHeaderResizing(pColumn.Index)
        End If
    End Sub

    ''' <summary>
    ''' While resizing, the column's right edge follows x (5 pixels wide at least). Otherwise a
    ''' resize area or a cell under the point is reported.
    ''' </summary>
    Public Sub MouseOver(ByVal x As Integer, ByVal y As Integer)
        If _ResizingColumnIndex > 0 Then
            ResizeColumn(_ResizingColumnIndex, x - DisplayItemRect.X - Columns(_ResizingColumnIndex - 1).Rect.X, 5)
            RaiseEvent OnColumnResizing(_ResizingColumnIndex)
            RaiseEvent RequestRefreshScreen()
            Return
        End If
        Dim pColumn As GridColumn = ColumnResizeAreaAt(x, y)
        If pColumn IsNot Nothing Then
            RaiseEvent OnColumnReadyResize(pColumn.Index)
            Return
        End If
        Dim pRow As GridRow = Nothing
        If CellAt(x, y, pRow) IsNot Nothing Then
            RaiseEvent OnMouseOver(x, y, pRow)
        End If
    End Sub

    Public Sub MouseUp(ByVal x As Integer, ByVal y As Integer)
        _ResizingColumnIndex = 0
    End Sub
#End Region
End Class
