''' <summary>
''' SmartGrid is a user control that draws a GridTable onto the pbWorkingArea surface. It exposes
''' 1-based row and column accessors and SetMatrix overloads, which it converts to the table's
''' 0-based Rows, Columns and Items lists. Mouse input on the surface is forwarded to the table, and
''' the _pGrid event handlers respond by placing the ActiveCombo editor, repainting, or re-raising
''' public events. Painting runs Paint, then RefreshPaint, then GridTable.Paint, then
''' CheckScrollData, which sizes the scrollbars. Scrollbar moves shift DisplayItemRect and repaint.
''' The table is created on Load, or on the first paint if that comes sooner, and columns must be
''' added before rows.
''' </summary>
Public Class SmartGrid

    ''' <summary>
    ''' Takes a 1-based column index, so index 1 sets the list on Columns(0). The set does nothing
    ''' if the value is Nothing or if no grid exists yet.
    ''' </summary>
    Default Public WriteOnly Property ItemSourceList(ByVal ColumnIndex As Integer) As String
        Set(ByVal value As String)
            If (value IsNot Nothing) AndAlso (pGrid IsNot Nothing) Then
                pGrid.Columns(ColumnIndex - 1).SetItemListSource(value)
            End If
        End Set
    End Property


#Region "Properties"
    ''' <summary>
    ''' Forwards to RowIndexFixedAllowEdit. RefreshActiveCombo treats -1 as "every row editable";
    ''' any other value lets only the cell whose RowIndex equals it open the editor. With no grid,
    ''' the getter falls off the end and returns 0.
    ''' </summary>
    Public Property RowAllowEditCellText() As Integer
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.RowIndexFixedAllowEdit
            End If
        End Get
        Set(ByVal value As Integer)
            If pGrid IsNot Nothing Then
                pGrid.RowIndexFixedAllowEdit = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Index is 1-based. An Index above Columns.Count makes the getter return False and the setter
    ''' do nothing. RefreshActiveCombo reads this flag to decide whether clicking a cell in the
    ''' column shows the combo editor.
    ''' </summary>
    Public Property ColumnAllowEditCellText(ByVal Index As Integer) As Boolean
        Get
            If (pGrid IsNot Nothing) AndAlso (Index <= pGrid.Columns.Count) Then
                Return pGrid.Columns(Index - 1).AllowEditCellText
            End If
        End Get
        Set(ByVal value As Boolean)
            If (pGrid IsNot Nothing) AndAlso (Index <= pGrid.Columns.Count) Then
                pGrid.Columns(Index - 1).AllowEditCellText = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter reads the column's Rect.Width. The setter accepts only positive widths and passes
    ''' the 1-based Index to ResizeColumn unchanged, unlike the Columns lookups, which subtract 1.
    ''' It then repaints through RefreshGrid.
    ''' </summary>
    Public Property ColumnWidth(ByVal Index As Integer) As Integer
        Get
            If (pGrid IsNot Nothing) AndAlso (Index <= pGrid.Columns.Count) Then
                Return pGrid.Columns(Index - 1).Rect.Width
            End If
        End Get
        Set(ByVal value As Integer)
            If (pGrid IsNot Nothing) AndAlso (Index <= pGrid.Columns.Count) And (value > 0) Then
                pGrid.ResizeColumn(Index, value, 0)
                RefreshGrid()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 when no grid exists, by falling off the end of the getter.
    ''' </summary>
    Public ReadOnly Property Rows() As Integer
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.Rows.Count
            End If
        End Get
    End Property
    Public ReadOnly Property Columns() As Integer
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.Columns.Count
            End If
        End Get

    End Property
    ''' <summary>
    ''' When True, UpdateMatrix paints the changed cell at once onto pGrid.gDC. When False, the
    ''' change appears only on the next surface refresh.
    ''' </summary>
    Public Property AutoRedraw As Boolean = False
    ''' <summary>
    ''' ActiveCell, ActiveCol and ActiveRow forward to the table's active members. UpdateMatrix sets
    ''' all three, so every SetMatrix call also moves the selection to the written cell.
    ''' </summary>
    Public Property ActiveCell() As GridCell
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.ActiveCell
            End If
            Return Nothing
        End Get
        Set(ByVal value As GridCell)
            If pGrid IsNot Nothing Then
                pGrid.ActiveCell = value
            End If
        End Set
    End Property

    Public Property ActiveCol() As GridColumn
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.ActiveColumn
            End If
            Return Nothing
        End Get
        Set(ByVal value As GridColumn)
            If pGrid IsNot Nothing Then
                pGrid.ActiveColumn = value
            End If
        End Set
    End Property

    Public Property ActiveRow() As GridRow
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.ActiveRow
            End If
            Return Nothing
        End Get

        Set(ByVal value As GridRow)
            If pGrid IsNot Nothing Then
                pGrid.ActiveRow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that the Handles _pGrid.* clauses below attach to it. Assigning a new
    ''' GridTable here detaches the old table's handlers and attaches the new one's. Load and
    ''' RefreshPaint assign this field directly.
    ''' </summary>
    Private WithEvents _pGrid As GridTable
    Private Property pGrid() As GridTable
        Get
            Return _pGrid
        End Get
        Set(ByVal value As GridTable)
            _pGrid = value
        End Set
    End Property

    ''' <summary>
    ''' When True, a cell click repaints the surface instead of opening the combo editor; see
    ''' _pGrid_OnMouseClick.
    ''' </summary>
    Public Property AllowFullRowSelected() As Boolean
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.AllowFullRowSelect
            End If
        End Get
        Set(ByVal value As Boolean)
            If pGrid IsNot Nothing Then
                pGrid.AllowFullRowSelect = value
            End If
        End Set
    End Property

    Public Property TableBackColor() As Color
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.BackColor
            End If
        End Get
        Set(ByVal value As Color)
            If pGrid IsNot Nothing Then
                pGrid.BackColor = value
            End If
        End Set
    End Property

    Public Property TableGridColor() As Color
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.GridColor
            End If
        End Get
        Set(ByVal value As Color)
            If pGrid IsNot Nothing Then
                pGrid.GridColor = value
            End If
        End Set
    End Property

    Public Property TableFontStyle() As Font
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.FontStyle
            End If
        End Get
        Set(ByVal value As Font)
            If pGrid IsNot Nothing Then
                pGrid.FontStyle = value
            End If
        End Set
    End Property
    Public Property DisplayRowHeader() As Boolean
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.DisplayRowHeader
            End If
        End Get
        Set(ByVal value As Boolean)
            If pGrid IsNot Nothing Then
                pGrid.DisplayRowHeader = value
            End If
        End Set
    End Property

    Public Property DisplayColumnHeader() As Boolean
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.DisplayColumnHeader
            End If
        End Get
        Set(ByVal value As Boolean)
            If pGrid IsNot Nothing Then
                pGrid.DisplayColumnHeader = value
            End If
        End Set
    End Property

    Public Property HeaderFontStyle() As Font
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.HeaderFontStyle
            End If
        End Get
        Set(ByVal value As Font)
            If pGrid IsNot Nothing Then
                pGrid.HeaderFontStyle = value
            End If
        End Set
    End Property

    Public Property HeaderPaddingSize() As Integer
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.HeaderPaddingSize
            End If
        End Get
        Set(ByVal value As Integer)
            If pGrid IsNot Nothing Then
                pGrid.HeaderPaddingSize = value
            End If
        End Set
    End Property

    Public Property HeaderForeColor() As Color
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.HeaderForeColor
            End If
        End Get
        Set(ByVal value As Color)
            If pGrid IsNot Nothing Then
                pGrid.HeaderForeColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Row and Col are 1-based, so TextMatrix(1, 1) reads Rows(0).Items(0). With no grid, the
    ''' getter returns an empty string. Unlike SetMatrix, the setter changes only Text: it does not
    ''' move the active cell and does not repaint.
    ''' </summary>
    Public Property TextMatrix(ByVal Row As Long, ByVal Col As Long) As String
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.Rows(Row - 1).Items(Col - 1).Text()
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            pGrid.Rows(Row - 1).Items(Col - 1).Text() = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 1-based addressing as TextMatrix. With no grid, the getter returns the default Color
    ''' value. BackColorMatrix below works the same way.
    ''' </summary>
    Public Property ForeColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.Rows(Row - 1).Items(Col - 1).ForeColor()
            End If
        End Get
        Set(ByVal Value As Color)
            If pGrid IsNot Nothing Then
                pGrid.Rows(Row - 1).Items(Col - 1).ForeColor() = Value
            End If
        End Set
    End Property

    Public Property BackColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color
        Get
            If pGrid IsNot Nothing Then
                Return pGrid.Rows(Row - 1).Items(Col - 1).BackColor()
            End If
        End Get
        Set(ByVal Value As Color)
            If pGrid IsNot Nothing Then
                pGrid.Rows(Row - 1).Items(Col - 1).BackColor() = Value
            End If
        End Set
    End Property
