Imports System.Drawing
Imports MarketService
Imports prjMainApp
Imports prjMarketInfo
Imports TorneRel.Libraries.StockGridView

Public Class MarketInfoTests
    ''' <summary>Waits until the widget has handled its end-of-day reply.</summary>
    Private Sub WaitForReply(ByVal widget As wcMarketInfo)
        ' Row 3 holds the SET index once the reply is handled; FlagGetWs must be set as well.
        Assert.True(TestMarket.Pump(Function() widget.oGridlist.TextMatrix(3, 1) <> "" AndAlso Part(Of Boolean)(widget, "FlagGetWs")))
    End Sub

    ''' <summary>The market info page of a new main app on that market service, its first reply handled.</summary>
    Private Function LoadPage(ByRef main As frmMain, Optional ByVal server As MarketServer = Nothing) As wcMarketInfo
        ' Without a server argument, the shared TestMarket server is used; tests that change the
        ' market pass their own.
        If server Is Nothing Then server = TestMarket.Server
        main = New frmMain With {.ServiceUrl = server.Url, .FeedUrl = server.FeedUrl}
        Dim widget As wcMarketInfo = main.AddMarketInfoPage()
        Me.WaitForReply(widget)
        Return widget
    End Function

    Private Function TabTexts(ByVal widget As wcMarketInfo) As String()
        Return Part(Of TabControl)(widget, "tcMarketInfo").TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray()
    End Function

    ''' <summary>Chooses the tab with that caption, as a click on it does.</summary>
    Private Sub ChooseTab(ByVal widget As wcMarketInfo, ByVal text As String)
        Dim tabs As TabControl = Part(Of TabControl)(widget, "tcMarketInfo")
        ' Creating the tab control's window first makes setting SelectedTab behave as a click on a
        ' shown control.
        Dim handle As IntPtr = tabs.Handle
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().First(Function(p) p.Text = text)
    End Sub

    <Fact>
    Public Sub SummaryFillsOnStartForEverySupportedBlock()
        Dim main As frmMain = Nothing
        Dim widget As wcMarketInfo = Me.LoadPage(main)

        Assert.Equal({"SET", "SET50", "SET100", "MAI", "SETHD", "SSET", "SETCLMV", "SETTHSI", "SETWB", "SET50FF", "SET100FF"}, TabTexts(widget))
        ' Each block takes 13 rows, starting at 1, 14, 27, 40, 53, 66, 79, 92, 105, 118 and 131,
        ' so 11 × 13 = 143.
        Assert.Equal(143, widget.oGridlist.Rows)
        ' Row 3 is the first block's index row, two below its name.
        Assert.Equal({"1,391.20", "0.68", "0.05"}, Row(widget.oGridlist, 3, 3))
        Assert.Equal({"1,390.52", "1,390.66", "1,420.65"}, Row(widget.oGridlist, 5, 3))
        Assert.Equal({"342,843", "37,751.37", "617,120"}, Row(widget.oGridlist, 9, 3))
        Assert.Equal({"18", "", "200,260"}, Row(widget.oGridlist, 11, 3))
        Assert.Equal({"N/A", "", "N/A"}, Row(widget.oGridlist, 12, 3))
        Assert.Equal(Color.Lime, widget.oGridlist.ForeColorMatrix(3, 1))
        ' SET50 and SET100 change from their previous close; mai, SETHD, sSET, SETCLMV, SETTHSI and the optional blocks.
        Assert.Equal({"882.11", "1.97", "0.22"}, Row(widget.oGridlist, 16, 3))
        Assert.Equal({"1,955.78", "3.41", "0.17"}, Row(widget.oGridlist, 29, 3))
        Assert.Equal({"424.75", "3.12", "0.74"}, Row(widget.oGridlist, 42, 3))
        Assert.Equal({"901.09", "-11.26", "-1.23"}, Row(widget.oGridlist, 68, 3))
        ' Names sit in each block's first row, and the index sits two rows below.
        Assert.Equal({"SETWB", "SET50FF", "SET100FF"}, {105, 118, 131}.Select(Function(r) widget.oGridlist.TextMatrix(r, 1)).ToArray())
        Assert.Equal({"691.73", "886.38", "1,964.48"}, {107, 120, 133}.Select(Function(r) widget.oGridlist.TextMatrix(r, 1)).ToArray())
        ' Rows 141 to 143 are the last three rows of the SET100FF block.
        Assert.Equal({"9", "N/A", "16"}, {141, 142, 143}.Select(Function(r) widget.oGridlist.TextMatrix(r, 1)).ToArray())
        Assert.Equal(36.0, widget.oMarketInfo.SET100FFPUp)
        ' The date from the reply is appended to the host tab's caption.
        Assert.Equal("Market Info 15/03/24", main.tcWidgets.TabPages(0).Text)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ChoosingATabBringsThatIndexBlockToTheTop()
        Dim main As frmMain = Nothing
        Dim widget As wcMarketInfo = Me.LoadPage(main)
        Dim grid As StockGridList = widget.oGridlist
        ' Each tab scrolls its block's first row to the top; SET comes last so the index ends at
        ' 0.
        For Each block As Tuple(Of String, Integer) In {Tuple.Create("SETHD", 53), Tuple.Create("MAI", 40), Tuple.Create("SET", 1)}
            Me.ChooseTab(widget, block.Item1)
            Assert.Equal(grid.TopPos, grid.GetCellTop(block.Item2, 1))
            ' The name is compared upper-cased.
            Assert.Equal(block.Item1, grid.TextMatrix(block.Item2, 1).ToUpper())
        Next
        Assert.Equal(0, widget.CurTabIndex)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub IUMIUAndISLinesUpdateTheirBlocksWithAFlash()
        Dim main As frmMain = Nothing
        Dim widget As wcMarketInfo = Me.LoadPage(main)
        ' The grid's list of flashing cells, used to count the flashes caused by the lines below.
        Dim flashing As IList = Part(Of IList)(widget.oGridlist, "m_FlashCells")

        ' The IU line updates rows 3, 9 and 12 of the SET block, and its negative change turns row
        ' 3 Red.
        widget.DataIn("IU,1380.40;-10.12;-0.73;260000;470000000;33000000;8;1;16;120000000;1000000;349000000;16:31:00;;;;")
        Assert.Equal({"1,380.40", "-10.12", "-0.73"}, Row(widget.oGridlist, 3, 3))
        Assert.Equal({"260,000", "33,000.00", "470,000"}, Row(widget.oGridlist, 9, 3))
        Assert.Equal({"1", "", "1,000"}, Row(widget.oGridlist, 12, 3))
        Assert.Equal(Color.Red, widget.oGridlist.ForeColorMatrix(3, 1))
        ' One entry after the single IU line.
        Assert.Equal(1, flashing.Count)

        ' MIU updates the MAI block, whose index is at row 42, and row 44 changes with it.
        widget.DataIn("MIU,430.00;8.37;1.99;4100;1500000;13500000;5;1;1;1200000;100000;200000;16:31:00;;;")
        Assert.Equal({"430.00", "8.37", "1.99"}, Row(widget.oGridlist, 42, 3))
        Assert.Equal({"421.63", "421.27", "432.08"}, Row(widget.oGridlist, 44, 3))

        ' The IS line with 95 updates the SET50 block and the one with 80 updates SET100FF.
        widget.DataIn("IS,A;95;905.00;24.86;2.82;200000;400000000;31000000;12;0;8;130000000;0;270000000;16:31:00;;;")
        widget.DataIn("IS,A;80;1950.00;-11.05;-0.56;250000;450000000;32000000;9;0;16;120000000;0;330000000;16:31:00;;;")
        Assert.Equal({"905.00", "24.86", "2.82"}, Row(widget.oGridlist, 16, 3))
        Assert.Equal({"1,950.00", "-11.05", "-0.56"}, Row(widget.oGridlist, 133, 3))
        ' The three lines after IU bring the count from 1 to 4.
        Assert.Equal(4, flashing.Count)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AnErrorReplyIsDroppedAndTheBlocksShowNoFigures()
        Dim server As MarketServer = TestMarket.StartServer()
        ' Without SET50 in this server's market, the reply is an error and the page drops it.
        server.Market.Indices.RemoveAll(Function(g) g.Symbol = "SET50")
        Try
            Dim main As frmMain = Nothing
            Dim widget As wcMarketInfo = Me.LoadPage(main, server)
            ' The SET index row shows zeros rather than blanks.
            Assert.Equal({"0.00", "0.00", "0.00"}, Row(widget.oGridlist, 3, 3))
            ' No date reaches the caption, which keeps only its trailing space.
            Assert.Equal("Market Info ", main.tcWidgets.TabPages(0).Text)
            Assert.Empty(main.lstLog.Items.Cast(Of String)())
        Finally
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub UnsupportedBlocksLoseTheirTabAndRows()
        Dim main As New frmMain
        ' SET50FF is the only optional block flagged, and the page is added by hand so the flag is
        ' set before LoadControl.
        Dim widget As New wcMarketInfo With {.IsSupportSET50FF = True, .Url = TestMarket.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        AddHandler widget.SendErrorMsg, AddressOf main.AddLog
        main.AddPage("Market Info", widget)
        widget.LoadControl()
        Me.WaitForReply(widget)

        Assert.Equal({"SET", "SET50", "SET100", "MAI", "SETHD", "SSET", "SETCLMV", "SETTHSI", "SET50FF"}, TabTexts(widget))
        ' 143 − 13 = 130; SETWB's rows stay but are blank, so SET50FF keeps row 118.
        Assert.Equal(130, widget.oGridlist.Rows)
        Assert.Equal({"", ""}, {widget.oGridlist.TextMatrix(105, 1), widget.oGridlist.TextMatrix(107, 1)})
        Assert.Equal({"SET50FF", "886.38"}, {widget.oGridlist.TextMatrix(118, 1), widget.oGridlist.TextMatrix(120, 1)})
        ' The SET50FF tab, now the ninth, still shows its own block.
        Me.ChooseTab(widget, "SET50FF")
        ' SET50FF is now the ninth tab, so CurTabIndex is 8.
        Assert.Equal(8, widget.CurTabIndex)
        Assert.Equal(widget.oGridlist.TopPos, widget.oGridlist.GetCellTop(118, 1))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub
End Class
