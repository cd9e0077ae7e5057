''' <summary>
''' Enumeration contenant les routines possibles dans la bd
''' </summary>
Public Enum e_RoutineType
    ''' <summary>
    ''' Implicit numbering makes StoredProc 0 and Fonction 1, so StoredProc is also the value of an
    ''' unassigned variable of this type.
    ''' </summary>
    StoredProc
    Fonction
End Enum

''' <summary>
''' Français is 0 and English is 1, the same numbers as FR and EN in e_LangueCode, so a cast through
''' Integer maps each language to the code at the matching position.
''' </summary>
Public Enum e_Langue
   Français
   English
End Enum
''' <summary>
''' Enumeration contenant les assureurs existants de la DB
''' </summary>
Public Enum e_Assureur
   ''' <summary>
   ''' Members take implicit values 0 to 8 in declaration order, with Aucun as 0 and the default.
   ''' NorthBridge is 6 here but 8 in e_eDocs, so casting one enum to the other through its number
   ''' lands on a different name.
   ''' </summary>
   Aucun
   Intact
   Missisquoi
   LUnique
   UCCA
   Optimum
   NorthBridge
   CSIOeDelivery
   Promutuel
End Enum

#Region "Formulaires et modes"

Public Enum e_FrmType
   ''' <summary>
   ''' These brackets only escape identifiers, and none of these three names is a keyword, so they
   ''' compile the same as plain names, with values 0, 1 and 2.
   ''' </summary>
   [LocalDataWatch]
   [Succursales]
   [Genres]
End Enum

#Region "Palette"
Public Enum e_Palette
   Grayscale
   Bright
   Excell
End Enum
#End Region
Public Enum e_Mode
   #Region "NewImplementation"

   'Modes d'édition
   Ajout = 0
   Consultation = 1
   Edition = 2
   Renouvellement = 3
   Quotation = 4
    Proposition = 5
    Fact_Proposition = 6
    Quote_Prop = 7
   ''' <summary>
   ''' Annulation (-1) and AnnulationEnPlein (-2) are the only negative members; every other value
   ''' from Ajout = 0 through OUVERTUREUNILOCK = 47 is used once, with no gap.
   ''' </summary>
   Annulation = -1
    AnnulationEnPlein = -2
    Avenant = 8
    Encaissement = 9
    Remboursement = 10
    Ajustement = 11
    NSF = 12
    PostDate = 13
    ReleverCompte = 14
   'Utiliser pour le 2,
   'La différence entre une nouvelle police et un sinistre nouveau dossier se fait dans le formulaire
   Sinistre = 15
   Communication_Client = 16
   Communication_Assureur = 17

   'Mode modal
   Read_Only = 18
   Duplicata = 19
   GetNumClient = 20
   Deplace = 21
   Transfert = 22
    CarteRose = 23

    ChoixRadio = 24
    ChoixClient = 25
    ConsultationQuestionnaire = 26
    Prorata = 27
    Financement = 28
    DefaireSouscription = 29
    FaireSouscription = 30
    CompuQuoteNouvelleCotePoliceExistante = 31

   #End Region

    CompuQuoteTarifierAvecDetailActif = 32
    CompuQuoteRappelerCotation = 33
    Acompte = 34
    ExportationExcel = 35
    ImporationExcel = 36
    Integration = 37
    PreFacturation = 38
    AjoutPW = 39
    DistributeAcompt = 40
    CodeTexte = 41
    AnnulNonRequis = 42
    AnnulVie = 43
    AvenantVie = 44
    FinancementParModule = 45
    Radio = 46
    ''' <summary>
    ''' OUVERTUREUNILOCK holds the highest value, 47; a new member given a number already in use
    ''' would become an alias of that member, as happens in e_ControlStatus.
    ''' </summary>
    OUVERTUREUNILOCK = 47
End Enum

#End Region

#Region "InfoReadDev"
Public Enum e_EtatPolice
   ''' <summary>
   ''' Values start at 2, so 0 and 1 have no name here, and an uninitialized variable of this type
   ''' shows as 0.
   ''' </summary>
   Annuler = 2
   Nouvelle = 3
   Renouvelle = 4
   Cotation = 5
   Proposition = 6
End Enum

Public Enum e_OperRaisonType
   ''' <summary>
   ''' Quotation is 0 and Annulation is 1 here, whereas e_Mode gives the same names 4 and -1, so
   ''' values of the two enums are not interchangeable.
   ''' </summary>
   Quotation
   Annulation
End Enum
#End Region

Public Enum e_SMS
   Assigned
   Unasigned
   SomeoneElse
End Enum

Public Enum e_smsEnter
   Normal
   Chat_Classic
   Alt_E
   Shift_Enter
   Alt_Enter
End Enum

Public Enum UpdateRapportCol
   ''' <summary>
   ''' Values run from 0 to 52 without gaps in declaration order, so there are 53 members and each
   ''' one's value equals its position in the list.
   ''' </summary>
   PKRapport = 0
   FKCabinet = 1
   Ident = 2
   DescFR = 3
   DescEN = 4
   DescTxtFR = 5
   DescTxtEN = 6
   ChampsVisibleDefault = 7
   ChampsTotalDispo = 8
   SelectColumns = 9
   Tables = 10
   Where = 11
   GroupBy = 12
   Having = 13
   Order = 14
   FooterSum = 15
   FooterResumeFR = 16
   FooterResumeEN = 17
   Filtrer = 18
   UI = 19
   DateDefault = 20
   TypeRapport = 21
   ChampGLGestionName = 22
   ChampSuccName = 23
   ChampModuleName = 24
   ChampDateEffName = 25
   ChampDateEchName = 26
   ChampDateOpName = 27
   ChampDatePerName = 28
   ChampFKProdName = 29
   ChampFKUserName = 30
   ChampFKCategorieClient = 31
   ChampFKStatusPoliceName = 32
   ChampFKCIeName = 33
   ChampFKGenreName = 34
   ChampFKCodeSousCodeName = 35
   ChampChoixAgenceDirect = 36
   ChampFKLstCommissionPaye = 37
   ShowInRapportWindow = 38
   SpecialVisualize = 39
   ShowRowLine = 40
   TypeDeRapport = 41
   WhereFinDeMois = 42
   Comptabilite = 43
   ChartLstColName = 44
   ChartLstName = 45
   ChartDisplay = 46
   ChartLstNameEN = 47
   ChartDisplayEN = 48
   Actif = 49
   Updatedate = 50
   ChampFKCategorieVie = 51
   ChampPromoteur = 52
   End Enum

Public Enum e_ADupliquer
   Sinistres = 0
   Details = 1
   Downloads = 2
   Multimedia = 3
   Annuler = 4
End Enum

Public Enum e_BankInforType
   Client = 1
   Succursale = 2
End Enum

Public Enum e_Classes
   ''' <summary>
   ''' Auto is a reserved word in Visual Basic, so the brackets are needed to use it as a member
   ''' name; the member itself is Auto, with value 1.
   ''' </summary>
   [Auto] = 1
   Commercial = 2
   Habitation = 3
End Enum

Public Enum e_ControlStatus
   ''' <summary>
   ''' Normal and none are both 0, so they compare equal, and converting 0 back to text yields one
   ''' of the two names with no guaranteed choice.
   ''' </summary>
   Normal = 0
   ValidatedNotOK = 1
   none = 0
   Unknown = 2
   Edit = 3
   OK = 4
   Read = 5
End Enum

Public Enum e_Duplicata
   Police = 0
   Proposition = 1
End Enum

Public Enum e_EmplacementText
   Debut = 1
   ''' <summary>
   ''' Fin is 0 even though it is listed second, so Fin, not Debut, is the default value.
   ''' </summary>
   Fin = 0
   Curseur = 2