#End Region

#Region "Method vẽ, xử lý nhap liệu"
    ''' <summary>
    ''' Passes the pixel coordinates on the drawing surface to the table. Any response from the
    ''' table comes back through the _pGrid handlers in the "Event from Grid" region.
    ''' </summary>
    Private Sub pbWorkingArea_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbWorkingArea.MouseClick
        pGrid.MouseClick(e.X, e.Y)
    End Sub

    Private Sub pbWorkingArea_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbWorkingArea.MouseDown
        If pGrid IsNot Nothing Then
            pGrid.MouseDown(e.X, e.Y)
        End If
    End Sub

    Private Sub pbWorkingArea_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbWorkingArea.MouseMove
        ' The cursor goes back to Arrow on every move before MouseOver runs. The SizeWE cursor set
        ' by _pGrid_OnColumnReadyResize therefore lasts only while the table keeps raising that
        ' event for the pointer position.
        Me.Cursor = Cursors.Arrow
        If pGrid IsNot Nothing Then
            pGrid.MouseOver(e.X, e.Y)
        End If
    End Sub

    Private Sub pbWorkingArea_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbWorkingArea.MouseUp
        Me.Cursor = Cursors.Arrow
        If pGrid IsNot Nothing Then
            pGrid.MouseUp(e.X, e.Y)
        End If
    End Sub

    Public Delegate Sub RefreshPaintHandle(ByVal g As Graphics)
    ''' <summary>
    ''' Invoke runs RefreshPaint synchronously on the control's thread, using the paint event's
    ''' Graphics. Any exception from painting is caught here and dropped, so it does not leave the
    ''' Paint handler.
    ''' </summary>
    Private Sub pbWorkingArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbWorkingArea.Paint
        Try
            Me.Invoke(New RefreshPaintHandle(AddressOf Me.RefreshPaint), e.Graphics)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Creates the table on demand if a paint comes before Load. CheckScrollData runs after Paint
    ''' so that the scrollbars are sized from the row and column rectangles as they stand after
    ''' drawing.
    ''' </summary>
    Private Sub RefreshPaint(ByVal g As Graphics)
        If _pGrid Is Nothing Then
            _pGrid = New GridTable(g)
        End If
        pGrid.Paint(g)

        CheckScrollData()
    End Sub
    Private Sub SmartGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Replaces any table an earlier paint created, which rewires the WithEvents handlers.
        ' AddColumn and AddRow use pGrid without a Nothing check, so they can be called only after
        ' this handler or a first paint has run.
        _pGrid = New GridTable(Graphics.FromHwnd(pbWorkingArea.Handle))

        pbWorkingArea.Visible = True

        CheckScrollData()
    End Sub

    ''' <summary>
    ''' Shows the horizontal bar when the last column's right edge passes the control's width. Shows
    ''' the vertical bar when the last row's bottom passes both the control height and the surface
    ''' height. It then lays out the surface around the visible bars. The ColumnIndex variable is
    ''' reused below to hold the last row's index.
    ''' </summary>
    Private Sub CheckScrollData()
        Dim ColumnIndex As Integer = 0
        If pGrid IsNot Nothing Then
            If pGrid.Columns.Count > 0 Then
                ColumnIndex = pGrid.Columns.Count - 1
                If pGrid.Columns(ColumnIndex).Rect.Right > Me.Width Then
                    With Me.HScrollbarUser
                        ' The scroll range is the content width minus the row header width.
                        ' Example: last column Right 650 and header width 50 give Maximum 600.
                        .Maximum = pGrid.Columns(ColumnIndex).Rect.Right - pGrid.GetHeaderWidth()
                        .SmallChange = 30
                        .LargeChange = 20
                        .Visible = True
                        ' Lays the bar along the bottom edge at full width. The layout block below
                        ' shortens it when the vertical bar is also shown.
                        .Top = Me.Height - .Height

                        .Left = 0
                        .Width = Me.Width
                    End With
                Else
                    Me.HScrollbarUser.Visible = False
                End If
            Else
                Me.HScrollbarUser.Visible = False
            End If

            ' The vertical bar is hidden first and reappears only if the nested checks below
            ' succeed.
            Me.VScrollbarUser.Visible = False
            If pGrid.Rows.Count > 0 Then
                ColumnIndex = pGrid.Rows.Count - 1
                If pGrid.Rows(ColumnIndex).Rect.Bottom > Me.Height Then
                    If pGrid.Rows(ColumnIndex).Rect.Bottom > Me.pbWorkingArea.Height Then
                        With Me.VScrollbarUser
                            ' Example: last row Bottom 900 and header height 25 give Maximum 875.
                            .Maximum = pGrid.Rows(ColumnIndex).Rect.Bottom - pGrid.GetHeaderHeight()
                            .SmallChange = 20
                            .LargeChange = 20
                            .Visible = True
                            .Top = 0

                            .Left = Me.Width - .Width
                            .Height = Me.Height
                        End With
                    Else
                        Me.VScrollbarUser.Visible = False
                    End If
                Else
                    Me.VScrollbarUser.Visible = False
                End If
            Else
                Me.VScrollbarUser.Visible = False
            End If

            ' When either bar is shown, the surface is undocked and sized by hand to the area the
            ' bars leave free. Both blocks below can run; each sets width and height from the
            ' final bar visibility. The other bar is trimmed by a fixed 20 pixels, not by its
            ' measured thickness.
            If Me.VScrollbarUser.Visible Or Me.HScrollbarUser.Visible Then
                With pbWorkingArea
                    .Dock = DockStyle.None
                    .Left = 0
                    .Top = 0
                    If Me.VScrollbarUser.Visible Then
                        .Width = Me.Width - Me.VScrollbarUser.Width
                        If Me.HScrollbarUser.Visible Then
                            .Height = Me.Height - Me.HScrollbarUser.Height
                        Else
                            .Height = Me.Height
                        End If
                        With Me.HScrollbarUser
                            If Me.VScrollbarUser.Visible Then
                                .Width = Me.Width - 20
                            Else
                                .Width = Me.Width
                            End If
                        End With
                    End If

                    If Me.HScrollbarUser.Visible Then
                        .Height = Me.Height - Me.HScrollbarUser.Height
                        If Me.VScrollbarUser.Visible Then
                            .Width = Me.Width - Me.VScrollbarUser.Width
                        Else
                            .Width = Me.Width
                        End If
                        With Me.VScrollbarUser
                            If Me.HScrollbarUser.Visible Then
                                .Height = Me.Height - 20
                            Else
                                .Height = Me.Height
                            End If
                        End With
                    End If
                End With

            Else
                With pbWorkingArea
                    ' With no bar visible, the surface fills the control again.
                    ' pbWorkingArea_Resize then copies the new size into the table.
                    .Dock = DockStyle.Fill
                End With

            End If
        End If
    End Sub

    Private Sub SmartGrid_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        CheckScrollData()
    End Sub

    Public Delegate Sub VScrollHandle()
    Private Sub VScrollbarUser_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollbarUser.ValueChanged
        ' Invoke runs VScrollChanged synchronously. When called from the UI thread, as this event
        ' is, the call runs inline.
        Me.Invoke(New VScrollHandle(AddressOf VScrollChanged))
    End Sub

    ''' <summary>
    ''' Turns the scroll value into a negative Y offset in DisplayItemRect and keeps the current X.
    ''' Example: with header height 25, Value 100 gives Y = -75, and Value 10 gives 15, which is not
    ''' negative, so Y stays 0. Only X and Y of the rectangle are set here; width and height are
    ''' passed as 0.
    ''' </summary>
    Private Sub VScrollChanged()
        If Not (pGrid Is Nothing) Then
            Dim X As Single
            Dim Y As Single = 0
            X = pGrid.DisplayItemRect.X

            If pGrid.GetHeaderHeight() - VScrollbarUser.Value < 0 Then
                Y = pGrid.GetHeaderHeight() - VScrollbarUser.Value
            Else
                Y = 0
            End If

            pGrid.DisplayItemRect = New Rectangle(X, Y, 0, 0)
            pGrid.VScrolling = True
            pGrid.HScrolling = False
            ' The editor is placed from cell rectangles taken before the scroll, so it is hidden
            ' rather than left over the wrong cell.
            ActiveCombo.Visible = False
            Me.Invoke(New RefreshGridHandle(AddressOf pbWorkingArea.Refresh))
        End If
    End Sub

    Public Delegate Sub HScrollHandle()

    Private Sub HScrollbarUser_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollbarUser.ValueChanged
        Me.Invoke(New HScrollHandle(AddressOf HScrollChanged))
    End Sub
    ''' <summary>
    ''' The horizontal version of VScrollChanged. Example: with header width 50, Value 120 gives X =
    ''' -70, and any Value up to 50 gives X = 0. The current Y offset is kept.
    ''' </summary>
    Private Sub HScrollChanged()
        If Not (pGrid Is Nothing) Then
            Dim X As Single = 0
            Dim Y As Single
            Y = pGrid.DisplayItemRect.Y
            If pGrid.GetHeaderWidth() - HScrollbarUser.Value < 0 Then
                X = pGrid.GetHeaderWidth() - HScrollbarUser.Value
            Else
                X = 0
            End If
            pGrid.DisplayItemRect = New Rectangle(X, Y, 0, 0)
            pGrid.VScrolling = False
            pGrid.HScrolling = True
            ActiveCombo.Visible = False
            Me.Invoke(New RefreshGridHandle(AddressOf pbWorkingArea.Refresh))
        End If
    End Sub

    ''' <summary>
    ''' TableMouseClick and TableMouseOver pass the clicked or hovered row's Text.
    ''' TextChangedWithEnter passes the active cell's RowIndex and ColumnIndex as stored in the
    ''' cell; elsewhere in this class those are treated as 1-based.
    ''' </summary>
    Public Event TableMouseClick(ByVal x As Integer, ByVal y As Integer, ByVal Text As String)
    Public Event TableMouseOver(ByVal x As Integer, ByVal y As Integer, ByVal Text As String)
    Public Event TextChangedWithEnter(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal Text As String)

#End Region

#Region "Hàm thêm cột"
    ''' <summary>
    ''' Requires an existing grid. Columns added after rows exist get no cells in those rows,
    ''' because AddRow creates cells only for the columns present when it runs.
    ''' </summary>
    Public Sub AddColumn(ByVal Text As String, ByVal width As Single, _
                                    ByVal ForeColor As Color, _
                                    ByVal BackColor As Color, _
                                    ByVal TextAlignment As GridCell.CellStringAlignment)
        Dim pColumn As New GridColumn(pGrid, Text, width)
        pColumn.ForeColor = ForeColor
        pColumn.BackColor = BackColor
        pColumn.TextAlign = TextAlignment
        pGrid.Columns.Add(pColumn)
    End Sub
#End Region

#Region "Hàm thêm dòng"
    ''' <summary>
    ''' Does nothing when there are no columns. The row is appended first so that pRow, read back
    ''' from the list, has its Index and Rect. Each new cell is then added to both the row's Items
    ''' and the column's Items, so both lists hold the same cell object.
    ''' </summary>
    Public Sub AddRow()
        If pGrid.Columns.Count > 0 Then
            Dim dRow As New GridRow(pGrid)
            Dim pRow As GridRow
            Dim HeaderColumnHeight As Single = 0
            Dim pCell As GridCell = Nothing

            pGrid.Rows.Add(dRow)
            pCell = Nothing
            pRow = pGrid.Rows(pGrid.Rows.Count - 1)
            For Each pColumn As GridColumn In pGrid.Columns
                pCell = New GridCell(pGrid)
                pCell.ColumnIndex = pColumn.Index
                pCell.RowIndex = pRow.Index
                ' When both headers are shown, or neither is, the cell takes the column's X and
                ' width and the row's Y and height.
                If (pGrid.DisplayRowHeader AndAlso pGrid.DisplayColumnHeader) OrElse _
                    (pGrid.DisplayRowHeader = False AndAlso pGrid.DisplayColumnHeader = False) Then
                    pCell.Rect = New Rectangle(pColumn.Rect.X, pRow.Rect.Y, pColumn.Rect.Width, pRow.Rect.Height)
                    ' Skips the header-specific branch below and goes straight to adding the cell
                    ' to both lists.
                    GoTo nextItem
                End If

                If pGrid.DisplayColumnHeader Then
                    ' With only the column header shown, Y is the row index times the header
                    ' height. Example: Index 3 with header height 25 gives Y = 75.
                    pCell.Rect = New Rectangle(pColumn.Rect.X, pRow.Index * pGrid.GetHeaderHeight(), pColumn.Rect.Width, pRow.Rect.Height)
                Else
                    If pGrid.DisplayRowHeader Then
                        pCell.Rect = New Rectangle(pColumn.Rect.X, pRow.Rect.Y, pColumn.Rect.Width, pRow.Rect.Height)
                    Else
                        pGrid.HeaderBoxRect = New Rectangle(0, 0, 0, 0)
                    End If
                End If
