''' <summary>
''' Holds one editable entry (class, genre, mode, start and end dates, premium amount, reason) and
''' writes it to the database as a row in Polices followed by a matching row in Operation. The Load
''' handler reads the lookup tables and binds the combo boxes, and the genre combo is rebound from
''' m_GenresList whenever the class selection changes. SavePolice reads the current selections,
''' computes tax and commission through CalculateTaux, CalculateCommission and CalculateTauxOveload,
''' inserts the policy, then calls SaveOperation with the resulting policy number. m_OverLoadCie,
''' set by InitialiserValeur, replaces the company lookup in both saves. The close button raises
''' DeleteMe with this entry's Position and Height.
''' </summary>
Public Class ucLignAss
    Inherits System.Windows.Forms.UserControl

#Region " Custom Control Properties "



    ''' <summary>
    ''' Raised only by btnClose_Click; the handler receives the value of Position and the control's
    ''' height at the moment of the click.
    ''' </summary>
    Event DeleteMe(ByVal Position As Integer, ByVal Height As Integer)
    ''' <summary>
    ''' Filled by ChangeLange with the language entries whose code contains "CustomString", each
    ''' mapped to its text in the current language.
    ''' </summary>
    Private m_CustomString As New Generic.Dictionary(Of String, String)
    Private m_Deleteable As Boolean = True

    ''' <summary>
    ''' Holds one DataTable per row of m_LigneList, added in the same order, so table i holds the
    ''' genres of the class shown at cbLigne index i; cbLigne_SelectedIndexChanged depends on this
    ''' alignment.
    ''' </summary>
    Private m_GenresList As New cEvrorenDataSet
    Private m_LigneList As cEvrorenDataTable
    Private m_lstLangueControl As Generic.List(Of cLangue)
    Private m_ModeList As cEvrorenDataTable
    Private m_Raison As cEvrorenDataTable

    Private m_PkCabinet As Integer = 0
    Private m_PkUtilisateur As Integer = 0

    ''' <summary>
    ''' 0 means the company detail is looked up from the selected mode and the branch; any other
    ''' value is written as FKCie in both SavePolice and SaveOperation instead.
    ''' </summary>
    Private m_OverLoadCie As Integer = 0

    ''' <summary>
    ''' Only stored here and sent back through DeleteMe.
    ''' </summary>
    Public Property Position As Integer
        Get
            Return _Position
        End Get
        Set(value As Integer)
            _Position = value
        End Set
    End Property
    Private _Position As Integer
