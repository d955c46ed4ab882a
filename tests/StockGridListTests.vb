Imports System.Drawing
Imports TorneRel.Libraries.StockGridView

''' <summary>
''' The rules the ten StockGridList widgets rest on, through a PictureBox bound as they bind it.
''' </summary>
Public Class StockGridListTests

    ''' <summary>
    ''' Three columns of 50, 60 and 70 pixels on a 300 x 200 box, header row 1 and data from row 2,
    ''' as 005-009 and 015 set it.
    ''' </summary>
    Private Function NewGrid(ByVal box As PictureBox, ByVal rows As Integer) As StockGridList
        ' Columns are added before the box is bound and before StepFirstRow is set.
        Dim grid As New StockGridList
        grid.AddColumn("A", 50)
        grid.AddColumn("B", 60)
        grid.AddColumn("C", 70)
        ' The tests read the grid's drawing back from this box.
        grid.PictureBox = box
        grid.StepFirstRow = 2
        For i As Integer = 1 To rows
            ' The header row plus one row per AddItem.
            grid.AddItem("")
        Next
        Return grid
    End Function

    Private Function Shot(ByVal box As PictureBox) As Bitmap
        Dim bmp As New Bitmap(box.Width, box.Height)
        ' DrawToBitmap renders the box without showing it. The caller disposes the bitmap.
        box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
        Return bmp
    End Function

    <Fact>
    Public Sub IndexesFollowStepFirstRowAndColWhenRead()
        Dim grid As New StockGridList
        ' A row added before the columns gains their cells (014).
        grid.AddItem("")
        grid.AddColumn("Name", 50)
        grid.AddColumn("Value", 50)
        ' Styled as row 0 before StepFirstRow = 2 is set (015): the same header cell becomes row 1.
        grid.FontBoldMatrix(0, 1) = True
        ' The stored cell does not move; only the index that reaches it changes, from 0 to 1.
        grid.StepFirstRow = 2
        Assert.True(grid.FontBoldMatrix(1, 1))
        Assert.Equal("Name", grid.TextMatrix(1, 1))
        grid.AddItem("")
        ' Rows and Cols give the last index, not a count. The header is row 1 and the two added
        ' rows are 2 and 3, so Rows is 3.
        Assert.Equal(3, grid.Rows)
        Assert.Equal(2, grid.Cols)
        grid.TextMatrix(3, 2) = "7"
        ' Columns from 0 (014).
        grid.StepFirstCol = 0
        Assert.Equal("7", grid.TextMatrix(3, 1))
        ' With columns counted from 0, the same two columns end at index 1.
        Assert.Equal(1, grid.Cols)
        ' Outside the table a read gives "" and a write is dropped (007 writes row 0).
        grid.TextMatrix(0, 0) = "lost"
        Assert.Equal("", grid.TextMatrix(0, 0))
        ' Row 9 is past the last row.
        Assert.Equal("", grid.TextMatrix(9, 0))
    End Sub

    <Fact>
    Public Sub MergedCellSpansToTheLastColumnAndAnswersTheHitTest()
        Using box As New PictureBox With {.Size = New Size(300, 200), .BackColor = Color.White}
            Dim grid As StockGridList = NewGrid(box, 2)
            ' 013's placeholder: 5 on three columns is cut at the last one.
            grid.MergeColumnMatrix(2, 1) = 5
            grid.BackColorMatrix(2, 1) = Color.Blue
            grid.BackColorMatrix(2, 3) = Color.Red
            grid.BackColorMatrix(3, 2) = Color.Green
            ' RowHeight + 3 lies inside row 2, the first row under the header.
            Dim y As Integer = grid.RowHeight + 3
            Using bmp As Bitmap = Shot(box)
                ' x 170 is in column C (120 to 180). It shows the merged cell's blue, not the red
                ' set on column 3.
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(170, y).ToArgb())
                ' x 185 is past the 180 pixels of the three columns, so the box's own white shows.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(185, y).ToArgb())
                ' x 60 is in column B (50 to 110), on row 3.
                Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(60, y + grid.RowHeight).ToArgb())
            End Using
            Assert.True(grid.OnMouseDown(170, y))
            Assert.Equal(2, grid.RowSel)
            ' A click inside the merged span reports the cell the merge starts from.
            Assert.Equal(1, grid.ColSel)
        End Using
    End Sub

    <Fact>
    Public Sub SortProcessOrdersByColumnTypeAndDirection()
        Dim grid As New StockGridList
        grid.AddColumn("Date", 50)
        grid.AddColumn("Value", 50)
        grid.AddColumn("Name", 50)
        grid.InitialEditColumn("Date", 50, StockGridList.TypeColumnSort.TypeDate)
        grid.InitialEditColumn("Value", 50, StockGridList.TypeColumnSort.TypeValue)
        grid.InitialEditColumn("Name", 50, StockGridList.TypeColumnSort.TypeString)
        Dim data()() As String = {New String() {"2024-01-05", "9", "b"}, New String() {"2023-12-31", "10", "c"}, New String() {"2024-02-01", "-1.5", "a"}}
        For r As Integer = 0 To 2
            grid.AddItem("")
            For c As Integer = 0 To 2
                ' StepFirstRow is left unset here, so the three added rows are read as rows 1 to
                ' 3.
                grid.TextMatrix(r + 1, c + 1) = data(r)(c)
            Next
        Next
        ' Red is set on the "c" row. After the two descending sorts below, that row is first, so
        ' the red is read at row 1.
        grid.ForeColorMatrix(2, 3) = Color.Red
        Dim column As Func(Of Integer, String) = Function(c) String.Join(" ", Enumerable.Range(1, 3).Select(Function(r) grid.TextMatrix(r, c)))

        ' 013: newest date first.
        grid.TypeSorting = StockGridList.TypeSort.desc
        grid.SortProcess(grid.GetColumnByName("Date"))
        Assert.Equal("2024-02-01 2024-01-05 2023-12-31", column(1))
        Assert.Same(grid.GetColumnByName("Date"), grid.CurrentColumnSort)
        Assert.True(grid.GetColumnByName("Date").DrawPolygon)
        ' Numbers as numbers, not text; the row keeps its colours.
        grid.SortProcess(grid.GetColumnByName("Value"))
        ' Compared as text, "10" would sort below "9".
        Assert.Equal("10 9 -1.5", column(2))
        Assert.Equal(Color.Red, grid.ForeColorMatrix(1, 3))
        ' Nothing makes the sort ascending.
        grid.TypeSorting = Nothing
        grid.SortProcess(grid.GetColumnByName("Value"))
        Assert.Equal("-1.5 9 10", column(2))
        grid.SortProcess(grid.GetColumnByName("Name"))
        Assert.Equal("a b c", column(3))
        ' Rows before SortStartRow stay put.
        grid.SortStartRow = 1
        grid.TypeSorting = StockGridList.TypeSort.desc
        grid.SortProcess(grid.GetColumnByName("Name"))
        ' Row 1 keeps "a" and the other two rows are reversed to "c b".
        Assert.Equal("a c b", column(3))
        ' An unsorted column changes nothing; UnSorted drops the marker.
        grid.InitialEditColumn("Name", 50, StockGridList.TypeColumnSort.None)
        grid.SortStartRow = 0
        grid.SortProcess(grid.GetColumnByName("Name"))
        Assert.Equal("a c b", column(3))
        grid.UnSorted()
        Assert.Null(grid.CurrentColumnSort)
        Assert.False(grid.GetColumnByName("Date").DrawPolygon)
    End Sub

    <Fact>
    Public Sub OnMouseDownHitsTheCellInViewFromTheOrigin()
        Using box As New PictureBox With {.Size = New Size(300, 200)}
            Dim grid As StockGridList = NewGrid(box, 30)
            grid.TopPos = 20
            grid.LeftPos = 10
            grid.AutoScrollBar = True
            Dim h As Integer = grid.RowHeight
            ' Left of LeftPos.
            Assert.False(grid.OnMouseDown(5, 30))
            ' Above TopPos.
            Assert.False(grid.OnMouseDown(50, 10))
            ' The columns end at 10 + 180 = 190.
            Assert.False(grid.OnMouseDown(200, 30))
            ' The header band counts as row 1. x 65 is 55 into the grid, in column B.
            Assert.True(grid.OnMouseDown(65, 25))
            Assert.Equal(1, grid.RowSel)
            Assert.Equal(2, grid.ColSel)
            ' 179 - 10 = 169 falls in column C (110 to 180), in the third band.
            Assert.True(grid.OnMouseDown(179, 20 + h * 2 + 1))
            Assert.Equal(3, grid.RowSel)
            Assert.Equal(3, grid.ColSel)
            ' 30 rows overflow the box by 22 (8 fit); the scroll bar's value is the first row in view.
            grid.SetDefaultScrollBar()
            Assert.Equal(30 - (200 - 20 - h) \ h, grid.VScorllBar.Maximum)
            grid.VScorllBar.Value = 4
            Assert.Equal(4, grid.StartRow)
            Assert.True(grid.OnMouseDown(65, 20 + h * 2 + 1))
            ' The header stays at row 1, and the bands below it shift by StartRow: the third band
            ' is 3 + 4 = 7.
            Assert.Equal(7, grid.RowSel)
            ' Below the last row in view.
            Assert.False(grid.OnMouseDown(65, grid.Height + 1))
        End Using
    End Sub

    <Fact>
    Public Sub FlashActiveShowsFlashColorThenRestoresTheCell()
        Using box As New PictureBox With {.Size = New Size(300, 200)}
            Dim grid As StockGridList = NewGrid(box, 2)
            grid.BackColorMatrix(2, 1) = Color.Green
            grid.FlashColor = Color.Yellow
            Dim y As Integer = grid.RowHeight + 3
            grid.FlashActive(2, 1)
            Using bmp As Bitmap = Shot(box)
                Assert.Equal(Color.Yellow.ToArgb(), bmp.GetPixel(5, y).ToArgb())
            End Using
            ' The flash colour is only drawn; the stored colour stays green.
            Assert.Equal(Color.Green, grid.BackColorMatrix(2, 1))
            Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            ' The wait is a fixed 1.5 seconds rather than a condition. It processes messages the
            ' whole time, so the restore can run before the next shot.
            While watch.ElapsedMilliseconds < 1500
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
            Using bmp As Bitmap = Shot(box)
                Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(5, y).ToArgb())
            End Using
        End Using
    End Sub
End Class
