''' <summary>
''' Accounting rights numbered from 1 (Historique) to 11 (ImpressionCheque).
''' </summary>
Public Enum DroitComptabilite
    Historique = 1
    Paye
    PlanCOmptable
    EcritureJournal
    FactFournisseur
    FactClient
    Encaissement
    Paiement
    Rapports
    ChampFusion
    ImpressionCheque
End Enum
