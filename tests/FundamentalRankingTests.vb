Imports System.Collections
Imports System.Drawing
Imports prjMainApp
Imports FundamantalRanking
Imports TorneRel.Libraries.StockGridView

Public Class FundamentalRankingTests
    ''' <summary>
    ''' Ranking types are split on "|"; each one is "code,name#periods" with the periods split on
    ''' ",", so Net Profit gets four periods and EPS gets 6M and 12M.
    ''' </summary>
    Private Const PERMISSION As String = "NP,Net Profit#3M,6M,9M,12M|EPS,EPS#6M,12M"

    ''' <summary>
    ''' The Fundamental Ranking page of a new main app offering the ranking types and periods given (the
    ''' setting RankingPermission), its first reply handled when there is one.
    ''' </summary>
    Private Function NewPage(ByRef main As frmMain, ByVal permission As String, Optional ByVal replies As Boolean = True) As ucFundamantalRanking
        main = TestMarket.NewMain()
        Dim widget As ucFundamantalRanking
        ' The setting is changed only while the page is made and is restored in Finally, so later
        ' tests see the saved value even if adding fails; the page must therefore read it during
        ' AddFundamentalRankingPage.
        Dim saved As String = prjMainApp.My.MySettings.Default.RankingPermission
        Try
            prjMainApp.My.MySettings.Default.RankingPermission = permission
            widget = main.AddFundamentalRankingPage()
        Finally
            prjMainApp.My.MySettings.Default.RankingPermission = saved
        End Try
        ' Passing replies as False lets a test check a page that never asks for data.
        If replies Then Me.WaitLoaded(main, widget)
        Return widget
    End Function

    Private Sub WaitLoaded(ByVal main As frmMain, ByVal widget As ucFundamantalRanking)
        ' A page counts as loaded when it reports its web reply finished, its tool strip is
        ' enabled and the private flag bGetWS is cleared.
        Assert.True(TestMarket.Pump(Function() widget.wsIsLoadFinished AndAlso widget.ToolStrip1.Enabled AndAlso Not Part(Of Boolean)(widget, "bGetWS")),
                    String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
    End Sub

    Private Sub Go(ByVal main As frmMain, ByVal widget As ucFundamantalRanking)
        ' ToolStripButton2 is the Go button; each Go waits for the reply before the test reads the
        ' grid.
        widget.ToolStripButton2.PerformClick()
        Me.WaitLoaded(main, widget)
    End Sub

    Private Function TopFive(ByVal widget As ucFundamantalRanking) As String()
        ' The top five come from the private list dataListSymbol, each as "symbol full name".
        Return Part(Of ArrayList)(widget, "dataListSymbol").Cast(Of clsSymbol)().Select(Function(s) s.Symbol & " " & s.FullNameSymbo).ToArray()
    End Function

    <Fact>
    Public Sub GoShowsTheRankingAndTheTopFive()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        Dim grid As StockGridList = widget.oGridList
        ' The first load: the first type and period; the first group is the "Market" heading, which the widget sends as SET.
        Assert.Equal("Net Profit", widget.cmbRankingType.Text)
        ' Header row 1 names the two compared periods after the chosen period.
        Assert.Equal({"Prev(3M)", "Last(3M)"}, {grid.TextMatrix(1, 3), grid.TextMatrix(1, 4)})
        ' Row 2 is rank 1: rank, symbol, two period figures, one more figure and the period end
        ' date in columns 1 to 6; the first two columns carry a leading space.
        Assert.Equal({" 1", " CPALL", "4,382.00", "5,587.00", "27.50", "2023-12-31"}, Row(grid, 2, 6))
        Assert.Equal(" PTT", grid.TextMatrix(6, 2))
        Assert.Equal(Color.Red, grid.ForeColorMatrix(6, 5))
        Assert.Equal({"CPALL CP All", "AOT Airports of Thailand", "ADVANC Advanced Info Service", "KBANK Kasikornbank", "PTT PTT"}, Me.TopFive(widget))

        ' Group items are indented by five spaces in the combo, so the chosen text has to include
        ' them.
        widget.cmdPriodType.SelectedItem = "12M"
        widget.cmdSelectGroupType.SelectedItem = "     ENERG"
        Me.Go(main, widget)
        Assert.Equal({" 1", " PTT", "8,200.10", "20,800.60", "153.66", "2023-12-31"}, Row(grid, 2, 6))
        ' Rows counts the header row, so 2 means one ranked symbol.
        Assert.Equal(2, grid.Rows)
        Assert.Equal("Last(12M)", grid.TextMatrix(1, 4))
        Assert.Equal({"PTT PTT"}, Me.TopFive(widget))
        ' The stored indices follow the chosen items: type 0, period 3 (12M in 3M, 6M, 9M, 12M)
        ' and group 10.
        Assert.Equal({0, 3, 10}, {widget.IndexCmd, widget.IndexPriod, widget.IndexSelectGroup})
        ' Drawing the infographic into a bitmap runs its paint code, after which the highlighted
        ' ranking row is 1.
        Using picture As New Bitmap(widget.PictureBoxRanking.Width, widget.PictureBoxRanking.Height)
            widget.PictureBoxRanking.DrawToBitmap(picture, New Rectangle(Point.Empty, picture.Size))
        End Using
        Assert.Equal(1, widget.RowRanking)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AnotherRankingTypeRefillsItsPeriods()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        Assert.Equal({"3M", "6M", "9M", "12M"}, widget.cmdPriodType.Items.Cast(Of String)().ToArray())
        ' The last period is chosen before the type changes, to show that the choice is not
        ' carried over.
        widget.cmdPriodType.SelectedIndex = 3
        widget.cmbRankingType.SelectedIndex = 1
        ' The EPS type refills the periods with its own two and selects the first of them.
        Assert.Equal({"6M", "12M"}, widget.cmdPriodType.Items.Cast(Of String)().ToArray())
        Assert.Equal("6M", widget.cmdPriodType.SelectedItem)
        Me.Go(main, widget)
        Assert.Equal({" 1", " CPALL", "0.46", "0.62", "36.40", "2023-12-31"}, Row(widget.oGridList, 2, 6))
        Assert.Equal("Prev(6M)", widget.oGridList.TextMatrix(1, 3))
    End Sub

    <Fact>
    Public Sub OnOffShowsOrHidesTheInfographic()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        Assert.Equal("On", widget.ToolStripButton1.Text)
        Assert.False(widget.SplitContainer1.Panel1Collapsed)
        Assert.True(widget.ToolStripButton3.Enabled)
        ' ToolStripButton1 switches between On and Off; Off collapses the infographic panel and
        ' disables the share button ToolStripButton3, and OnOffSymbol holds the state as the text
        ' "True" or "False".
        widget.ToolStripButton1.PerformClick()
        Assert.Equal("Off", widget.ToolStripButton1.Text)
        Assert.True(widget.SplitContainer1.Panel1Collapsed)
        Assert.False(widget.ToolStripButton3.Enabled)
        Assert.Equal("False", widget.OnOffSymbol)
        widget.ToolStripButton1.PerformClick()
        Assert.Equal("On", widget.ToolStripButton1.Text)
        Assert.False(widget.SplitContainer1.Panel1Collapsed)
        Assert.Equal("True", widget.OnOffSymbol)
    End Sub

    <Fact>
    Public Sub ShareHandsThePictureToTheMainApp()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        Dim image As String = Nothing
        ' ShareFB passes a text and the picture as a Base64 string.
        AddHandler widget.ShareFB, Sub(text, img) image = img
        widget.ToolStripButton3.PerformClick()
        ' The string must decode as Base64, and its first four bytes must equal the fixed values
        ' given.
        Assert.Equal({&H89, &H50, &H4E, &H47}, Convert.FromBase64String(image).Take(4).Select(Function(b) CInt(b)).ToArray())
        Assert.True(Logged(main, "Fundamental Ranking ShareFB: Feature Fundamental Ranking"))
    End Sub

    ''' <summary>A group without figures comes back as WS_ERROR: the table shows "No Data" and the infographic nothing.</summary>
    <Fact>
    Public Sub AGroupWithoutDataShowsNoData()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        widget.cmdSelectGroupType.SelectedItem = "     mai"
        Me.Go(main, widget)
        ' "No Data" takes the first data row, so the grid still has two rows, and the top five
        ' list is empty.
        Assert.Equal("No Data", widget.oGridList.TextMatrix(2, 1))
        Assert.Equal(2, widget.oGridList.Rows)
        Assert.Empty(Me.TopFive(widget))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' The group list: headings and indented names, a name listed once with its first id, a malformed entry ending the
    ''' list (logged); a chosen name is sent as its id.
    ''' </summary>
    <Fact>
    Public Sub ParamGroupListsNamesAndSendsTheirIds()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, PERMISSION)
        ' Headings are split on "|" and their entries on ";", each entry being "id,name";
        ' "mai,SET" repeats the name SET and is not listed again, and "ENERG" has no comma, so
        ' reading its name fails, the error is logged and neither it nor the Index heading is
        ' listed.
        widget.ParamGroup = "Market#SET,SET;mai,SET|Sector#BANK,Banking;ENERG|Index#SET50,SET50"
        Assert.Equal({"-------- Market --------", "     SET", "-------- Sector --------", "     Banking"},
                     widget.cmdSelectGroupType.Items.Cast(Of String)().ToArray())
        Assert.True(Logged(main, "Index was outside the bounds of the array"))
        widget.cmdSelectGroupType.SelectedItem = "     Banking"
        ' The chosen "Banking" is sent as its id BANK, which gives a single ranked row.
        Me.Go(main, widget)
        Assert.Equal(" KBANK", widget.oGridList.TextMatrix(2, 2))
        Assert.Equal(2, widget.oGridList.Rows)
    End Sub

    ''' <summary>
    ''' Without ranking types nothing is offered and nothing asked for; a malformed entry ends the list and leaves
    ''' nothing chosen, so Go asks for nothing either.
    ''' </summary>
    <Fact>
    Public Sub WithoutAWellFormedPermissionNoRankingIsOffered()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamantalRanking = Me.NewPage(main, "", False)
        ' With an empty setting no request is made, so Pump, given 1000, returns False because the
        ' finished flag never comes on.
        Assert.False(TestMarket.Pump(Function() widget.wsIsLoadFinished, 1000))
        Assert.Equal(0, widget.cmbRankingType.Items.Count)
        ' Only the header row is left.
        Assert.Equal(1, widget.oGridList.Rows)

        ' The entry "EPS" has no "#" part and ends the list, so only Net Profit is offered and
        ' nothing is selected.
        widget = Me.NewPage(main, "NP,Net Profit#3M,6M|EPS", False)
        Assert.Equal({"Net Profit"}, widget.cmbRankingType.Items.Cast(Of clsRankingType)().Select(Function(t) t.Name).ToArray())
        Assert.Equal(-1, widget.cmbRankingType.SelectedIndex)
        ' Go with no type selected sends nothing, so the finished flag stays off and the grid
        ' keeps only its header.
        widget.ToolStripButton2.PerformClick()
        Assert.False(TestMarket.Pump(Function() widget.wsIsLoadFinished, 1000))
        Assert.Equal(1, widget.oGridList.Rows)
    End Sub
End Class