End Enum

Public Enum e_EncPaie
   Encaissement = 1
   Paiement = 2
End Enum

Public Enum e_FusionType
   FicheClient = 0
   Police = 1
   FaceAuto = 2
   FaceHabi = 3
   FaceVie = 4
   Sinistre = 5
   Cheque = 6
   AutorisationSAAQ = 7
   FusionAuto = 8
   FusionHabi = 9
   FusionSinistre = 10
   FaceComm = 11
End Enum

Public Enum e_HasPopup
   Ask = 0
   Always = 1
   Never = 2
End Enum

Public Enum e_InvoiceType
   Client = 1
   Fournisseur = 2
End Enum

Public Enum e_LangueCode
   FR = 0
   EN = 1
End Enum

Public Enum e_ListToMergeType
   Ville = 0
   Profession = 1
End Enum

Public Enum e_LogoType
   Facture = 1
   EtatDeCompte = 2
   Etiquette = 3
   CarteRose = 4
   FactFilligramme = 5
   Facture2 = 6
   EtatDeCompteFilligramme = 7
   CommunicationFiligramme = 8
   SimplePINFR = 9
   SimplePINEN = 10
End Enum

Public Enum e_ModeNoteAttention
   PlusieursNotesActives = 0
   UneNoteActive = 1
End Enum

Public Enum e_ModelFacture
   Papier = 1
   Pdf = 2
End Enum

''' <summary>
''' e_Status below repeats these four names with the same values 1 to 4 and adds Saving and Loading;
''' neither enum has a 0 member.
''' </summary>
Public Enum e_ModuleStep
   None = 1
   Editing = 2
   Adding = 3
   Deleting = 4
