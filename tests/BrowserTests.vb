Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports draveVo.Utillities.WebBrowser
Imports prjMainApp

''' <summary>
''' Every test builds a main window without the market service, adds a browser page through
''' OpenBrowser and drives it against the local site, using Pump to run the message loop until the
''' page's events have filled the test's variables; each test ends by closing the window.
''' </summary>
Public Class BrowserTests
    ' A small web site on this machine: every page shows its path, the X-Client header and the cookies
    ' it got; /cookie also sets the cookies a and b.
    Private Shared ReadOnly Site As String = StartSite()

    Private Shared Function StartSite() As String
        ' Binding to port 0 lets the system pick a free port; the listener is stopped right away
        ' so HttpListener can take that same port for the site.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim address As String = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim listener As New HttpListener()
        listener.Prefixes.Add(address & "/")
        listener.Start()
        ' The loop serves one request at a time and never ends; as a background thread it does not
        ' keep the test process alive after the tests finish.
        Dim server As New Thread(
            Sub()
                Do
                    Dim context As HttpListenerContext = listener.GetContext()
                    Dim path As String = context.Request.Url.AbsolutePath
                    If path = "/cookie" Then
                        ' Two separate Set-Cookie headers store two cookies, which the next
                        ' request sends back as "a=1; b=2".
                        context.Response.Headers.Add("Set-Cookie", "a=1; Path=/")
                        context.Response.Headers.Add("Set-Cookie", "b=2; Path=/")
                    End If
                    ' A header the request lacked formats as empty text, so without cookies the
                    ' page shows "Cookie=" with nothing after it.
                    Dim html As String = String.Format("<html><head><title>Page {0}</title></head><body><p>Path {0}</p><p>X-Client={1}</p><p>Cookie={2}</p></body></html>",
                                                       path, context.Request.Headers("X-Client"), context.Request.Headers("Cookie"))
                    Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(html)
                    context.Response.ContentType = "text/html; charset=utf-8"
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                    context.Response.Close()
                Loop
            End Sub) With {.IsBackground = True}
        server.Start()
        Return address
    End Function

    ' The browser page as the main app adds it, shown in the main window, once it shows its first page.
    Private Shared Function OpenBrowser(ByVal main As frmMain, Optional ByVal headers As Dictionary(Of String, String) = Nothing) As ucWebBrowserWebView2
        Dim browser As ucWebBrowserWebView2 = main.AddBrowserPage()
        If headers IsNot Nothing Then browser.CustomHeaders = headers
        main.Show()
        ' The other pages' first requests fail at once (no service): their replies are handled here, not in a later test.
        TestMarket.Pump(Function() False, 1000)
        ' The browser's parent is its tab page; selecting it puts the page in view before the wait
        ' for the first page.
        main.tcWidgets.SelectedTab = CType(browser.Parent, TabPage)
        Pump(Function() browser.Url = "about:blank")
        Assert.Equal("about:blank", browser.Url)
        Return browser
    End Function

    ' Clicks a toolbar button the way the user does.
    Private Shared Sub Click(ByVal browser As ucWebBrowserWebView2, ByVal button As String)
        ' cmbUrl's owner is the tool strip that holds the buttons, where each button is found by
        ' item name; PerformClick runs that button's own Click handlers.
        browser.cmbUrl.Owner.Items(button).PerformClick()
    End Sub

    <Fact>
    Public Sub TypedAddressLoadsWithHeadersAndBackForwardFollowTheHistory()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main, New Dictionary(Of String, String) From {{"X-Client", "market"}})
        Dim changes As New List(Of String)
        Dim content As String = ""
        AddHandler browser.ItemChanged, Sub(url, title, sender) changes.Add(url & " " & title)
        AddHandler browser.NavigationCompleted, Sub(sender, e, text) content = text

        browser.cmbUrl.Text = Site & "/a"
        Click(browser, "btnGo")
        ' content is set only by NavigationCompleted, so waiting for it to be non-empty waits for
        ' the typed address to finish loading.
        Pump(Function() content <> "")
        Assert.Equal({Site & "/a Page /a"}, changes)
        ' The page's three paragraphs come back as lines joined by LF; X-Client shows that
        ' CustomHeaders went with the request, and Cookie= is empty because nothing has set a
        ' cookie yet.
        Assert.Equal("Path /a" & vbLf & "X-Client=market" & vbLf & "Cookie=", content)

        browser.Navigate(Site & "/b")
        ' Each navigation, Back or Forward raises ItemChanged once, so the count of changes marks
        ' each step as done.
        Pump(Function() changes.Count = 2)
        Click(browser, "btnBack")
        Pump(Function() changes.Count = 3)
        Click(browser, "btnBack")
        Pump(Function() changes.Count = 4)
        Click(browser, "btnForward")
        Pump(Function() changes.Count = 5)
        ' History holds about:blank, /a and /b: two Backs go from /b to /a and on to the first
        ' blank page, and Forward comes back to /a.
        Assert.Equal({Site & "/a Page /a", Site & "/b Page /b", Site & "/a Page /a", "about:blank about:blank", Site & "/a Page /a"}, changes)
        main.Close()
    End Sub

    <Fact>
    Public Sub DocumentTextShowsAsAPage()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main)
        Dim content As String = ""
        browser.SetDocumentText("<html><head><title>Note</title></head><body><h1>Hello</h1>a &amp; b<br>""C:\new""<script>x()</script></body></html>")
        ' The handler goes on after SetDocumentText, so the test depends on NavigationCompleted
        ' being raised later, from the message loop that Pump runs.
        AddHandler browser.NavigationCompleted, Sub(sender, e, text) content = text
        Pump(Function() content <> "")
        ' The page text keeps the heading and each br break as lines, decodes &amp; and leaves out
        ' the script; the title Note reaches the log through ItemChanged with about:blank.
        Assert.Equal("Hello" & vbLf & "a & b" & vbLf & """C:\new""", content)
        Assert.Contains(main.lstLog.Items.Cast(Of String)(), Function(line) line.EndsWith("ItemChanged: about:blank  Note"))
        main.Close()
    End Sub

    <Fact>
    Public Sub NewWindowLinksGoToTheHostInsteadOfLoading()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main)
        Dim opened As String = ""
        AddHandler browser.ClickOpenLinkNewWindow, Sub(url) opened = url
        browser.Navigate(Site & "/a")
        Pump(Function() browser.Url = Site & "/a")
        ' window.open from /a raises ClickOpenLinkNewWindow with /b made absolute against the
        ' site, and the browser itself stays on /a.
        browser.ExecuteScript("window.open('/b')")
        Pump(Function() opened <> "")
        Assert.Equal(Site & "/b", opened)
        Assert.Equal(Site & "/a", browser.Url)
        main.Close()
    End Sub

    <Fact>
    Public Sub CookiesAreClearedByNameOrAll()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main)
        Dim content As String = ""
        AddHandler browser.NavigationCompleted, Sub(sender, e, text) content = text
        browser.Navigate(Site & "/cookie")
        Pump(Function() content.StartsWith("Path /cookie"))
        browser.Navigate(Site & "/a")
        Pump(Function() content.StartsWith("Path /a"))
        Assert.EndsWith("Cookie=a=1; b=2", content)

        ' ClearCookies returns a task; Wait makes sure the cookie is gone before the next request
        ' is made.
        browser.ClearCookies("a").Wait()
        browser.Navigate(Site & "/b")
        Pump(Function() content.StartsWith("Path /b"))
        Assert.EndsWith("Cookie=b=2", content)

        browser.ClearCookies().Wait()
        browser.Navigate(Site & "/a")
        Pump(Function() content.StartsWith("Path /a"))
        Assert.EndsWith("Cookie=", content)
        main.Close()
    End Sub

    <Fact>
    Public Sub PageMessagesRaiseMouseDownAndEnterOnlyWhenAllowed()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main)
        Dim raised As New List(Of String)
        AddHandler browser.WebMessageReceived, Sub(sender, e) raised.Add("message " & e.TryGetWebMessageAsString())
        AddHandler browser.MouseDownCompleted, Sub(sender, e) raised.Add("mouse")
        AddHandler browser.KeyDownCompleted, Sub(sender, e) raised.Add("enter")
        ' Every message raises WebMessageReceived; MouseDown also raises MouseDownCompleted, while
        ' EnterPressed raises no KeyDownCompleted on this page, so two messages give three
        ' entries.
        browser.ExecuteScript("window.chrome.webview.postMessage('MouseDown')")
        browser.ExecuteScript("window.chrome.webview.postMessage('EnterPressed')")
        Pump(Function() raised.Count = 3)
        Assert.Equal({"message MouseDown", "mouse", "message EnterPressed"}, raised)
        main.Close()
    End Sub

    <Fact>
    Public Sub AnAddressWithoutSchemeGoesOverHttpsAndAFailureIsLogged()
        Dim main As frmMain = NewMainWithoutService()
        Dim browser As ucWebBrowserWebView2 = OpenBrowser(main)
        browser.Navigate("example.com/a")
        Pump(Function() main.lstLog.Items.Cast(Of String)().Any(Function(line) line.Contains("NavigationFailed")))
        Assert.Contains(main.lstLog.Items.Cast(Of String)(), Function(line) line.EndsWith("NavigationFailed : CannotConnect, Url : https://example.com/a"))
        Assert.Equal("about:blank", browser.Url)
        main.Close()
    End Sub
End Class
