''' <summary>
''' Gives column positions fixed integer values, from 0 for Blank to 6 for AsOfDate.
''' </summary>
Public Enum ColumnIndex
    Blank
    Number
    Symbol
    Prev
    Last
    PercentChange
    AsOfDate
End Enum
