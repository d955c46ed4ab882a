' Names grid columns in order, numbered upward from Blank at zero.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Public Enum IndexColumn
    Blank = 0
    Symbol
    Index
    Change
    PriorChange
    AccumulatedVolume
    AccVal
    Time
End Enum
