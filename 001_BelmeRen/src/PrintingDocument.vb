''' <summary>
''' Printable document kinds numbered 1 (Facture) to 6 (Etiquette).
''' </summary>
Public Enum PrintingDocument
    Facture = 1
    CarteRose
    Rapport
    PapierBlanc
    ReleveDeCompte
    Etiquette
End Enum
