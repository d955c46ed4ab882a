Imports System.Drawing
Imports prjMainApp
Imports F_Score_G_Score_Analysis
Imports TorneRel.Libraries.StockGridView

Public Class FScoreGScoreTests
    ''' <summary>Runs the action and pumps until every request it started has been answered and handled.</summary>
    Private Sub Await(ByVal widget As ucFScoreGScoreAnalysis, ByVal action As Action)
        ' The counters live in the lambdas; Pump waits until at least one request has started and
        ' as many have finished, so an action that starts none fails the assertion.
        Dim started As Integer = 0
        Dim ended As Integer = 0
        Dim onStart As ucFScoreGScoreAnalysis.StartGetWsEventHandler = Sub(s, t) started += 1
        Dim onEnd As ucFScoreGScoreAnalysis.LoadCompleteEventHandler = Sub(s, t) ended += 1
        AddHandler widget.StartGetWs, onStart
        AddHandler widget.LoadComplete, onEnd
        action()
        Assert.True(TestMarket.Pump(Function() started > 0 AndAlso ended = started))
        ' The handlers come off so that the next Await counts from zero.
        RemoveHandler widget.StartGetWs, onStart
        RemoveHandler widget.LoadComplete, onEnd
    End Sub

    ''' <summary>The page of a new main app at a window's size, its first (empty) request answered.</summary>
    Private Function LoadPage(ByVal main As frmMain) As ucFScoreGScoreAnalysis
        Dim widget As ucFScoreGScoreAnalysis = main.AddFScoreGScorePage()
        widget.Parent.Size = New Size(600, 500)
        ' The toolbar being enabled is what marks the first reply as handled.
        Assert.True(TestMarket.Pump(Function() Part(Of ToolStrip)(widget, "ToolStrip1").Enabled))
        Return widget
    End Function

    Private Function Names(ByVal grid As StockGridList) As String()
        ' Row 0 is the header, so criteria names are read from rows 1 to Rows in column 0.
        Return Enumerable.Range(1, grid.Rows).Select(Function(r) grid.TextMatrix(r, 0)).ToArray()
    End Function

    ''' <summary>The colour painted at the centre of a cell of the grid.</summary>
    Private Function Painted(ByVal widget As ucFScoreGScoreAnalysis, ByVal row As Integer, ByVal col As Integer) As Color
        Dim box As PictureBox = Part(Of PictureBox)(widget, "PictureBoxFGScore")
        Dim grid As StockGridList = widget.oGridList
        Using image As New Bitmap(box.Width, box.Height)
            box.DrawToBitmap(image, New Rectangle(0, 0, box.Width, box.Height))
            ' Integer halves of the column width and the row height give the centre pixel of the
            ' cell in the box's image.
            Return image.GetPixel(grid.GetCellLeft(row, col) + grid.ColumnWidth(col) \ 2, grid.GetCellTop(row, col) + grid.RowHeight \ 2)
        End Using
    End Function

    <Fact>
    Public Sub SymbolAndEnterShowsTheCriteriaDotsTotalAndRemark()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As ucFScoreGScoreAnalysis = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "ptt"))

        Assert.Equal({"ROA > 0", "Operating cash flow > 0", "ROA higher than last year", "Operating cash flow > net income",
                      "Lower long-term debt to assets", "Higher current ratio", "No new shares issued", "Higher gross margin",
                      "Higher asset turnover", "Total F-Score : 8 / 9"}, Me.Names(grid))
        Assert.Equal("ROA 3.21% vs 2.57%", grid.TextMatrix(3, 2))
        ' Column 1 paints a dot for each criterion: lime where it is met and red where it is not,
        ' as for row 9, the one PTT misses out of nine.
        Assert.Equal(Color.Lime.ToArgb(), Me.Painted(widget, 1, 1).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), Me.Painted(widget, 9, 1).ToArgb())
        Assert.Equal("Y", grid.TextMatrix(10, 1))
        Assert.Equal("** Remark : Referred Lastest Quarter [2023-12-31]", widget.oGridListmark.TextMatrix(1, 0))

        ' KBANK reports no current assets: that criterion shows N/A as text, without a dot.
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "kbank"))
        Assert.Equal("N/A", grid.TextMatrix(6, 1))
        ' The N/A cell is plain text: CustomDrawMatrix is False, so no dot is painted over it.
        Assert.False(grid.CustomDrawMatrix(6, 1))
        Assert.Equal("Total F-Score : 5 / 9", grid.TextMatrix(10, 0))
        ' The total row's second column shows Y for PTT's 8 and N for KBANK's 5.
        Assert.Equal("N", grid.TextMatrix(10, 1))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub SwitchingScoreTypeReloadsTheSymbol()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As ucFScoreGScoreAnalysis = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "advanc"))
        Assert.Equal("Total F-Score : 8 / 9", grid.TextMatrix(10, 0))

        ' Choosing the second score type starts a new request for the symbol already shown, so it
        ' goes through Await too.
        Me.Await(widget, Sub() widget.ComboBox2.SelectedIndex = 1)
        Assert.Equal("G-Score", grid.TextMatrix(0, 0))
        ' G-Score has eight criteria plus the total, which makes nine rows, and the header reads
        ' G-Score.
        Assert.Equal(9, grid.Rows)
        Assert.Equal("R&D intensity above market median", grid.TextMatrix(6, 0))
        Assert.Equal("0.18% vs median 0.14%", grid.TextMatrix(6, 2))
        Assert.Equal("13", widget.TypeList)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub RightClickRaisesOpenWith()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As ucFScoreGScoreAnalysis = Me.LoadPage(main)
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "cpall"))

        ' Raise calls the box's OnMouseDown by name, as a click would; only the right button logs
        ' OpenWith, and the left one adds nothing.
        Raise(Part(Of PictureBox)(widget, "PictureBoxFGScore"), "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 20, 20, 0))
        Raise(Part(Of PictureBox)(widget, "PictureBoxFGScore"), "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 20, 0))
        ' Substring(10) drops the first ten characters of each log line, so only the text after
        ' that fixed prefix is compared.
        Assert.Equal({"F-Score / G-Score OpenWith: CPALL"}, main.lstLog.Items.Cast(Of String)().Select(Function(l) l.Substring(10)).ToArray())
    End Sub

    <Fact>
    Public Sub SymbolWithoutDataShowsNoRowsAndAnUnlistedOneIsNotAsked()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As ucFScoreGScoreAnalysis = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "ptt"))

        ' TU has no statements: the service answers "", the grid keeps its header only.
        Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "tu"))
        Assert.Equal(0, grid.Rows)
        Assert.Equal("TU", widget.SymbolList)

        ' XYZ is not in the universe: the box shows the symbol again and nothing is asked.
        Enter(widget.ComboBox.ComboBox, "xyz")
        Assert.Equal("TU", widget.ComboBox.Text)
        Assert.True(Part(Of ToolStrip)(widget, "ToolStrip1").Enabled)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub FailedRequestIsReported()
        Dim main As frmMain = TestMarket.NewMain()
        ' Nothing answers on port 1, so the page's first request fails; LoadPage still returns,
        ' because the toolbar comes back on after the failure.
        main.ServiceUrl = "http://127.0.0.1:1/Service.asmx"
        Dim widget As ucFScoreGScoreAnalysis = Me.LoadPage(main)

        ' Logged looks for the failure line from the request's completion handler.
        Assert.True(Logged(main, "Sub ws_ReturnValueCompleted "))
        Assert.Equal(0, widget.oGridList.Rows)
    End Sub

    <Fact>
    Public Sub NeitherScoreEnabledWarnsAndDisablesTheCombos()
        Dim widget As New ucFScoreGScoreAnalysis()
        Dim window As New Form()
        window.Controls.Add(widget)
        window.Show()
        ' The warning is a modal message box: a timer in its message loop notes and closes it.
        Dim caption As String = Nothing
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' WinForms timer ticks run on this thread inside the message
                                    ' box's own loop; the box is found as a modal form, its
                                    ' caption is noted, and it is closed so that LoadControls can
                                    ' return.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                        caption = box.Text
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        widget.LoadControls()
        ' The timer is stopped once LoadControls returns, so it closes no later dialog.
        closer.Stop()

        Assert.Equal("Warning!", caption)
        Assert.False(widget.ComboBox.Enabled OrElse widget.ComboBox2.Enabled)
        Assert.Null(widget.oGridList.GetColumnByName("Score"))
        window.Close()
    End Sub

    <Fact>
    Public Sub StartedProgramGivesTheDetailColumnTheWidthLeftOnThePage()
        Dim main As frmMain = TestMarket.NewMain()
        Try
            main.Show()
            ' The started main app adds this page by itself; Single checks that there is exactly
            ' one such page among its tabs.
            Dim widget As ucFScoreGScoreAnalysis = main.tcWidgets.TabPages.Cast(Of TabPage)().Select(Function(p) p.Controls(0)).OfType(Of ucFScoreGScoreAnalysis)().Single()
            Dim grid As StockGridList = widget.oGridList
            Assert.True(TestMarket.Pump(Function() Part(Of ToolStrip)(widget, "ToolStrip1").Enabled))
            Me.Await(widget, Sub() Enter(widget.ComboBox.ComboBox, "ptt"))

            Assert.True(grid.ColumnWidth(2) > 70)
            ' Column 2 takes what the box's width leaves after columns 0 and 1, so the three
            ' widths add up to the box's width.
            Assert.Equal(Part(Of PictureBox)(widget, "PictureBoxFGScore").Width, CInt(grid.ColumnWidth(0) + grid.ColumnWidth(1) + grid.ColumnWidth(2)))
        Finally
            ' The window is disposed in Finally so that it goes even when an assertion fails.
            main.Dispose()
        End Try
    End Sub
End Class
