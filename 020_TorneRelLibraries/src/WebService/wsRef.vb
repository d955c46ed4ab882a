Imports System.ComponentModel
Imports System.Net
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace WebService.wsRef

    ''' <summary>
    ''' Client of the market data web service: one web method ReturnValue(KeyAuth, Code, Param).
    ''' MyKeepAlive and MyHttpVersion are applied to every request.
    ''' </summary>
    <WebServiceBinding(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>
    Partial Public Class Service
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' The completion callback is made once, on the first ReturnValueAsync, and reused by every
        ''' later asynchronous call of this client.
        ''' </summary>
        Private ReturnValueOperationCompleted As System.Threading.SendOrPostCallback
        ''' <summary>
        ''' Defaults for every request: keep-alive on and HTTP 1.1. GetWebRequest reads both, so a
        ''' change takes effect from the next call on.
        ''' </summary>
        Private _MyKeepAlive As Boolean = True
        Private _MyHttpVersion As Version = HttpVersion.Version11

        Public Event ReturnValueCompleted As ReturnValueCompletedEventHandler

        Public Sub New()
            MyBase.New()
            ' The default endpoint is on the local machine. A host sets Url to its own service
            ' address before calling, as frmMain.LoadLists does.
            Me.Url = "http://127.0.0.1:8710/Service.asmx"
        End Sub

        Public Property MyKeepAlive() As Boolean
            Get
                Return Me._MyKeepAlive
            End Get
            Set(ByVal value As Boolean)
                Me._MyKeepAlive = value
            End Set
        End Property

        Public Property MyHttpVersion() As Version
            Get
                Return Me._MyHttpVersion
            End Get
            Set(ByVal value As Version)
                Me._MyHttpVersion = value
            End Set
        End Property

        ''' <summary>
        ''' Both the synchronous and the asynchronous calls build their request here. A request that
        ''' is not an HttpWebRequest is returned unchanged.
        ''' </summary>
        Protected Overrides Function GetWebRequest(ByVal uri As Uri) As WebRequest
            Dim request As WebRequest = MyBase.GetWebRequest(uri)
            Dim http As HttpWebRequest = TryCast(request, HttpWebRequest)
            If http IsNot Nothing Then
                http.KeepAlive = Me._MyKeepAlive
                ' A Nothing version keeps the protocol version the base request already has.
                If Me._MyHttpVersion IsNot Nothing Then
                    http.ProtocolVersion = Me._MyHttpVersion
                End If
            End If
            Return request
        End Function

        <SoapDocumentMethod("http://tempuri.org/ReturnValue", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function ReturnValue(ByVal KeyAuth As String, ByVal Code As String, ByVal Param As String) As String
            ' Invoke sends the three strings as a wrapped, literal SOAP body and returns the reply
            ' parts in order. A SOAP fault or a transport error throws here, to the caller.
            Dim results() As Object = Me.Invoke("ReturnValue", New Object() {KeyAuth, Code, Param})
            ' The single reply part is the string result, so only results(0) is read.
            Return CType(results(0), String)
        End Function

        Public Sub ReturnValueAsync(ByVal KeyAuth As String, ByVal Code As String, ByVal Param As String)
            If (Me.ReturnValueOperationCompleted Is Nothing) Then
                Me.ReturnValueOperationCompleted = AddressOf Me.OnReturnValueOperationCompleted
            End If
            Me.InvokeAsync("ReturnValue", New Object() {KeyAuth, Code, Param}, Me.ReturnValueOperationCompleted, Nothing)
        End Sub

        Private Sub OnReturnValueOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
            ' The event args carry the results, the error, the cancellation flag and the user
            ' state. The user state is Nothing, because ReturnValueAsync passes none.
            RaiseEvent ReturnValueCompleted(Me, New ReturnValueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub
    End Class

    Public Delegate Sub ReturnValueCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs)

    ''' <summary>
    ''' The reply of ReturnValueAsync. Reading Result throws when the call failed or was cancelled.
    ''' </summary>
    Partial Public Class ReturnValueCompletedEventArgs
        Inherits AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws before any result is read: a cancelled call gives
                ' InvalidOperationException, and a failed one its error wrapped in a
                ' TargetInvocationException.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class
End Namespace
