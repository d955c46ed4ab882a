''' <summary>
''' Values give the ranking grid's column positions, starting at 0 with Blank.
''' </summary>
Public Enum idxColumnRanking
    Blank = 0
    Number = 1
    Symbol = 2     '//Symbol for ordering of score column
    Value = 3         '//Value of Score
End Enum
