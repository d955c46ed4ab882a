' Stand-in for the market data web service and its real-time feed, which can't be had here:
' serves the sample market of market.xml on http://127.0.0.1:<port>/Service.asmx and /feed.
' Start: mono MarketService.exe [port]   (port 8710 by default)
Imports System.Threading

Module Program
    Sub Main(ByVal args() As String)
        Dim port As Integer = 8710
        If args.Length > 0 Then port = Integer.Parse(args(0), CultureInfo.InvariantCulture)
        Dim market As Market = Market.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "market.xml"))
        Dim server As New MarketServer(market, port)
        server.Start()
        Console.WriteLine("Market service: " & server.Url & "  feed: " & server.FeedUrl)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
