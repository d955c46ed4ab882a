''' <summary>
''' Names three process actions; SET is bracketed because Set is a Visual Basic keyword.
''' </summary>
Public Enum enumActionProcess
    None
    [SET]
    Maintain
End Enum
