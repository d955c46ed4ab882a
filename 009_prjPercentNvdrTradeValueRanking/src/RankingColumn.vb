''' <summary>
''' Numbers the ranking table's columns from 0 to 7, with Blank as zero.
''' </summary>
Public Enum RankingColumn
    Blank = 0
    No = 1
    Symbol = 2
    Last = 3
    Chg = 4
    PerChg = 5
    PerNVDRTradeValue = 6
    NVDRTradeValueTotal = 7

End Enum
