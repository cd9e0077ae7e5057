''' <summary>
''' Two action kinds, Annulation zero and Avenant one, by order.
''' </summary>
Public Enum VellatixActionType
    Annulation
    Avenant
End Enum
