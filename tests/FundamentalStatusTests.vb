Imports System.Drawing
Imports prjMainApp
Imports prjFundamentalStatus
Imports TorneRel.Libraries.StockGridView

Public Class FundamentalStatusTests
    ''' <summary>The Fundamental Status page of a new main app, its values and markets loaded.</summary>
    Private Function NewPage(ByRef main As frmMain, Optional ByVal server As MarketService.MarketServer = Nothing) As ucFundamentalStatus
        main = TestMarket.NewMain()
        ' When a server is given, its Url replaces the app's service address before the page is
        ' added.
        If server IsNot Nothing Then main.ServiceUrl = server.Url
        ' The widget hands its replies to the UI thread with Invoke, which needs the window of the main form, as in the
        ' running program; its handle is made without showing it (which would load every page).
        Assert.NotEqual(IntPtr.Zero, main.Handle)
        Dim widget As ucFundamentalStatus = main.AddFundamentalStatusPage()
        ' The page counts as loaded when the market combo has items and is enabled again.
        Assert.True(TestMarket.Pump(Function() widget.ComboBoxMarketStatus.Items.Count > 0 AndAlso widget.ComboBoxMarketStatus.Enabled))
        Return widget
    End Function

    Private Function Status(ByVal widget As ucFundamentalStatus, ByVal valueId As String) As clsCollectionStatus
        ' Controls and grades for each value are kept in the private dictionary
        ' dicCollectionStatus, keyed by the value id as a string.
        Return Part(Of Dictionary(Of String, clsCollectionStatus))(widget, "dicCollectionStatus")(valueId)
    End Function

    ''' <summary>Types the symbol, presses Enter and waits until its reply has been shown.</summary>
    Private Sub LoadSymbol(ByVal main As frmMain, ByVal widget As ucFundamentalStatus, ByVal symbol As String)
        Enter(widget.ComboBoxAutoComplete, symbol)
        ' The wait ends when the company profile label is filled and the symbol combo is enabled
        ' again; if it does not end, the message is the log joined by " / ".
        Assert.True(TestMarket.Pump(Function() widget.lblCompanyInfo.Text.Trim() <> "" AndAlso widget.ComboBoxAutoComplete.Enabled),
                    String.Join(" / ", main.lstLog.Items.Cast(Of String)()))
    End Sub

    ''' <summary>A 29-field LE line of the feed.</summary>
    Private Function LE(ByVal symbol As String, ByVal last As String, ByVal ceiling As String, ByVal floor As String) As String
        ' f(28) declares 29 slots, indexes 0 to 28; every field is "0" except the symbol (0), last
        ' (1), ceiling (26), floor (27) and an empty last field.
        Dim f(28) As String
        For i As Integer = 0 To 28
            f(i) = "0"
        Next
        f(0) = symbol : f(1) = last : f(26) = ceiling : f(27) = floor : f(28) = ""
        Return "LE," & String.Join(";", f)
    End Function

    <Fact>
    Public Sub SymbolAndEnterShowsQuoteGradesAndDecodedProfile()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "kbank")

        ' Quote labels show two decimals.
        Assert.Equal("120.00", widget.lblLast.Text)
        Assert.Equal("6.69", widget.lblPE.Text)
        Assert.Equal("2.32", widget.lblPBV.Text)
        Assert.Equal("4.50", widget.lblDPS.Text)
        Assert.Equal(Color.Red, widget.lblLast.ForeColor)
        Assert.Equal("34.66", Me.Status(widget, "3").ControlsStatus.lblValue.Text)
        Assert.Equal("A+", Me.Status(widget, "3").ValueStatus.Grade)
        ' The level reads rank over count: second of 25 for value id 3.
        Assert.Equal("2/25", Me.Status(widget, "3").ControlsStatus.lblLevel.Text)
        Assert.NotNull(Me.Status(widget, "3").ControlsStatus.GagueBar.BackgroundImage)
        Assert.Equal("D", Me.Status(widget, "5").ValueStatus.Grade)
        ' The profile's escaped ":" and "," come back through Decode.
        Assert.Equal("Commercial bank: retail, SME and corporate banking, digital payments and asset management", widget.lblCompanyInfo.Text.Trim())
        Assert.Equal("Kasikornbank", widget.lblCompanyName.Text)
    End Sub

    <Fact>
    Public Sub CompareWithAnotherMarketRegrades()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "KBANK")
        ' Choosing another market asks for new grades; the wait ends when value 3's level reads
        ' "1/20" and the combo is enabled again.
        widget.ComboBoxMarketStatus.SelectedItem = "SET50"
        Assert.True(TestMarket.Pump(Function() Me.Status(widget, "3").ControlsStatus.lblLevel.Text = "1/20" AndAlso widget.ComboBoxMarketStatus.Enabled))
        ' MarketStatus holds the chosen market's id, 95 here, rather than its name.
        Assert.Equal("95", widget.MarketStatus)
        Assert.Equal("B+", Me.Status(widget, "6").ValueStatus.Grade)
    End Sub

    <Fact>
    Public Sub MarketNamesWithSpacesAroundThemAreListedAndChosenTrimmed()
        Dim server As MarketService.MarketServer = TestMarket.StartServer()
        ' The server's first index gets spaces around a lower-case symbol; the page still shows
        ' "SET" and keeps the id "1".
        server.Market.Indices(0).Symbol = " set "
        Try
            Dim main As frmMain = Nothing
            Dim widget As ucFundamentalStatus = Me.NewPage(main, server)
            Assert.Equal({"SET", "1"}, {widget.ComboBoxMarketStatus.Text, widget.MarketStatus})
            Assert.Empty(main.lstLog.Items.Cast(Of String)())
        Finally
            ' The server is stopped in Finally so a failed assertion does not leave it running.
            server.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub BgColorSetAfterLoadColoursTheControl()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        ' Set after loading, the colour goes straight to BackColor.
        widget.BgColor = Color.Navy
        Assert.Equal(Color.Navy, widget.BackColor)
    End Sub

    <Fact>
    Public Sub MarketListFollowsTheSymbolsMarket()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "PTT")
        Dim markets As List(Of String) = widget.ComboBoxMarketStatus.Items.Cast(Of String)().ToList()
        Assert.Contains("SET50", markets)
        ' Markets follow the symbol: this list has SET50 but not MAI, while the next symbol's list
        ' is MAI alone, and its value 1 level ends in "/7".
        Assert.DoesNotContain("MAI", markets)

        Me.LoadSymbol(main, widget, "AU")
        Assert.True(TestMarket.Pump(Function() Me.Status(widget, "1").ControlsStatus.lblLevel.Text.EndsWith("/7")))
        Assert.Equal(New String() {"MAI"}, widget.ComboBoxMarketStatus.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub DoubleClickOnLevelOpensRankingWithTheSymbolHighlighted()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "KBANK")
        ' The double click is raised on the level label of value id 3, whose level was 2/25.
        Raise(Me.Status(widget, "3").ControlsStatus.lblLevel, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))

        Dim ranking As frmRanking = Part(Of frmRanking)(widget, "oFrmRanking")
        Dim grid As StockGridList = Part(Of StockGridList)(ranking, "oGridDetail")
        ' The ranking form is the private oFrmRanking; waiting for row 26 fits 25 ranked rows
        ' below the header.
        Assert.True(TestMarket.Pump(Function() grid.TextMatrix(26, 2) <> ""))
        Assert.Equal("Fundamental Status Ranking :: ROE (%)", ranking.Text)
        ' Row 2 is rank 1; row 3 holds rank "2." with the loaded symbol and its value 34.66,
        ' matching the level 2/25, and only that row's symbol cell is DimGray.
        Assert.Equal(" TU", grid.TextMatrix(2, 2))
        Assert.Equal("2.", grid.TextMatrix(3, 1))
        Assert.Equal(" KBANK", grid.TextMatrix(3, 2))
        Assert.Equal("34.66", grid.TextMatrix(3, 3))
        Assert.Equal(Color.DimGray, grid.BackColorMatrix(3, 2))
        Assert.NotEqual(Color.DimGray, grid.BackColorMatrix(2, 2))
        ranking.Close()
        ' Close by the user only hides the form, so it is not visible afterwards.
        Assert.False(ranking.Visible)
        ' Only the user's close hides it: the app's exit is not held up.
        Dim closing As New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)
        GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ranking, {closing})
        Assert.False(closing.Cancel)
    End Sub

    <Fact>
    Public Sub LeLinesRecomputeLastColourPeAndPbv()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "KBANK")

        ' An LE line for another symbol leaves the labels unchanged.
        widget.DataIn(Me.LE("PTT", "30.00", "43.00", "23.30"))
        Assert.Equal("120.00", widget.lblLast.Text)
        ' The new last price rescales both ratios: 120.00 / 6.69 gives about 17.94 per share, and
        ' 125.00 / 17.94 gives 6.97; 120.00 / 2.32 gives about 51.72, and 125.00 / 51.72 gives
        ' 2.42.
        widget.DataIn(Me.LE("KBANK", "125.00", "159.00", "85.75"))
        Assert.Equal("125.00", widget.lblLast.Text)
        Assert.Equal("6.97", widget.lblPE.Text)
        Assert.Equal("2.42", widget.lblPBV.Text)
        Assert.Equal(Color.Lime, widget.lblLast.ForeColor)
        ' A last price of 159.00, equal to the ceiling field, turns the label Cyan.
        widget.DataIn(Me.LE("KBANK", "159.00", "159.00", "85.75"))
        Assert.Equal(Color.Cyan, widget.lblLast.ForeColor)
    End Sub

    <Fact>
    Public Sub EmptyEnterClears()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        Me.LoadSymbol(main, widget, "KBANK")
        ' Enter with empty text resets the page: last 0.00, profile N/A, an empty name and level,
        ' and no symbol.
        Enter(widget.ComboBoxAutoComplete, "")
        Assert.Equal("0.00", widget.lblLast.Text)
        Assert.Equal("N/A", widget.lblCompanyInfo.Text.Trim())
        Assert.Equal("", widget.lblCompanyName.Text)
        Assert.Equal("", Me.Status(widget, "3").ControlsStatus.lblLevel.Text)
        Assert.Equal("", widget.SymbolList)
    End Sub

    <Fact>
    Public Sub DoubleClickOnGScoreOpensTheScorePageOnTheSymbolsGScore()
        Dim main As frmMain = Nothing
        Dim widget As ucFundamentalStatus = Me.NewPage(main)
        ' The score page is added and loaded first so that the double click can switch to it.
        Dim score As F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis = main.AddFScoreGScorePage()
        Dim loaded As Func(Of Boolean) = Function() Part(Of ToolStrip)(score, "ToolStrip1").Enabled
        Assert.True(TestMarket.Pump(loaded))
        Me.LoadSymbol(main, widget, "KBANK")

        ' The double click is raised on the value label of value id 2.
        Raise(Me.Status(widget, "2").ControlsStatus.lblValue, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        ' The main app's selected tab becomes the one that holds the score page.
        Assert.Same(score.Parent, main.tcWidgets.SelectedTab)
        Assert.True(TestMarket.Pump(Function() score.oGridList.Rows > 0 AndAlso loaded()))
        ' The score page receives the symbol and type "13", with "G-Score" in header cell (0,0).
        Assert.Equal({"KBANK", "13", "G-Score"}, {score.SymbolList, score.TypeList, score.oGridList.TextMatrix(0, 0)})
        ' Row index Rows is read as the last row, and it starts with the total.
        Assert.StartsWith("Total G-Score", score.oGridList.TextMatrix(score.oGridList.Rows, 0))
    End Sub
End Class
