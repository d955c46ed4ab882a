Imports prjMainApp
Imports TorneRel.Libraries.StockGridView

''' <summary>
''' The whole program as its start runs it: the main form shown on a market service of its own, with its feed.
''' </summary>
Public Class ProgramTests
    <Fact>
    Public Sub StartedProgramLoadsBothIndexPagesAndItsFeedMovesThem()
        ' A market of its own: the feed moves its prices, while the other tests read the shared market unmoved.
        Dim moving As MarketService.MarketServer = TestMarket.StartServer()
        prjMainApp.My.MySettings.Default.SectorList = "AGRI;BANK;;ENERG;ICT"
        Dim main As New frmMain With {.ServiceUrl = moving.Url, .FeedUrl = moving.FeedUrl}
        Try
            main.Show()
            Dim pages As List(Of Control) = main.tcWidgets.TabPages.Cast(Of TabPage)().Select(Function(p) p.Controls(0)).ToList()
            Dim sectors As StockGridList = pages.OfType(Of prjSectorIndex.wcSectorIndex)().Single().oGridList
            Dim industries As StockGridList = Part(Of StockGridList)(pages.OfType(Of prjIndustryIndex.wcIndustryIndex)().Single(), "oGridlistSET")
            Assert.True(TestMarket.Pump(Function() sectors.TextMatrix(6, 1) = "ICT" AndAlso industries.TextMatrix(7, 1) = " TECH"))
            Dim shown() As String = {sectors.TextMatrix(2, 7), sectors.TextMatrix(3, 7), sectors.TextMatrix(5, 7), sectors.TextMatrix(6, 7)}

            ' IV/IVV lines put the feed's date and time in the Time column; a trade in a shown sector moves its volume.
            Assert.True(TestMarket.Pump(Function() industries.TextMatrix(2, 7) <> "15/03/24", 20000))
            Assert.True(TestMarket.Pump(Function() Not shown.SequenceEqual({sectors.TextMatrix(2, 7), sectors.TextMatrix(3, 7), sectors.TextMatrix(5, 7), sectors.TextMatrix(6, 7)}), 30000))
        Finally
            main.Dispose()
            moving.Stop()
        End Try
    End Sub
End Class