End Enum

Public Enum e_PolicePlusDunAn
   ''' <summary>
   ''' Four of the five names equal 0, so a stored 0 cannot tell Tous, OuiPareil, DateFin and
   ''' NouvelPolDateLaMemePLusUnAn apart; only PremiereSeulement (1) is distinct.
   ''' </summary>
   Tous = 0
   PremiereSeulement = 1
   OuiPareil = 0
   DateFin = 0
   NouvelPolDateLaMemePLusUnAn = 0
End Enum

Public Enum e_PositionBouttonNoteAttention
   Aucun = 0
   Avant = 1
   Apres = 2
   Attention = 3
   AttentionApres = 4
   Note = 5
   NoteApres = 6
   NoteApresAttention = 7
   AttentionApresNote = 8
End Enum

Public Enum e_RapportRightClick
   None = 0
   CommissionPaye = 1
   ConcilliationBancaire = 2
   OuvrirTransaction = 3
End Enum

Public Enum e_RechercheTel
   NomEtTel = 0
   NomSeulement = 1
   TelSeulement = 2
End Enum

Public Enum e_ResponsableTache
   Producteur = 0
   ResponsableModule = 1
End Enum

Public Enum e_SaveCarteRose
   PDF = 0
   Print = 1
   Differer = 2
   Save = 3
   DelDiff = 4
   DelSave = 5
   Email = 6
   SansPapier = 7
End Enum

Public Enum e_SoftwareStatus
   FullAccess = 1
   Consultation = 2
   AucuneLicence = 3
   LicenceExpirer = 4
   ValeurModifier = 5
End Enum

Public Enum e_Status
   None = 1
   Editing = 2
   Adding = 3
   Deleting = 4
   Saving = 5
   Loading = 6
End Enum

Public Enum e_SuccMod
   SuccMod = 0
   Succursales = 1
   Modules = 2
End Enum

Public Enum e_TacheVide
   Ask = 0
   Accept = 1
   Denied = 2
End Enum

Public Enum e_TypeCommission
   Fixe = 1
   Pourcent = 2
   ''' <summary>
   ''' POURCENTAGE_CONVENTIONNEL repeats Pourcent's value of 2, making it a second name for the same
   ''' number.
   ''' </summary>
   POURCENTAGE_CONVENTIONNEL = 2
End Enum

Public Enum e_TypeCommunication
   Client = 0
   Assureur = 1
   AutorisationSAAQ = 2
   ''' <summary>
   ''' The brackets let the keyword Auto serve as a member name; here it is 3, unlike
   ''' e_Classes.Auto, which is 1.
   ''' </summary>
   [Auto] = 3
   Habi = 4
   Sinistre = 5
   Vie = 6
   Commercial = 7
End Enum

Public Enum e_TypeFace
   Aucun = 0
   [Auto] = 1
   Habi = 2
   Comm = 3
   ''' <summary>
   ''' Propritetaire and Hab reuse the values of Auto (1) and Habi (2), so each is an alias, not a
   ''' separate case.
   ''' </summary>
   Propritetaire = 1
   Hab = 2
End Enum

Public Enum e_TypeModel
   Facture = 0
   ReleveDeCompte = 1
   Etiquette = 2
   CarteRose = 3
   T4 = 4
   T4Sum = 5
End Enum

Public Enum e_TypeProducteur
   Tous = 0
   Producteur = 1
   SousAgent = 2
End Enum

Public Enum e_TypeTaux
   Commission = 0
   Honoraire = 1
End Enum

Public Enum e_UserLevel
   Normal = 1
   Administrator = 2
End Enum

Public Enum e_UserLoginStatus
   ''' <summary>
   ''' Members are listed from 7 down to 1, but only the explicit numbers count, so OK is 1 and 0
   ''' has no name.
   ''' </summary>
   VelvovoLiteLogged = 7
   ToMutchTries = 6
   CancelledLongin = 5
   AlreadyLoggedIn = 4
   WrongCredential = 3
   NotActive = 2
   OK = 1
End Enum

Public Enum e_VersionStatus
   UpToDate = 1
   MinorOptionUpdate = 2
   MajorUpdate = 3
   Unkown = 4
End Enum

Public Enum e_acompte
   AcomptZero = 0
   OperZero = 1
   AcompteNOperZero = 2
   transaction = 3
   MultipleAcompte = 4
   soldeAcompte = 5
End Enum

Public Enum e_chart
   ''' <summary>
   ''' normal is 0 and therefore the default; the other chart kinds follow at 1 to 3.
   ''' </summary>
   normal = 0
   Pie = 1
   HorizontalBar = 2
   ConnectedLine = 3
End Enum
