''' <summary>
''' Five client-file opening preferences numbered 0 to 4, FicheClientEtTache first.
''' </summary>
Public Enum PreferenceOuvertureFicheClient
    FicheClientEtTache
    FicheClient
    TacheEnModeEdition
    FicheClientEtListTaches
    FicheClientEtTachePolice
End Enum
