' Builds the policy add/edit control for one client and one policy number, in a mode picked by the
' caller. The constructor stores its arguments in fields, then loads the lookup tables (classes,
' modes, genres per class, commission rates, producers, insurers) and binds them to the combo
' boxes. A Select Case on the mode then loads or reads the stored policy and enables, hides or
' locks controls. After that, the same sequence runs for every mode: set up the fees control,
' maybe reset the producer, set the financier, compute the term or recalculate, recompute tax,
' record the starting amount and clear m_Loading. The public properties below hold the shared
' amounts and flags that the control's other methods read and update.
Imports BelmeRen.Common
Imports System.Windows.Forms
Imports System.Linq
Imports System.Collections.Generic

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable


    ''' <summary>
    ''' One ucPoliceMultiAnnee per multi-year line. In Consultation a non-empty list makes the
    ''' constructor show the stored SoldeHon and SoldeFraisDivers totals instead of the per-line fee
    ''' controls.
    ''' </summary>
    Friend listeMultiAnnee As List(Of ucPoliceMultiAnnee) = New List(Of ucPoliceMultiAnnee)
#Region "Variables"
    ''' <summary>
    ''' A negative PKPolices turns the mode into AjoutPW. NewFicheClient is read only in Duplicata,
    ''' for the cabinet, branch and module IDs and for the default producer, so it must be supplied
    ''' in that mode or its Item calls fail. The parent form becomes this control's Parent.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, _
                   ByVal Mode As e_Mode, _
                   ByVal FicheClient As DataRow, _
                   ByVal PKPolices As Integer, _
                   ByVal CustomString As Dictionary(Of String, String), _
                   ByRef parent As System.Windows.Forms.Form, _
                   Optional ByVal NewFicheClient As DataRow = Nothing)

        Dim EsInVELVOVOLite As Boolean

        m_CustomString = CustomString
        InitializeComponent()

        ' True only when the VELVOVOLite setting exists and is nonzero.
        HisVELVOVOLite = If(Not mEvroren.g_Settings.ContainsKey("VELVOVOLite") OrElse CInt(mEvroren.g_Settings("VELVOVOLite")) = 0, False, True)

        ' These fields are read directly by the Select Case below, for example m_PoliceNum and
        ' m_RowFicheClient in the Polices queries of Avenant and PreFacturation.
        m_user = user
        m_Mode = Mode
        m_PoliceNum = PKPolices
        m_RowFicheClient = FicheClient
        m_NewRowFicheClient = NewFicheClient
        ' This override changes only m_Mode. The FK_Cie lookup further down tests the Mode
        ' parameter, so for PKPolices = -1 with Mode Ajout it still runs its Polices query.
        If m_PoliceNum < 0 Then
            m_Mode = e_Mode.AjoutPW
        End If
        ' Setting Parent here is what lets Me.ParentForm resolve later, when Proposition,
        ' Quote_Prop and Renouvellement fetch translated strings through ParentForm.Name. If the
        ' form is not set, those calls have no form to read.
        Me.Parent = parent

        ' The cabinet, branch and module IDs scope every lookup query below. EvrorenCInt is given
        ' 0 as its fallback.
        Dim CabinetID As Integer = mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKCabinet"), 0)
        Dim SuccursaleID As Integer = mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKSucc"), 0)
        Dim ModuleID As Integer = mEvroren.EvrorenCInt(m_RowFicheClient.Item("FKModule"), 0)
        Dim FullLoad As Boolean = False

        ' A duplicate is scoped to the target client's cabinet, branch and module rather than the
        ' source client's, so the lists offer what the new client can use.
        If m_Mode = e_Mode.Duplicata Then
            CabinetID = mEvroren.EvrorenCInt(m_NewRowFicheClient.Item("FKCabinet"), 0)
            SuccursaleID = mEvroren.EvrorenCInt(m_NewRowFicheClient.Item("FKSucc"), 0)
            ModuleID = mEvroren.EvrorenCInt(m_NewRowFicheClient.Item("FKModule"), 0)
        End If

        m_fkSucc = SuccursaleID
        Dim FK_Cie As Integer = -1
        ' For each class row, one genres table is appended to m_GenresList in the same order as
        ' m_LigneList. With three classes, three tables are added, and table i matches class row
        ' i. Genres are limited to the client's cabinet or cabinet 0, active only.
        m_LigneList = G_DBConnection.GetDataTable("SELECT * FROM Classes", False)
        m_ModeList = G_DBConnection.GetDataTable("SELECT * FROM LstMode ORDER BY CustomOrder", False)
        For Each row As DataRow In m_LigneList.Rows
            m_GenresList.Tables.Add(G_DBConnection.GetDataTable("SELECT * FROM Genres WHERE Classe = '" & row("Classe").ToString & "' AND (FKCabinet = " & CabinetID & " OR FKCabinet = 0) AND Active <> 0 ORDER BY  Active DESC,CustomOrder ASC;", False))
        Next

        ' Commission rates for branch 0 or the current branch, sorted by PKCieDetail and then by
        ' DateEffet descending. Within each insurer detail, the most recent rate therefore comes
        ' first.
        m_CieDetailsTauxCommission = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_ListCommissionAssureur", _
                                         New Dictionary(Of String, Object) From {{"pWhere", "WHERE  (CD.FKSuccursale = 0 OR CD.FKSuccursale = " & SuccursaleID & ") AND CD.Active <> 0 AND CD.FKCabinet = " & CabinetID}, _
                                         {"pOrder", "ORDER BY `CD`.`PKCieDetail`,`CFTC`.`DateEffet` DESC,`CFTC`.`PKCieDetailsTauxCommissions` DESC"}, _
                                         {"pChamps", " CD.PKCieDetail AS CD_PKCieDetail, CFTC.PKCieDetailsTauxCommissions AS CFTC_PKCieDetailsTauxCommissions, CFTC.TauxAuto AS CFTC_TauxAuto, CFTC.TauxHabit AS CFTC_TauxHabit, CFTC.TauxCommercial AS CFTC_TauxCommercial,CFTC.TypeCommission AS CFTC_TypeCommission,CFTC.DateEffet AS CFTC_DateEffet"}, _
                                         {"pGroup", String.Empty}})

        ' Display columns are named by appending the user's language code to a base name. For
        ' example, "DescLong" with "FR" gives "DescLongFR", matching the NomLongFR/NomLongEN
        ' pattern used in the insurer query.
        cbLigne.DisplayMember = "DescLong" & m_user.CodeLangueCourrante
        cbLigne.DataSource = m_LigneList
        cbLigne.ValueMember = "PKClasse"

        cbMode.DisplayMember = "Text" & m_user.CodeLangueCourrante
        cbMode.ValueMember = "PKMode"
        cbMode.DataSource = m_ModeList

        ' Producers are limited to the client's cabinet, branch and module and to active entries.
        ' Their value is the employee key, which the producer reset near the end compares with
        ' FKEmploye.
        m_ProducteurList = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_ListConfigProducteur", _
                                  New Dictionary(Of String, Object) From {{"pWhere", "WHERE DP.FKCabinet = " & CabinetID & " AND FKSuccursale = " & SuccursaleID & " AND FKModule = " & ModuleID & " AND Actif <> 0"}, _
                                  {"pOrder", String.Empty}, _
                                  {"pChamps", String.Empty}, _
                                  {"pGroup", String.Empty}})

        cbProducteur.DisplayMember = "Nom"
        cbProducteur.ValueMember = "FKEmployer"
        cbProducteur.DataSource = m_ProducteurList


        'Je recupere la FK_Cie de la police pour la conserver meme de elle ne figure pas dans la liste (car Actif = 0).
        If Mode = e_Mode.Fact_Proposition Then
            FK_Cie = 0
        ElseIf Mode = e_Mode.Quote_Prop Then
            FK_Cie = 0
        ElseIf Mode = e_Mode.Duplicata Then
            FK_Cie = 0
        ElseIf Mode = e_Mode.Deplace Then
            FK_Cie = 0
        Else
            ' For modes outside the four above, the policy's stored insurer detail is read by
            ' policy number and client key. The insurer query then keeps it through "OR
            ' PKCieDetail = FK_Cie".
            FK_Cie = CInt(G_DBConnection.GetDataScalar("SELECT FKCie FROM Polices WHERE PoliceNum = " & PKPolices.ToString() & " AND FKFicheClient = " & FicheClient.Item("PKFicheClient").ToString()))
        End If

        ' The two queries differ only in the billing columns. When CieDetails has a
        ' FacturationPossible column in the current database, both billing flags are taken per
        ' mode from it; otherwise both are the constant True. Grouping by FKRegroupementDeCies
        ' yields one row per insurer group, and columns `1` and `2` pivot the PKCieDetail for
        ' FKMode 1 and 2, with 0 when a mode is missing. For example, a group with a mode-1 detail
        ' 17 and no mode-2 detail gives `1` = 17 and `2` = 0.
        If G_DBConnection.ColumnExistInTable("FacturationPossible", "CieDetails", "DATABASE()") Then
            m_ListAssureur = G_DBConnection.GetDataTable("SELECT MAX(IF(FKMode = 1, PKCieDetail,0)) AS `1`, MAX(IF(FKMode = 2, PKCieDetail,0)) AS `2`, NomLongFR, NomLongEN, HisCIME, MAX(EstTaxable) AS EstTaxable, MAX(NoMultiAnnee) AS NoMultiAnnee, IF(E.PKEmetteur IS NULL, FALSE,TRUE) AS IsEmetteur, E.`NomFR`, E.`NomEN`, E.PKEmetteur, E.Compteur, E.CompteurMax, FKRegroupementDeCies," & vbNewLine & _
                                                    "CAST(GROUP_CONCAT((CASE WHEN (FKMode = 2) THEN FacturationPossible ELSE NULL END))AS SIGNED INT) AS FacturationPossible_Direct ," & vbNewLine & _
                                                    "CAST(GROUP_CONCAT((CASE WHEN (FKMode = 1) THEN FacturationPossible ELSE NULL END))AS SIGNED INT) AS FacturationPossible_Agence," & vbNewLine & _
                                                    "CD.PrimeSansCommission," & vbNewLine & _
                                                    "CD.VerificationFraisFacturer" & vbNewLine & _
                                                    "FROM `CieDetails` AS CD " & vbNewLine & _
                                                    "LEFT JOIN Emetteur AS E " & vbNewLine & _
                                                    "  ON E.`FKRegroupementDeCie` = CD.`FKRegroupementDeCies` " & vbNewLine & _
                                                    "  AND E.FKSuccursale = CD.FKSuccursale " & vbNewLine & _
                                                    "  AND Actif " & vbNewLine & _
                                                    "WHERE (CD.FKSuccursale = 0 OR CD.FKSuccursale = " & SuccursaleID & ") " & vbNewLine & _
                                                    "  AND (Active <> 0 OR PKCieDetail = " & FK_Cie & ") " & vbNewLine & _
                                                    "  AND FKCabinet = " & CabinetID & vbNewLine & _
                                                    "GROUP BY `FKRegroupementDeCies`" & vbNewLine & _
                                                    "ORDER BY DisplayOrder, NomLong" & m_user.CodeLangueCourrante & ";", False)
        Else
            m_ListAssureur = G_DBConnection.GetDataTable("SELECT MAX(IF(FKMode = 1, PKCieDetail,0)) AS `1`, MAX(IF(FKMode = 2, PKCieDetail,0)) AS `2`, NomLongFR, NomLongEN, HisCIME, MAX(EstTaxable) AS EstTaxable, MAX(NoMultiAnnee) AS NoMultiAnnee, IF(E.PKEmetteur IS NULL, FALSE,TRUE) AS IsEmetteur, E.`NomFR`, E.`NomEN`, E.PKEmetteur, E.Compteur, E.CompteurMax, FKRegroupementDeCies," & vbNewLine & _
                                                             "True AS FacturationPossible_Direct," & vbNewLine & _
                                                             "True AS FacturationPossible_Agence," & vbNewLine & _
                                                             "CD.PrimeSansCommission," & vbNewLine & _
                                                             "CD.VerificationFraisFacturer" & vbNewLine & _
                                                             "FROM `CieDetails` AS CD " & vbNewLine & _
                                                             "LEFT JOIN Emetteur AS E " & vbNewLine & _
                                                             "  ON E.`FKRegroupementDeCie` = CD.`FKRegroupementDeCies` " & vbNewLine & _
                                                             "  AND E.FKSuccursale = CD.FKSuccursale " & vbNewLine & _
                                                             "  AND Actif " & vbNewLine & _
                                                             "WHERE (CD.FKSuccursale = 0 OR CD.FKSuccursale = " & SuccursaleID & ") " & vbNewLine & _
                                                             "  AND (Active <> 0 OR PKCieDetail = " & FK_Cie & ") " & vbNewLine & _
                                                             "  AND FKCabinet = " & CabinetID & vbNewLine & _
                                                             "GROUP BY `FKRegroupementDeCies`" & vbNewLine & _
                                                             "ORDER BY DisplayOrder, NomLong" & m_user.CodeLangueCourrante & ";", False)
        End If

        With cbAssureur
            .DisplayMember = "NomLong" & m_user.CodeLangueCourrante
            ' The value column is named after the selected mode's key. With mode 2 selected,
            ' ValueMember is "2", so SelectedValue returns the pivoted mode-2 PKCieDetail. cbMode
            ' must already have a selection here, or SelectedValue is Nothing and ToString fails.
            .ValueMember = cbMode.SelectedValue.ToString()
            .DataSource = m_ListAssureur
        End With


        ' When the first row of m_data has the NewQuote status, the insurer and mode combos are
        ' left editable.
        If Not IsNothing(m_data) AndAlso mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewQuote Then
            cbAssureur.Enabled = True
            cbMode.Enabled = True
        End If

        ' The date handlers are attached before the mode branches assign the start and end dates.
        ' Those assignments can therefore reach the handlers while m_Loading is still True.
        AddHandler ucddcDateFin.ValueChanged, AddressOf ucddcDateFin_ValueChange
        AddHandler ucddcDateDebut.ValueChanged, AddressOf ucddcDateDebut_ValueChange

        'REN
        If Not IsNothing(m_data) AndAlso m_data.Rows.Count > 0 Then
            ' The same policy status is passed to the three charge controls so they can adapt to
            ' it before their InitializeMe calls.
            ucHonoraireCharger1.PoliceStatus = mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0)
            uchcCommission.PoliceStatus = mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0)
            UcFraisDiversCharger1.PoliceStatus = mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0)
        End If


        'HONORAIRE CHARGER
        ucHonoraireCharger1.PKCabinet = CabinetID
        ' The fee control is configured through its properties before InitializeMe. Its term
        ' premium starts at 0 and is updated by the recalculation at the end of the constructor.
        ucHonoraireCharger1.PKSuccursale = SuccursaleID
        ucHonoraireCharger1.PrimeTerme = 0
        ucHonoraireCharger1.CurrentLangCode = m_user.CodeLangueCourrante
        ucHonoraireCharger1.Mode = m_Mode
        ' Whether professional fees apply comes from the client's HonProf field, and only the
        ' exact value "Y" counts as yes.
        ucHonoraireCharger1.InitializeMe(FicheClient.Item("HonProf").ToString = "Y")

        'COMMISSION CHARGER
        uchcCommission.PKCabinet = CabinetID
        uchcCommission.PKSuccursale = SuccursaleID
        uchcCommission.PrimeTerme = 0
        uchcCommission.CurrentLangCode = m_user.CodeLangueCourrante
        uchcCommission.Mode = m_Mode
        ' The commission control reuses the fee control type but works in amount-only mode, and it
        ' is initialised with False.
        uchcCommission.setJustMontant = True
        uchcCommission.InitializeMe(False)

        ' Branches on m_Mode after the AjoutPW override. Ajustement and Edition do no setup here
        ' and go straight to the shared steps after End Select. Ajout has no stored policy to
        ' load, so it only computes the tax, fee and rate defaults.
        Select Case m_Mode
            Case e_Mode.Ajout
                SetTPA()
                IsHonAllowed()
                CalculateTaux()
                DetectPreFacturation()

            Case e_Mode.Ajustement

            ' Cancelling keeps the policy's classification fixed and only asks for a reason. The
            ' reasons are filtered by the first code in g_Config.Codes.Raison_Annul, and the end
            ' date is taken from DateEcheance.
            Case e_Mode.Annulation
                LoadData()
                FullLoad = True
                cbGEnre.Enabled = False
                cbLigne.Enabled = False
                cbAssureur.Enabled = False
                cbMode.Enabled = False
                cbRaisonAnnulation.Visible = True
                cbRaisonAnnulation.DataSource = G_DBConnection.GetDataTable("SELECT * FROM OperRaisons WHERE Actif AND `Code` = '" & g_Config.Codes.Raison_Annul(0) & "' ORDER BY CustomOrder;", False).DefaultView
                cbRaisonAnnulation.ValueMember = "PKOperRaison"
                cbRaisonAnnulation.DisplayMember = "Desc" & m_user.CodeLangueCourrante
                ucddcDateFin.Value = mEvroren.EvrorenCDate(m_data(0).Item("DateEcheance"))

                ' Periods longer than twelve lock the premium field. For example, Periode 24
                ' disables it and Periode 12 leaves it enabled. Periode is parsed from its string
                ' form, so an empty value makes CInt throw.
                If CInt(m_data(0).Item("Periode").ToString) > 12 Then
                    SetTxtPrimeEnabled(False)
                End If
            ' An endorsement hides the classification combos but still sets their values from the
            ' policy below, so later calculations see the stored mode, class, insurer and genre.
            Case e_Mode.Avenant
                SetTPA()
                IsHonAllowed()
                cbGEnre.Visible = False
                cbLigne.Visible = False
                cbAssureur.Visible = False
                cbMode.Visible = False


                chkProrata.Visible = True
                chkProrata.Enabled = True
                ' The prorata default comes from the first Cabinets row, and a NULL
                ' ProrateSurAvenant counts as False.
                chkProrata.Checked = CBool(G_DBConnection.GetDataScalar("SELECT IFNULL(ProrateSurAvenant, FALSE) FROM Cabinets LIMIT 1;", False))

                ' The policy row is read directly here instead of through LoadData, so FullLoad
                ' stays False and the end of the constructor recalculates rather than calling
                ' calculTerme.
                m_data = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE PoliceNum = " & m_PoliceNum.ToString() & " AND FKFicheClient = " & m_RowFicheClient.Item("PKFicheClient").ToString(), False)

                m_PKAssure = mEvroren.EvrorenCInt(m_data(0).Item("FKAssure"), 0)
                txtPolNum.Text = m_data(0).Item("PoliceNum").ToString()
                txtNoPol.Text = m_data(0).Item("NoPolice").ToString()
                ' The start date is cleared so the endorsement's own effective date is entered,
                ' while the end date keeps the policy's expiry.
                ucddcDateDebut.Value = g_DateNull
                ucddcDateFin.Value = mEvroren.EvrorenCDate(m_data(0).Item("DateEcheance"))

                lblSoldeResult.Text = mEvroren.EvrorenCDec(m_data(0).Item("Solde")).ToString("0.00 $")

                Comment = m_data(0).Item("Notes").ToString

                'MODE
                cbMode.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKMode"), 0)

                'LIGNE
                cbLigne.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKClasse"), 0)

                'ASSURER
                cbAssureur.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKCie"), 0)

                'TAUX DE COMMISSION
                If CBool(m_data(0).Item("CommissionIsFixe")) Then
                    txtCommission.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0).Item("CommissionMontant")), 2)
                Else
                    txtCommission.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0).Item("CommissionPourcent")), txtCommission.DecimalPrecision)
                End If
                txtCommission.SymbolAfter = " %"

                'GENRE
                cbGEnre.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKGenre"), 0)

                'PRODUCTEUR
                cbProducteur.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKEmployer"), 0)

                'TAXE
                txtTaxTPA.Value = mEvroren.EvrorenCInt(m_data(0).Item("TaxeTaux"), 0)


                If CInt(m_data(0).Item("Periode").ToString) > 12 Then
                    SetTxtPrimeEnabled(False)
                End If
            ' Pre-billing loads the policy like an endorsement but keeps the stored effective
            ' date. It also records the balance in m_SoldeCumul, then freezes dates, policy
            ' number, premiums, non-commission amounts and producer, leaving only the
            ' miscellaneous fees editable.
            Case e_Mode.PreFacturation

                IsHonAllowed()


                cbGEnre.Visible = False
                cbLigne.Visible = False
                cbAssureur.Visible = False
                cbMode.Visible = False

                m_data = G_DBConnection.GetDataTable("SELECT * FROM Polices WHERE PoliceNum = " & m_PoliceNum.ToString() & " AND FKFicheClient = " & m_RowFicheClient.Item("PKFicheClient").ToString(), False)

                m_PKAssure = mEvroren.EvrorenCInt(m_data(0).Item("FKAssure"), 0)
                txtPolNum.Text = m_data(0).Item("PoliceNum").ToString()
                txtNoPol.Text = m_data(0).Item("NoPolice").ToString()
                ucddcDateDebut.Value = mEvroren.EvrorenCDate(m_data(0).Item("DateEffective"))
                ucddcDateFin.Value = mEvroren.EvrorenCDate(m_data(0).Item("DateEcheance"))

                lblSoldeResult.Text = mEvroren.EvrorenCDec(m_data(0).Item("Solde")).ToString("0.00 $")

                m_SoldeCumul = mEvroren.EvrorenCDec(m_data(0).Item("Solde"))

                Comment = m_data(0).Item("Notes").ToString

                'MODE
                cbMode.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKMode"), 0)

                'LIGNE
                cbLigne.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKClasse"), 0)

                'ASSURER
                cbAssureur.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKCie"), 0)

                'TAUX DE COMMISSION
                If CBool(m_data(0).Item("CommissionIsFixe")) Then
                    txtCommission.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0).Item("CommissionMontant")), 2)
                Else
                    txtCommission.Value = Math.Round(mEvroren.EvrorenCDec(m_data(0).Item("CommissionPourcent")), txtCommission.DecimalPrecision)
                End If
                txtCommission.SymbolAfter = " %"

                'GENRE
                cbGEnre.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKGenre"), 0)
                'PRODUCTEUR
                cbProducteur.SelectedValue = mEvroren.EvrorenCInt(m_data(0).Item("FKEmployer"), 0)

                'TAXE
                txtTaxTPA.Value = mEvroren.EvrorenCInt(m_data(0).Item("TaxeTaux"), 0)

                If CInt(m_data(0).Item("Periode").ToString) > 12 Then
                    SetTxtPrimeEnabled(False)
                End If

                ucddcDateDebut.Enabled = False
                ucddcDateFin.Enabled = False
                txtNoPol.Enabled = False
                txtPrimeTerme.Enabled = False
                nbMontantNonCommision.Enabled = False
                txtNonTax.Enabled = False
                txtPrimAnuel.Enabled = False
                cbProducteur.Enabled = False
                UcFraisDiversCharger1.Enabled = True

            Case e_Mode.Consultation
                LoadData()
                FullLoad = True
                SetTPA()
                IsHonAllowed()


                Dim PoliceStatut As Integer = Integer.Parse(m_data(0).Item("FKStatusPolice").ToString())

                ' Counts the operations already recorded for this policy and client. Any operation
                ' locks the insurer in the check that follows.
                Dim OpExist As Integer = Integer.Parse(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE FKPolice = " & PKPolices.ToString() & " AND FKClient = " & m_data(0).Item("FKFicheClient").ToString()).ToString())

                If (PoliceStatut = g_Config.PoliceStatus.NewQuote Or PoliceStatut = g_Config.PoliceStatus.NewProp) AndAlso OpExist = 0 Then
                    cbAssureur.Enabled = True
                Else
                    cbAssureur.Enabled = False
                End If

                cbLigne.Enabled = False
                cbMode.Enabled = False

                'ajout modification du taxe TPA pour le proposition >>>debut
                If (mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewQuote Or _
                        mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0) = mEvroren.g_Config.PoliceStatus.NewProp) _
                        AndAlso (m_user.DoesHeHasThisUserRights("D_AllowChangeModeIfPropo", SuccursaleID, -1) Or mEvroren.EvrorenCDec(m_data(0).Item("Solde")) = 0) Then
                    cbMode.Enabled = True
                    cbGEnre.Enabled = True
                    cbAssureur.Enabled = True
                    If mEvroren.EvrorenCDec(m_data(0).Item("Solde")) = 0 Then
                        PopupForTaxe = False
                    Else
                        PopupForTaxe = True
                    End If

                End If
                'ajout modification du taxe TPA pour le proposition<<<fin

                cbProducteur.Enabled = m_user.DoesHeHasThisUserRights("D_Client_Changer-Producteur", SuccursaleID, ModuleID) Or m_user.DoesHeHasThisUserRights("D_Client_Changer-Producteur-Si-Prospect", SuccursaleID, ModuleID) And mEvroren.EvrorenCInt(m_data(0).Item("FKStatusPolice"), 0).In(1, 5)
                txtPrimeTerme.Enabled = False
                nbMontantNonCommision.Enabled = False
                ucHonoraireCharger1.Enabled = False
                ucHonoraireCharger1.Read_Only = True
                UcFraisDiversCharger1.Read_Only = True
                UcFraisDiversCharger1.Enabled = False
                ' With multi-year lines, the fee and miscellaneous totals come from the stored
                ' SoldeHon and SoldeFraisDivers rather than from the charge controls.
                If listeMultiAnnee.Count > 0 Then
                    m_HonMultiLigneMontantTotal = mEvroren.EvrorenCDec(m_data(0).Item("SoldeHon"))
                    m_FDMultiLigneMontantTotal = mEvroren.EvrorenCDec(m_data(0).Item("SoldeFraisDivers"))
                    lblHonTotal.Text = m_HonMultiLigneMontantTotal.ToString("0.00$")
                    lblFDTotal.Text = m_FDMultiLigneMontantTotal.ToString("0.00$")
                End If
                'ajout modification du taxe TPA pour le proposition >>>debut
                If m_Mode = e_Mode.Consultation AndAlso (PoliceStatut = g_Config.PoliceStatus.NewQuote Or PoliceStatut = g_Config.PoliceStatus.NewProp) Then
                    txtTaxTPA.Enabled = True
                    txtTaxTPA.Value = CDec(m_data(0).Item("TaxeTaux").ToString)
                End If
            ' Moving a policy keeps its class, clears the insurer's policy number so a new one is
            ' entered, and allows a producer change only with the D_Client_Changer-Producteur
            ' right.
            Case e_Mode.Deplace
                LoadData()
                FullLoad = True
                cbLigne.Enabled = False

                'Changer Producteur
                txtTaxTPA.Enabled = EsInVELVOVOLite Or g_Licence.TaxePersonaliser
                cbProducteur.Enabled = m_user.DoesHeHasThisUserRights("D_Client_Changer-Producteur", SuccursaleID, ModuleID)
                txtNoPol.Text = String.Empty

            Case e_Mode.Duplicata

                LoadData()
                FullLoad = True
                SetTPA()
                IsHonAllowed()

                cbLigne.Enabled = False
            Case e_Mode.Edition

            ' Both modes reload and recalculate before the locks, so the balance label read just
            ' below reflects the recalculated figures.
            Case e_Mode.Fact_Proposition, e_Mode.AjoutPW
                LoadData()
                FullLoad = True

                RecalculThisPolice()

                txtTaxTPA.Enabled = True

                ' Any operation coded E, J, M or F for this policy locks the insurer and class.
                ' The mode is locked separately, whenever the displayed balance is nonzero.
                Dim DtblVerif As cEvrorenDataTable = G_DBConnection.GetDataTable("Select PkOperation From Operation Where FKClient = " & m_RowFicheClient.Item("PKFicheClient").ToString() & " AND FkPolice = " & PKPolices & " AND (Code = 'E' OR Code = 'J' OR Code = 'M' OR Code = 'F');", False)

                If DtblVerif.Rows.Count > 0 Then

                    cbAssureur.Enabled = False
                    cbLigne.Enabled = False
                End If
                If mEvroren.EvrorenCDec(lblSoldeResult.Text) <> 0 Then
                    cbMode.Enabled = False
                End If

                DetectPreFacturation()
            Case e_Mode.Proposition

                ' The policy number field is prefilled with the translated CustomStringPolNumProp
                ' text.
                txtNoPol.Text = Me.ParentForm.Name.GetTraduction(m_CustomString, "CustomStringPolNumProp", m_user.GetLangueCode())
                ucHonoraireCharger1.Read_Only = True
                UcFraisDiversCharger1.Read_Only = True
            Case e_Mode.Integration
                ucHonoraireCharger1.Read_Only = True
                UcFraisDiversCharger1.Read_Only = True
            Case e_Mode.Quote_Prop

                LoadData()
                FullLoad = True

                txtNoPol.Text = Me.ParentForm.Name.GetTraduction(m_CustomString, "CustomStringPolNumProp", m_user.GetLangueCode())

                ucHonoraireCharger1.Read_Only = True
                UcFraisDiversCharger1.Read_Only = True

                'Ajout producteur
                cbProducteur.Enabled = m_user.DoesHeHasThisUserRights("D_Client_Changer-Producteur-Si-Prospect", SuccursaleID, ModuleID)

                'Pour le champ pour changer de producteur soit interactif can'on est sur de vouloir changer.
                If cbProducteur.SelectedIndex = -1 Then
                    cbProducteur.SelectedIndex = 0
                End If

                'Fin ajout producteur

            Case e_Mode.Read_Only
                ' Read-only reloads the policy, then disables every input; the TPA field follows
                ' the same condition as Deplace. LoadHonpreviousValue runs last, after the fee
                ' control is locked.
                LoadData()
                FullLoad = True
                txtPolNum.Enabled = False
                txtCommission.Enabled = False
                txtCommissionProd.Enabled = False
                txtNonTax.Enabled = False
                txtNoPol.Enabled = False
                txtPrimAnuel.Enabled = False
                txtPrimeTerme.Enabled = False
                nbMontantNonCommision.Enabled = False
                txtTaxTPA.Enabled = EsInVELVOVOLite Or g_Licence.TaxePersonaliser
                ucddcDateDebut.Enabled = False
                ucddcDateFin.Enabled = False
                cbAssureur.Enabled = False
                cbGEnre.Enabled = False
                cbLigne.Enabled = False
                cbMode.Enabled = False
                cbProducteur.Enabled = False
                cbRaisonAnnulation.Enabled = False
                ucHonoraireCharger1.Read_Only = True
                UcFraisDiversCharger1.Read_Only = True

                'Financeur
                txtNoFinancement.Enabled = False
                dlkcbFinancier.Enabled = False

                LoadHonpreviousValue()
            Case e_Mode.Renouvellement
                LoadData()
                FullLoad = True
                If mEvroren.EvrorenCDec(lblSoldeResult.Text) <> 0 Then
                    cbMode.Enabled = False
                End If

                Dim CurrentTaux As Decimal
                Dim CurrentUsedTypeCommission As e_TypeCommission

                Dim newValue As Decimal

                ' CurrentTaux is the rate that applies today, and CurrentUsedTypeCommission is
                ' compared right after as the type that goes with it.
                CurrentTaux = GetCurrentTaux(CurrentUsedTypeCommission)

                newValue = txtCommission.Value

                ' When the commission control is visible, its amount replaces the text box value
                ' as the stored rate to compare.
                If uchcCommission.Visible Then
                    newValue = uchcCommission.txtHonMontant.Value
                End If

                ' Asks only when the rate or its type differs. The message receives the stored
                ' value as {0} and the current rate as {1}. For example, stored 10 % against a
                ' current fixed 25 gives "10 %" and "25 $".
                If CurrentTaux <> newValue Or m_TypeCommission <> CurrentUsedTypeCommission Then

                    Dim Message As String = Me.ParentForm.Name.GetTraduction(m_CustomString, "CustomStringVoulezVousChangezPourNouveauTaux", m_user.GetLangueCode())
                    Dim Old, Ancien As String
                    If m_TypeCommission = e_TypeCommission.Fixe Then
                        Old = newValue.ToString & " $"
                    Else
                        Old = newValue.ToString & " %"
                    End If
                    If CurrentUsedTypeCommission = e_TypeCommission.Fixe Then
                        Ancien = CurrentTaux.ToString & " $"
                    Else
                        Ancien = CurrentTaux.ToString & " %"
                    End If


                    Dim r As DialogResult = cMessageBox.Show(String.Format(Message, Old, Ancien), MessageBoxButtons.YesNo, m_user.LangueCourrante)

                    ' Yes adopts the current rate and type. No sets CommisionLocked and keeps the
                    ' stored commission unchanged.
                    If r = System.Windows.Forms.DialogResult.Yes Then
                        m_TypeCommission = CurrentUsedTypeCommission
                        m_Commission = CurrentTaux
                        txtCommission.Value = CurrentTaux
                        If CurrentUsedTypeCommission = e_TypeCommission.Fixe Then
                            txtCommission.SymbolAfter = "$"
                        Else
                            txtCommission.SymbolAfter = "%"
                        End If

                    Else
                        CommisionLocked = True
                    End If

                End If

                'Changer Producteur
                cbGEnre.Enabled = False
                cbLigne.Enabled = False
                cbAssureur.Enabled = False

                ' The TPA rate is editable only when the selected mode's PKMode equals
                ' g_Config.Mode.Agence. cbMode must have a DataRowView selected or the Item call
                ' fails.
                txtTaxTPA.Enabled = mEvroren.EvrorenCInt(CType(cbMode.SelectedItem, DataRowView).Item("PKMode"), 0) = mEvroren.EvrorenCInt(g_Config.Mode.Agence, 0)
                cbProducteur.Enabled = m_user.DoesHeHasThisUserRights("D_Client_Changer-Producteur", SuccursaleID, ModuleID)

                IsHonAllowed()

                DetectPreFacturation()
        End Select


        ' The fees control is set up after the mode branches have set its Read_Only flag.
        ' Consultation skips this block and leaves the control disabled.
        If Not m_Mode = e_Mode.Consultation Then

            UcFraisDiversCharger1.PKCabinet = CabinetID
            UcFraisDiversCharger1.PKSuccursale = SuccursaleID
            UcFraisDiversCharger1.PrimeTerme = 0
            UcFraisDiversCharger1.CurrentLangCode = m_user.CodeLangueCourrante
            UcFraisDiversCharger1.Mode = m_Mode
            UcFraisDiversCharger1.InitializeMe()
        End If

        ''En renouvellement client ou pro remet le producteur par defaut
        If (m_Mode = e_Mode.Renouvellement OrElse m_Mode = e_Mode.Deplace OrElse m_Mode = e_Mode.Duplicata) AndAlso mEvroren.EvrorenCInt(m_data(0).Item("FKClasse"), 0) <> 2 Then
            If CInt(G_DBConnection.GetDataScalar("select RenouProdCliVersPol From Succursales where ID = " & m_RowFicheClient.Item("FKSucc").ToString(), 0)) <> 0 Then
                If m_Mode = e_Mode.Renouvellement OrElse m_Mode = e_Mode.Deplace Then
                    cbProducteur.SelectedValue = m_RowFicheClient.Item("FKEmploye")
                ElseIf m_Mode = e_Mode.Duplicata Then
                    cbProducteur.SelectedValue = m_NewRowFicheClient.Item("FKEmploye")
                End If
            End If
        End If


        ' Sets the financier for this policy and client in every mode.
        setFinancier(PKPolices, CInt(FicheClient.Item("PKFicheClient")))

        ' Modes that ran LoadData only recompute the term. The others rebuild the policy figures
        ' and rate, so Ajout runs CalculateTaux twice: once in its branch and once here.
        If FullLoad Then
            calculTerme()
        Else
            RecalculThisPolice()
            CalculateTaux()
        End If


        RecalculTaxe()
        ' Taken after RecalculTaxe, so it holds the starting total of the loaded or computed
        ' figures. For example, m_Debit 150 with m_Credit 0 gives 150.
        m_MemoireMontantDepart = m_Debit + m_Credit
        If Not ucHonoraireCharger1.Read_Only Then
            SetHonoraireType()
        End If

        'apres annulation compl ne trouve aps ses memoire c+mr
        m_Loading = False


        ' Two assignments push a changed value through the SetHonCabinet setter. With Hon1 at 50,
        ' the first passes 49 and the second passes whatever GetHon1Montant then returns, plus
        ' one.
        If ucHonoraireCharger1.GetHon1Montant <> 0 Or ucHonoraireCharger1.GetHon2Montant <> 0 Then
            ucHonoraireCharger1.SetHonCabinet = ucHonoraireCharger1.GetHon1Montant - 1
            ucHonoraireCharger1.SetHonCabinet = ucHonoraireCharger1.GetHon1Montant + 1
        End If

    End Sub


    '#9747 - Ajout champ commentaire


#Region "--- Honoraire ---"

    ''' <summary>
    ''' Miscellaneous fee types, percentages, amounts and taxes are kept as separate lists that
    ''' start empty.
    ''' </summary>
    Public Property m_FDTypes As List(Of Decimal) = New List(Of Decimal)
    Public Property m_FDPourcents As List(Of Decimal) = New List(Of Decimal)
    Public Property m_FDMontants As List(Of Decimal) = New List(Of Decimal)
    Public Property m_FDTaxes As List(Of Decimal) = New List(Of Decimal)

#End Region

#End Region

#Region "--- Nouveau Dans Police ---"
    ''' <summary>
    ''' Flag for a date change made by the control itself; it starts False.
    ''' </summary>
    Public Property m_InternalDateChange As Boolean = False
