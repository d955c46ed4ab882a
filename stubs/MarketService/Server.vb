' Stand-in for the market data web service's HTTP end: POST /Service.asmx answers the SOAP call
' ReturnValue(KeyAuth, Code, Param) (namespace http://tempuri.org/) from the Market; GET /feed is the real-time feed.
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class MarketServer
    Private Const TEMPURI As String = "http://tempuri.org/"
    Private _Market As Market
    Private _Port As Integer
    Private _Feed As Feed
    Private _Listener As HttpListener
    Private _Thread As Thread

    Public Sub New(ByVal market As Market, ByVal port As Integer)
        Me._Market = market
        Me._Port = port
        Me._Feed = New Feed(market)
    End Sub

    Public ReadOnly Property Market() As Market
        Get
            Return Me._Market
        End Get
    End Property

    Public ReadOnly Property Url() As String
        Get
            Return "http://127.0.0.1:" & Me._Port & "/Service.asmx"
        End Get
    End Property

    Public ReadOnly Property FeedUrl() As String
        Get
            Return "http://127.0.0.1:" & Me._Port & "/feed"
        End Get
    End Property

    Public Sub Start()
        Me._Listener = New HttpListener()
        Me._Listener.Prefixes.Add("http://127.0.0.1:" & Me._Port & "/")
        Me._Listener.Start()
        Me._Thread = New Thread(AddressOf Me.Listen) With {.IsBackground = True}
        Me._Thread.Start()
    End Sub

    Public Sub [Stop]()
        Try
            Me._Listener.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Listen()
        While Me._Listener.IsListening
            Try
                Dim ctx As HttpListenerContext = Me._Listener.GetContext()
                ThreadPool.QueueUserWorkItem(AddressOf Me.Answer, ctx)
            Catch ex As Exception
                Exit While
            End Try
        End While
    End Sub

    Private Sub Answer(ByVal state As Object)
        Dim ctx As HttpListenerContext = CType(state, HttpListenerContext)
        Try
            Dim path As String = ctx.Request.Url.AbsolutePath
            If ctx.Request.HttpMethod = "POST" AndAlso String.Equals(path, "/Service.asmx", StringComparison.OrdinalIgnoreCase) Then
                Me.AnswerSoap(ctx)
            ElseIf ctx.Request.HttpMethod = "GET" AndAlso path = "/feed" Then
                Me._Feed.Serve(ctx)
            Else
                ctx.Response.StatusCode = 404
                ctx.Response.Close()
            End If
        Catch ex As Exception
            Try
                ' Any failure here, such as a body that is not XML or has no ReturnValue element,
                ' ends in an aborted connection with no reply in this stub, whereas an ASP.NET
                ' .asmx service answers such a request with HTTP 500 and a SOAP fault.
                ctx.Response.Abort()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Reads ReturnValue's KeyAuth, Code and Param from the envelope (SOAP 1.1 or 1.2) and answers
    ''' ReturnValueResponse/ReturnValueResult in the same envelope.
    ''' </summary>
    Private Sub AnswerSoap(ByVal ctx As HttpListenerContext)
        Dim request As XDocument
        Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            request = XDocument.Parse(reader.ReadToEnd())
        End Using
        Dim envelope As XNamespace = request.Root.Name.Namespace
        Dim tns As XNamespace = TEMPURI
        ' The call is found by element name in the body alone; this stub never reads the
        ' SOAPAction header, by which an .asmx service routes SOAP 1.1 calls by default.
        Dim call_ As XElement = request.Descendants(tns + "ReturnValue").First()
        Dim result As String = Me._Market.ReturnValue(CStr(call_.Element(tns + "KeyAuth")),
                                                      CStr(call_.Element(tns + "Code")),
                                                      CStr(call_.Element(tns + "Param")))
        Dim reply As New XDocument(New XDeclaration("1.0", "utf-8", Nothing),
            New XElement(envelope + "Envelope",
                New XAttribute(XNamespace.Xmlns + "soap", envelope.NamespaceName),
                New XElement(envelope + "Body",
                    New XElement(tns + "ReturnValueResponse",
                        New XElement(tns + "ReturnValueResult", result)))))
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(reply.Declaration.ToString() & reply.ToString(SaveOptions.DisableFormatting))
        If envelope.NamespaceName = "http://www.w3.org/2003/05/soap-envelope" Then
            ctx.Response.ContentType = "application/soap+xml; charset=utf-8"
        Else
            ctx.Response.ContentType = "text/xml; charset=utf-8"
        End If
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub
End Class
