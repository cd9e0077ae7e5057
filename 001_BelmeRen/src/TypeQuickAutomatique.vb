''' <summary>
''' Twelve kinds numbered 0 (Facture) through 11 (SaveSP), in declaration order.
''' </summary>
Public Enum TypeQuickAutomatique
    Facture = 0
    TitreDeTacheSuivis
    TitreTacheToutSaufSuivis
    ReleveDeCompte
    Encaissement
    Remboursement
    Transfert
    ContenuDeTache
    Ajustement
    Courriel
    IntegrationTelephonique
    SaveSP
End Enum
