Imports MarketService
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' The market service's feed as the main app reads it: each line reaches the DataIn of the widgets in FeedWidgets.
''' </summary>
Public Class FeedTests

    ''' <summary>Takes the place of a hosted widget: keeps the lines its DataIn is given.</summary>
    Public Class LineRecorder
        Public Lines As New List(Of String)

        Public Sub DataIn(ByVal text As String)
            Me.Lines.Add(text)
        End Sub
    End Class

    <Fact>
    Public Sub FeedReachesTheWidgets_LEFitsTheMarket()
        ' A market of its own: the feed moves its prices, while the other tests read the shared market unmoved.
        Dim server As MarketServer = TestMarket.StartServer()
        Dim main As New prjMainApp.frmMain With {.ServiceUrl = server.Url, .FeedUrl = server.FeedUrl}
        Dim widget As New LineRecorder
        Dim handle As IntPtr = main.Handle
        main.FeedWidgets.Add(widget)
        Try
            main.StartFeed()
            Assert.True(TestMarket.Pump(Function() widget.Lines.Any(Function(l) l.StartsWith("LE,"))))

            Dim oMsg As New Message
            oMsg.DataInMsg(widget.Lines.First(Function(l) l.StartsWith("LE,")))
            Dim s As Stock = server.Market.FindStock(oMsg.GetValue(Message.SET_LE.SYMBOL))
            Assert.NotNull(s)
            Dim last As Double = Double.Parse(oMsg.GetValue(Message.SET_LE.LAST), Globalization.CultureInfo.InvariantCulture)
            Assert.InRange(last, s.Floor, s.Ceiling)
            Assert.Equal(29, oMsg.GetFieldCount)
            Assert.Equal(Market.Fmt(s.Prev), oMsg.GetValue(Message.SET_LE.SET_LAST_PREV))
            Assert.Equal(Market.Fmt(last - s.Prev), oMsg.GetValue(Message.SET_LE.Change))
            Assert.Equal(Market.Fmt((last - s.Prev) / s.Prev * 100, 3), oMsg.GetValue(Message.SET_LE.PerChange))
            Assert.True(IsDate(oMsg.GetValue(Message.SET_LE.SET_LAST_UPD)))
            Assert.Equal("100", oMsg.GetValue(oMsg.GetFieldCount - 5))
            Assert.Equal(Market.Fmt(s.Ceiling), oMsg.GetValue(oMsg.GetFieldCount - 3))
            Assert.Equal(Market.Fmt(s.Floor), oMsg.GetValue(oMsg.GetFieldCount - 2))
        Finally
            main.Dispose()
            server.Stop()
        End Try
    End Sub
End Class
