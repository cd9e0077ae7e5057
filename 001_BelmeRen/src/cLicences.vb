Imports Microsoft.VisualBasic.CompilerServices

Public Class cLicences
    ''' <summary>
    ''' Upper bound for the fiche keys held in lstOuverture, which CanOpenMore checks; LoadLicence
    ''' fills it from NbFCEmployer and SetMaxFiche can overwrite it later.
    ''' </summary>
    Private NbMaxFCOuverte As Integer
    Private DateExpiration As DateTime
    ''' <summary>
    ''' Keys added by AddFiche and taken out by RemoveFiche; duplicates are not rejected, so adding
    ''' the same key twice uses two slots of NbMaxFCOuverte.
    ''' </summary>
    Private lstOuverture As List(Of Integer) = New List(Of Integer)()
    Private AccesVie As Boolean = False
    Private AccesComptabilite As Boolean = False
    Private AccesEmailPersonalise As Boolean = False
    ''' <summary>
    ''' Stays Nothing until LoadLicence runs, so TransferAppelSansCommentaire needs LoadLicence to
    ''' have been called first.
    ''' </summary>
    Private TableLicence As cEvrorenDataTable
    Private Loaded As Boolean = False
    Private AccesPolicyWorks As Boolean = False
    Private AccesBrovada As Boolean = False
    Private AccesVELVOVOLite As Boolean = False
    Private AccessCommercial As Boolean = False
    Private AccessB2B2C As Boolean = False
    Private AccessTAPI As Boolean = False
    Private AccessFoneco As Boolean = False
    Private AccessMCJ As Boolean = False
    Private MaxFCTransfere As Integer
    ''' <summary>
    ''' Starts False, so IsTempered reports True until LoadLicence finds a licence row whose
    ''' verification hash matches.
    ''' </summary>
    Private NotTempered As Boolean = False
    ''' <summary>
    ''' Defaults to True and keeps that value when the PDFEncryptFact column is absent.
    ''' </summary>
    Private PDFEncrypt As Boolean = True
    Private AccesWeb As Boolean = False
    Private AccessSMS As Boolean = False
    Private ComptabiliteSeulement As Boolean = False
    Private LaTaxePersonaliser As Boolean = False

    ReadOnly Property HasAccessEmailPersonalise As Boolean
        Get
            Return AccesEmailPersonalise
        End Get
    End Property

    ReadOnly Property HasAccessToComm As Boolean
        Get
            Return AccessCommercial
        End Get
    End Property

    ReadOnly Property HasAccessToSMS As Boolean
        Get
            Return AccessSMS
        End Get
    End Property

    WriteOnly Property SetAccessToSMS As Boolean
        Set(value As Boolean)
            AccessSMS = value
        End Set
    End Property
    ReadOnly Property CanUploadToListen As Boolean
        Get
            ' Either the B2B2C or the MCJ licence flag is enough to allow the upload.
            Return AccessB2B2C Or AccessMCJ
        End Get
    End Property
    ReadOnly Property HasIntegrationTelephonique As Boolean
        Get
            Return AccessB2B2C Or AccessFoneco Or AccessMCJ
        End Get
    End Property
    ReadOnly Property HasAccessToB2B2C As Boolean
        Get
            Return AccessB2B2C
        End Get
    End Property
    ReadOnly Property HasAccessToFoneco As Boolean
        Get
            Return AccessFoneco
        End Get
    End Property

    ReadOnly Property HasAccessToMCJ As Boolean
        Get
            Return AccessMCJ
        End Get
    End Property

    ReadOnly Property HasAccessToTAPI As Boolean
        Get
            Return AccessTAPI
        End Get
    End Property


    ReadOnly Property HasAccesToVie As Boolean
        Get
            Return AccesVie
        End Get
    End Property
    ReadOnly Property IsTempered As Boolean
        Get
            Return Not NotTempered
        End Get
    End Property
    ReadOnly Property HasAccesWeb As Boolean
        Get
            Return AccesWeb
        End Get
    End Property
    ReadOnly Property HasAccesToComptabilite As Boolean
        Get
            Return AccesComptabilite
        End Get
    End Property
    ReadOnly Property HasRows As Boolean
        Get
            ' Loaded is checked first, so the short-circuit never touches TableLicence while it is
            ' still Nothing.
            Return Loaded AndAlso TableLicence.Rows.Count > 0
        End Get
    End Property
    WriteOnly Property SetMaxFiche As Integer
        Set(value As Integer)
            NbMaxFCOuverte = value
        End Set
    End Property
    ReadOnly Property GetMaxFiche As Integer
        Get
            Return NbMaxFCOuverte
        End Get
    End Property
    ReadOnly Property CanOpenMore As Boolean
        Get
            ' With a maximum of 3 and keys {5, 8, 9} held, 3 < 3 is False; with a maximum of 0 no
            ' fiche can ever be opened.
            Return lstOuverture.Count < NbMaxFCOuverte
        End Get
    End Property
    ReadOnly Property AlreadyOpened(ByVal PKFicheClient As Integer) As Boolean
        Get
            Return lstOuverture.Contains(PKFicheClient)
        End Get
    End Property
    ReadOnly Property GetExpiration As DateTime
        Get
            Return DateExpiration
        End Get
    End Property
    ReadOnly Property GetAccesPolicyWorks As Boolean
        Get
            Return AccesPolicyWorks
        End Get
    End Property
    ReadOnly Property GetAccesBrovada As Boolean
        Get
            Return AccesBrovada
        End Get
    End Property
    ReadOnly Property GetEncryptFactPDF As Boolean
        Get
            Return PDFEncrypt
        End Get
    End Property
    ReadOnly Property TaxePersonaliser As Boolean
        Get
            Return LaTaxePersonaliser
        End Get
    End Property
    ReadOnly Property ComptabilityOnly As Boolean
        Get
            Return ComptabiliteSeulement
        End Get
    End Property
    ''' <summary>
    ''' Only row 0 of the Licences table is read. Columns that are read directly must exist and be
    ''' non-null, or the cast throws. Optional columns are guarded by Columns.Contains and otherwise
    ''' keep their field defaults.
    ''' </summary>
    Sub LoadLicence(ByVal FKCabinet As Integer)
        TableLicence = G_DBConnection.GetDataTable("SELECT * FROM Licences", False)
        ' Set even when the table is empty, so HasRows then returns False while every flag keeps
        ' its default.
        Loaded = True
        If TableLicence.Rows.Count > 0 Then
            NbMaxFCOuverte = mEvroren.EvrorenCInt(TableLicence.Rows(0)("NbFCEmployer"), 0)
            ' CType throws InvalidCastException if Expiration holds DBNull, which would stop the
            ' load before the later flags are set.
            DateExpiration = CType(TableLicence.Rows(0)("Expiration"), DateTime)
            AccesVie = CType(TableLicence.Rows(0)("AccesVie"), Boolean)
            AccesComptabilite = CType(TableLicence.Rows(0)("AccesComptabilite"), Boolean)
            AccesPolicyWorks = CType(TableLicence.Rows(0)("AccesPolicyWorks"), Boolean)
            If TableLicence.Columns.Contains("AccesEmailCustomizer") Then
                AccesEmailPersonalise = CType(TableLicence.Rows(0)("AccesEmailCustomizer"), Boolean)
            End If
            AccesVELVOVOLite = CType(TableLicence.Rows(0)("AccessVELVOVOLite"), Boolean)
            MaxFCTransfere = CType(TableLicence.Rows(0)("NbMaxFCTransfer"), Integer)
            AccesBrovada = CType(TableLicence.Rows(0)("AccesBrovada"), Boolean)
            If (TableLicence.Columns.Contains("AccessB2B2C")) Then AccessB2B2C = CType(TableLicence.Rows(0)("AccessB2B2C"), Boolean)
            If TableLicence.Columns.Contains("AccessTAPI") Then AccessTAPI = CType(TableLicence.Rows(0)("AccessTAPI"), Boolean)
            If TableLicence.Columns.Contains("AccessFoneco") Then AccessFoneco = CType(TableLicence.Rows(0)("AccessFoneco"), Boolean)
            If TableLicence.Columns.Contains("AccessMCJ") Then AccessMCJ = CType(TableLicence.Rows(0)("AccessMCJ"), Boolean)
            AccessCommercial = CType(TableLicence.Rows(0)("AccessCommercial"), Boolean)
            ' The check runs in SQL: the SHA-224 hash of ID, Expiration, LicOuverture and
            ' DateAcquisition, concatenated, must equal VerificationCode, and the resulting true
            ' or false is cast to Boolean.
            NotTempered = CType(G_DBConnection.GetDataScalar("SELECT SHA2(CONCAT(ID, Expiration, `LicOuverture`, `DateAcquisition`),224) = `VerificationCode` FROM Licences;", True), Boolean)
            If TableLicence.Columns.Contains("PDFEncryptFact") Then PDFEncrypt = CType(TableLicence.Rows(0)("PDFEncryptFact"), Boolean)
            If TableLicence.Columns.Contains("AccessWeb") Then AccesWeb = CType(TableLicence.Rows(0)("AccessWeb"), Boolean)
            If TableLicence.Columns.Contains("AccessSMS") Then AccessSMS = CType(TableLicence.Rows(0)("AccessSMS"), Boolean)
            If TableLicence.Columns.Contains("TaxePersonaliser") Then LaTaxePersonaliser = CType(TableLicence.Rows(0)("TaxePersonaliser"), Boolean)
            If TableLicence.Columns.Contains("ComptabiliteOnly") Then ComptabiliteSeulement = CType(TableLicence.Rows(0)("ComptabiliteOnly"), Boolean)
        End If
    End Sub

    ReadOnly Property TransferAppelSansCommentaire As Boolean
        Get
            ' The AndAlso chain returns False for an empty table or a missing column before any
            ' cast is attempted.
            Return TableLicence.Rows.Count > 0 AndAlso TableLicence.Columns.Contains("TransferAppelSansCommentaire") AndAlso CType(TableLicence.Rows(0)("TransferAppelSansCommentaire"), Boolean)
        End Get
    End Property

    Sub AddFiche(ByVal PKFicheClient As Integer)
        lstOuverture.Add(PKFicheClient)
    End Sub
    Sub RemoveFiche(ByVal PKFicheClient As Integer)
        If lstOuverture.Contains(PKFicheClient) Then
            ' List.Remove deletes only the first occurrence, so a key added twice stays held after
            ' one removal.
            lstOuverture.Remove(PKFicheClient)
        End If
    End Sub
    ReadOnly Property MaxTransfer As Integer
        Get
            Return MaxFCTransfere
        End Get
    End Property
    ReadOnly Property HasVELVOVOLite As Boolean
        Get
            Return AccesVELVOVOLite
        End Get
    End Property
    Public Function IsActif() As Boolean
        ' Queries the database again on every call instead of using the loaded fields, combining
        ' the hash match with an expiry later than the current server time.
        Return CType(G_DBConnection.GetDataScalar("SELECT SHA2(CONCAT(ID, Expiration, `LicOuverture`, `DateAcquisition`),224) = `VerificationCode` AND Expiration > NOW() FROM Licences;", False), Boolean)
    End Function

End Class
