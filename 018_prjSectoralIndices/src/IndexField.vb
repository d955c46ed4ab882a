''' <summary>
''' Nine members numbered 1 to 9, since Sector starts at 1 and each following member adds one.
''' </summary>
Public Enum IndexField
    Sector = 1
    Prev
    Last
    Change
    PreviousChange
    High
    Low
    Volume
    Value
End Enum
