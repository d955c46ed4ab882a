' Forwards caught exceptions to the hosting control for logging, once that control's reference is
' set, and renders an exception's stack trace as text.
Imports System.Windows.Forms.DataVisualization.Charting


Module mdlFunctions


    Public frmMainRef As ucComparativeRelativeStrength = Nothing


    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As Exception)

        ' Until frmMainRef is assigned, errors are dropped without notice.
        If Not frmMainRef Is Nothing Then
            frmMainRef.SendErrorMsgToMainApp(method_name, ex)
        End If

    End Sub

    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String

        Dim strLineNumber As String = ""

        Try

            ' Passing True asks for file and line details, which appear only when debug symbols
            ' can be found; any failure leaves the result empty.
            Dim oTrace As New System.Diagnostics.StackTrace(oEx, True)
            strLineNumber = oTrace.ToString.Trim

        Catch ex As Exception

        End Try

        Return strLineNumber

    End Function



End Module
