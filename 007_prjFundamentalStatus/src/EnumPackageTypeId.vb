''' <summary>
''' Values are set explicitly, so each tier keeps its integer when tiers are reordered.
''' </summary>
Public Enum EnumPackageTypeId
    Platinum = 0
    Gold = 1
    Silver = 2
    Superior = 3
    None = 4    '//** Decide Undefined Package
End Enum
