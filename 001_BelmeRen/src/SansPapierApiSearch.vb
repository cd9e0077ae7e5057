''' <summary>
''' Values are Automatique 0, Boutton 1, Enter 2 and EnterEtBoutton 3.
''' </summary>
Public Enum SansPapierApiSearch
    Automatique = 0
    Boutton
    Enter
    EnterEtBoutton
End Enum
