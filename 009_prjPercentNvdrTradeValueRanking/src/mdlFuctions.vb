''' <summary>
''' Hands errors from the ranking code to the widget held in frmMainRef, through AddErrorToLog and
''' the widget's SendErrorMsgToMainApp, with the method name and the exception. GetErrorLineNumber
''' turns an exception into its trimmed stack trace text, or an empty string when the trace cannot
''' be built.
''' </summary>
Module mdlFuctions
    '-----------------------------------------
    ' Error handlers
    '-----------------------------------------
    Public frmMainRef As ucPercentNvdrTradeValueRanking = Nothing
    ''' <summary>
    ''' Errors are dropped while frmMainRef is Nothing.
    ''' </summary>
    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As Exception)
        If (frmMainRef IsNot Nothing) Then
            frmMainRef.SendErrorMsgToMainApp(method_name, ex)
        End If
    End Sub

    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim line_number As String = ""
        Try
            Dim st As New System.Diagnostics.StackTrace(oEx, True)
            line_number = st.ToString.Trim
        Catch ex As Exception
        End Try

        Return line_number
    End Function

End Module
