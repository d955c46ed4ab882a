Imports System.Drawing

''' <summary>
''' The layout, merge and hit-test rules of the grid painter of 004, 011 and 018, painted from a
''' PictureBox's Paint handler as those widgets do it.
''' </summary>
Public Class ClsGridListTests

    ''' <summary>
    ''' Two columns of 40 and 60 pixels and the given rows, header hidden, as the widgets build it.
    ''' </summary>
    Private Function NewGrid(ByVal box As PictureBox, ByVal rows As Integer) As clsGridList.clsGridList
        Dim grid As New clsGridList.clsGridList
        grid.gDC = Graphics.FromHwnd(box.Handle)
        grid.AddColumn("", 40)
        grid.AddColumn("", 60)
        grid.ColumnHeaderVisible = False
        For i As Integer = 1 To rows
            grid.AddItem("")
        Next
        ' Every grid made on the same box adds its own Paint handler, so one paint draws all of
        ' them, in the order they were made.
        AddHandler box.Paint, Sub(sender As Object, e As PaintEventArgs)
                                  grid.DrawColumns(e.Graphics)
                                  grid.DrawRows(e.Graphics)
                              End Sub
        Return grid
    End Function

    Private Function Shot(ByVal box As PictureBox) As Bitmap
        Dim bmp As New Bitmap(box.Width, box.Height)
        ' DrawToBitmap paints the box into the bitmap, which runs the Paint handlers, so the box
        ' need not be on screen.
        box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
        Return bmp
    End Function

    <Fact>
    Public Sub GridsStackOnOneBoxByTopPosAndHeight()
        Using box As New PictureBox With {.Size = New Size(300, 300), .BackColor = Color.White}
            Dim upper As clsGridList.clsGridList = NewGrid(box, 3)
            Dim lower As clsGridList.clsGridList = NewGrid(box, 2)
            upper.TopPos = 10
            upper.LeftPos = 5
            Dim h As Integer = upper.RowHeight
            ' Height is the bottom edge, Width the columns' own width (018 stacks and places by them).
            Assert.Equal(10 + 3 * h, upper.Height)
            Assert.Equal(100, upper.Width)
            Assert.Equal(3, upper.Rows)
            ' The lower grid starts 8 pixels under the upper one and at x 5 + 100 = 105, just to
            ' the right of it.
            lower.TopPos = upper.Height + 8
            lower.LeftPos = upper.LeftPos + upper.Width
            ' Rows count from 1 with the header hidden, so with LeftPos 5 and a 40 pixel first
            ' column, cell (3, 2) starts at x 5 + 40 = 45 and at y 10 plus two rows.
            Assert.Equal(45, upper.GetCellLeft(3, 2))
            Assert.Equal(10 + 2 * h, upper.GetCellTop(3, 2))
            upper.BackColorMatrix(3, 2) = Color.Red
            lower.BackColorMatrix(1, 1) = Color.Blue
            Using bmp As Bitmap = Shot(box)
                ' x 50 lies in column 2 (45 to 105) and 3 pixels above the upper grid's bottom, so
                ' it is inside cell (3, 2).
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(50, upper.Height - 3).ToArgb())
                ' The gap between the grids keeps the box's own background.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(50, upper.Height + 4).ToArgb())
                ' x 110 is inside the lower grid's first column, which runs from 105 to 145.
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(110, lower.TopPos + 3).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MergeCountsTheExtraColumnsAndRows()
        Using box As New PictureBox With {.Size = New Size(300, 300), .BackColor = Color.White}
            Dim grid As clsGridList.clsGridList = NewGrid(box, 4)
            grid.AddColumn("", 30)
            ' 004's headline block: one extra column and two extra rows.
            grid.MergeColumnMatrix(1, 1) = 1
            grid.MergeRowMatrix(1, 1) = 2
            grid.BackColorMatrix(1, 1) = Color.Blue
            grid.BackColorMatrix(3, 2) = Color.Red
            grid.BackColorMatrix(4, 1) = Color.Green
            Dim h As Integer = grid.RowHeight
            Using bmp As Bitmap = Shot(box)
                ' Column 1 runs from 0 to 40, column 2 from 40 to 100 and column 3 from 100 to
                ' 130. The point y 2h + 3 is in row 3, so x 95 hits cell (3, 2), which the merge
                ' paints blue in place of its own red, and x 105 hits column 3, outside the block.
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(95, 2 * h + 3).ToArgb())
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(105, 2 * h + 3).ToArgb())
                ' Row 4 lies below the two merged extra rows and keeps its own colour.
                Assert.Equal(Color.Green.ToArgb(), bmp.GetPixel(20, 3 * h + 3).ToArgb())
            End Using
            ' A covered cell answers as the merged one.
            Assert.True(grid.OnMouseDown(95, 2 * h + 3))
            Assert.Equal(1, grid.RowSel)
            Assert.Equal(1, grid.ColSel)
        End Using
    End Sub

    <Fact>
    Public Sub OnMouseOverRaisesOverAndLeaveCellByCell()
        Using box As New PictureBox With {.Size = New Size(300, 300)}
            Dim grid As clsGridList.clsGridList = NewGrid(box, 2)
            grid.TopPos = 20
            Dim seen As New List(Of String)
            AddHandler grid.MouseOver, Sub(Row As Long, Col As Long, x As Single, y As Single) seen.Add("over " & Row & "," & Col)
            AddHandler grid.MouseLeave, Sub(Row As Long, Col As Long) seen.Add("leave " & Row & "," & Col)
            Dim h As Integer = grid.RowHeight
            grid.OnMouseOver(10, 25)
            ' A second move within the same cell raises MouseOver again, not only on entering it.
            grid.OnMouseOver(12, 26)
            ' Moving to row 2, column 2 raises MouseLeave for the old cell before MouseOver for
            ' the new one.
            grid.OnMouseOver(50, 25 + h)
            ' x 150 is right of the 100 pixel wide grid, so only MouseLeave is raised.
            grid.OnMouseOver(150, 25)
            Assert.Equal({"over 1,1", "over 1,1", "leave 1,1", "over 2,2", "leave 2,2"}, seen.ToArray())
            ' y 15 is above TopPos 20, so the click hits no cell and returns False.
            Assert.False(grid.OnMouseDown(10, 15))
            Assert.True(grid.OnMouseDown(50, 25 + h))
            Assert.Equal(2, grid.RowSel)
            Assert.Equal(2, grid.ColSel)
        End Using
    End Sub
End Class
