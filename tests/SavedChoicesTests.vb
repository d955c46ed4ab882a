Imports prjMainApp

''' <summary>
''' The choices the widgets hand to the main app to keep (ItemChange), given back to them on the next start.
''' </summary>
Public Class SavedChoicesTests
    <Fact>
    Public Sub ChoicesComeBackOnTheNextStart()
        Dim main As frmMain = TestMarket.NewMain()
        ' Reading Handle creates the form's window before any page is added.
        Assert.NotEqual(IntPtr.Zero, main.Handle)
        Dim nvdr As prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking = main.AddPercentNvdrTradeValueRankingPage()
        Dim ranking As FundamantalRanking.ucFundamantalRanking = main.AddFundamentalRankingPage()
        Dim status As prjFundamentalStatus.ucFundamentalStatus = main.AddFundamentalStatusPage()
        Dim score As F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis = main.AddFScoreGScorePage()
        Dim impact As prjImpactBySector.wcImpactBySector = main.AddImpactBySectorPage()
        ' Idle means every page has finished loading. The two bGetWS flags must be False, but
        ' impact's FlagGetWS must be True.
        Dim idle As Func(Of Boolean) = Function() nvdr.btnGo.Enabled AndAlso Not Part(Of Boolean)(nvdr, "bGetWS") AndAlso ranking.ToolStrip1.Enabled AndAlso
                       Not Part(Of Boolean)(ranking, "bGetWS") AndAlso status.ComboBoxAutoComplete.Enabled AndAlso Part(Of ToolStrip)(score, "ToolStrip1").Enabled AndAlso
                       Part(Of Boolean)(impact, "FlagGetWS")
        Assert.True(TestMarket.Pump(idle))

        ' Each page gets one choice: mai for the NVDR ranking, ranking type 1 with the 12M period,
        ' KBANK typed in lower case on the two symbol pages, and the first refresh time for
        ' impact.
        nvdr.ToolStripComboBox1.SelectedItem = "mai"
        nvdr.btnGo.PerformClick()
        ranking.cmbRankingType.SelectedIndex = 1
        ranking.cmdPriodType.SelectedItem = "12M"
        ranking.ToolStripButton2.PerformClick()
        Enter(status.ComboBoxAutoComplete, "kbank")
        Enter(score.ComboBox.ComboBox, "kbank")
        ' 008's refresh options are hidden at its default Permission; their values only pass through the main app.
        Part(Of ComboBox)(impact, "cmbTime").SelectedIndex = 0
        ' The wait ends once KBANK's data has reached both symbol pages.
        Assert.True(TestMarket.Pump(Function() idle() AndAlso status.lblLast.Text = "120.00" AndAlso score.oGridList.Rows > 0))

        ' The next start of the main app.
        main = New frmMain With {.ServiceUrl = TestMarket.ServiceUrl, .FeedUrl = ""}
        ' LoadLists runs before the pages are added, so the pages start from the kept choices.
        main.LoadLists()
        Assert.NotEqual(IntPtr.Zero, main.Handle)
        nvdr = main.AddPercentNvdrTradeValueRankingPage()
        ranking = main.AddFundamentalRankingPage()
        status = main.AddFundamentalStatusPage()
        score = main.AddFScoreGScorePage()
        impact = main.AddImpactBySectorPage()
        Assert.True(TestMarket.Pump(Function() idle() AndAlso status.lblLast.Text = "120.00" AndAlso score.oGridList.Rows > 0))
        ' Ranking type index 1 comes back as "EPS", and the lower-case "kbank" comes back as
        ' "KBANK".
        Assert.Equal({"mai", "EPS", "12M", "KBANK", "KBANK"}, {nvdr.ToolStripComboBox1.Text, ranking.cmbRankingType.Text, ranking.cmdPriodType.Text,
                     status.SymbolList, score.ComboBox.Text})
        ' This is the mai ranking of the latest day, loaded from the kept choice without pressing
        ' Go.
        Assert.Equal({"SPA", "AU", "BE8"}, Enumerable.Range(2, 3).Select(Function(r) nvdr.oGridList.TextMatrix(r, 2)).ToArray())
        ' Refresh time index 0 comes back as "15", and AutoRefresh stays False.
        Assert.Equal({"False", "15"}, {CStr(impact.AutoRefresh), impact.RefreshTime})
    End Sub

    <Fact>
    Public Sub InfographicLeftOffStaysOffThroughTwoRestarts()
        Dim main As frmMain = TestMarket.NewMain()
        ' There are three starts. The first turns the infographic off, and the second and third
        ' must find the panel already collapsed and the button still reading "Off".
        For start As Integer = 1 To 3
            Assert.NotEqual(IntPtr.Zero, main.Handle)
            Dim ranking As FundamantalRanking.ucFundamantalRanking = main.AddFundamentalRankingPage()
            Assert.True(TestMarket.Pump(Function() ranking.ToolStrip1.Enabled AndAlso Not Part(Of Boolean)(ranking, "bGetWS")))
            Assert.Equal(start > 1, ranking.SplitContainer1.Panel1Collapsed)
            If start = 1 Then ranking.ToolStripButton1.PerformClick()
            Assert.Equal("Off", ranking.ToolStripButton1.Text)
            ' Each pass ends by starting the next main app, so the check at the top of the loop
            ' sees the restored choice.
            main = New frmMain With {.ServiceUrl = TestMarket.ServiceUrl, .FeedUrl = ""}
            main.LoadLists()
        Next
    End Sub

    <Fact>
    Public Sub ASaveKeepsTheSettingsThatWereNotChanged()
        Dim settings As prjMainApp.My.MySettings = prjMainApp.My.MySettings.Default
        Try
            ' A main app is started first, before the single setting is changed and saved.
            TestMarket.NewMain()
            settings.NvdrSymbolType = "mai"
            settings.Save()
            settings.Reload()
            ' Markets and SectorList come back from the reload even though only NvdrSymbolType was
            ' changed.
            Assert.Equal({"mai", "SET;mai", "AGRI;BANK;;ENERG;ICT"}, {settings.NvdrSymbolType, settings.Markets, settings.SectorList})
        Finally
            ' The file Mono's settings provider saved to goes, for the other tests.
            IO.File.Delete(CStr(GetType(System.Configuration.ApplicationSettingsBase).Assembly.GetType("System.Configuration.CustomizableFileSettingsProvider") _
                .GetProperty("UserLocalFullPath", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)))
            ' Reloading after the delete brings Default back to the values it has with no saved
            ' file.
            settings.Reload()
        End Try
    End Sub
End Class
