Imports System.Drawing
Imports prjMainApp
Imports prjImpactBySector
Imports TorneRel.Libraries.StockGridView

Public Class ImpactBySectorTests
    Private Function Loaded(ByVal widget As wcImpactBySector) As Boolean
        ' A page counts as loaded when its grid has more than the header row and FlagGetWS is set.
        Return widget.oGridlist.Rows > 1 AndAlso Part(Of Boolean)(widget, "FlagGetWS")
    End Function

    ''' <summary>
    ''' A widget joined as AddImpactBySectorPage joins it, but with the Permission (an entitlement) the test gives,
    ''' shown in a window of its own.
    ''' </summary>
    Private Function LoadEntitled(ByVal main As frmMain, ByVal permission As enumPermission) As wcImpactBySector
        ' The page is built by hand so Permission is set before LoadControl is called; the tests
        ' below check its effect on the refresh controls.
        Dim widget As New wcImpactBySector()
        widget.URL = main.ServiceUrl
        widget.KeyAuth = main.KeyAuth
        widget.Permission = permission
        ' "15" gives the 15000 ms timer interval checked in the auto-refresh test.
        widget.RefreshTime = "15"
        AddHandler widget.SendErrorMsg, AddressOf main.AddLog
        ' ItemChange is logged as "bRefresh strRefreshTime", for example "True 30", which the
        ' auto-refresh test compares.
        AddHandler widget.ItemChange, Sub(bRefresh, strRefreshTime) main.AddLog("Impact by Sector ItemChange", bRefresh & " " & strRefreshTime)
        Dim window As New Form()
        window.Controls.Add(widget)
        ' The page is shown in a Form of its own so its controls get windows as on a host tab;
        ' callers close that form when done.
        window.Show()
        widget.LoadControl()
        Assert.True(TestMarket.Pump(Function() Me.Loaded(widget)))
        Return widget
    End Function

    Private Function Cell(ByVal grid As StockGridList, ByVal row As Integer, ByVal col As Integer, ByVal button As MouseButtons) As MouseEventArgs
        ' The point is 5 pixels into the cell and half a row down, so it falls inside the cell.
        Return New MouseEventArgs(button, 1, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0)
    End Function

    <Fact>
    Public Sub GridFillsOnStartColouredBySign()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcImpactBySector = main.AddImpactBySectorPage()
        Dim grid As StockGridList = widget.oGridlist
        Assert.True(TestMarket.Pump(Function() Me.Loaded(widget)))

        ' There is one sector per row from row 2; Range(2, Rows - 1) yields 28 names, matching the
        ' Rows - 1 = 28 checked in the refresh test.
        Assert.Equal({"AGRI", "FOOD", "BANK", "FIN", "PROP", "CONMAT", "ENERG", "COMM", "TRANS", "ICT", "FASHION", "HOME", "PERSON", "INSUR",
                      "AUTO", "IMM", "PAPER", "PETRO", "PKG", "STEEL", "CONS", "PF&REIT", "MINE", "HELTH", "MEDIA", "PROF", "TOURISM", "ETRON"},
                     Enumerable.Range(2, grid.Rows - 1).Select(Function(r) grid.TextMatrix(r, 1)).ToArray())
        ' ENERG: 1390.52 × (PTT +1.00 × 28,563M, PTTEP -1.50 × 3,970M, GULF -0.25 × 11,733M, BANPU +0.05 × 8,452M)
        ' ÷ the SET's previous market value.
        Assert.Equal("3.0825", grid.TextMatrix(8, 2))
        ' Counting from row 2 in the list above, row 8 is ENERG and row 10 is TRANS.
        Assert.Equal("-1.9950", grid.TextMatrix(10, 2))
        ' The sector name of a rise shows Lime and the value of a fall shows Red.
        Assert.Equal(Color.Lime, grid.ForeColorMatrix(8, 1))
        Assert.Equal(Color.Red, grid.ForeColorMatrix(10, 2))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub RefreshReloadsWithMovedPrices()
        ' This test uses a server of its own because it moves a price in that server's market.
        Dim server As MarketService.MarketServer = TestMarket.StartServer()
        Try
            Dim main As frmMain = TestMarket.NewMain()
            main.ServiceUrl = server.Url
            Dim widget As wcImpactBySector = main.AddImpactBySectorPage()
            Dim grid As StockGridList = widget.oGridlist
            Assert.True(TestMarket.Pump(Function() Me.Loaded(widget)))
            ' Row 7 is CONMAT.
            Assert.Equal("1.4267", grid.TextMatrix(7, 2))

            ' SCCC moves from 135.50 down to 131.00, as the feed moves prices.
            server.Market.FindStock("SCCC").Last -= 4.5
            Raise(Part(Of Button)(widget, "btnRefresh"), "OnClick", EventArgs.Empty)
            ' The wait needs a changed value as well, because FlagGetWS is already set from the
            ' first load.
            Assert.True(TestMarket.Pump(Function() grid.TextMatrix(7, 2) <> "1.4267" AndAlso Part(Of Boolean)(widget, "FlagGetWS")))
            Assert.Equal("1.2211", grid.TextMatrix(7, 2))
            ' There are still 28 sector rows, because the refresh replaced the rows instead of
            ' adding to them.
            Assert.Equal(28, grid.Rows - 1)
        Finally
            ' Stopped in Finally so the server does not outlive a failed assertion.
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickPressAndRightClickOnASectorReachTheHost()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcImpactBySector = main.AddImpactBySectorPage()
        Dim grid As StockGridList = widget.oGridlist
        Assert.True(TestMarket.Pump(Function() Me.Loaded(widget)))

        ' Row 2 is AGRI: one double-click on its name, then one on its Impact value.
        Raise(widget.PictureBox, "OnMouseDoubleClick", Me.Cell(grid, 2, 1, MouseButtons.Left))
        Raise(widget.PictureBox, "OnMouseDoubleClick", Me.Cell(grid, 2, 2, MouseButtons.Left))
        ' Row 3 is FOOD: a left press gives Drag and a right press gives OpenWith.
        Raise(widget.PictureBox, "OnMouseDown", Me.Cell(grid, 3, 1, MouseButtons.Left))
        Raise(widget.PictureBox, "OnMouseDown", Me.Cell(grid, 3, 2, MouseButtons.Right))

        ' The Impact column raises no DoubleClickColumn.
        Assert.Equal({"Impact by Sector DoubleClickColumn: AGRI", "Impact by Sector Drag: FOOD", "Impact by Sector OpenWith: FOOD"},
                     main.lstLog.Items.Cast(Of String)().Select(Function(l) l.Substring(10)).ToArray())
    End Sub

    <Fact>
    Public Sub ErrorsReachTheHostLogThroughDetectErrorMsg()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcImpactBySector = main.AddImpactBySectorPage()
        Assert.True(TestMarket.Pump(Function() Me.Loaded(widget)))

        ' A font size of 0 makes SetFontSize fail, and the log line names the widget type and the
        ' method.
        widget.FontSize = 0
        Assert.True(Logged(main, "prjImpactBySector.wcImpactBySector, Void SetFontSize(): "))
    End Sub

    <Fact>
    Public Sub UsableAutoRefreshReloadsOnItsTimer()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As wcImpactBySector = Me.LoadEntitled(main, enumPermission.Usable)
        Dim timer As Timer = Part(Of Timer)(widget, "tmTime")
        Dim check As CheckBox = Part(Of CheckBox)(widget, "chkAutoRefresh")
        Dim combo As ComboBox = Part(Of ComboBox)(widget, "cmbTime")
        Assert.True(check.Visible AndAlso check.Checked AndAlso check.Enabled AndAlso combo.Enabled)
        Assert.True(timer.Enabled)
        ' The RefreshTime of 15 seconds, in milliseconds.
        Assert.Equal(15000, timer.Interval)

        Dim loads As Integer = 0
        AddHandler widget.LoadComplete, Sub(Symbol, TypeSymbol) loads += 1
        ' A 100 ms interval lets two timed reloads happen within the wait.
        timer.Interval = 100
        Assert.True(TestMarket.Pump(Function() loads >= 2))

        ' Choosing 30 seconds restarts the timer and tells the host; unticking stops it.
        combo.SelectedIndex = 1
        Assert.Equal(30000, timer.Interval)
        check.Checked = False
        Assert.False(timer.Enabled)
        Assert.False(combo.Enabled)
        ' Only the two control changes reach ItemChange; setting Interval directly earlier logged
        ' nothing.
        Assert.Equal({"Impact by Sector ItemChange: True 30", "Impact by Sector ItemChange: False 30"},
                     main.lstLog.Items.Cast(Of String)().Select(Function(l) l.Substring(10)).ToArray())
        ' Closes the window that LoadEntitled opened.
        widget.FindForm().Close()
    End Sub

    <Fact>
    Public Sub DefaultHidesTheRefreshOptionsAndDisableShowsThemDisabled()
        Dim main As frmMain = TestMarket.NewMain()
        ' Both permissions share one host app, and each gets its own page and window.
        For Each permission As enumPermission In {enumPermission.Visible, enumPermission.Disable}
            Dim widget As wcImpactBySector = Me.LoadEntitled(main, permission)
            Dim check As CheckBox = Part(Of CheckBox)(widget, "chkAutoRefresh")
            Dim combo As ComboBox = Part(Of ComboBox)(widget, "cmbTime")

            ' Visible hides the options and Disable shows them; in both cases they are disabled
            ' and the timer is off.
            Assert.Equal(permission = enumPermission.Disable, check.Visible AndAlso combo.Visible)
            Assert.False(check.Enabled OrElse combo.Enabled)
            Assert.False(Part(Of Timer)(widget, "tmTime").Enabled)
            widget.FindForm().Close()
        Next
    End Sub
End Class
