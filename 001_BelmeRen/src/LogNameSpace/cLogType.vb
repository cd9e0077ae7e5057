' Assigns each kind of logged action a fixed, explicitly written integer from 1 to 75, with 17
' left unused. Because every number is written out, moving or adding members does not renumber
' existing ones, so a value kept as a plain integer still maps to the same name.
Namespace LogNameSpace
   Public Enum cLogType
      ''' <summary>
      ''' No member is 0, so an uninitialized cLogType holds a number with no name and its ToString
      ''' gives "0".
      ''' </summary>
      EditPolice = 1
      AddNewPolice = 2
      EditClient = 3
      AddNewClient = 4
      EditFicheClient = 5
      AddNewFicheClient = 6
      DeleteClient = 7
      AddCSIO = 8
      DeleteCSIO = 9
      AddGenre = 10
      EditGenre = 11
      DeleteGenre = 12
      ChangeOrderGenre = 13
      EditCabinet = 14
      EditSucc = 15
      ChangeOrderModule = 16
      '17
      EditModule = 18
      ''' <summary>
      ''' The number 17 is skipped, so from EditModule onward each value is one more than its
      ''' position in the list, and casting 17 to cLogType yields a value with no name.
      ''' </summary>
      AddModule = 19
      DeleteModule = 20
      ChangeOrderCategorie = 21
      EditCategorie = 22
      AddCategorie = 23
      DeleteCategorie = 24
      ChangeOrderProfil = 25
      EditProfil = 26
      AddProfil = 27
      DeleteProfil = 28
      DeactivateGenre = 29
      ActivateGenre = 30
      AddRightUser = 31
      ModifieRightUser = 32
      AddRightAdmin = 33
      ModifieRightAdmin = 34
      AddRightRapport = 35
      ModifieRightRapport = 36
      AddRightProducteur = 37
      ModifieRightProducteur = 38
      RenewPolice = 39
      NewProposition = 40
      NewQuote = 41
      Prop2New = 42
      Quote2Prop = 43
      Quote2New = 44
      PoliceCancel = 45
      deplace = 46
      duplicata = 47
      CarteRoseImprime = 48
      CarteRosePDF = 49
      CarteRosePDFCourriel = 50
      FactureImprimee = 51
      FacturePDF = 52
      FacturePDFCourriel = 53
      ReleveCompteImprime = 54
      ReleveComptePDF = 55
      ReleveComptePDFCourriel = 56
      ProductionDeRecus = 57
      TransfertToExcel = 58
      SansPapierDelete = 59
      SansPapierCouper = 60
      SansPapierRenommer = 61
      SansPapierCopier = 62
      AjoutConfigurationFinDeMois = 63
      ModificationConfigurationFinDeMois = 64
      ModificationDocumentFusion = 65
      ChangeOrdreFrais = 66
      VellatixCourriel = 67
      B2B2CTransfertImage = 68
      CarteRoseeDelivery = 69
      ModificationSansPapier = 70
      ModificationAssureur = 71
      NouveauAssureur = 72
      ChangeRefOperation = 73
      ChangeTauxProd = 74
      ChangerOperAvePourNouv = 75
   End Enum
End Namespace