#End Region

    ''' <summary>
    ''' Set True in renewal when the user declines the current commission rate.
    ''' </summary>
    Public Property CommisionLocked As Boolean = False

    ''' <summary>
    ''' Starts True.
    ''' </summary>
    Public Property CanMultiAnnee As Boolean = True
    ''' <summary>
    ''' Set in Consultation when a quote or proposal with a nonzero balance is opened.
    ''' </summary>
    Public Property PopupForTaxe As Boolean = False

    Public Property m_PartitionHon As Decimal = 0.0
    Public Property m_HonAutomatique As Boolean = False

    ''' <summary>
    ''' The fee percentage and amount lists start with two entries, one each for the two fees read
    ''' through GetHon1Montant and GetHon2Montant.
    ''' </summary>
    Public Property m_HonPourcents As List(Of Decimal) = New List(Of Decimal) From {0, 0}
    Public Property m_HonMontants As List(Of Decimal) = New List(Of Decimal) From {0, 0}

    ''' <summary>
    ''' Set at construction, True only when the VELVOVOLite setting exists and is nonzero.
    ''' </summary>
    Public Property HisVELVOVOLite As Boolean
    ''' <summary>
    ''' True for the whole constructor; it is cleared just before the final fee adjustment.
    ''' </summary>
    Public Property m_Loading As Boolean = True
    ''' <summary>
    ''' Stays -1 until Avenant or PreFacturation reads FKAssure from the policy row.
    ''' </summary>
    Public Property m_PKAssure As Integer = -1

    'REN
    ''' <summary>
    ''' Big part
    ''' </summary>
    ''' 
    Public Property m_Solde As Decimal = 0.0
    ''' <summary>
    ''' Filled from the policy's Solde in PreFacturation; it starts at 0 in the other modes.
    ''' </summary>
    Public Property m_SoldeCumul As Decimal = 0.0
    Public Property m_SoldeNonTax As Decimal = 0.0
    Public Property m_SoldeTax As Decimal = 0.0
    Public Property m_SoldePrime As Decimal = 0.0
    Public Property m_SoldeFD As Decimal = 0.0

    Public Property m_SoldeHon As Decimal = 0.0

    Public Property m_TauxTaxeHon As Decimal = 0.0
    Public Property m_Taxe As Decimal = 0.0

    ''' <summary>
    ''' Debit and credit are summed into m_MemoireMontantDepart at the end of the constructor.
    ''' </summary>
    Public Property m_Credit As Decimal = 0.0
    Public Property m_Debit As Decimal = 0.0
    Public Property m_Commission As Decimal = 0.0

    Public Property m_HonTaxes As List(Of Decimal) = New List(Of Decimal) From {0, 0}

    Public Property m_terme As Integer = 0
    ''' <summary>
    ''' Defaults to a percentage; renewal replaces it when the user accepts the current rate's type.
    ''' </summary>
    Public Property m_TypeCommission As e_TypeCommission = e_TypeCommission.Pourcent


    ''' <summary>
    ''' The original start and end dates both default to g_DateNull.
    ''' </summary>
    Public m_dateDebutOri As Date = g_DateNull
    Public m_dateFinOri As Date = g_DateNull


#Region "Verifie si loaded"
#End Region

#Region "GARDE QUAND ON ANNULE L'AJOUT DANS ASSURE RESTE ENTER"
#End Region


#Region "Groupe"
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Public Property m_GroupeMode As Boolean = False
#End Region

End Class
