Imports System.Drawing
Imports prjMainApp
Imports TorneRel.Libraries.StockGridView

Public Class SectorIndexTests
    ''' <summary>A market of its own, so that no other test's feed moves the prices these tests read.</summary>
    Private Shared ReadOnly Server As MarketService.MarketServer = TestMarket.StartServer()

    ''' <summary>The sector index page of a new main app, the saved list (the setting's default) loaded.</summary>
    Private Function LoadPage(ByRef main As frmMain) As prjSectorIndex.wcSectorIndex
        ' The empty third slot is what leaves row 4 blank.
        prjMainApp.My.MySettings.Default.SectorList = "AGRI;BANK;;ENERG;ICT"
        ' Each page is built on this class's own server and feed.
        main = New frmMain With {.ServiceUrl = Server.Url, .FeedUrl = Server.FeedUrl}
        ' LoadLists reads SectorList into the page's rows, from row 2 down.
        main.LoadLists()
        Dim widget As prjSectorIndex.wcSectorIndex = main.AddSectorIndexPage()
        Dim grid As StockGridList = widget.oGridList
        ' The page counts as loaded once row 6 (ICT, the fifth slot) has text and FlagGetWS is
        ' True.
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(6, 1) <> "" AndAlso Part(Of Boolean)(widget, "FlagGetWS")))
        Return widget
    End Function

    ''' <summary>Releases the left button on the middle of a cell of the grid, as a click ends.</summary>
    Private Function Click(ByVal widget As prjSectorIndex.wcSectorIndex, ByVal row As Integer, ByVal col As Integer) As MouseEventArgs
        Dim grid As StockGridList = widget.oGridList
        ' One click, 5 pixels inside the cell's left edge and half a row down, so the point falls
        ' in that cell. The args are returned so a test can reuse them for a double-click.
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0)
        Raise(widget.PictureBox, "OnMouseUp", e)
        Return e
    End Function

    <Fact>
    Public Sub SavedListLoadsOnStartWithItsEmptySlot()
        Dim main As frmMain = Nothing
        Dim grid As StockGridList = Me.LoadPage(main).oGridList

        ' Row 2 carries all eight columns, from the name to the last two volume columns.
        Assert.Equal({"AGRI", "194.48", "-1.94", "-0.99", "0", "0", "32200000", "498019"}, Row(grid, 2))
        Assert.Equal({"BANK", "369.78", "-1.31", "-0.35", "6.69", "2.32"}, Row(grid, 3).Take(6).ToArray())
        ' The empty slot gives an all-empty row 4.
        Assert.Equal(Enumerable.Repeat("", 8).ToArray(), Row(grid, 4))
        ' Rows 7 to 9, the slots after the fifth, are empty.
        Assert.Equal({"ENERG", "ICT", "", "", ""}, Enumerable.Range(5, 5).Select(Function(r) grid.TextMatrix(r, 1)).ToArray())
        ' AGRI's change of -1.94 colours its index red.
        Assert.Equal(Color.Red, grid.ForeColorMatrix(2, 2))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ClickOrSpaceOpensTheEditorAndEnterFillsOrClearsTheRow()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList

        ' A click on the empty slot moves the combo over row 4.
        Me.Click(widget, 4, 1)
        Assert.Equal(grid.GetCellTop(4, 1), widget.ComboBox.Top)
        ' Lower-case input is shown in upper case.
        Enter(widget.ComboBox, "food")
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(4, 1) = "FOOD" AndAlso Part(Of Boolean)(widget, "FlagGetWS")))
        ' The saved list now has eight slots, one for each of rows 2 to 9: five filled and three
        ' empty after ICT.
        Assert.Equal("AGRI;BANK;FOOD;ENERG;ICT;;;", prjMainApp.My.MySettings.Default.SectorList)

        ' Space (the main app hands it on) moves the editor to the next row, ENERG's; an empty entry clears it.
        Raise(main, "OnKeyDown", New KeyEventArgs(Keys.Space))
        ' Row 5 is ENERG's, and the combo opens with its name.
        Assert.Equal(grid.GetCellTop(5, 1), widget.ComboBox.Top)
        Assert.Equal("ENERG", widget.ComboBox.Text)
        ' An empty entry clears every cell of the row and its slot, which leaves two semicolons
        ' side by side.
        Enter(widget.ComboBox, "")
        Assert.Equal(Enumerable.Repeat("", 8).ToArray(), Row(grid, 5))
        Assert.Equal("AGRI;BANK;FOOD;;ICT;;;", prjMainApp.My.MySettings.Default.SectorList)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub SectorShownOrUnknownIsRefusedAndAnErrorReplyIsLogged()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList

        ' "bank" is already shown in row 3, and "xyz" is not one of the combo's sectors, so
        ' neither entry fills row 4.
        Me.Click(widget, 4, 1)
        Enter(widget.ComboBox, "bank")
        Me.Click(widget, 4, 1)
        Enter(widget.ComboBox, "xyz")
        ' The condition never holds, so this pumps for the whole wait and lets any reply to the
        ' two entries arrive before the check.
        TestMarket.Pump(Function() False, 500)
        Assert.Equal("", grid.TextMatrix(4, 1))

        ' A sector the combo knows and the service does not: the error reply is reported, the row stays empty.
        widget.ComboBox.AutoCompleteCustomSource.Add("ZZZ")
        ' ZZZ now passes the combo's check, so a request goes out and the service's error reply is
        ' logged.
        Me.Click(widget, 4, 1)
        Enter(widget.ComboBox, "zzz")
        Assert.True(TestMarket.Pump(Function() Logged(main, "Sub ws_ReturnValueCompleted")))
        Assert.Equal("", grid.TextMatrix(4, 1))
    End Sub

    <Fact>
    Public Sub DoubleClickRaisesDoubleClickColumn()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)

        ' The args of a single click on row 3, column 2 are reused for the double-click on BANK.
        Raise(widget.PictureBox, "OnMouseDoubleClick", Me.Click(widget, 3, 2))
        Assert.True(Logged(main, "SectorIndex DoubleClickColumn: BANK"))
    End Sub

    <Fact>
    Public Sub SiAndSivLinesUpdateShownSectorsAndFlash()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList

        ' Field 5 is AGRI's index number, 7 BANK's, 8 FIN's (not shown); 0 is no value.
        widget.DataIn("SI,SET;;16:31:00;2024-03-15;10;200.00;10100.00;0;1700.00")
        ' AGRI's previous close is 194.48 + 1.94 = 196.42. The new 200 gives a change of 3.58, and
        ' 3.58 / 196.42 = 1.82 %.
        Assert.Equal("200", grid.TextMatrix(2, 2))
        Assert.Equal(3.58, CDbl(grid.TextMatrix(2, 3)), 2)
        Assert.Equal(1.82, CDbl(grid.TextMatrix(2, 4)), 2)
        ' The rise turns the index cell from red to lime and starts the flash timer.
        Assert.Equal(Color.Lime, grid.ForeColorMatrix(2, 2))
        Assert.True(Part(Of Timer)(grid, "m_FlashTimer").Enabled)
        ' BANK's field is 0, so its 369.78 stays.
        Assert.Equal("369.78", grid.TextMatrix(3, 2))
        ' FIN's 1700 is not written to any of rows 2 to 9.
        Assert.DoesNotContain("1700", Enumerable.Range(2, 8).Select(Function(r) grid.TextMatrix(r, 2)))

        ' SIV ids: 11 AGRI, 31 BANK, 32 FIN (not shown).
        widget.DataIn("SIV,11#33000000#510000:31#91000000#11300000:32#5#6;2024-03-15;16:31:00")
        ' Each SIV group is id#a#b, and groups are split by ":". The two values land in columns 7
        ' and 8 of the id's row, and id 32 changes nothing shown.
        Assert.Equal({"33000000", "510000"}, Row(grid, 2).Skip(6).ToArray())
        Assert.Equal({"91000000", "11300000"}, Row(grid, 3).Skip(6).ToArray())
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub HoverOnASectorShowsItInTheMainAppsTooltipUntilTheMouseLeaves()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridList
        ' The window Mono's ToolTip shows its text in.
        Dim tip As Control = Part(Of Control)(main.ttColumn, "tooltip_window")

        ' Moving over BANK's name cell hands that text to the main app's tooltip.
        Raise(widget.PictureBox, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, grid.GetCellLeft(3, 1) + 5, grid.GetCellTop(3, 1) + 5, 0))
        Assert.True(tip.Visible)
        Assert.Equal("BANK", tip.Text)
        ' Leaving the picture box hides the tooltip.
        Raise(widget.PictureBox, "OnMouseLeave", EventArgs.Empty)
        Assert.False(tip.Visible)
    End Sub

    <Fact>
    Public Sub AnEmptyTextHidesTheMainAppsTooltip()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking = main.AddPercentNvdrTradeValueRankingPage()
        Dim grid As StockGridList = widget.oGridList
        ' More than two rows means there are at least two data rows under the header.
        Assert.True(TestMarket.Pump(Function() grid.Rows > 2))
        Dim tip As Control = Part(Of Control)(main.ttColumn, "tooltip_window")

        ' %NVDR Trade Value raises its header's "Symbol", then an empty text over a data cell.
        Raise(widget.PictureBox, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, grid.GetCellLeft(1, 2) + 5, grid.GetCellTop(1, 2) + 5, 0))
        Assert.True(tip.Visible)
        Assert.Equal("Symbol", tip.Text)
        ' A data cell gives an empty text, which hides the tooltip instead of showing it empty.
        Raise(widget.PictureBox, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, grid.GetCellLeft(2, 2) + 5, grid.GetCellTop(2, 2) + 5, 0))
        Assert.False(tip.Visible)
    End Sub

    <Fact>
    Public Sub ChosenSectorIsSavedWhenTheAppShutsDown()
        Dim main As frmMain = Nothing
        Dim widget As prjSectorIndex.wcSectorIndex = Me.LoadPage(main)
        ' Row 4's empty slot is filled with FOOD before the shutdown.
        Me.Click(widget, 4, 1)
        Enter(widget.ComboBox, "food")
        Assert.True(TestMarket.Pump(Function() widget.oGridList.TextMatrix(4, 1) = "FOOD" AndAlso Part(Of Boolean)(widget, "FlagGetWS")))

        ' The app's Shutdown, as its main form closes; the save is seen and stopped before it reaches the disk.
        Dim saved As String = Nothing
        ' The handler records the list as it stands when the save starts, then cancels the save so
        ' the settings file is left as it was.
        Dim onSaving As System.Configuration.SettingsSavingEventHandler = Sub(sender, e)
                                                                              saved = prjMainApp.My.MySettings.Default.SectorList
                                                                              e.Cancel = True
                                                                          End Sub
        ' The handler is attached only around the one shutdown call and removed after it, so saves
        ' in other tests are not cancelled.
        AddHandler prjMainApp.My.MySettings.Default.SettingsSaving, onSaving
        ' OnShutdown is not public on WindowsFormsApplicationBase, so it is invoked through
        ' reflection on the app's My.Application object.
        GetType(ApplicationServices.WindowsFormsApplicationBase).GetMethod("OnShutdown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(prjMainApp.My.MyProject.Application, Nothing)
        RemoveHandler prjMainApp.My.MySettings.Default.SettingsSaving, onSaving
        ' The slot filled by the click and entry is in the list that the shutdown saves.
        Assert.Equal("AGRI;BANK;FOOD;ENERG;ICT;;;", saved)
    End Sub
End Class
