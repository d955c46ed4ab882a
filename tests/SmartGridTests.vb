Imports System.Drawing
Imports System.Reflection
Imports prjMainApp
Imports TorneRel.Windows.Forms.SmartGrid

''' <summary>
''' Each test opens the example page on a main form whose service answers nothing. It drives the
''' grid by calling the protected OnMouse* and OnKeyDown methods through reflection, then reads
''' layout, editor state and painted pixels back from the grid's non-public GridTable.
''' </summary>
Public Class SmartGridTests

    ' The example page as the main app adds it, shown, so the grid has loaded and been built.
    Private Shared Function OpenGrid(ByVal main As frmMain) As SmartGrid
        Dim grid As SmartGrid = main.AddSmartGridPage()
        main.Show()
        ' The other pages' first requests fail at once (no service): their replies are handled here, not in a later test.
        TestMarket.Pump(Function() False, 1000)
        ' The grid's parent is its tab page. Pump returns False on timeout rather than throwing,
        ' so a grid that never builds fails on the Columns assertion instead of hanging.
        main.tcWidgets.SelectedTab = DirectCast(grid.Parent, TabPage)
        Pump(Function() grid.Columns > 0)
        Assert.Equal(4, grid.Columns)
        Return grid
    End Function

    ''' <summary>
    ''' GetProperty gives Nothing if pGrid is renamed, and GetValue then throws. Tests keep the
    ''' returned table and read its rectangles again after resizing and scrolling, where they show
    ''' the new values.
    ''' </summary>
    Private Shared Function Table(ByVal grid As SmartGrid) As GridTable
        Return DirectCast(GetType(SmartGrid).GetProperty("pGrid", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(grid), GridTable)
    End Function

    ' Raises a mouse event on the grid's drawing surface the way Windows Forms does.
    Private Shared Sub Mouse(ByVal grid As SmartGrid, ByVal what As String, ByVal x As Integer, ByVal y As Integer)
        ' The method name is "OnMouse" plus what ("Click", "Move", "Down" or "Up"). Every event is
        ' a single left click with wheel delta 0, at coordinates on pbWorkingArea rather than on
        ' the grid control.
        GetType(Control).GetMethod("OnMouse" & what, BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(grid.pbWorkingArea, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' Cell rectangles are unscrolled table coordinates, so a scrolled test passes offsetX to hit
    ''' where the cell is drawn.
    ''' </summary>
    Private Shared Sub ClickCell(ByVal grid As SmartGrid, ByVal cell As GridCell, Optional ByVal offsetX As Integer = 0)
        ' Five pixels in from the left edge, centred vertically: a cell at X 200, Y 40, height 20
        ' with offsetX 0 is clicked at (205, 50).
        Mouse(grid, "Click", cell.Rect.X + offsetX + 5, cell.Rect.Y + cell.Rect.Height \ 2)
    End Sub

    <Fact>
    Public Sub BuildsTheExampleGridAndLaysItOutBelowAndRightOfTheHeaderBox()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim t As GridTable = Table(grid)
            ' TextMatrix is 1-based and maps to Rows(r - 1).Items(c - 1), so (3, 1) is the cell
            ' the editing test opens at Rows(2).Items(0).
            Assert.Equal(4, grid.Rows)
            Assert.Equal("Orders: click a cell, type, then Enter", grid.TextMatrix(1, 1))
            Assert.Equal("Sell", grid.TextMatrix(3, 1))
            Assert.Equal("1000", grid.TextMatrix(2, 2))
            Assert.Equal(New Integer() {60, 80, 70, 160}, Enumerable.Range(1, 4).Select(Function(c) grid.ColumnWidth(c)).ToArray())

            ' Columns start at the header box's right edge and touch; rows stack below it, one height each.
            Assert.Equal(t.HeaderBoxRect.Right, t.Columns(0).Rect.X)
            ' Adjacent columns share an edge, with no gap between them.
            Assert.Equal(t.Columns(0).Rect.Right, t.Columns(1).Rect.X)
            Assert.Equal(t.HeaderBoxRect.Bottom, t.Rows(0).Rect.Y)
            ' The second row's third cell starts where the first row ends.
            Assert.Equal(t.Rows(0).Rect.Bottom, t.Rows(1).Items(2).Rect.Y)
            ' A cell takes its X from its column.
            Assert.Equal(t.Columns(2).Rect.X, t.Rows(1).Items(2).Rect.X)

            ' The merged title paints its background across the whole first row.
            Using bmp As New Bitmap(600, 300), g As Graphics = Graphics.FromImage(bmp)
                ' Paints straight onto a 600 x 300 bitmap, not through the control. The sample
                ' point lies near the bottom of row 1's fourth cell, which only the title merged
                ' from column 1 would cover.
                t.Paint(g)
                Dim covered As Rectangle = t.Rows(0).Items(3).Rect
                Assert.Equal(Color.LightYellow.ToArgb(), bmp.GetPixel(covered.X + covered.Width \ 2, covered.Bottom - 3).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EditingACellInPlaceReportsTheTextOnEnter()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim cell As GridCell = Table(grid).Rows(2).Items(0)
            ' The click makes this the active cell and opens the combo over it, holding the cell's
            ' text and the column's list.
            ClickCell(grid, cell)
            Assert.Same(cell, grid.ActiveCell)
            Assert.True(grid.ActiveCombo.Visible)
            Assert.Equal("Sell", grid.ActiveCombo.Text)
            Assert.Equal(New Object() {"Buy", "Sell"}, grid.ActiveCombo.Items.Cast(Of Object)().ToArray())

            ' Only the text changes here; nothing is written to the grid until the Enter key
            ' below.
            grid.ActiveCombo.Text = "Buy"
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
                .Invoke(grid.ActiveCombo, New Object() {New KeyEventArgs(Keys.Enter)})

            Assert.Equal("Buy", grid.TextMatrix(3, 1))
            Assert.False(grid.ActiveCombo.Visible)
            ' EndsWith, because the log line carries text before the grid's message.
            Assert.Contains(main.lstLog.Items.Cast(Of String)(), Function(line) line.EndsWith("SmartGrid: row 3, column 1: Buy"))
        End Using
    End Sub

    <Fact>
    Public Sub EditorOpensOnlyWhereColumnAndRowAllowItWithTheColumnsList()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim t As GridTable = Table(grid)
            ' With this setting, row 2 (Rows(1)) is refused while row 3 (Rows(2)) opens.
            grid.RowAllowEditCellText = 3
            grid.ColumnAllowEditCellText(2) = False

            ClickCell(grid, t.Rows(1).Items(0))
            Assert.False(grid.ActiveCombo.Visible)
            ' A refused column still becomes the active column; only the editor stays closed.
            ClickCell(grid, t.Rows(2).Items(1))
            Assert.Same(t.Columns(1), grid.ActiveCol)
            Assert.False(grid.ActiveCombo.Visible)
            ClickCell(grid, t.Rows(2).Items(3))
            Assert.True(grid.ActiveCombo.Visible)
            ' Column 4 opens an editor but has no list.
            Assert.Equal(0, grid.ActiveCombo.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DraggingAColumnEdgeResizesItAndMovesTheColumnsAfterIt()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim t As GridTable = Table(grid)
            Dim edge As Integer = t.Columns(0).Rect.Right
            Dim secondX As Integer = t.Columns(1).Rect.X
            Dim y As Integer = t.HeaderBoxRect.Height \ 2

            ' The resize area reaches at least 3 pixels right of the edge, within the header band.
            Mouse(grid, "Move", edge + 3, y)
            Assert.Equal(Cursors.SizeWE, grid.Cursor)
            Mouse(grid, "Down", edge + 3, y)
            ' The new width is taken from the pointer against the column's left edge, not from the
            ' drag distance. The column starts at edge - 60 and the pointer is at edge + 40,
            ' giving 100, although the pointer moved only 37.
            Mouse(grid, "Move", edge + 40, y)
            Mouse(grid, "Up", edge + 40, y)
            ' A move after Up changes nothing, which shows that the release ended the drag.
            Mouse(grid, "Move", edge + 90, y + 40)

            Assert.Equal(100, grid.ColumnWidth(1))
            Assert.Equal(100, t.Rows(3).Items(0).Rect.Width)
            Assert.Equal(secondX + 40, t.Columns(1).Rect.X)
            Assert.Equal(secondX + 40, t.Rows(3).Items(1).Rect.X)

            ' The same through the ColumnWidth property; a drag never goes below 5 pixels.
            grid.ColumnWidth(1) = 60
            Assert.Equal(secondX, t.Rows(3).Items(1).Rect.X)
            ' Down alone, with no Move first, starts the drag.
            Mouse(grid, "Down", edge + 2, y)
            ' x 0 lies left of the column's start, which would give a negative width; it is held
            ' at 5.
            Mouse(grid, "Move", 0, y)
            Assert.Equal(5, grid.ColumnWidth(1))
        End Using
    End Sub

    <Fact>
    Public Sub HitTestingFollowsTheScrollOffsetAndLeavesOutTheHeaderBands()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim t As GridTable = Table(grid)

            ' Scrolled 50 pixels to the right, a point hits the cell drawn there, and a column's resize
            ' area moves with its drawn right edge.
            grid.HScrollbarUser.Maximum = 1000
            ' The scroll value includes the header width, so header width + 50 gives a display
            ' offset of -50.
            grid.HScrollbarUser.Value = t.GetHeaderWidth() + 50
            Pump(Function() t.DisplayItemRect.X = -50)
            ClickCell(grid, t.Rows(2).Items(2), -50)
            Assert.Same(t.Rows(2).Items(2), grid.ActiveCell)
            ' The resize area follows the drawn edge; 100 pixels to its right, it is gone.
            Mouse(grid, "Move", t.Columns(2).Rect.Right - 50, t.HeaderBoxRect.Height \ 2)
            Assert.Equal(Cursors.SizeWE, grid.Cursor)
            Mouse(grid, "Move", t.Columns(2).Rect.Right + 50, t.HeaderBoxRect.Height \ 2)
            Assert.Equal(Cursors.Arrow, grid.Cursor)

            ' Scrolled down, the cells under the pinned column header are outside the table.
            grid.VScrollbarUser.Maximum = 1000
            ' In the same way, header height + 10 gives a vertical offset of -10.
            grid.VScrollbarUser.Value = t.GetHeaderHeight() + 10
            Pump(Function() t.DisplayItemRect.Y = -10)
            ' The point is column 4's drawn cell, 3 pixels above the header box bottom. Scrolled
            ' 10 down, it lies over row 1 in table coordinates, but the pinned header covers it,
            ' so the active cell does not change.
            Mouse(grid, "Click", t.Columns(3).Rect.X - 50 + 5, t.HeaderBoxRect.Bottom - 3)
            Assert.Same(t.Rows(2).Items(2), grid.ActiveCell)
        End Using
    End Sub
    <Fact>
    Public Sub AClickOutsideTheTableClosesTheEditorAndFullRowSelectPaintsTheRowWithoutOne()
        Using main As frmMain = NewMainWithoutService()
            Dim grid As SmartGrid = OpenGrid(main)
            Dim t As GridTable = Table(grid)
            ClickCell(grid, t.Rows(3).Items(3))
            Assert.True(grid.ActiveCombo.Visible)
            ' Twenty pixels right of the last column is outside every cell. The editor closes, but
            ' the active cell is kept.
            Mouse(grid, "Click", t.Columns(3).Rect.Right + 20, t.Rows(3).Rect.Y + 5)
            Assert.False(grid.ActiveCombo.Visible)
            Assert.Same(t.Rows(3).Items(3), grid.ActiveCell)

            grid.AllowFullRowSelected = True
            ClickCell(grid, t.Rows(2).Items(1))
            ' With full row select, the click sets the active row and opens no editor.
            Assert.Same(t.Rows(2), grid.ActiveRow)
            Assert.False(grid.ActiveCombo.Visible)
            Using bmp As New Bitmap(600, 300), g As Graphics = Graphics.FromImage(bmp)
                t.Paint(g)
                Dim selected As Rectangle = t.Rows(2).Items(3).Rect
                Dim other As Rectangle = t.Rows(1).Items(3).Rect
                ' Another cell of the selected row takes the selection colour, while the same
                ' column in an unselected row stays white.
                Assert.Equal(t.FullRowSelectColor.ToArgb(), bmp.GetPixel(selected.X + selected.Width \ 2, selected.Y + selected.Height \ 2).ToArgb())
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(other.X + 5, other.Y + other.Height \ 2).ToArgb())
            End Using
        End Using
    End Sub
End Class
