Namespace EncryptCharacter
    ''' <summary>
    ''' Undoes the escapes the market data service puts on separators inside a field ("&amp;59" for ";" and so on).
    ''' </summary>
    Public Class EncryptCharacter
        Public Function Decode(ByVal Value As String) As String
            Dim tempValue As String = Value
            tempValue = Replace(tempValue, "&166", "|")
            tempValue = Replace(tempValue, "&59", ";")
            tempValue = Replace(tempValue, "&44", ",")
            tempValue = Replace(tempValue, "&34", """")
            tempValue = Replace(tempValue, "&39", "'")
            tempValue = Replace(tempValue, "&58", ":")
            tempValue = Replace(tempValue, "&35", "#")
            tempValue = Replace(tempValue, "&nbsp;", " ")
            tempValue = Replace(tempValue, "&gt;", ">")
            tempValue = Replace(tempValue, "&lt;", "<")
            Return tempValue
        End Function
    End Class
End Namespace
