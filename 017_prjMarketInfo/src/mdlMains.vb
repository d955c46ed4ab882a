Module mdlMains
    '-----------------------------------------
    ' Error handlers
    '-----------------------------------------
    Public frmMainRef As wcMarketInfo = Nothing

    '-----------------------------------------
    ' Names of the optional index blocks (titles and tabs)
    '-----------------------------------------
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public strSETTHSIUseName As String = "SETTHSI"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"

    ''' <summary>
    ''' The widget's IsSupportSET50FF, set by the host before LoadControl.
    ''' </summary>
    Public ReadOnly Property bIsSupportSET50FF() As Boolean
        Get
            Return frmMainRef IsNot Nothing AndAlso frmMainRef.IsSupportSET50FF
        End Get
    End Property

    ''' <summary>
    ''' The widget's IsSupportSET100FF, set by the host before LoadControl.
    ''' </summary>
    Public ReadOnly Property bIsSupportSET100FF() As Boolean
        Get
            Return frmMainRef IsNot Nothing AndAlso frmMainRef.IsSupportSET100FF
        End Get
    End Property

    ''' <summary>
    ''' Errors are dropped while frmMainRef is Nothing.
    ''' </summary>
    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As Exception)
        If (frmMainRef IsNot Nothing) Then
            frmMainRef.SendErrorMsgToMainApp(method_name, ex)
        End If
    End Sub

    ''' <summary>
    ''' Returns the full trace text; empty if building it fails.
    ''' </summary>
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