#End Region
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' m_PkCabinet filters the genres loaded in Load, and m_PkUtilisateur is written as PKUser and
    ''' passed to Log; the parameterless constructor leaves both at 0.
    ''' </summary>
    Public Sub New(ByVal PkCabinet As Integer, ByVal PkUtilisateur As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        ' Add any initialization after the InitializeComponent() call.

        m_PkCabinet = PkCabinet
        m_PkUtilisateur = PkUtilisateur
    End Sub

    Public Property UserCurrentLangCode As String = "FR"
    Public Property HisVie As Boolean = False

    ''' <summary>
    ''' Fills the controls before the caller sets values. Order matters: the genre combo must be
    ''' rebound to the chosen class before Genre is assigned, and assigning the start date triggers
    ''' uddcDebut_ValueChanged, which resets the end date, so DateFin is assigned after DateDebut.
    ''' </summary>
    Public Sub InitialiserValeur(ByVal Ligne As Integer, ByVal Genre As Integer, ByVal mode As Integer, ByVal DateDebut As Date, ByVal DateFin As Date, ByVal mtPrime As Decimal, Optional ByVal OverLoadCie As Integer = 0)
        ' Runs the Load logic directly so the combos have data sources before SelectedValue is
        ' assigned.
        ucLignAss_Load(Nothing, Nothing)
        cbLigne.SelectedValue = Ligne
        ' Called by hand so the genre list is the one for Ligne before cbGEnre.SelectedValue is
        ' set.
        cbLigne_SelectedIndexChanged(Nothing, Nothing)
        cbGEnre.SelectedValue = Genre
        cbMode.SelectedValue = mode
        uddcDebut.Value = DateDebut
        uddcFin.Value = DateFin
        txtMontant.Value = mtPrime
        cbRaison.SelectedIndex = -1
        m_OverLoadCie = OverLoadCie
    End Sub

    ''' <summary>
    ''' Checks only that each date control reports ChangedValue. Both dates are tested even when the
    ''' first one fails, so both can be marked red and ValidatedNotOK in the same pass. A passing
    ''' control gets its default colour and Normal status back.
    ''' </summary>
    Public Function DataValidated() As Boolean

        Dim IsDataValid As Boolean = True

        If Not uddcDebut.ChangedValue Then
            uddcDebut.BackColor = Color.Red
            uddcDebut.MyStatus = e_ControlStatus.ValidatedNotOK
            IsDataValid = False
        Else
            uddcDebut.BackColor = uddcDebut.MyDefaultColors
            uddcDebut.MyStatus = e_ControlStatus.Normal
        End If

        If Not uddcFin.ChangedValue Then
            uddcFin.BackColor = Color.Red
            uddcFin.MyStatus = e_ControlStatus.ValidatedNotOK
            IsDataValid = False
        Else

            uddcFin.MyStatus = e_ControlStatus.Normal
            uddcFin.BackColor = uddcFin.MyDefaultColors
        End If

        Return IsDataValid

    End Function
    ''' <summary>
    ''' Builds two parallel lists where column i is paired with value i, so every column Add must be
    ''' matched by exactly one value Add in the same order. Returns the key of the inserted
    ''' Operation row, which is negative in the HisVELVOVOLite case.
    ''' </summary>
    Private Function SaveOperation(ficheClient As Integer, Cabinet As Integer, Sucusale As Integer, LeModule As Integer,
                                   Client As Integer, IDProducteur As Integer, FKPolice As Integer, Codes As Generic.List(Of String),
                                   Optional NumOperation As Integer = 0, Optional ByVal HisVELVOVOLite As Boolean = False) As Integer
        Dim czValues As ArrayList
        Dim czColumns As ArrayList
        Dim DateOpToSave As Date
        Dim DateOperation As Date = Date.Now
        Dim sqlResult As Integer
        Dim LeNoIsraOpe As Integer
        czColumns = New ArrayList
        czValues = New ArrayList

        ' The operation date comes from the database server clock, while DateOperation comes from
        ' the local clock.
        DateOpToSave = EvrorenCDate(G_DBConnection.GetDataScalar("Select Now()"))

        czColumns.Add("FKCabinet")
        czValues.Add(Cabinet)

        czColumns.Add("FKSuccursale")
        czValues.Add(Sucusale)

        czColumns.Add("FKClient")
        czValues.Add(ficheClient)

        czColumns.Add("FkPolice")
        czValues.Add(FKPolice)

        czColumns.Add("FKModule")
        czValues.Add(LeModule)

        czColumns.Add("NoIARD")
        czValues.Add(GetTraduction("CustomStringPolNoQuote", Me.Name))


        czColumns.Add("TypePol")
        czValues.Add(CType(Me.cbMode.SelectedItem, DataRowView)("CodeFR"))

        czColumns.Add("DateOp")
        czValues.Add(DateOpToSave)

        czColumns.Add("DateEff")
        czValues.Add(DateOperation)

        czColumns.Add("DatePeriode")
        ' DatePeriode takes the later of the two clocks. For example, a local time of 10:05
        ' against a server time of 10:03 stores the local time.
        If DateOperation > DateOpToSave Then
            czValues.Add(DateOperation)
        Else
            czValues.Add(DateOpToSave)
        End If

        czColumns.Add("FKGenre")
        czValues.Add(cbGEnre.SelectedValue)

        czColumns.Add("FKClasse")
        czValues.Add(cbLigne.SelectedValue)

        czColumns.Add("FKCodeSousCode")
        ' Codes must hold at least two entries, the code and the sub-code, which are used both for
        ' this lookup and for the Code and SousCode columns.
        czValues.Add(G_DBConnection.GetDataScalar("SELECT PKCodeSousCode FROM LstCodeSousCodes WHERE `Code` = '" & Codes(0) & "' AND SousCode = '" & Codes(1) & "';", 0))

        czColumns.Add("Code")
        czValues.Add(Codes(0))

        czColumns.Add("SousCode")
        czValues.Add(Codes(1))

        czColumns.Add("PkProducteur")
        czValues.Add(IDProducteur)

        czColumns.Add("PKUser")
        czValues.Add(m_PkUtilisateur)

        ' Both column names are added first, then each branch adds the company value and then its
        ' Tax, which keeps the pairs aligned.
        czColumns.Add("FKCie")
        czColumns.Add("Tax")
        If m_OverLoadCie = 0 Then
            ' Uses the first company detail, ordered by Code, whose Code is set for the selected
            ' mode and branch. SavePolice repeats the same query.
            Dim CieDetail As String = G_DBConnection.GetDataScalar("SELECT PKCieDetail FROM CieDetails WHERE `Code` IS NOT NULL AND FKMode = " & EvrorenCInt(cbMode.SelectedValue, 0).ToString & " AND FKSuccursale = " & Sucusale & " ORDER BY `Code` LIMIT 1").ToString()
            czValues.Add(CieDetail)
            czValues.Add(G_DBConnection.GetDataScalar(String.Format("SELECT Tax FROM CieDetails WHERE PKCieDetail = {0};", CieDetail), "Cabinet"))
        Else
            czValues.Add(m_OverLoadCie)
            czValues.Add(G_DBConnection.GetDataScalar(String.Format("SELECT Tax FROM CieDetails WHERE PKCieDetail = {0};", m_OverLoadCie), "Cabinet"))
        End If

        ' Every amount, rate and tax column starts at zero in the operation row.
        czColumns.Add("MontantBrut")
        czValues.Add(0)

        czColumns.Add("TauxComiUser")
        czValues.Add(0)

        czColumns.Add("MontantComiUser")
        czValues.Add(0)

        czColumns.Add("TauxComiProd")
        czValues.Add(0)

        czColumns.Add("MontantComiProd")
        czValues.Add(0)

        czColumns.Add("TauxComiComp")
        czValues.Add(0)

        czColumns.Add("MontantComiComp")
        czValues.Add(0)

        czColumns.Add("NonTaxable")
        czValues.Add(0)

        czColumns.Add("MontantTaxe")
        czValues.Add(0)

        czColumns.Add("TauxTaxe")
        czValues.Add(0)

        czColumns.Add("RaisonCode")
        czColumns.Add("RaisonDesc")
        ' With no reason selected, both reason columns get empty strings.
        If cbRaison.SelectedValue IsNot Nothing Then
            czValues.Add(cbRaison.SelectedValue.ToString())
            czValues.Add(cbRaison.Text.ToString())
        Else
            czValues.Add(String.Empty)
            czValues.Add(String.Empty)
        End If

        ' Enrgistrement dans la table operation
        sqlResult = G_DBConnection.Insert("Operation", czColumns, czValues)
        ' Rekeys the new row to a negative key one below the current minimum, or to -1 when no key
        ' is negative yet. For example, a minimum of -4 gives -5, and a minimum of 12 gives -1.
        If HisVELVOVOLite = True Then
            LeNoIsraOpe = G_DBConnection.GetDataScalar("SELECT MIN(PkOperation) FROM Operation")
            If LeNoIsraOpe < 0 Then
                LeNoIsraOpe = LeNoIsraOpe - 1
            Else
                LeNoIsraOpe = -1
            End If
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET PkOperation = " & LeNoIsraOpe & " WHERE PkOperation = " & sqlResult)
            sqlResult = LeNoIsraOpe
        End If

        ' Si c'est la première opération donc la soumission
        'le champs NumOperation est 0 , qui signifie que le champs est egale au PkOeration de cette ligne
        If NumOperation = 0 Then
            ' Uses sqlResult after any rekeying, so the row points to its own final key.
            G_DBConnection.Update("Operation", New List(Of String) From {"NumOperation"}, New List(Of String) From {sqlResult.ToString()}, "PkOperation =" & sqlResult.ToString(), False)
        End If

        ' When the client's profile is one flagged IfThisProfileUpgradeProspect for the client's
        ' cabinet, the client is moved to that cabinet's ProspectProfileToUse profile.
        If CBool(G_DBConnection.GetDataScalar("SELECT (FKProfil IN (SELECT PKProfil FROM `Profils` WHERE `IfThisProfileUpgradeProspect` <> 0 AND `Profils`.`FKCabinet` = FC.`FKCabinet`)) AS checking FROM `FicheClient` FC WHERE  `PKFicheClient` = " & ficheClient)) = True Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient SET FKProfil = (SELECT PKProfil FROM `Profils` WHERE `ProspectProfileToUse` <> 0 AND `Profils`.`FKCabinet` = FicheClient.`FKCabinet`) WHERE `PKFicheClient` = " & ficheClient)
        End If

        Return sqlResult
    End Function

    ''' <summary>
    ''' Returns the policy number passed on to SaveOperation and Log. In the normal path it throws
    ''' NoPolicyCreatedException, carrying every column and value, when no PoliceNum is found for
    ''' the client after the insert.
    ''' </summary>
    Public Function SavePolice(ficheClient As Integer, Cabinet As Integer, Sucusale As Integer,
                               StatusPolice As Integer, LeModule As Integer, Client As Integer, Assure As Integer,
                               IDProducteur As Integer, Optional ByVal HisVELVOVOLite As Boolean = False
                               ) As Integer
        Dim czValues As New ArrayList
        Dim czColumns As New ArrayList

        Dim DateDebut As Date = Me.uddcDebut.Value
        Dim DateFin As Date = Me.uddcFin.Value
        Dim PkPoliceCree As Integer = 0
        Dim cieDetail As Integer = 0

        czColumns.Add("FKCabinet")
        czValues.Add(Cabinet)

        czColumns.Add("FKSuccursales")
        czValues.Add(Sucusale)

        czColumns.Add("FKStatusPolice")
        czValues.Add(StatusPolice)

        czColumns.Add("FKFicheClient")
        czValues.Add(ficheClient)

        czColumns.Add("FKClasse")
        czValues.Add(cbLigne.SelectedValue)

        czColumns.Add("FKGenre")
        ' Reads PKGenre from the selected row, so a genre must be selected; with no selection the
        ' cast gives Nothing and the indexer fails.
        czValues.Add(CType(Me.cbGEnre.SelectedItem, DataRowView)("PKGenre"))

        czColumns.Add("FKModule")
        czValues.Add(LeModule)

        czColumns.Add("FKClient")
        czValues.Add(Client)

        czColumns.Add("FKAssure")
        czValues.Add(Assure)

        czColumns.Add("FKEmployer")
        czValues.Add(IDProducteur)

        cieDetail = G_DBConnection.GetDataScalar("SELECT PKCieDetail FROM CieDetails WHERE `Code` IS NOT NULL AND FKMode = " & EvrorenCInt(cbMode.SelectedValue, 0).ToString & " AND FKSuccursale = " & Sucusale & " ORDER BY `Code` LIMIT 1")
        ' A nonzero override replaces the company found by mode and branch, and the chosen value
        ' also drives the commission lookup below.
        If m_OverLoadCie <> 0 Then cieDetail = m_OverLoadCie
        czColumns.Add("FKCie")
        czValues.Add(cieDetail.ToString())

        czColumns.Add("TaxeTaux")
        czValues.Add(CalculateTaux(ficheClient))

        ' The column name depends on the commission type, while the value is always written with
        ' the invariant culture so the decimal separator is a dot.
        Dim Comm As Commission = CalculateCommission(ficheClient, cieDetail)
        If Comm.Type = e_TypeCommission.Pourcent Then
            czColumns.Add("CommissionPourcent")
        Else
            czColumns.Add("CommissionMontant")
        End If
        czValues.Add(Comm.Montant.ToString(System.Globalization.CultureInfo.InvariantCulture))


        czColumns.Add("Solde")
        czValues.Add(0)

        czColumns.Add("PrimeTotal")
        czValues.Add(txtMontant.Value)

        czColumns.Add("PrimeAnnuel")
        czValues.Add(0)

        czColumns.Add("NoPolice")
        czValues.Add(GetTraduction("CustomStringPolNoQuote", Me.Name))

        czColumns.Add("DateEffective")
        czValues.Add(uddcDebut.DateInMySqlString)

        ' calcul de la Date d'echeance
        czColumns.Add("DateEcheance")

        Dim nouvelleDateFin As Date
        ' When the end date is not after the start date, the due date becomes the start date plus
        ' one year. For example, a start and end on the same day D give D one year later.
        If DateFin <= DateDebut Then
            nouvelleDateFin = DateDebut
            nouvelleDateFin = nouvelleDateFin.AddYears(1)
        Else
            nouvelleDateFin = uddcFin.Value
        End If

        czValues.Add(nouvelleDateFin.ToMysqlDateString())

        ' Calcul de la date de fin ou la Prime (Montant) est valide.

        czColumns.Add("DateFinTauxNouvelle")

        ' Cabinet setting: PremiereSeulement limits the premium period to one year from the start
        ' date, and any other value uses the due date computed above.
        Dim polPlusDunAnTousPareil As e_PolicePlusDunAn = G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets")


        If polPlusDunAnTousPareil = e_PolicePlusDunAn.PremiereSeulement Then
            czValues.Add(uddcDebut.Value.AddYears(1).ToMysqlDateString())
        Else
            czValues.Add(nouvelleDateFin.ToMysqlDateString())
        End If


        czColumns.Add("FKMode")
        czValues.Add(cbMode.SelectedValue)

        czColumns.Add("Montant")
        czValues.Add(txtMontant.Value)

        czColumns.Add("DateCreation")
        czValues.Add(Date.Now)

        czColumns.Add("Periode")
        ' Applies the same rule as the due date (start plus one year when the end is not after the
        ' start) and stores the month difference between that end and the start.
        czValues.Add(CDate(IIf((DateFin <= DateDebut), DateDebut.AddYears(1), DateFin)).MonthDifference(DateDebut))

        ' The key returned by Insert is replaced in both branches below.
        PkPoliceCree = G_DBConnection.Insert("Polices", czColumns, czValues)

        If HisVELVOVOLite = True Then
            Dim LeNoIsraOpe As Integer
            ' Same negative numbering as in SaveOperation, applied to PoliceNum and located
            ' through VELVOVOLitePK.
            LeNoIsraOpe = G_DBConnection.GetDataScalar("SELECT MIN(PoliceNum) FROM Polices WHERE " & ficheClient)
            If LeNoIsraOpe < 0 Then
                LeNoIsraOpe = LeNoIsraOpe - 1
            Else
                LeNoIsraOpe = -1
            End If
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET PoliceNum = " & LeNoIsraOpe & " WHERE VELVOVOLitePK = " & PkPoliceCree)
            PkPoliceCree = LeNoIsraOpe
        Else
            ' Takes the highest PoliceNum for the client as the number of the row just inserted; 0
            ' means none was found.
            PkPoliceCree = G_DBConnection.GetDataScalarNumeric("Select MAX(PoliceNum) FROM Polices WHERE FKFicheClient = " & ficheClient, 0.0)

            If PkPoliceCree = 0 Then
                Dim czValeur As New Generic.Dictionary(Of String, String)
                ' Turns the parallel lists into a dictionary so the exception carries the values
                ' that were attempted.
                For i = 0 To czColumns.Count - 1
                    czValeur.Add(czColumns(i).ToString(), czValues(i).ToString())
                Next
                Throw New NoPolicyCreatedException(czValeur)
            End If
        End If

        ' NumOperation 0 makes the new operation its own NumOperation, and the NewQuote codes
        ' supply Code and SousCode.
        SaveOperation(ficheClient, Cabinet, Sucusale, LeModule, Client, IDProducteur, PkPoliceCree, g_Config.Codes.NewQuote, 0, HisVELVOVOLite)

        Log(m_PkUtilisateur, LogNameSpace.cLogType.NewQuote, ficheClient, PkPoliceCree, New Generic.Dictionary(Of String, Object))

        Return PkPoliceCree
    End Function
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        RaiseEvent DeleteMe(Position, Me.Height)
    End Sub

    Private Sub cbLigne_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLigne.SelectedIndexChanged

        ' Binds the genre table at the same index as the selected class; this needs Load to have
        ' filled m_GenresList in the same order as m_LigneList.
        cbGEnre.DataSource = m_GenresList.Tables(cbLigne.SelectedIndex)

        cbGEnre.DisplayMember = "DescLong" & UserCurrentLangCode
        cbGEnre.ValueMember = "PKGenre"
    End Sub

    ''' <summary>
    ''' Swaps the last two characters of each display member for the new code, for example
    ''' "DescLongFR" becomes "DescLongEN", so language codes must be two characters long. It then
    ''' reloads this control's language entries into m_CustomString.
    ''' </summary>
    Public Sub ChangeLange(ByVal NewLandCode As String)
        UserCurrentLangCode = NewLandCode
        cbGEnre.DisplayMember = cbGEnre.DisplayMember.Substring(0, cbGEnre.DisplayMember.Length - 2) + UserCurrentLangCode
        cbLigne.DisplayMember = cbLigne.DisplayMember.Substring(0, cbLigne.DisplayMember.Length - 2) + UserCurrentLangCode
        cbMode.DisplayMember = cbMode.DisplayMember.Substring(0, cbMode.DisplayMember.Length - 2) + UserCurrentLangCode

        m_lstLangueControl = G_DBConnection.LoadingLangue("ucLignAss")
        For Each h As cLangue In m_lstLangueControl
            Try
                If InStr(h.Code, "CustomString") > 0 Then
                    If m_CustomString.ContainsKey(h.Code) Then
                        ' The language code is parsed by name into e_LangueCode; an entry that
                        ' fails is skipped by the empty Catch, and the loop goes on.
                        m_CustomString(h.Code) = h.TextLng([Enum].Parse(GetType(e_LangueCode), UserCurrentLangCode)).ToString
                    Else
                        m_CustomString.Add(h.Code, h.TextLng([Enum].Parse(GetType(e_LangueCode), UserCurrentLangCode)).ToString)
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    Public Sub SetFocus()
        cbLigne.Focus()
    End Sub

    Private Sub ucLignAss_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skips database access when the control is open in the designer.
        If Not Me.DesignMode Then

            m_LigneList = G_DBConnection.GetDataTable("SELECT * FROM Classes", False)

            ' Loads one genre query per class in class order, keeping only active genres of this
            ' cabinet, ordered by CustomOrder.
            For Each row As DataRow In m_LigneList.Rows
                m_GenresList.Tables.Add(G_DBConnection.GetDataTable("SELECT * FROM Genres WHERE Classe = '" & row("Classe").ToString() & "' AND FKCabinet = " & m_PkCabinet.ToString() & " AND Active <> 0 ORDER BY  Active DESC,CustomOrder ASC;", False))
            Next

            m_ModeList = G_DBConnection.GetDataTable("SELECT * FROM LstMode ORDER BY CustomOrder", False)
            m_Raison = G_DBConnection.GetDataTable("SELECT * FROM OperRaisons WHERE Actif = 1 AND QuotationRaison = 1", False)

            'Fill the line
            cbLigne.DisplayMember = "DescLong" & UserCurrentLangCode
            cbLigne.ValueMember = "PKClasse"
            ' Genres are loaded before this binding because assigning DataSource can raise
            ' SelectedIndexChanged, which indexes m_GenresList.
            cbLigne.DataSource = m_LigneList

            cbMode.DisplayMember = "Text" & UserCurrentLangCode
            cbMode.ValueMember = "PKMode"
            cbMode.DataSource = m_ModeList

            cbRaison.DisplayMember = "Desc" & UserCurrentLangCode
            cbRaison.ValueMember = "PKOperRaison"
            cbRaison.DataSource = m_Raison
            ' Binding selects the first reason, so the selection is cleared to leave no reason by
            ' default.
            cbRaison.SelectedIndex = -1

            ' Fills m_CustomString and m_lstLangueControl for the current language.
            ChangeLange(UserCurrentLangCode)
        End If
    End Sub

    Private Sub uddcDebut_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles uddcDebut.ValueChanged
        ' Every change to the start date overwrites the end date with the start date plus one
        ' year, including an end date the user chose earlier.
        uddcFin.Value = uddcDebut.Value.AddYears(1)
    End Sub

    ''' <summary>
    ''' Shows or hides the close button, so a non-deletable entry cannot raise DeleteMe.
    ''' </summary>
    Public Property Deleteable() As Boolean
        Get
            Return m_Deleteable
        End Get
        Set(ByVal value As Boolean)
            m_Deleteable = value
            If value Then
                btnClose.Visible = True
            Else
                btnClose.Visible = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Expects every field to be set; m_lstLangueControl is only assigned by ChangeLange, which
    ''' Load calls outside design mode.
    ''' </summary>
    Overloads Sub Dispose()
        m_CustomString.Clear()
        m_CustomString = Nothing

        m_GenresList.Dispose()
        m_GenresList = Nothing

        m_LigneList.Dispose()
        m_LigneList = Nothing

        m_lstLangueControl.Clear()
        m_lstLangueControl = Nothing

        m_ModeList.Dispose()
        m_ModeList = Nothing

        m_Raison.Dispose()
        m_Raison = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Returns "0" when the client's TPA is not "Y" or the selected mode is g_PKDirect. Otherwise
    ''' it returns the selected genre's TauxTaxe rounded to two places. With TPA "Y" and no genre
    ''' selected, no Return is reached, so the function returns Nothing.
    ''' </summary>
    Private Function CalculateTaux(ByVal FicheClient As Integer) As String
        Dim hasTPA As String = G_DBConnection.GetDataScalar("SELECT TPA FROM FicheClient WHERE PKFicheClient = " & FicheClient).ToString()
        If hasTPA = "Y" Then

            If EvrorenCInt(CType(Me.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKDirect Then
                Return "0"
            End If
            If Not IsNothing(Me.cbGEnre.SelectedItem) Then
                Return Math.Round(EvrorenCDec(CType(Me.cbGEnre.SelectedItem, DataRowView)("TauxTaxe")), 2).ToString()
            End If
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' Starts from 0 percent. When the client's HonProf is not "N", it reads the rate history for
    ''' the client's branch (or branch 0) and cabinet and keeps the newest rate for the given
    ''' company detail that takes effect on or before the start date. It then always applies
    ''' CalculateTauxOveload.
    ''' </summary>
    Private Function CalculateCommission(ByVal ficheClient As Integer, ByVal assureur As Integer) As Commission
        Dim Commis As New Commission()
        Commis.Montant = 0.0
        Commis.Type = e_TypeCommission.Pourcent

        Dim infoData As DataTable

        infoData = G_DBConnection.GetDataTable("SELECT * FROM FicheClient WHERE PKFicheClient = " & ficheClient.ToString(), False)

        ' Requires the client row to exist; an empty result fails here.
        Dim fiche As DataRow = infoData.Rows(0)

        If fiche("HonProf").ToString() <> "N" Then
            Dim Datedebut As Date = uddcDebut.Value
            ' An unset start date falls back to the current time for the rate lookup.
            If uddcDebut.Value = g_DateNull Then
                Datedebut = Now()
            End If

            Dim infoCie As DataTable = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_ListCommissionAssureur", New Generic.Dictionary(Of String, Object) From {{"pWhere", "WHERE  (CD.FKSuccursale = 0 OR CD.FKSuccursale = " & fiche("FKSucc").ToString() & ") AND CD.Active <> 0 AND CD.FKCabinet = " & fiche("FKCabinet").ToString()},
                                                                                                                                         {"pOrder", "ORDER BY `CD`.`PKCieDetail`,`CFTC`.`DateEffet` DESC,`CFTC`.`PKCieDetailsTauxCommissions` DESC"},
                                                                                                                                         {"pChamps", " CD.PKCieDetail AS CD_PKCieDetail, CFTC.PKCieDetailsTauxCommissions AS CFTC_PKCieDetailsTauxCommissions, CFTC.TauxAuto AS CFTC_TauxAuto, CFTC.TauxHabit AS CFTC_TauxHabit, CFTC.TauxCommercial AS CFTC_TauxCommercial,CFTC.TypeCommission AS CFTC_TypeCommission,CFTC.DateEffet AS CFTC_DateEffet"},
                                                                                                                                         {"pGroup", ""}})

            infoCie.DefaultView.RowFilter = "CD_PKCieDetail = " & assureur.ToString() & " AND CFTC_DateEffet <='" & Datedebut.ToString("yyyy-MM-dd") & "'"
            ' Newest effective date first, ties broken by the highest rate key, so row 0 is the
            ' rate in force.
            infoCie.DefaultView.Sort = "CFTC_DateEffet desc,CFTC_PKCieDetailsTauxCommissions desc"
            If infoCie.DefaultView.Count > 0 Then

                Commis.Type = CType([Enum].Parse(GetType(e_TypeCommission), infoCie.DefaultView(0)("CFTC_TypeCommission").ToString()), e_TypeCommission)
                ' The selected class names which rate column to read through
                ' NomChampTaxeCieDetail, for example a column such as CFTC_TauxAuto.
                Commis.Montant = Math.Round(EvrorenCDec(infoCie.DefaultView(0)(CType(CType(cbLigne.SelectedItem, DataRowView)("NomChampTaxeCieDetail").ToString(), String))), 2)
            Else

                Commis.Montant = 0.0
                Commis.Type = e_TypeCommission.Pourcent
            End If
        End If

        CalculateTauxOveload(Commis, assureur, Integer.Parse(fiche("FKSucc").ToString()))

        Return Commis
    End Function

    ''' <summary>
    ''' Looks for the latest CommissionAssureurGenre row created on or before the start date that
    ''' matches the company, genre, branch and mode. If one exists, it replaces Montant with Amount
    ''' for Fixe commissions or with Taux otherwise, and the type is left unchanged.
    ''' </summary>
    Private Sub CalculateTauxOveload(ByRef commission As Commission, ByVal assureur As Integer, ByVal succursale As Integer)

        Dim listCustomCommission As System.Data.DataTable
        Dim query, Datedebut As String
        query = "SELECT Taux, Amount, CreateDate FROM CommissionAssureurGenre WHERE FKAssureur = " & assureur.ToString() &
                " AND FKGenre = " & cbGEnre.SelectedValue.ToString() & " AND FKSuccursale = " & succursale.ToString() &
                " AND FKMode = " & cbMode.SelectedValue.ToString() & " AND CreateDate <= '{0}' ORDER BY CreateDate DESC LIMIT 1"

        Datedebut = String.Empty

        Datedebut = uddcDebut.Value.ToMysqlDateTimeString()

        ' Fills the {0} placeholder with the start date as a MySQL date-time string.
        query = String.Format(query, Datedebut)
        listCustomCommission = G_DBConnection.GetDataTable(query, False)

        If listCustomCommission.Rows.Count > 0 Then
            If commission.Type = e_TypeCommission.Fixe Then
                commission.Montant = Double.Parse(listCustomCommission.Rows(0)("Amount").ToString())
            Else
                commission.Montant = Double.Parse(listCustomCommission.Rows(0)("Taux").ToString())
            End If
        End If

    End Sub

End Class
