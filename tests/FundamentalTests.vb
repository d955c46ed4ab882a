Imports System.Reflection
Imports prjMainApp

Public Class FundamentalTests
    ''' <summary>The fundamental page of a new main app with PTT loaded by typing it and pressing Enter.</summary>
    Private Function LoadPtt(ByRef main As frmMain) As prjFundamental.wcFundamental
        ' main is passed ByRef so each test gets the new host app back and can read its log, while
        ' the function returns the page.
        main = TestMarket.NewMain()
        Dim widget As prjFundamental.wcFundamental = main.AddFundamentalPage()
        ' The grid is taken before the symbol is entered so the wait below can poll its cell (3,
        ' 2), which holds the first figure once the reply is handled.
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        ' The reply is handed to the UI thread through the widget's window, which a page on screen has.
        Dim handle As IntPtr = widget.Handle
        Enter(widget.ComboBox, "ptt")
        ' The wait needs both a filled cell and the combo box enabled again, so it ends only after
        ' the whole reply is handled; on timeout the host log is joined into the failure message.
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(3, 2) <> "" AndAlso widget.ComboBox.Enabled), String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
        Return widget
    End Function

    <Fact>
    Public Sub SymbolAndEnterFillsBothTablesTheGaugeAndTheHeadline()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim grid2 As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist2")

        ' Row 1 holds the headline and row 2 the period headers; rows 3 to 7 hold figures in
        ' columns 2 to 4.
        Assert.Equal("News[15/03/24 11:37] PTT plans 4-5 deals in Asia; logistics and coal in focus", grid.TextMatrix(1, 1))
        Assert.Equal("YEAR2023 Q4", grid.TextMatrix(2, 3))
        Assert.Equal(" 2022", grid.TextMatrix(2, 4))
        Assert.Equal({"20800.60", "112102.10", "92101.60"}, Enumerable.Range(2, 3).Select(Function(c) grid.TextMatrix(3, c)).ToArray())
        Assert.Equal("0.728", grid.TextMatrix(4, 2))
        Assert.Equal("1.20", grid.TextMatrix(5, 2))
        Assert.Equal("47.047", grid.TextMatrix(6, 2))
        ' 3.504 matches 1.20 from row 5 ÷ 34.25 × 100, 34.25 being the price that the live line in
        ' the later test carries after its 36.00.
        Assert.Equal({"3.504", "5.839", "5.839"}, Enumerable.Range(2, 3).Select(Function(c) grid.TextMatrix(7, c)).ToArray())
        Assert.Equal("2", grid2.TextMatrix(1, 3))
        Assert.Equal("1", grid2.TextMatrix(1, 5))
        Assert.Equal("11/03/24 00:00:00", grid2.TextMatrix(2, 2))
        Assert.Equal(159.0F, Part(Of Single)(widget, "x1"))
        Assert.Equal("Forecast2024", Part(Of Button)(widget, "btnForecast").Text)
        ' An empty host log shows that handling the reply raised no error.
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub SymbolSetWhileItsRequestIsOutIsIgnored()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim worker As ComponentModel.BackgroundWorker = Part(Of ComponentModel.BackgroundWorker)(widget, "BgWorker")
        ' The service answers only once the market is let go.
        Threading.Monitor.Enter(TestMarket.Server.Market)
        Try
            widget.SymbolList = "KBANK"
            ' Waiting until the worker is idle means CPALL below is set after the KBANK request
            ' has gone out but before its reply can come back, because the lock still holds the
            ' market.
            Assert.True(TestMarket.Pump(Function() Not worker.IsBusy))
            widget.SymbolList = "CPALL"
        Finally
            ' Released in Finally so the shared market is not left locked for other tests when an
            ' assertion above fails.
            Threading.Monitor.Exit(TestMarket.Server.Market)
        End Try
        ' Once the lock is released, the KBANK reply arrives and the combo box is enabled again.
        Assert.True(TestMarket.Pump(Function() widget.ComboBox.Enabled))
        ' Both the property and the box show KBANK, so setting CPALL while the reply was out had
        ' no effect.
        Assert.Equal({"KBANK", "KBANK"}, {widget.SymbolList, widget.ComboBox.Text})
    End Sub

    <Fact>
    Public Sub ForecastAndView246ButtonsOpenTheSymbolInThosePages()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        ' Both target pages are added before the buttons are clicked, so the host has pages to
        ' open the symbol in.
        Dim forecast As prjForecast.wcForecast = main.AddForecastPage()
        Dim form246 As prjForm246.wcForm246 = main.AddForm246Page()
        Dim forecastGrid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(forecast, "oGridlist")

        ' Raise calls the button's protected OnClick, as a real click would.
        Raise(Part(Of Button)(widget, "btnForecast"), "OnClick", EventArgs.Empty)
        Assert.Same(forecast.Parent, main.tcWidgets.SelectedTab)
        Assert.Equal("PTT", forecast.SymbolList)
        ' The forecast page makes its own request, and the wait ends when its grid row 5 is
        ' filled.
        Assert.True(TestMarket.Pump(Function() forecastGrid.TextMatrix(5, 2) = "Yuanta Securities"))

        Raise(Part(Of Button)(widget, "btnView246"), "OnClick", EventArgs.Empty)
        Assert.Same(form246.Parent, main.tcWidgets.SelectedTab)
        Assert.Equal("PTT", form246.SymbolList)
        Assert.True(TestMarket.Pump(Function() Part(Of TorneRel.Libraries.StockGridView.StockGridList)(form246, "oGridlist").TextMatrix(1, 1) = "2024-03-12"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnHeadlineRaisesDoubleClickColumn()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' Press builds mouse arguments over cell (1, 1), the headline, of the grid drawn on the
        ' picture box.
        Raise(widget.PictureBox, "OnMouseDoubleClick", Press(widget.PictureBox, grid, 1, 1))
        ' The id, date and letter come from the 2177801, 2024-03-15 11:37:00 and E fields of the
        ' startup reply, with the date rewritten as 2024/03/15.
        Assert.True(Logged(main, "Fundamental DoubleClickColumn: 2177801;2024/03/15;E"))
        ' One double-click raises both events.
        Assert.True(Logged(main, "Fundamental OpenWith: PTT"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnTheGaugeRaisesOpenFreeFloat()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)

        ' The left half of the gauge drawn below the grid.
        Dim e As New MouseEventArgs(MouseButtons.Left, 2, CInt(Part(Of Single)(widget, "x")) + 5, CInt(Part(Of Single)(widget, "y")) + 5, 0)
        Raise(widget.PictureBox, "OnMouseDoubleClick", e)
        Assert.True(Logged(main, "Fundamental OpenFreeFloat: PTT"))
    End Sub

    <Fact>
    Public Sub LiveLinesRecomputeRatiosWithAFlashAndReplaceTheHeadline()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' The live line's 36.00 recomputes rows 6 and 7: 1.20 ÷ 36.00 × 100 = 3.333, and 47.047 ×
        ' 36.00 ÷ 34.25 = 49.451.
        widget.DataIn("LE,PTT;36.00;27515;36.25;34.00;1500;15:49:28;1896;36;34.25;1.75;5.109;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;43.00;23.30;")
        Assert.Equal("49.451", grid.TextMatrix(6, 2))
        Assert.Equal("3.333", grid.TextMatrix(7, 2))
        ' Both timers are running after the values change.
        Assert.True(Part(Of Timer)(widget, "Timer1").Enabled)
        Assert.True(Part(Of Timer)(widget, "Timer2").Enabled)

        ' The title and time of the NH line become the headline, and its id, date and letter
        ' become NewID.
        widget.DataIn("NH,PTT#PTT signs LNG supply deal#15/03/24 15:20#2177830#0200#16;0;0;0;0#ENERG#E#F#16#0#Y")
        Assert.Equal("News[15/03/24 15:20] PTT signs LNG supply deal", grid.TextMatrix(1, 1))
        Assert.Equal("2177830;2024/03/15;E", widget.NewID)
        ' This line differs from the previous one in its sixth and eighth fields, and the headline
        ' keeps the earlier news.
        widget.DataIn("NH,PTT#PTT: board meeting notice#15/03/24 15:30#2177831#0200#200;0;0;0;0#ENERG#T#F#16#0#Y")
        Assert.Equal("News[15/03/24 15:20] PTT signs LNG supply deal", grid.TextMatrix(1, 1))
    End Sub

    <Fact>
    Public Sub UnknownSymbolClears()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' There is no Pump here, because the page is already cleared when Enter returns.
        Enter(widget.ComboBox, "zzz")
        Assert.Equal("", widget.SymbolList)
        Assert.Equal("", grid.TextMatrix(1, 1))
        Assert.Equal("", grid.TextMatrix(3, 2))
        ' The period header falls back to the current year, so this expectation follows the
        ' machine clock; unlike the loaded header, it has a space before the year.
        Assert.Equal("YEAR " & Now.Year, grid.TextMatrix(2, 3))
    End Sub

    <Fact>
    Public Sub LiveLineOfASymbolWithoutDividendShowsADash()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' SCB has no reported quarter, so its dividend and yield are "-".
        Enter(widget.ComboBox, "scb")
        ' The wait matches "-" because SCB's reply leaves no number in row 3.
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(3, 2) = "-" AndAlso widget.ComboBox.Enabled))
        ' Even with a live price, row 7 stays "-" because there is no dividend to divide.
        widget.DataIn("LE,SCB;109.50;500;111.50;106.50;1500;15:49:28;1896;109.5;108.50;1.00;0.922;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;141.00;76.00;")
        Assert.Equal("-", grid.TextMatrix(7, 2))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub DashAsLastUpdateClearsThePreviousOneAndTheHeadline()
        Dim main As frmMain = Nothing
        Dim widget As prjFundamental.wcFundamental = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim grid2 As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist2")

        ' TRUE has no reported quarter, recommendations, update date or news: figures show "-", the rest is blank.
        Enter(widget.ComboBox, "true")
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(3, 2) = "-" AndAlso widget.ComboBox.Enabled))
        Assert.Equal("", grid2.TextMatrix(1, 3))
        Assert.Equal("", grid2.TextMatrix(2, 2))
        Assert.Equal("", grid.TextMatrix(1, 1))
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub NonNumericFieldIsReportedAfterTheHeaders()
        ' No symbol is entered in this test; instead, a reply is fed straight into the non-public
        ' handler.
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As prjFundamental.wcFundamental = main.AddFundamentalPage()
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim completed As Boolean = False
        ' Records whether LoadComplete is still raised after the parse fails.
        AddHandler widget.LoadComplete, Sub(Symbol, TypeSymbol) completed = True

        ' The handler is found by reflection and invoked synchronously with a reply that holds n/a
        ' where a number is expected, so no Pump is needed.
        widget.GetType().GetMethod("SetValueReturnWebService", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(widget, New Object() {
            "PTT;SET;20800.60;112102.10;92101.60;n/a;3.925;3.225;1.20;2.00;2.00;47.047;8.726;10.620;0.035036;0.058394;0.058394;N;2;1;2024-03-11;;;;;2177801;x;105000.00;4;3;2024-03-15 11:37:00;E;48.97;16;2023"})
        ' The period header is still filled despite the bad field.
        Assert.Equal("YEAR2023 Q4", grid.TextMatrix(2, 3))
        ' Row 3 stays empty even though 20800.60 comes before n/a in the reply.
        Assert.Equal("", grid.TextMatrix(3, 2))
        ' The error reaches the log under the failing method's name.
        Assert.True(Logged(main, "Sub SetValueReturnWebService"))
        Assert.True(completed)
    End Sub
End Class
