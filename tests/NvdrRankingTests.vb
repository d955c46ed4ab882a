Imports System.Collections
Imports System.Drawing
Imports prjMainApp
Imports prjPercentNvdrTradeValueRanking
Imports TorneRel.Libraries.StockGridView

Public Class NvdrRankingTests
    ''' <summary>The %NVDR Trade Value page of a new main app, its first ranking shown.</summary>
    Private Function NewPage(ByRef main As frmMain) As ucPercentNvdrTradeValueRanking
        ' main is handed back through ByRef so each test can read its log once the page has
        ' loaded.
        main = TestMarket.NewMain()
        Dim widget As ucPercentNvdrTradeValueRanking = main.AddPercentNvdrTradeValueRankingPage()
        Me.WaitLoaded(main, widget)
        Return widget
    End Function

    Private Sub WaitLoaded(ByVal main As frmMain, ByVal widget As ucPercentNvdrTradeValueRanking)
        ' Loaded means Go is enabled again, the grid has a row below its header and bGetWS is
        ' False. On a timeout, the main app's log lines become the failure message.
        Assert.True(TestMarket.Pump(Function() widget.btnGo.Enabled AndAlso widget.oGridList.Rows > 1 AndAlso Not Part(Of Boolean)(widget, "bGetWS")),
                    String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
    End Sub

    <Fact>
    Public Sub LatestDayShowsTheMarketRankedByNvdrShare()
        Dim main As frmMain = Nothing
        Dim widget As ucPercentNvdrTradeValueRanking = Me.NewPage(main)
        Dim grid As StockGridList = widget.oGridList
        Assert.Equal("2024-03-15", widget.lbDate.Text)
        Assert.Equal({"SET", "mai"}, widget.ToolStripComboBox1.Items.Cast(Of String)().ToArray())
        ' On the latest day the ten SET symbols are ranked with SCB first, with the symbol in
        ' column 2 from row 2 down.
        Assert.Equal({"SCB", "PTTEP", "KBANK", "ADVANC", "BBL", "AOT", "PTT", "GULF", "CPALL", "SCC"}, Column(grid, 2, 2))
        ' Row reads the stored text, so the display formats are checked separately through
        ' FormatStringMatrix.
        Assert.Equal({"1", "SCB", "109.00", "0.5", "0.46", "24.38", "1490333741.79"}, Row(grid, 2, 7))
        Assert.Equal("##0.00", grid.FormatStringMatrix(2, 3))
        Assert.Equal("###,###,###,##0.00", grid.FormatStringMatrix(2, 7))
        ' SCB +0.50 up, PTTEP -1.50 down; the NVDR columns in the value colour.
        Assert.Equal(Color.Lime, grid.ForeColorMatrix(2, 5))
        Assert.Equal(Color.Red, grid.ForeColorMatrix(3, 2))
        Assert.Equal(Color.HotPink, grid.ForeColorMatrix(3, 6))
        ' Next is off on the latest day, while Prev is on.
        Assert.False(widget.btnNext.Enabled)
        Assert.True(widget.btnPrev.Enabled)
        Assert.Equal("SET", widget.SaveSymbolType)
        ' An empty log means no error was reported while loading.
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' Prev steps back through the four days before the latest and stops there; Next comes back, the latest day
    ''' being asked for as the current data. Go keeps the chosen day: mai had no NVDR trade on 2024-03-11.
    ''' </summary>
    <Fact>
    Public Sub PrevAndNextStepThroughTheEarlierDaysUpToFourBack()
        Dim main As frmMain = Nothing
        Dim widget As ucPercentNvdrTradeValueRanking = Me.NewPage(main)
        Dim grid As StockGridList = widget.oGridList
        widget.btnPrev.PerformClick()
        ' A second click while that day loads is ignored.
        widget.btnPrev.PerformClick()
        Me.WaitLoaded(main, widget)
        ' Had the second click counted, the date would be 2024-03-13.
        Assert.Equal("2024-03-14", widget.lbDate.Text)
        Assert.Equal({"KBANK", "AOT", "GULF", "SCB", "PTTEP", "ADVANC", "CPALL", "SCC", "BBL", "PTT"}, Column(grid, 2, 2))
        Assert.Equal({"1", "KBANK", "122.50", "-1", "-0.81", "17.32", "1414797903.09"}, Row(grid, 2, 7))
        Assert.True(widget.btnNext.Enabled)
        ' Three more steps reach 2024-03-11, four days before the latest, where Prev turns off.
        For i As Integer = 1 To 3
            widget.btnPrev.PerformClick()
            Me.WaitLoaded(main, widget)
        Next
        Assert.Equal("2024-03-11", widget.lbDate.Text)
        Assert.Equal("SCC", grid.TextMatrix(2, 2))
        Assert.False(widget.btnPrev.Enabled)

        ' Go with mai keeps 2024-03-11 rather than going back to the latest day.
        widget.ToolStripComboBox1.SelectedItem = "mai"
        widget.btnGo.PerformClick()
        ' With no mai NVDR trade that day, the grid holds a header and one "No Data" row, merged
        ' with value 7.
        Assert.True(TestMarket.Pump(Function() widget.btnGo.Enabled AndAlso grid.TextMatrix(2, 1) = "No Data"))
        Assert.Equal(2, grid.Rows)
        Assert.Equal(7, grid.MergeColumnMatrix(2, 1))

        ' Next from there loads the mai ranking of 2024-03-12.
        widget.btnNext.PerformClick()
        Me.WaitLoaded(main, widget)
        Assert.Equal("2024-03-12", widget.lbDate.Text)
        Assert.Equal({"SPA", "BE8", "AU"}, Column(grid, 2, 2))
        ' Three more steps reach the latest day, where the mai order differs from that of
        ' 2024-03-12.
        For i As Integer = 1 To 3
            widget.btnNext.PerformClick()
            Me.WaitLoaded(main, widget)
        Next
        Assert.Equal("2024-03-15", widget.lbDate.Text)
        Assert.Equal({"SPA", "AU", "BE8"}, Column(grid, 2, 2))
        Assert.False(widget.btnNext.Enabled)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub DoubleClickOnLastOrChgAsksTheHostToOpenTheSymbol()
        Dim main As frmMain = Nothing
        Dim widget As ucPercentNvdrTradeValueRanking = Me.NewPage(main)
        ' Column 3 is Last and column 4 is Chg, and each double-click on them logs the symbol and
        ' the column.
        Me.DoubleClick(widget, 2, 3)
        Assert.True(Logged(main, "NVDR Ranking DoubleClickColumn: SCB Last"))
        Me.DoubleClick(widget, 3, 4)
        Assert.True(Logged(main, "NVDR Ranking DoubleClickColumn: PTTEP Chg"))
        ' The symbol column and column 6 raise nothing, so the log holds only the two lines.
        Me.DoubleClick(widget, 2, 2)
        Me.DoubleClick(widget, 2, 6)
        Assert.Equal(2, main.lstLog.Items.Count)
    End Sub

    ''' <summary>
    ''' An LE line of a ranked symbol rewrites Last, Chg and %Chg, colours the row by the move (by ceiling or floor when
    ''' Last is there) and flashes Last; other symbols' lines and lines that don't move the price flash nothing.
    ''' </summary>
    <Fact>
    Public Sub LeLinesUpdateShownSymbolsWithColoursAndFlash()
        Dim main As frmMain = Nothing
        Dim widget As ucPercentNvdrTradeValueRanking = Me.NewPage(main)
        Dim grid As StockGridList = widget.oGridList
        ' This is the grid's list of flashing cells, read to count the flashes.
        Dim flashing As IList = Part(Of IList)(grid, "m_FlashCells")

        ' AU is not among the ten ranked symbols, and SCB's line repeats the shown 109.00, so
        ' neither line flashes.
        widget.DataIn(Me.LE("AU", "9.60", "0.25", "2.67", "12.10", "6.55"))
        widget.DataIn(Me.LE("SCB", "109.00", "0.50", "0.46", "141.00", "76.00"))
        Assert.Equal(0, flashing.Count)

        widget.DataIn(Me.LE("PTTEP", "152.50", "1.00", "0.66", "196.50", "106.50"))
        ' The values are shown without trailing zeros: "152.50" becomes "152.5" and "1.00" becomes
        ' "1".
        Assert.Equal({"2", "PTTEP", "152.5", "1", "0.66"}, Row(grid, 3, 7).Take(5).ToArray())
        Assert.Equal(Enumerable.Repeat(Color.Lime, 5), Enumerable.Range(1, 5).Select(Function(c) grid.ForeColorMatrix(3, c)))
        ' One cell flashes, in Coral.
        Assert.Equal(1, flashing.Count)
        Assert.Equal(Color.Coral, grid.FlashColor)

        ' Last 85.75 equals the floor 85.75, so the first three cells turn Magenta instead of
        ' taking the colour of a fall.
        widget.DataIn(Me.LE("KBANK", "85.75", "-36.75", "-30", "159.00", "85.75"))
        Assert.Equal(Enumerable.Repeat(Color.Magenta, 3), Enumerable.Range(1, 3).Select(Function(c) grid.ForeColorMatrix(4, c)))
        ' Last 270.00 equals the ceiling, which gives Cyan in Last's column.
        widget.DataIn(Me.LE("ADVANC", "270.00", "62.00", "29.81", "270.00", "146.00"))
        Assert.Equal(Color.Cyan, grid.ForeColorMatrix(5, 3))
        ' PTTEP, KBANK and ADVANC each flashed once, making three cells.
        Assert.Equal(3, flashing.Count)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    ''' <summary>A 29-field LE line of the feed: symbol, last, change, %change, ceiling and floor.</summary>
    Private Function LE(ByVal symbol As String, ByVal last As String, ByVal chg As String, ByVal pchg As String,
                        ByVal ceiling As String, ByVal floor As String) As String
        ' f(28) gives 29 fields, indices 0 to 28, as in a full LE line. Every field not set below
        ' stays "0".
        Dim f(28) As String
        For i As Integer = 0 To 28
            f(i) = "0"
        Next
        ' Field 28 is left empty like the trailing ";" of a feed line. Fields 10 and 11 are where
        ' Message reads Change and SET_PER_CHG.
        f(0) = symbol : f(1) = last : f(10) = chg : f(11) = pchg : f(26) = ceiling : f(27) = floor : f(28) = ""
        Return "LE," & String.Join(";", f)
    End Function

    Private Sub DoubleClick(ByVal widget As ucPercentNvdrTradeValueRanking, ByVal row As Integer, ByVal col As Integer)
        Dim grid As StockGridList = widget.oGridList
        ' Two clicks, 5 pixels inside the cell's left edge and half a row below its top, so the
        ' point falls inside that cell.
        Raise(widget.PictureBox, "OnMouseDoubleClick",
              New MouseEventArgs(MouseButtons.Left, 2, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0))
    End Sub
End Class
