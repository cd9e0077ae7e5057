''' <summary>
''' Statement variants numbered 0 to 3; Normal is 0, the enum's default value.
''' </summary>
Public Enum TypeReleveDeCompte
    Normal
    PlusVielleNouvelleRenouvelle
    DernierSoldeAZero
    DernierSoldeAZeroFinDeMois
End Enum
