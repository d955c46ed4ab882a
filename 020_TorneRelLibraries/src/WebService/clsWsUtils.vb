Namespace WebService
    ''' <summary>
    ''' Helpers of the web-service client (imported under the alias WS; no member is used yet).
    ''' </summary>
    Public Class clsWsUtils
    End Class
End Namespace
