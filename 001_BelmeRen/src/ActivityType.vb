''' <summary>
''' Names two activity kinds, Type and SousType, numbered 0 and 1.
''' </summary>
Public Enum ActivityType
    Type
    SousType
End Enum
