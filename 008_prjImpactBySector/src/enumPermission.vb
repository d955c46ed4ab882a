''' <summary>
''' Defines three permission states with explicit integer codes 0 to 2, so reordering the members
''' does not change their values.
''' </summary>
Public Enum enumPermission
    Visible = 0
    Usable = 1
    Disable = 2
End Enum
