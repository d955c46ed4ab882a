Module mdlMain

    Public RefMainApp As wcImpactBySector = Nothing

    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strTrace As String = ""
        Try
            ' True adds file and line numbers where debug symbols exist.
            Dim oTrace As New StackTrace(oEx, True)
            strTrace = oTrace.ToString.Trim
        Catch ex As Exception
        End Try
        Return strTrace
    End Function

    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal oEx As Exception)
        Try
            ' Nothing is reported until RefMainApp is set; failures here, including a null oEx,
            ' are swallowed.
            If RefMainApp IsNot Nothing Then RefMainApp.SendErrorMsgToMainApp(strMethodName, oEx.Message & ", " & GetErrorLineNumber(oEx))
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

End Module
