Imports prjMainApp
Imports prjForm246
Imports TorneRel.Libraries.StockGridView

Public Class Form246Tests
    ''' <summary>The Form 246-2 page of a new main app with the symbol typed and Enter pressed, once the reply is handled.</summary>
    Private Function LoadSymbol(ByVal main As frmMain, ByVal symbol As String) As wcForm246
        Dim widget As wcForm246 = main.AddForm246Page()
        Dim ended As Boolean = False
        ' The handler is attached before Enter so a quick reply cannot raise LoadComplete before
        ' anything is listening.
        AddHandler widget.LoadComplete, Sub(s, t) ended = True
        Enter(widget.ComboBox, symbol)
        ' The wait needs both the event and the re-enabled combo.
        Assert.True(TestMarket.Pump(Function() ended AndAlso widget.ComboBox.Enabled))
        Return widget
    End Function

    <Fact>
    Public Sub SymbolAndEnterListsItsFilingsNewestFirst()
        Dim main As frmMain = TestMarket.NewMain()
        Dim grid As StockGridList = Part(Of StockGridList)(Me.LoadSymbol(main, "ptt"), "oGridlist")

        ' Column reads the given column of every data row; the dates descend, so the newest filing
        ' comes first.
        Assert.Equal({"2024-03-12", "2024-01-08", "2023-11-20", "2023-09-04"}, Column(grid, 1))
        ' Columns 1 to 5 of a row hold the date, the person, the kind of transaction and two
        ' percentages.
        Assert.Equal({"2024-03-12", "Ministry of Finance", "จำหน่าย", "0.15", "51.11"},
                     Enumerable.Range(1, 5).Select(Function(c) grid.TextMatrix(1, c)).ToArray())
        Assert.Equal({"Thai NVDR Co., Ltd.", "ได้มา", "0.42", "5.03"},
                     Enumerable.Range(2, 4).Select(Function(c) grid.TextMatrix(2, c)).ToArray())
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub NoFilingsOrAnUnlistedSymbolShowNoData()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcForm246 = Me.LoadSymbol(main, "ptt")
        Dim grid As StockGridList = Part(Of StockGridList)(widget, "oGridlist")

        ' AOT is listed but has no filing: the service answers "".
        Dim ended As Boolean = False
        ' A second handler is attached for this load; the one from LoadSymbol stays attached but
        ' only sets its own local.
        AddHandler widget.LoadComplete, Sub(s, t) ended = True
        Enter(widget.ComboBox, "aot")
        Assert.True(TestMarket.Pump(Function() ended AndAlso widget.ComboBox.Enabled))
        ' The grid keeps a single row, which carries "No Data".
        Assert.Equal(1, grid.Rows)
        Assert.Equal("No Data", grid.TextMatrix(1, 1))

        ' XYZ is not in the universe: nothing is asked, the grid is cleared at once.
        Enter(widget.ComboBox, "ptt")
        Assert.True(TestMarket.Pump(Function() grid.Rows = 4 AndAlso widget.ComboBox.Enabled))
        ' This is checked straight after Enter, with no wait, because no request is sent.
        Enter(widget.ComboBox, "xyz")
        Assert.Equal("No Data", grid.TextMatrix(1, 1))
        Assert.Equal("Enter", widget.ComboBox.Text)
        Assert.Equal("", widget.SymbolList)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    Private Sub ClickHeader(ByVal widget As wcForm246, ByVal grid As StockGridList, ByVal col As Integer)
        ' x adds the widths of the columns left of col to the grid's left edge, plus 5 pixels; for
        ' col 1 the range is empty and the sum is 0. y is 2 pixels below the grid's top, which
        ' lands in the header row.
        Dim x As Integer = grid.LeftPos + Enumerable.Range(1, col - 1).Sum(Function(c) grid.ColumnWidth(c)) + 5
        Raise(Part(Of PictureBox)(widget, "PictureBox1"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, x, grid.TopPos + 2, 0))
    End Sub

    <Fact>
    Public Sub ClickOnAHeaderSortsByItsColumnTypeAndASecondClickTurnsItRound()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcForm246 = Me.LoadSymbol(main, "ptt")
        Dim grid As StockGridList = Part(Of StockGridList)(widget, "oGridlist")

        ' % held sorts as numbers (2.17 below 51.11), the person as text, the date as dates.
        Me.ClickHeader(widget, grid, 5)
        ' The first click sorts ascending; compared as text, "51.11" would come before "6.38".
        Assert.Equal({"2.17", "5.03", "6.38", "51.11"}, Column(grid, 5))
        ' Clicking the same header again reverses the order.
        Me.ClickHeader(widget, grid, 5)
        Assert.Equal({"51.11", "6.38", "5.03", "2.17"}, Column(grid, 5))
        Me.ClickHeader(widget, grid, 2)
        Assert.Equal({"Ministry of Finance", "Social Security Office", "Thai NVDR Co., Ltd.", "Vayupak Fund 1"}, Column(grid, 2))
        ' The date column sorts ascending, oldest first, which reverses the loaded order.
        Me.ClickHeader(widget, grid, 1)
        Assert.Equal({"2023-09-04", "2023-11-20", "2024-01-08", "2024-03-12"}, Column(grid, 1))
    End Sub

    <Fact>
    Public Sub PressOnTheComboDragsAndOnTheGridOpensWith()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcForm246 = Me.LoadSymbol(main, "kbank")
        Dim grid As StockGridList = Part(Of StockGridList)(widget, "oGridlist")
        Dim box As PictureBox = Part(Of PictureBox)(widget, "PictureBox1")

        ' A left press on the combo starts a drag of the symbol, which the host logs.
        Raise(widget.ComboBox, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' A right press in the vertical middle of cell (2,2) asks the host to open the symbol
        ' elsewhere.
        Raise(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, grid.GetCellLeft(2, 2) + 5, grid.GetCellTop(2, 2) + grid.RowHeight \ 2, 0))
        ' Substring(10) drops the first ten characters of each log line before comparing; the two
        ' lines appear in the order of the presses.
        Assert.Equal({"Form 246-2 Drag: KBANK", "Form 246-2 OpenWith: KBANK"},
                     main.lstLog.Items.Cast(Of String)().Select(Function(l) l.Substring(10)).ToArray())
    End Sub

    <Fact>
    Public Sub FailedRequestIsReportedAndTheComboComesBack()
        Dim main As frmMain = TestMarket.NewMain()
        ' Port 1 on the local host makes the request fail.
        main.ServiceUrl = "http://127.0.0.1:1/Service.asmx"
        Dim widget As wcForm246 = Me.LoadSymbol(main, "ptt")

        ' The failure is logged under the reply handler's name, and LoadComplete is still raised,
        ' so LoadSymbol returns.
        Assert.True(Logged(main, "Sub InitLoadTemplates_ReturnValueCompleted"))
        Assert.Equal("No Data", Part(Of StockGridList)(widget, "oGridlist").TextMatrix(1, 1))
    End Sub
End Class
