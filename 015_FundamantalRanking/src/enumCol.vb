''' <summary>
''' Numbers the columns in order, with Blank as 0 and DateOf as 7.
''' </summary>
Public Enum enumCol
    'Grid columns
    Blank
    Id
    Symbol
    QCol1
    QCol2
    Change
    PercentChange
    DateOf
End Enum