nextItem:
                pRow.Items.Add(pCell)
                pColumn.Items.Add(pCell)
            Next

        End If
    End Sub
#End Region

#Region "Hàm Set giá trị vào ma trận"
    ''' <summary>
    ''' Each SetMatrix overload fills every attribute it does not take from the cell's current
    ''' value, so only the given arguments change. Row and Col are 1-based. Out-of-range positions
    ''' are ignored, and the non-short-circuit And evaluates all four bound checks.
    ''' </summary>
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, pGrid.Rows(Row - 1).Items(Col - 1).ForeColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BackColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).FontStyle, _
                         pGrid.Rows(Row - 1).Items(Col - 1).Border, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BorderColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).CellFormat, _
                         pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BackColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).FontStyle, _
                         pGrid.Rows(Row - 1).Items(Col - 1).Border, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BorderColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).CellFormat, _
                         pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, BackColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).FontStyle, _
                         pGrid.Rows(Row - 1).Items(Col - 1).Border, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BorderColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).CellFormat, _
                         pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal FontStyle As Font)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, BackColor, FontStyle, pGrid.Rows(Row - 1).Items(Col - 1).Border, _
                         pGrid.Rows(Row - 1).Items(Col - 1).BorderColor, _
                         pGrid.Rows(Row - 1).Items(Col - 1).CellFormat, _
                         pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal FontStyle As Font, _
                         ByVal Border As Boolean, ByVal BorderColor As Color)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, BackColor, FontStyle, Border, BorderColor, pGrid.Rows(Row - 1).Items(Col - 1).CellFormat, _
                         pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub
    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal FontStyle As Font, _
                         ByVal Border As Boolean, ByVal BorderColor As Color, ByVal CellFormat As String)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, BackColor, FontStyle, Border, BorderColor, CellFormat, pGrid.Rows(Row - 1).Items(Col - 1).TextAlign)
        End If
    End Sub

    Public Sub SetMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal FontStyle As Font, _
                         ByVal Border As Boolean, ByVal BorderColor As Color, ByVal CellFormat As String, ByVal TextAlign As GridCell.CellStringAlignment)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            UpdateMatrix(Row, Col, Text, ForeColor, BackColor, FontStyle, Border, BorderColor, CellFormat, TextAlign)
        End If
    End Sub
    ''' <summary>
    ''' Sets the active row, column and cell to the target first, so every write also moves the
    ''' selection. BorderModified is raised only when the border color actually differs; passing the
    ''' current color leaves the flag as it was. The cell repaints at once only when AutoRedraw is
    ''' True.
    ''' </summary>
    Private Sub UpdateMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal FontStyle As Font, _
                         ByVal Border As Boolean, ByVal BorderColor As Color, ByVal CellFormat As String, ByVal TextAlign As GridCell.CellStringAlignment)
        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            ActiveRow = pGrid.Rows(Row - 1)
            ActiveCol = pGrid.Columns(Col - 1)
            ActiveCell = ActiveRow.Items(Col - 1)
            With ActiveCell
                .Text = Text
                .ForeColor = ForeColor
                .BackColor = BackColor
                .FontStyle = FontStyle
                .Border = Border
                If .BorderColor <> BorderColor Then
                    .BorderColor = BorderColor
                    .BorderModified = True
                End If

                .CellFormat = CellFormat
                .TextAlign = TextAlign
                If Me.AutoRedraw Then
                    .PaintCell(pGrid.gDC)
                End If
            End With
        End If
    End Sub

#End Region

#Region "Gọp dòng"
    ''' <summary>
    ''' The anchor cell stores the merge distances, and every covered cell, the anchor included, is
    ''' marked Merged. A distance of zero or less leaves that direction untouched. Distances that
    ''' would run past the grid are clamped. Example: 10 rows, Row 8, RowMergeDistance 5 gives 8 + 5
    ''' = 13, which exceeds 10, so the distance becomes 2 and row indexes 7 through 9 are marked.
    ''' </summary>
    Public Sub MergeCell(ByVal Row As Integer, ByVal Col As Integer, _
                        ByVal RowMergeDistance As Integer, _
                        ByVal ColumnMergeDistance As Integer)

        If (Row > 0) And (Row <= pGrid.Rows.Count) And (Col > 0) And (Col <= pGrid.Columns.Count) Then
            Dim pCell As GridCell = pGrid.Rows(Row - 1).Items(Col - 1)
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer

            If RowMergeDistance > 0 Then
                If Row + RowMergeDistance <= pGrid.Rows.Count Then
                    pCell.RowMergeDistance = RowMergeDistance
                Else
                    pCell.RowMergeDistance = pGrid.Rows.Count - Row
                End If

                For i = Row - 1 To Row + pCell.RowMergeDistance - 1
                    pGrid.Rows(i).Items(Col - 1).Merged = True
                Next
            End If

            If ColumnMergeDistance > 0 Then
                If Col + ColumnMergeDistance <= pGrid.Columns.Count Then
                    pCell.ColumnMergeDistance = ColumnMergeDistance
                Else
                    pCell.ColumnMergeDistance = pGrid.Columns.Count - Col
                End If

                For j = Col - 1 To Col + pCell.ColumnMergeDistance - 1
                    pGrid.Rows(Row - 1).Items(j).Merged = True
                    ' When both distances are set, the whole block is marked. Example: Row 2, Col
                    ' 3, row distance 1 and column distance 2 mark row indexes 1–2 by column
                    ' indexes 2–4, six cells in total.
                    If pCell.RowMergeDistance > 0 Then
                        For k = Row - 1 To Row + pCell.RowMergeDistance - 1
                            pGrid.Rows(k).Items(j).Merged = True
                        Next
                    End If
                Next
            End If
        End If
    End Sub
#End Region

#Region "Hàm remove hết"
    ''' <summary>
    ''' Only the Rows collection is cleared; each column's Items list is left as it is.
    ''' </summary>
    Public Sub RemoveAllRows()
        pGrid.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Rows are cleared before columns.
    ''' </summary>
    Public Sub RemoveAllColumns()
        RemoveAllRows()
        pGrid.Columns.Clear()
    End Sub
#End Region

    ''' <summary>
    ''' Runs pbWorkingArea.Refresh on the control's thread. Refresh invalidates the surface and
    ''' repaints it at once, which goes through RefreshPaint and CheckScrollData.
    ''' </summary>
    Public Sub RefreshGrid()
        Me.Invoke(New RefreshGridHandle(AddressOf pbWorkingArea.Refresh))
    End Sub

#Region "Event from Grid"
    Public Delegate Sub RefreshGridHandle()
    ''' <summary>
    ''' Clears the combo's items before refilling them, so lists from earlier columns do not pile
    ''' up. A column with no ItemListSource leaves the combo empty.
    ''' </summary>
    Private Sub _pGrid_OnColumnActiveChanged() Handles _pGrid.OnColumnActiveChanged
        If pGrid.ActiveColumn IsNot Nothing Then
            ActiveCombo.Items.Clear()
            If (pGrid.ActiveColumn.ItemListSource) IsNot Nothing Then
                ActiveCombo.Items.AddRange(pGrid.ActiveColumn.ItemListSource)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The editor's bounds come from the cell rectangle taken before resizing, so it is hidden
    ''' while a resize is in progress.
    ''' </summary>
    Private Sub _pGrid_OnColumnHeaderResizing(ByVal ColumnIndex As Integer) Handles _pGrid.OnColumnHeaderResizing
        ActiveCombo.Visible = False
    End Sub

    ''' <summary>
    ''' This cursor is reset to Arrow on the next MouseMove or MouseUp unless the table raises this
    ''' event again.
    ''' </summary>
    Private Sub _pGrid_OnColumnReadyResize(ByVal ColumnIndex As Integer) Handles _pGrid.OnColumnReadyResize
        Me.Cursor = Cursors.SizeWE
    End Sub

    Private Sub _pGrid_OnColumnResizing(ByVal ColumnIndex As Integer) Handles _pGrid.OnColumnResizing
        ActiveCombo.Visible = False
    End Sub

    ''' <summary>
    ''' Places the combo just inside the active cell (1 pixel in, height minus 1) and shows it only
    ''' if the column allows editing and the row rule allows it. Example: with
    ''' RowIndexFixedAllowEdit -1, any row may edit; with 3, only cells whose RowIndex is 3 may
    ''' edit. Focus is set so that keystrokes go to the combo.
    ''' </summary>
    Private Sub RefreshActiveCombo()

        If pGrid.ActiveCell IsNot Nothing Then
            If pGrid.Columns(pGrid.ActiveCell.ColumnIndex - 1).AllowEditCellText Then
                If (pGrid.RowIndexFixedAllowEdit = -1) Or ((pGrid.RowIndexFixedAllowEdit <> -1) And (pGrid.ActiveCell.RowIndex = pGrid.RowIndexFixedAllowEdit)) Then
                    ActiveCombo.Top = pbWorkingArea.Top + pGrid.ActiveCell.Rect.Top + 1
                    ActiveCombo.Left = pbWorkingArea.Left + pGrid.ActiveCell.Rect.Left + 1
                    ActiveCombo.Width = pGrid.ActiveCell.Rect.Width
                    ActiveCombo.Height = pGrid.ActiveCell.Rect.Height - 1
                    ' Setting the combo's text raises ActiveCombo_TextChanged, which writes the
                    ' same text back into the active cell.
                    ActiveCombo.Text = pGrid.ActiveCell.Text
                    ActiveCombo.Font = pGrid.ActiveCell.FontStyle
                    ActiveCombo.Show()
                    ActiveCombo.Focus()
                Else
                    ActiveCombo.Hide()
                End If

            Else
                ActiveCombo.Hide()
            End If
        Else
            ActiveCombo.Hide()
        End If
    End Sub
    ''' <summary>
    ''' In full-row mode a click only repaints; otherwise it opens or hides the editor. In both
    ''' cases TableMouseClick is then raised with the clicked row's text.
    ''' </summary>
    Private Sub _pGrid_OnMouseClick(ByVal x As Integer, ByVal y As Integer, ByVal Row As GridRow) Handles _pGrid.OnMouseClick
        If AllowFullRowSelected Then
            RefreshGrid()
        Else
            RefreshActiveCombo()
        End If
        RaiseEvent TableMouseClick(x, y, Row.Text)
    End Sub

    Private Sub _pGrid_OnMouseClickOutsideTable(ByVal x As Integer, ByVal y As Integer) Handles _pGrid.OnMouseClickOutsideTable
        ActiveCombo.Hide()
    End Sub

    Private Sub _pGrid_OnMouseOver(ByVal x As Integer, ByVal y As Integer, ByVal Row As GridRow) Handles _pGrid.OnMouseOver
        ' Keeps the cursor at Arrow over cells. The public event passes the row's text.
        Me.Cursor = Cursors.Arrow
        RaiseEvent TableMouseOver(x, y, Row.Text)
    End Sub
#End Region

    ''' <summary>
    ''' These flags are separate from pGrid.VScrolling and pGrid.HScrolling. ScrollWorker_DoWork
    ''' reads them to choose a scroll handler, checking vertical before horizontal.
    ''' </summary>
    Private VScrolling As Boolean = False
    Private HScrolling As Boolean = False
    Private Sub ScrollWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ScrollWorker.DoWork
        If VScrolling Then
            VScrollChanged()
        ElseIf HScrolling Then
            HScrollChanged()
        End If

    End Sub

    Private Sub pbWorkingArea_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbWorkingArea.Resize
        ' Keeps the table's size equal to the surface's size, which changes when CheckScrollData
        ' undocks and resizes the surface or docks it back to Fill.
        If pGrid IsNot Nothing Then
            pGrid.Width = pbWorkingArea.Width
            pGrid.Height = pbWorkingArea.Height
        End If
    End Sub

    ''' <summary>
    ''' Lets the table ask for a full repaint through the same Invoke path as RefreshGrid.
    ''' </summary>
    Private Sub _pGrid_RequestRefreshScreen() Handles _pGrid.RequestRefreshScreen
        RefreshGrid()
    End Sub

    ''' <summary>
    ''' On Enter, the edit is reported and the editor closes; the cell text has already been updated
    ''' by TextChanged. On Space, the keypress is suppressed so no space is typed, and the selection
    ''' moves down one row in the same column, wrapping from the last row to the first. Example:
    ''' with 5 rows, RowIndex 5 becomes 1. The editor is then placed on the new cell.
    ''' </summary>
    Private Sub ActiveCombo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ActiveCombo.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                ' ActiveCell here is this control's property, which reads the same
                ' pGrid.ActiveCell.
                RaiseEvent TextChangedWithEnter(pGrid.ActiveCell.RowIndex, pGrid.ActiveCell.ColumnIndex, ActiveCell.Text)
                ActiveCombo.Hide()
            Case Keys.Space
                e.SuppressKeyPress = True
                Dim RowIndex As Integer = pGrid.ActiveCell.RowIndex
                Dim ColumnIndex As Integer = pGrid.ActiveCell.ColumnIndex
                If RowIndex < pGrid.Rows.Count Then
                    RowIndex = RowIndex + 1
                Else
                    RowIndex = 1
                End If
                pGrid.ActiveRow = pGrid.Rows(RowIndex - 1)
                pGrid.ActiveCell = pGrid.Rows(RowIndex - 1).Items(ColumnIndex - 1)
                RefreshActiveCombo()
        End Select
    End Sub

    Private Sub ActiveCombo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ActiveCombo.KeyPress

    End Sub

    ''' <summary>
    ''' Each edit is copied straight into the active cell, so the cell's text follows typing without
    ''' waiting for Enter. The cell is not repainted here.
    ''' </summary>
    Private Sub ActiveCombo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActiveCombo.TextChanged
        If pGrid.ActiveCell IsNot Nothing Then
            pGrid.ActiveCell.Text = ActiveCombo.Text
        End If
    End Sub
End Class
