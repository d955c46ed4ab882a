Imports System.Drawing
Imports System.Reflection
Imports prjMainApp
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Public Class IndustryIndexTests
    ''' <summary>A market of its own, so that no other test's feed moves the prices these tests read.</summary>
    Private Shared ReadOnly Server As MarketService.MarketServer = TestMarket.StartServer()

    ''' <summary>The industry index page of a new main app, both tabs loaded (018, then 0118).</summary>
    Private Function LoadPage(ByRef main As frmMain) As prjIndustryIndex.wcIndustryIndex
        ' The app is built on this class's server instead of TestMarket.NewMain, and LoadLists
        ' runs before the page is added.
        main = New frmMain With {.ServiceUrl = Server.Url, .FeedUrl = Server.FeedUrl}
        main.LoadLists()
        Dim widget As prjIndustryIndex.wcIndustryIndex = main.AddIndustryIndexPage()
        Dim mai As StockGridList = Part(Of StockGridList)(widget, "oGridlistMAI")
        ' The MAI tab loads second, so waiting on its row 5 and bGetWS covers both replies.
        Assert.True(TestMarket.Pump(Function() mai.TextMatrix(5, 1) <> "" AndAlso Part(Of Boolean)(widget, "bGetWS")))
        Return widget
    End Function

    ''' <summary>Double-clicks the middle of a cell of the grid painted on the picture box.</summary>
    Private Sub DoubleClick(ByVal box As PictureBox, ByVal grid As StockGridList, ByVal row As Integer, ByVal col As Integer)
        ' The point is 5 pixels into the cell and half a row down.
        Raise(box, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0))
    End Sub

    <Fact>
    Public Sub BothTabsFillOnStart()
        Dim main As frmMain = Nothing
        Dim widget As prjIndustryIndex.wcIndustryIndex = Me.LoadPage(main)
        Dim setGrid As StockGridList = Part(Of StockGridList)(widget, "oGridlistSET")
        Dim mai As StockGridList = Part(Of StockGridList)(widget, "oGridlistMAI")

        ' Eight SET sectors start at row 2, then row 10 is empty; the names carry a leading space,
        ' hence Trim.
        Assert.Equal({"AGRO", "FINCIAL", "PROPCON", "RESOURC", "SERVICE", "TECH", "CONSUMP", "INDUS", ""}, Enumerable.Range(2, 9).Select(Function(r) setGrid.TextMatrix(r, 1).Trim()).ToArray())
        Assert.Equal({" AGRO", "442.49"}, Row(setGrid, 2).Take(2).ToArray())
        ' -9.87 and -2.18% put AGRO's previous close at 452.36 (442.49 + 9.87), the base that the
        ' live line below is measured against.
        Assert.Equal(-9.87, CDbl(setGrid.TextMatrix(2, 3)), 2)
        Assert.Equal(-2.18, CDbl(setGrid.TextMatrix(2, 4)), 2)
        Assert.Equal({"98000000", "3342789", "15/03/24"}, Row(setGrid, 2).Skip(4).ToArray())
        Assert.Equal(Color.Red, setGrid.ForeColorMatrix(2, 2))
        ' Four MAI sectors start at row 2, then row 6 is empty.
        Assert.Equal({"AGRO-m", "INDUS-m", "SERVICE-m", "TECH-m", ""}, Enumerable.Range(2, 5).Select(Function(r) mai.TextMatrix(r, 1).Trim()).ToArray())
        Assert.Equal({" AGRO-m", "283.12"}, Row(mai, 2).Take(2).ToArray())
        Assert.Equal({"390000", "3092.7", "15/03/24"}, Row(mai, 2).Skip(4).ToArray())
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub DoubleClickRaisesDoubleClickColumn()
        Dim main As frmMain = Nothing
        Dim widget As prjIndustryIndex.wcIndustryIndex = Me.LoadPage(main)

        ' Row 3 is FINCIAL; a double-click on its column 2 still raises the event with the sector
        ' name.
        Me.DoubleClick(widget.PictureBox, Part(Of StockGridList)(widget, "oGridlistSET"), 3, 2)
        Assert.True(Logged(main, "IndustryIndex DoubleClickColumn: FINCIAL"))
    End Sub

    <Fact>
    Public Sub SwitchingToTheMaiTabShowsItsGrid()
        Dim main As frmMain = Nothing
        Dim widget As prjIndustryIndex.wcIndustryIndex = Me.LoadPage(main)
        Dim tabs As TabControl = Part(Of TabControl)(widget, "tcMarket")

        ' Setting SelectedIndex in code updates TabSelectIdx as a click would.
        tabs.SelectedIndex = 1
        Assert.Equal(1, widget.TabSelectIdx)
        ' The MAI grid is drawn on PictureBox2, and row 4 is SERVICE-m.
        Me.DoubleClick(Part(Of PictureBox)(widget, "PictureBox2"), Part(Of StockGridList)(widget, "oGridlistMAI"), 4, 1)
        Assert.True(Logged(main, "IndustryIndex DoubleClickColumn: SERVICE-m"))
        tabs.SelectedIndex = 0
        Assert.Equal(0, widget.TabSelectIdx)
    End Sub

    <Fact>
    Public Sub LiveLinesUpdateIndexChangeVolumeValueAndTime()
        Dim main As frmMain = Nothing
        Dim widget As prjIndustryIndex.wcIndustryIndex = Me.LoadPage(main)
        Dim setGrid As StockGridList = Part(Of StockGridList)(widget, "oGridlistSET")
        Dim mai As StockGridList = Part(Of StockGridList)(widget, "oGridlistMAI")

        ' Field 5 + k is record k of the reply: AGRO, FINCIAL (0: no value), PROPCON.
        widget.DataIn("IV,SET;;16:31:00;2024-03-15;6;450.00;0;97.00")
        ' 450.00 against 452.36 gives -2.36, and -2.36 ÷ 452.36 = -0.52%.
        Assert.Equal("450", setGrid.TextMatrix(2, 2))
        Assert.Equal(-2.36, CDbl(setGrid.TextMatrix(2, 3)), 2)
        Assert.Equal(-0.52, CDbl(setGrid.TextMatrix(2, 4)), 2)
        ' FINCIAL's 0 leaves its 157.69 unchanged.
        Assert.Equal("157.69", setGrid.TextMatrix(3, 2))
        Assert.Equal(0.82, CDbl(setGrid.TextMatrix(4, 4)), 2)
        ' PROPCON's 97.00 is a rise of 0.82%, shown Lime.
        Assert.Equal(Color.Lime, setGrid.ForeColorMatrix(4, 2))
        Assert.Equal("2024-03-15", setGrid.TextMatrix(2, 7))
        ' A changed value starts the flash timer of the SET grid.
        Assert.True(Part(Of Timer)(setGrid, "m_FlashTimer").Enabled)

        ' IVV ids: 1 AGRO, 3 FINCIAL; 99 is no row's.
        widget.DataIn("IVV,1#99000000#3400000:3#122000000#12700000:99#5#6;2024-03-15;16:31:00")
        ' Records are split on ':' and fields on '#'; the id 99 record matches no row and is
        ' skipped with no log line, and the time at the end of the line replaces the date column.
        Assert.Equal({"99000000", "3400000", "16:31:00"}, Row(setGrid, 2).Skip(4).ToArray())
        Assert.Equal({"122000000", "12700000", "16:31:00"}, Row(setGrid, 3).Skip(4).ToArray())

        ' The change of 4.45 and 1.59% matches a previous close of 280.55 (285.00 - 4.45).
        widget.DataIn("IM,mai;;16:31:00;2024-03-15;4;285.00")
        Assert.Equal("285", mai.TextMatrix(2, 2))
        Assert.Equal(4.45, CDbl(mai.TextMatrix(2, 3)), 2)
        Assert.Equal(1.59, CDbl(mai.TextMatrix(2, 4)), 2)
        ' IVM ids 101 and 104 land on MAI rows 2 and 3.
        widget.DataIn("IVM,101#400000#3100:104#450000#1230;2024-03-15;16:31:00")
        Assert.Equal({"400000", "3100", "16:31:00"}, Row(mai, 2).Skip(4).ToArray())
        Assert.Equal({"450000", "1230", "16:31:00"}, Row(mai, 3).Skip(4).ToArray())
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ReplyWithAnErrorPrefixIsReportedAndKeepsTheRows()
        Dim main As frmMain = Nothing
        Dim widget As prjIndustryIndex.wcIndustryIndex = Me.LoadPage(main)
        Dim mai As StockGridList = Part(Of StockGridList)(widget, "oGridlistMAI")
        ' The completed-event arguments are built through their non-public constructor from a
        ' results array, no error, not cancelled and no user state; the single result is the reply
        ' with the error prefix.
        Dim args As Object = GetType(wsRef.ReturnValueCompletedEventArgs).GetConstructors(BindingFlags.Instance Or BindingFlags.NonPublic)(0) _
            .Invoke(New Object() {New Object() {"WS_ERROR:Unknown code 0118"}, Nothing, False, Nothing})

        ' The completion handler is invoked directly, as it would be on a reply.
        widget.GetType().GetMethod("ws_ReturnValueCompleted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(widget, New Object() {Nothing, args})
        Assert.True(Logged(main, "Sub AddData"))
        ' The MAI rows from the first load remain.
        Assert.Equal(" AGRO-m", mai.TextMatrix(2, 1))
        ' bGetWS is still True after the error reply.
        Assert.True(Part(Of Boolean)(widget, "bGetWS"))
    End Sub
End Class
