Imports prjMainApp

''' <summary>
''' The choices the widgets hand to the main app to keep (ItemChange), given back to them on the next start.
''' </summary>
Public Class SavedChoicesTests
    <Fact>
    Public Sub ChoicesComeBackOnTheNextStart()
        Dim main As frmMain = TestMarket.NewMain()
        Assert.NotEqual(IntPtr.Zero, main.Handle)
        Dim nvdr As prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking = main.AddPercentNvdrTradeValueRankingPage()
        Dim ranking As FundamantalRanking.ucFundamantalRanking = main.AddFundamentalRankingPage()
        Dim status As prjFundamentalStatus.ucFundamentalStatus = main.AddFundamentalStatusPage()
        Dim score As F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis = main.AddFScoreGScorePage()
        Dim impact As prjImpactBySector.wcImpactBySector = main.AddImpactBySectorPage()
        Dim idle As Func(Of Boolean) = Function() nvdr.btnGo.Enabled AndAlso Not Part(Of Boolean)(nvdr, "bGetWS") AndAlso ranking.ToolStrip1.Enabled AndAlso
                       Not Part(Of Boolean)(ranking, "bGetWS") AndAlso status.ComboBoxAutoComplete.Enabled AndAlso Part(Of ToolStrip)(score, "ToolStrip1").Enabled AndAlso
                       Part(Of Boolean)(impact, "FlagGetWS")
        Assert.True(TestMarket.Pump(idle))

        nvdr.ToolStripComboBox1.SelectedItem = "mai"
        nvdr.btnGo.PerformClick()
        ranking.cmbRankingType.SelectedIndex = 1
        ranking.cmdPriodType.SelectedItem = "12M"
        ranking.ToolStripButton2.PerformClick()
        Enter(status.ComboBoxAutoComplete, "kbank")
        Enter(score.ComboBox.ComboBox, "kbank")
        ' 008's refresh options are hidden at its default Permission; their values only pass through the main app.
        Part(Of ComboBox)(impact, "cmbTime").SelectedIndex = 0
        Assert.True(TestMarket.Pump(Function() idle() AndAlso status.lblLast.Text = "120.00" AndAlso score.oGridList.Rows > 0))

        ' The next start of the main app.
        main = New frmMain With {.ServiceUrl = TestMarket.ServiceUrl, .FeedUrl = ""}
        main.LoadLists()
        Assert.NotEqual(IntPtr.Zero, main.Handle)
        nvdr = main.AddPercentNvdrTradeValueRankingPage()
        ranking = main.AddFundamentalRankingPage()
        status = main.AddFundamentalStatusPage()
        score = main.AddFScoreGScorePage()
        impact = main.AddImpactBySectorPage()
        Assert.True(TestMarket.Pump(Function() idle() AndAlso status.lblLast.Text = "120.00" AndAlso score.oGridList.Rows > 0))
        Assert.Equal({"mai", "EPS", "12M", "KBANK", "KBANK"}, {nvdr.ToolStripComboBox1.Text, ranking.cmbRankingType.Text, ranking.cmdPriodType.Text,
                     status.SymbolList, score.ComboBox.Text})
        Assert.Equal({"SPA", "AU", "BE8"}, Enumerable.Range(2, 3).Select(Function(r) nvdr.oGridList.TextMatrix(r, 2)).ToArray())
        Assert.Equal({"False", "15"}, {CStr(impact.AutoRefresh), impact.RefreshTime})
    End Sub
End Class
