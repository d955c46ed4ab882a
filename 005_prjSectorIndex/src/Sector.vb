''' <summary>
''' Value type holding one record as public fields, two Strings and eight Doubles, with no logic.
''' </summary>
Public Structure Sector
    Public a As String
    Public Index As Double
    Public Chg As Double
    Public PChg As Double
    Public Prev As Double
    Public IndexNo As String
    Public PE As Double
    Public PBV As Double
    Public Vol As Double
    Public Val As Double

End Structure
