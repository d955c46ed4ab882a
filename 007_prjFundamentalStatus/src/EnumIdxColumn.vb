Public Enum EnumIdxColumn
    '++++++++++++++ First Grid Column Enum Area +++++++++++++
    ColName = 0
    ColValue = 1
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ColGaugeBar = 0
    ColGrade = 1
    ColLevel = 2

End Enum
