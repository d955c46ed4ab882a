''' <summary>
''' The widget of this part; the first commit holds only what mdlFunctions uses of it.
''' </summary>
Public Class ucComparativeRelativeStrength
    Inherits System.Windows.Forms.UserControl

    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)

    Public Sub New()
        mdlFunctions.frmMainRef = Me
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message & ", " & GetErrorLineNumber(ex))
    End Sub
End Class
