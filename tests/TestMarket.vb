Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports MarketService

''' <summary>
''' One in-process market service (stubs/MarketService on the repo's market.xml) on a free loopback port, shared by all tests.
''' </summary>
Public Module TestMarket
    Public ReadOnly Server As MarketServer = StartServer()

    ''' <summary>A market service on a free loopback port, on its own copy of market.xml.</summary>
    Public Function StartServer() As MarketServer
        Dim folder As String = Path.GetDirectoryName(New Uri(GetType(TestMarket).Assembly.CodeBase).LocalPath)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim result As New MarketServer(Market.Load(Path.Combine(folder, "market.xml")), port)
        result.Start()
        Return result
    End Function

    Public ReadOnly Property ServiceUrl() As String
        Get
            Return Server.Url
        End Get
    End Property

    ''' <summary>A main form joined to the test market, its lists loaded, without the feed, which would move the prices
    ''' the tests read; the user settings as a first start has them, whatever an earlier test's widgets saved.</summary>
    Public Function NewMain() As prjMainApp.frmMain
        prjMainApp.My.MySettings.Default.Reload()
        Dim main As New prjMainApp.frmMain With {.ServiceUrl = ServiceUrl, .FeedUrl = ""}
        main.LoadLists()
        Return main
    End Function

    ''' <summary>A main form whose service and feed answer nothing, for the library controls' pages: the other pages of
    ''' a shown form would keep asking the test market.</summary>
    Public Function NewMainWithoutService() As prjMainApp.frmMain
        Return New prjMainApp.frmMain With {.ServiceUrl = "http://127.0.0.1:9/Service.asmx", .FeedUrl = ""}
    End Function

    ''' <summary>Runs the message loop until the condition holds (True) or the time is up (False).</summary>
    Public Function Pump(ByVal condition As Func(Of Boolean), Optional ByVal timeoutMs As Integer = 10000) As Boolean
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        While Not condition()
            If watch.ElapsedMilliseconds > timeoutMs Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return True
    End Function
End Module
