''' <summary>
''' Plain name, street and city strings grouped as a value type.
''' </summary>
Public Structure SuccusaleForRecuFusion
    Public Nom As String
    Public Rue As String
    Public Ville As String
End Structure
