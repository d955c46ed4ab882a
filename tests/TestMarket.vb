Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports MarketService
Imports TorneRel.Libraries.StockGridView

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

''' <summary>
''' Drives a hosted widget as a user does: the control's own On* event methods, its private grids read back.
''' </summary>
Friend Module Drive
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>A member of the widget the designer or the code keeps private (a grid, a button, a timer).</summary>
    Public Function Part(Of T)(ByVal widget As Object, ByVal name As String) As T
        Dim type As Type = widget.GetType()
        Dim p As PropertyInfo = type.GetProperty(name, Flags)
        If p IsNot Nothing Then Return CType(p.GetValue(widget), T)
        Return CType(type.GetField(name, Flags).GetValue(widget), T)
    End Function

    ''' <summary>Calls the control's OnXxx, as the message loop does for a user's key or click.</summary>
    Public Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, Flags, Nothing, New Type() {e.GetType()}, Nothing).Invoke(control, New Object() {e})
    End Sub

    ''' <summary>Types text into the combo and presses Enter.</summary>
    Public Sub Enter(ByVal combo As ComboBox, ByVal text As String)
        combo.Text = text
        Raise(combo, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Raise(combo, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Presses the left or right button on the middle of a cell of the grid painted on the picture box.</summary>
    Public Function Press(ByVal box As PictureBox, ByVal grid As clsGridList.clsGridList, ByVal row As Integer, ByVal col As Integer,
                          Optional ByVal button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Dim e As New MouseEventArgs(button, 1, grid.GetCellLeft(row, col) + 5, grid.GetCellTop(row, col) + grid.RowHeight \ 2, 0)
        Raise(box, "OnMouseDown", e)
        Return e
    End Function

    Public Function Logged(ByVal main As prjMainApp.frmMain, ByVal text As String) As Boolean
        Return main.lstLog.Items.Cast(Of String)().Any(Function(l) l.Contains(text))
    End Function

    ''' <summary>The texts of row r of a grid, from column 1 to cols (to the last column where cols is 0).</summary>
    Public Function Row(ByVal grid As GridListBase, ByVal r As Integer, Optional ByVal cols As Integer = 0) As String()
        Return Enumerable.Range(1, If(cols = 0, grid.Cols, cols)).Select(Function(c) grid.TextMatrix(r, c)).ToArray()
    End Function

    ''' <summary>The texts of column c of a grid, from row first to row last (to the last row where last is 0).</summary>
    Public Function Column(ByVal grid As GridListBase, ByVal c As Integer, Optional ByVal first As Integer = 1, Optional ByVal last As Integer = 0) As String()
        Return Enumerable.Range(first, If(last = 0, grid.Rows, last) - first + 1).Select(Function(r) grid.TextMatrix(r, c)).ToArray()
    End Function
End Module
