Imports System.Drawing
Imports MarketService
Imports prjMainApp
Imports prjSectoralIndices

Public Class SectoralIndicesTests
    ''' <summary>The sectoral indices page of a new main app on that market service, its first reply handled.</summary>
    Private Function LoadPage(ByRef main As frmMain, Optional ByVal server As MarketServer = Nothing) As wcSectoralIndices
        ' Without a server argument, the page uses the shared TestMarket.Server.
        If server Is Nothing Then server = TestMarket.Server
        main = New frmMain With {.ServiceUrl = server.Url, .FeedUrl = server.FeedUrl}
        Dim widget As wcSectoralIndices = main.AddSectoralIndicesPage()
        ' btnRefresh becomes enabled once the first reply has been handled.
        Assert.True(TestMarket.Pump(Function() Part(Of Button)(widget, "btnRefresh").Enabled))
        Return widget
    End Function

    Private Function Grid(ByVal widget As wcSectoralIndices, ByVal name As String) As clsGridList.clsGridList
        ' Each of the five grids is a field named "oGridlist" followed by the grid's name.
        Return Part(Of clsGridList.clsGridList)(widget, "oGridlist" & name)
    End Function

    Private Sub Click(ByVal widget As wcSectoralIndices, ByVal name As String)
        ' OnClick is raised directly on the named button.
        Raise(Part(Of Button)(widget, name), "OnClick", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub AllFiveGridsFillOnStart()
        Dim main As frmMain = Nothing
        Dim widget As wcSectoralIndices = Me.LoadPage(main)
        Dim top As clsGridList.clsGridList = Me.Grid(widget, "SetIndex")

        ' Row 1 of the top grid is a title that carries the market's date and time.
        Assert.Equal("Set Index     Date Time # 15/03/2024 16:30", top.TextMatrix(1, 1))
        ' Row 3 holds the SET figures in columns 1 to 6 and the SET50 ones in 7 to 12. For
        ' example, 882.11 - 1.97 = 880.14, the value in column 10.
        Assert.Equal({"1391.20", "0.68", "0.05", "342843", "37751.37", "617120", "882.11", "1.97", "0.22", "880.14", "900.52", "859.16"}, Row(top, 3))
        Assert.Equal(Color.Lime, top.ForeColorMatrix(3, 1))
        ' The sectors in market.xml's order on page 1.
        Assert.Equal({"AGRI", "FOOD", "BANK", "FIN", "PROP", "CONMAT", "ENERG", "COMM", "TRANS", "ICT"},
                     Column(Me.Grid(widget, "Sector"), 1, 3).Take(10).ToArray())
        ' Row 5 is BANK, with prev 371.09 and last 369.78. So 369.78 - 371.09 = -1.31, and -1.31 /
        ' 371.09 = -0.35 %.
        Assert.Equal({"BANK", "371.09", "369.78", "-1.31", "-0.35", "378.27", "363.74", "90700000", "11242025"}, Row(Me.Grid(widget, "Sector"), 5))
        ' MostValue, Gainer and Loser each show five sectors from row 3 down.
        Assert.Equal({"BANK", "CONMAT", "ENERG", "ICT", "FOOD"}, Column(Me.Grid(widget, "MostValue"), 1, 3))
        ' BANK's fall colours its name red in MostValue.
        Assert.Equal(Color.Red, Me.Grid(widget, "MostValue").ForeColorMatrix(3, 1))
        Assert.Equal({"CONMAT", "ICT", "CONS", "MEDIA", "IMM"}, Column(Me.Grid(widget, "Gainer"), 1, 3))
        Assert.Equal({"FOOD", "9873.28", "-239.49", "-2.37"}, Row(Me.Grid(widget, "Loser"), 3))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub RefreshReloadsTheOverview()
        Dim server As MarketServer = TestMarket.StartServer()
        Try
            Dim main As frmMain = Nothing
            Dim widget As wcSectoralIndices = Me.LoadPage(main, server)
            ' KBANK moves BANK, and every stock outside CONMAT, ICT and BANK is put back at its
            ' previous price.
            server.Market.FindStock("KBANK").Last = 126
            ' Only CONMAT, ICT and BANK move: three gainers where there were five.
            server.Market.Stocks.Where(Function(s) Not {"CONMAT", "ICT", "BANK"}.Contains(s.Sector)).ToList().ForEach(Sub(s) s.Last = s.Prev)
            Me.Click(widget, "btnRefresh")
            ' The wait is for BANK's last to change and for Refresh to be enabled again.
            Assert.True(TestMarket.Pump(Function() Me.Grid(widget, "Sector").TextMatrix(5, 3) <> "369.78" AndAlso Part(Of Button)(widget, "btnRefresh").Enabled))
            ' 375.46 - 371.09 = 4.37, and 4.37 / 371.09 = 1.18 %.
            Assert.Equal({"BANK", "371.09", "375.46", "4.37", "1.18"}, Row(Me.Grid(widget, "Sector"), 5).Take(5).ToArray())
            ' The two empty rows show that the earlier gainers were cleared, not left behind.
            Assert.Equal({"CONMAT", "ICT", "BANK", "", ""}, Column(Me.Grid(widget, "Gainer"), 1, 3))
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MoreThanTwentySectorsPageWithNextAndPrevious()
        Dim main As frmMain = Nothing
        Dim widget As wcSectoralIndices = Me.LoadPage(main)
        Dim sectors As clsGridList.clsGridList = Me.Grid(widget, "Sector")
        ' Page 1 holds twenty sectors, in rows 3 to 22.
        Assert.Equal(20, Column(sectors, 1, 3).Length)
        Assert.Equal({"AGRI", "STEEL"}, {sectors.TextMatrix(3, 1), sectors.TextMatrix(22, 1)})
        Assert.True(Part(Of Button)(widget, "btnAfter").Enabled)

        Me.Click(widget, "btnAfter")
        ' Page 2 has the eight sectors that are left, and the rows after them are blank.
        Assert.Equal({"CONS", "PF&REIT", "MINE", "HELTH", "MEDIA", "PROF", "TOURISM", "ETRON", ""}, Column(sectors, 1, 3).Take(9).ToArray())
        Assert.Equal({"CONS", "187.44", "190.12", "2.68", "1.43"}, Row(sectors, 3).Take(5).ToArray())
        Assert.True(Part(Of Button)(widget, "btnPrev").Enabled)
        ' On the last page only Prev is enabled.
        Assert.False(Part(Of Button)(widget, "btnAfter").Enabled)

        ' Prev brings page 1 back and enables the next-page button again.
        Me.Click(widget, "btnPrev")
        Assert.Equal({"AGRI", "STEEL"}, {sectors.TextMatrix(3, 1), sectors.TextMatrix(22, 1)})
        Assert.True(Part(Of Button)(widget, "btnAfter").Enabled)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub DoubleClickRaisesDoubleClickColumnWithItsTypeAndPressDragsTheSector()
        Dim main As frmMain = Nothing
        Dim widget As wcSectoralIndices = Me.LoadPage(main)
        ' Each tuple is a grid name, a row and a column. Column 7 of SetIndex is the first SET50
        ' cell, and in Sector, column 3 is Last and column 2 is Prev.
        Dim cells As New List(Of Tuple(Of String, Integer, Integer)) From {
            Tuple.Create("SetIndex", 3, 7), Tuple.Create("Sector", 6, 3), Tuple.Create("Gainer", 3, 1), Tuple.Create("Sector", 6, 2)}
        ' Each cell is double-clicked in turn, and the log is checked only after all four.
        For Each cell As Tuple(Of String, Integer, Integer) In cells
            Dim g As clsGridList.clsGridList = Me.Grid(widget, cell.Item1)
            ' The point is 5 pixels inside the cell's left edge and half a row down. The letter in
            ' the log line, i, n or s, tells which grid was double-clicked.
            Raise(widget.PictureBox, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2,
                g.GetCellLeft(cell.Item2, cell.Item3) + 5, g.GetCellTop(cell.Item2, cell.Item3) + g.RowHeight \ 2, 0))
        Next
        ' The Prev column of the sector board is not one to open.
        Assert.Equal({"Sectoral Indices DoubleClickColumn: SET50 (i)", "Sectoral Indices DoubleClickColumn: FIN (n)",
                      "Sectoral Indices DoubleClickColumn: CONMAT (s)"},
                     main.lstLog.Items.Cast(Of String)().Select(Function(l) l.Substring(10)).ToArray())

        ' A press on Loser row 4, which is FIN, both opens the sector and starts a drag, and both
        ' are logged.
        Press(widget.PictureBox, Me.Grid(widget, "Loser"), 4, 2)
        Assert.True(Logged(main, "Sectoral Indices OpenWith: FIN"))
        Assert.True(Logged(main, "Sectoral Indices Drag: FIN"))
    End Sub

    <Fact>
    Public Sub IUAndISLinesUpdateTheSetAndSet50Rows()
        Dim main As frmMain = Nothing
        Dim widget As wcSectoralIndices = Me.LoadPage(main)
        Dim top As clsGridList.clsGridList = Me.Grid(widget, "SetIndex")

        ' Field 3 (260000) goes to column 4 as it is. Fields 4 and 5 are divided by 1000 and
        ' swapped: 33000000 shows as 33000 in column 5, and 470000000 as 470000 in column 6.
        widget.DataIn("IU,1380.40;-10.12;-0.73;260000;470000000;33000000;8;1;16;120000000;1000000;349000000;16:31:00;;;;")
        Assert.Equal({"1380.4", "-10.12", "-0.73", "260000", "33000", "470000"}, Row(top, 3).Take(6).ToArray())
        ' The change of -10.12 turns the SET figure red.
        Assert.Equal(Color.Red, top.ForeColorMatrix(3, 1))

        ' Only the SET50 statistics (95) reach the right-hand block; its high follows a new top.
        widget.DataIn("IS,A;90;1960.00;7.63;0.39;1;2;3;4;5;6;7;8;9;16:31:00;;;")
        ' The line for id 90 changes nothing. The line for 95 writes 905, 24.86 and 2.82, leaves
        ' 880.14, and raises the high from 900.52 to 905.
        widget.DataIn("IS,A;95;905.00;24.86;2.82;200000;400000000;31000000;12;0;8;130000000;0;270000000;16:31:00;;;")
        Assert.Equal({"905", "24.86", "2.82", "880.14", "905", "859.16"}, Row(top, 3).Skip(6).ToArray())
        ' The new high in column 11 is coloured lime.
        Assert.Equal(Color.Lime, top.ForeColorMatrix(3, 11))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AVolumeBeyondTwoBillionIsShownAndTheRestStillFills()
        Dim server As MarketServer = TestMarket.StartServer()
        ' BANK's volume becomes 90700000 + 3000000000 = 3090700000, which is above the Int32
        ' maximum of 2147483647.
        server.Market.FindStock("KBANK").Volume += 3000000000.0
        Try
            Dim main As frmMain = Nothing
            Dim widget As wcSectoralIndices = Me.LoadPage(main, server)
            ' Column 8 of BANK's row shows the full volume.
            Assert.Equal("3090700000", Me.Grid(widget, "Sector").TextMatrix(5, 8))
            ' STEEL in row 22 shows that the rest of page 1 still fills after BANK.
            Assert.Equal("STEEL", Me.Grid(widget, "Sector").TextMatrix(22, 1))
            Assert.Equal({"BANK", "3090700000"}, {Me.Grid(widget, "MostValue").TextMatrix(3, 1), Me.Grid(widget, "MostValue").TextMatrix(3, 3)})
            ' The Loser grid also fills despite the large volume.
            Assert.Equal("FOOD", Me.Grid(widget, "Loser").TextMatrix(3, 1))
            Assert.Empty(main.lstLog.Items.Cast(Of String)())
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub AReplyWithoutDateTimeLeavesTheSetRowEmptyAndFillsTheRest()
        Dim server As MarketServer = TestMarket.StartServer()
        ' An empty market date makes the reply come without a date and time.
        server.Market.Date = ""
        Try
            Dim main As frmMain = Nothing
            Dim widget As wcSectoralIndices = Me.LoadPage(main, server)
            Dim top As clsGridList.clsGridList = Me.Grid(widget, "SetIndex")
            ' The six SET cells stay empty, while the SET50 block still shows 882.11.
            Assert.Equal({"", "", "", "", "", "", "882.11"}, Row(top, 3).Take(7).ToArray())
            Assert.Equal("AGRI", Me.Grid(widget, "Sector").TextMatrix(3, 1))
            ' The failure in AddSetIndex is logged, and the sector grids still fill.
            Assert.True(Logged(main, "Sub AddSetIndex "))
        Finally
            server.Stop()
        End Try
    End Sub
End Class
