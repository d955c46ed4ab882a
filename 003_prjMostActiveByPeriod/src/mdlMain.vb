''' <summary>
''' Module-wide helpers that forward errors to the main form and turn exception stack traces into
''' text.
''' </summary>
Module mdlMain

    Public frmMainAppRef As wcMostActiveByPeriod = Nothing
    Public Sub AddErrorToLog(method_name As String, ex As Exception)
        ' Errors are discarded while frmMainAppRef is unset.
        If (frmMainAppRef Is Nothing = False) Then
            frmMainAppRef.SendErrorMsgToMainApp(method_name, ex)
        End If
    End Sub
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim line As String = ""
        Try
            ' True requests file and line details; on any failure the result stays empty.
            Dim st As New StackTrace(oEx, True)
            line = st.ToString.Trim
        Catch ex As Exception

        End Try

        Return line
    End Function
    Public dictSymbolShareType As New Dictionary(Of String, String)

End Module
