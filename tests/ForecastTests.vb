Imports System.Drawing
Imports prjMainApp

Public Class ForecastTests
    ''' <summary>The forecast page of a new main app with PTT loaded by typing it and pressing Enter.</summary>
    Private Function LoadPtt(ByRef main As frmMain) As prjForecast.wcForecast
        ' main is ByRef so each test gets the new app back for its log checks, while the function
        ' returns the page itself.
        main = TestMarket.NewMain()
        Dim widget As prjForecast.wcForecast = main.AddForecastPage()
        ' oGridlist is a private part of the page, reached by name; row 5 holds the broker names,
        ' one per column from column 2.
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Enter(widget.ComboBox, "ptt")
        ' Loading counts as finished only when the first broker cell is filled and the combo is
        ' enabled again; if it never finishes, the assertion message is the app's log lines joined
        ' with " / ".
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(5, 2) <> "" AndAlso widget.ComboBox.Enabled), String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
        Return widget
    End Function

    ''' <summary>
    ''' The headline sits in cell (1,1) as "News[date time] text"; row 5 lists five brokers in
    ''' columns 2 to 6, and rows 6 to 8 give the first broker's recommendation, target price and
    ''' date; the second grid has three figures on row 2 and one more on each of rows 3 to 5.
    ''' </summary>
    <Fact>
    Public Sub SymbolAndEnterShowsHeadlineBrokersAndProjections()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim grid2 As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist2")

        ' The newest headline, 14:05, is in category 200, which the host's setting excludes.
        Assert.Equal("News[15/03/24 11:37] PTT plans 4-5 deals in Asia; logistics and coal in focus", grid.TextMatrix(1, 1))
        Assert.Equal({"Yuanta Securities", "Kasikorn Securities", "Bualuang Securities", "Phatra Securities", "Krungsri Securities"},
                     Enumerable.Range(2, 5).Select(Function(c) grid.TextMatrix(5, c)).ToArray())
        Assert.Equal("S", grid.TextMatrix(6, 2))
        Assert.Equal("33.00", grid.TextMatrix(7, 2))
        Assert.Equal("11/03/24", grid.TextMatrix(8, 2))
        Assert.Equal({"105000.00", "112000.00", "118500.00"}, Enumerable.Range(2, 3).Select(Function(c) grid2.TextMatrix(2, c)).ToArray())
        Assert.Equal("3.676", grid2.TextMatrix(3, 2))
        Assert.Equal("2.00", grid2.TextMatrix(4, 2))
        Assert.Equal("9.317", grid2.TextMatrix(5, 2))
        ' An empty log means the load logged no error.
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    ''' <summary>
    ''' Brokers are shown five to a page.
    ''' </summary>
    <Fact>
    Public Sub NextAndPreviousPageThroughBrokersColouredByRecommendation()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim btNext As Button = Part(Of Button)(widget, "BtNext")
        Dim btPrevious As Button = Part(Of Button)(widget, "BtPrevious")
        ' Colours are read through a function so each call sees the grid after the latest click;
        ' row 6 carries each broker's recommendation colour.
        Dim colours = Function() Enumerable.Range(2, 5).Select(Function(c) grid.ForeColorMatrix(6, c)).ToArray()
        ' On the first page only Next is enabled.
        Assert.True(btNext.Enabled)
        Assert.False(btPrevious.Enabled)
        Assert.Equal({Color.Red, Color.Lime, Color.Yellow, Color.Lime, Color.Yellow}, colours())

        Raise(btNext, "OnClick", EventArgs.Empty)
        ' The second page holds four brokers, so column 6 is blank and only four colours are
        ' compared; Next is disabled because no page follows.
        Assert.Equal({"Maybank Securities", "CGS International", "Thanachart Securities", "Finansia Syrus", ""},
                     Enumerable.Range(2, 5).Select(Function(c) grid.TextMatrix(5, c)).ToArray())
        Assert.Equal({Color.LightGreen, Color.White, Color.Red, Color.OrangeRed}, colours().Take(4).ToArray())
        Assert.False(btNext.Enabled)
        Assert.True(btPrevious.Enabled)

        ' Previous goes back to the first page and enables Next again.
        Raise(btPrevious, "OnClick", EventArgs.Empty)
        Assert.Equal("Yuanta Securities", grid.TextMatrix(5, 2))
        Assert.True(btNext.Enabled)
    End Sub

    <Fact>
    Public Sub ClickOnBrokerOrRecommendationShowsTheDetail()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim label As Label = Part(Of Label)(widget, "Label1")
        Dim timer As Timer = Part(Of Timer)(widget, "Timer1")

        ' Press clicks the picture box over a grid cell; column 3 of row 5 is the second broker,
        ' whose short form "KS" shows in the label in that broker's recommendation colour, Lime,
        ' and the timer is started.
        Press(widget.PictureBox, grid, 5, 3)
        Assert.Equal("KS", label.Text)
        Assert.Equal(Color.Lime, label.ForeColor)
        Assert.True(timer.Enabled)
        ' Row 6 column 2 is the first broker's recommendation, shown in the label in the same Red
        ' that the paging test reads for it.
        Press(widget.PictureBox, grid, 6, 2)
        Assert.Equal("ขาย", label.Text)
        Assert.Equal(Color.Red, label.ForeColor)
        ' A right press on a broker name makes the host log an OpenWith request for the symbol.
        Press(widget.PictureBox, grid, 5, 2, MouseButtons.Right)
        Assert.True(Logged(main, "Forecast OpenWith: PTT"))
    End Sub

    <Fact>
    Public Sub DoubleClickOnHeadlineRaisesDoubleClickColumn()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' Press returns the mouse arguments it used, so the double click is raised at the same
        ' headline cell (1,1).
        Raise(widget.PictureBox, "OnMouseDoubleClick", Press(widget.PictureBox, grid, 1, 1))
        ' The logged value joins the headline's id, its date as yyyy/MM/dd and a one-letter code
        ' with ";".
        Assert.True(Logged(main, "Forecast DoubleClickColumn: 2177801;2024/03/15;E"))
    End Sub

    <Fact>
    Public Sub LiveLinesRecomputePriceEarningsAndReplaceTheHeadline()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim grid2 As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist2")

        ' Only the second grid's row 5 changes: the new last price 36.00 divided by row 3's 3.676
        ' gives 9.793, and the other two columns are expected to change in the same way.
        widget.DataIn("LE,PTT;36.00;27515;36.25;34.00;1500;15:49:28;1896;36;34.25;1.75;5.109;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;43.00;23.30;")
        Assert.Equal({"9.793", "9.181", "8.677"}, Enumerable.Range(2, 3).Select(Function(c) grid2.TextMatrix(5, c)).ToArray())
        ' The update starts Timer2.
        Assert.True(Part(Of Timer)(widget, "Timer2").Enabled)
        ' A line for another symbol leaves this page's figures as they were.
        widget.DataIn("LE,KBANK;99.00;27515;36.25;34.00;1500;15:49:28;1896;36;34.25;1.75;5.109;.031;1802;25.11;109576;0;7849.2;S;13126;13889;908;953;;100;S;43.00;23.30;")
        Assert.Equal("9.793", grid2.TextMatrix(5, 2))

        ' The headline line is split on "#": the text, the time "15/03/24 15:20", the id 2177830
        ' and the code E in the eighth field give both the headline and NewID
        ' "2177830;2024/03/15;E".
        widget.DataIn("NH,PTT#PTT signs LNG supply deal#15/03/24 15:20#2177830#0200#16;0;0;0;0#ENERG#E#F#16#0#Y")
        Assert.Equal("News[15/03/24 15:20] PTT signs LNG supply deal", grid.TextMatrix(1, 1))
        Assert.Equal("2177830;2024/03/15;E", widget.NewID)
        ' This line's category field begins with 200, so the shown headline stays that of the
        ' previous line.
        widget.DataIn("NH,PTT#PTT: board meeting notice#15/03/24 15:30#2177831#0200#200;0;0;0;0#ENERG#T#F#16#0#Y")
        Assert.Equal("News[15/03/24 15:20] PTT signs LNG supply deal", grid.TextMatrix(1, 1))
    End Sub

    <Fact>
    Public Sub SymbolSetWhileOneLoadsIsLoadedWhenThatEnds()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' The second symbol is set while the first one is still loading.
        widget.SymbolList = "CPALL"
        widget.SymbolList = "KBANK"
        ' The wait ends only when the grid shows brokers for the last symbol set, the first
        ' symbol's reply having been replaced.
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(5, 4) = "Kasikorn Securities" AndAlso widget.ComboBox.Enabled))
        Assert.Equal({"Maybank Securities", "Bualuang Securities"}, {grid.TextMatrix(5, 2), grid.TextMatrix(5, 3)})
    End Sub

    <Fact>
    Public Sub UnknownSymbolIsRefusedAndAnErrorReplyIsLogged()
        Dim main As frmMain = Nothing
        Dim widget As prjForecast.wcForecast = Me.LoadPtt(main)
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")

        ' A symbol missing from the combo's autocomplete source is refused before any request: the
        ' combo shows "Enter" again and the grid is left empty.
        Enter(widget.ComboBox, "zzz")
        Assert.Equal("", widget.SymbolList)
        Assert.Equal("Enter", widget.ComboBox.Text)
        Assert.Equal("", grid.TextMatrix(5, 2))

        ' A symbol the combo knows and the service does not: the error reply is reported and input comes back.
        widget.ComboBox.AutoCompleteCustomSource.Add("ZZZ")
        Enter(widget.ComboBox, "zzz")
        Assert.True(TestMarket.Pump(Function() Logged(main, "WebServices_ReturnValueCompleted") AndAlso widget.ComboBox.Enabled))
        ' The added entry is taken out of the autocomplete source once the check is done.
        widget.ComboBox.AutoCompleteCustomSource.Remove("ZZZ")
    End Sub

    <Fact>
    Public Sub SymbolWithoutForecastsShowsEmptyGrids()
        ' LoadPtt is not used here, because for this symbol only the second grid gets filled and
        ' the wait watches that grid.
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As prjForecast.wcForecast = main.AddForecastPage()
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        Dim grid2 As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist2")

        Enter(widget.ComboBox, "aot")
        Assert.True(TestMarket.Pump(Function() grid2.TextMatrix(2, 2) <> "" AndAlso widget.ComboBox.Enabled))
        Assert.Equal("", grid.TextMatrix(1, 1))
        Assert.Equal("", grid.TextMatrix(5, 2))
        ' For this symbol the second grid shows "-" in row 5, column 4.
        Assert.Equal("-", grid2.TextMatrix(5, 4))
        ' With no brokers there is no further page, so Next stays disabled.
        Assert.False(Part(Of Button)(widget, "BtNext").Enabled)
        Assert.Empty(main.lstLog.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub PageShowsTheWaitCursorWhileItsRequestIsOutAlsoWhenItFails()
        Dim main As frmMain = TestMarket.NewMain()
        Dim widget As prjForecast.wcForecast = main.AddForecastPage()
        Dim grid As clsGridList.clsGridList = Part(Of clsGridList.clsGridList)(widget, "oGridlist")
        ' The service stopped: the failed request clears the wait cursor as well.
        widget.Url = "http://127.0.0.1:9/Service.asmx"
        Enter(widget.ComboBox, "aot")
        ' The wait cursor is on straight after Enter, before any reply, and Pump then waits for
        ' the failure to clear it.
        Assert.True(widget.UseWaitCursor)
        Assert.True(TestMarket.Pump(Function() Not widget.UseWaitCursor))
        Assert.True(Logged(main, "WebServices_ReturnValueCompleted"))

        ' Setting Url back to the app's service lets the same page load normally after the
        ' failure.
        widget.Url = main.ServiceUrl
        Enter(widget.ComboBox, "ptt")
        Assert.True(widget.UseWaitCursor)
        Assert.True(TestMarket.Pump(Function() Not widget.UseWaitCursor))
        Assert.Equal("Yuanta Securities", grid.TextMatrix(5, 2))
    End Sub
End Class
