''' <summary>
''' Lists four periods in three-month steps, from 0 for ThreeMonths to 3 for TwelveMonths.
''' </summary>
Public Enum enumPriod
    ThreeMonths
    SixMonths
    NineMonths
    TwelveMonths
End Enum
