''' <summary>
''' Identifies special reports by fixed values: thirteen negatives run from -1 (RecevableClient) to
''' -13 (PaiementCompteBancaire), and fourteen values count down from 999999 (RapportDownloads) to
''' 999986 (ConciliationTAF). Every value is explicit and distinct.
''' </summary>
Public Enum OtherReport

    RecevableClient = -1
    Sinistre = -2
    Marketing = -3
    Historique = -4
    RejetDownload = -5
    ConnectedUser = -6
    Anniversaire = -7
    HistoriqueEnFenetre = -8
    Recherche = -9
    CodeText = -10
    Emetteur = -11
    LastPay = -12

    PaiementCompteBancaire = -13

    RapportEdocs = 999998
    RapportDownloads = 999999
    FaceAutoListConducteur = 999997
    FaceAutoListVehicule = 999996
    ListeCreancier = 999995
    RappConducteur = 999994
    RappVersRestant = 999993
    FaceAutoListConducteurSeulement = 999992
    ConciliationAssureur = 999991
    ConciliationDownload = 999990
    ConciliationeDocs = 999989
    ConciliationRembourse = 999988
    ConciliationEncaissement = 999987
    ConciliationTAF = 999986

End Enum
