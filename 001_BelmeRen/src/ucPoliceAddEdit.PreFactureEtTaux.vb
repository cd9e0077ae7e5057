Imports SharedFonctionDelegate

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable


    ''' <summary>
    ''' Builds the column/value set for the Polices row identified by m_PoliceNum and the client's
    ''' PKFicheClient, then writes it in a single update. The financier id goes to FKFinancier when
    ''' the mode value is 1 and to PaymentMethod otherwise. A SimplePIN financier in any other mode
    ''' gets both columns.
    ''' </summary>
    Private Sub UpdatePolicePreFacture()
        Dim dctValueUpdate As New Dictionary(Of String, Object)
        Dim dctValueQ As New Dictionary(Of String, Object)
        Dim FKFinancier As String

        ' The combo's value is used only when the combo is enabled, visible and populated; in
        ' every other case the string "0" stands for no financier.
        If dlkcbFinancier.Enabled And dlkcbFinancier.Visible And dlkcbFinancier.Items.Count > 0 Then
            FKFinancier = dlkcbFinancier.SelectedValue.ToString
        Else
            FKFinancier = "0"
        End If

        If Not CInt(cbMode.SelectedValue) = 1 Then
            ' With a SimplePIN financier, FKFinancier receives the selected value as it is, and
            ' the local value is then swapped from "0" to "-1". For example, a selected value of 0
            ' stores FKFinancier = 0 but PaymentMethod = -1.
            If dlkcbFinancier.Enabled AndAlso dlkcbFinancier.Visible AndAlso dlkcbFinancier.Items.Count > 0 AndAlso CType(dlkcbFinancier.SelectedItem, DataRowView).Row("Integration").ToString = "SimplePIN" Then
                dctValueQ.Add("FKFinancier", FKFinancier)
                If FKFinancier = "0" Then
                    FKFinancier = "-1"
                End If
            End If
        End If

        ' Both Add calls for FKFinancier sit on branches that exclude each other (mode 1 here, any
        ' other mode above), so Dictionary.Add never sees the key twice and does not throw.
        If CInt(cbMode.SelectedValue) = 1 Then
            dctValueQ.Add("FKFinancier", FKFinancier)
        Else
            dctValueQ.Add("PaymentMethod", FKFinancier)
        End If

        ' The financing number is queued only when its field is editable and the text differs from
        ' the loaded row m_data(0). This requires m_data to hold at least one row whenever the
        ' field is enabled.
        If txtNoFinancement.Enabled AndAlso Not txtNoFinancement.Text = m_data(0)("NoContractFinancement").ToString Then

            dctValueQ.Add("NoContractFinancement", txtNoFinancement.Text)
        End If

        ' One of the two branches above always adds a key, so the count test passes on every call.
        ' The WHERE clause is built from the current policy number and the client's primary key.
        If dctValueQ.Count > 0 Then G_DBConnection.Update("Polices", dctValueQ, "PoliceNum = " + Me.m_PoliceNum.ToString + " AND FKFicheClient = " + Me.m_RowFicheClient("PKFicheClient").ToString, False)

    End Sub

    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is ignored in Read_Only mode, so the end date can then only change through
    ''' DateEff's restore path.
    ''' </summary>
    Public Property DateEch() As Date
        Get
            Return Me.ucddcDateFin.Value
        End Get
        Set(ByVal value As Date)
            If m_Mode <> e_Mode.Read_Only Then
                Me.ucddcDateFin.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' In Read_Only mode the incoming value is discarded. When the start date has drifted from
    ''' m_dateDebutOri, both pickers are put back to the original start and end dates together.
    ''' </summary>
    Public Property DateEff() As Date
        Get
            Return Me.ucddcDateDebut.Value
        End Get
        Set(ByVal value As Date)
            If m_Mode <> e_Mode.Read_Only Then
                If Me.ucddcDateDebut.Value <> value Then
                    Me.ucddcDateDebut.Value = value
                End If
            Else
                If Me.ucddcDateDebut.Value <> m_dateDebutOri Then
                    Me.ucddcDateDebut.Value = m_dateDebutOri
                    Me.ucddcDateFin.Value = m_dateFinOri
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Deletability is represented only by the close button's visibility, so hiding the button and
    ''' making the control non-deletable are the same state.
    ''' </summary>
    Public Property Deleteable() As Boolean
        Get
            Return Me.btnClose.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.btnClose.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' In group mode, the dates and the policy number are locked, including their tab stops.
    ''' Controls are toggled only on an actual change, but the flag is stored every time.
    ''' </summary>
    Public Property GroupMode() As Boolean
        Get
            Return m_GroupeMode
        End Get
        Set(ByVal value As Boolean)
            If m_GroupeMode <> value Then
                Me.ucddcDateDebut.Enabled = Not value
                Me.ucddcDateDebut.TabStop = Not value
                Me.ucddcDateFin.Enabled = Not value
                Me.ucddcDateFin.TabStop = Not value
                Me.txtNoPol.Enabled = Not value
            End If
            m_GroupeMode = value
        End Set
    End Property

    Public Property Producteur() As Integer
        Get
            Return EvrorenCInt(cbProducteur.SelectedValue, 0)
        End Get
        Set(ByVal value As Integer)
            cbProducteur.SelectedValue = value
        End Set
    End Property

    Public Sub HideAll()
        UcFraisDiversCharger1.HideForm()
        ucHonoraireCharger1.HideForm()
    End Sub

    ''' <summary>
    ''' Fills txtCommission in two stages. First, the company rate in force on the start date is
    ''' read for the selected insurer from m_CieDetailsTauxCommission, which also sets
    ''' m_TypeCommission. Then, depending on the mode, the value is replaced either from policy
    ''' history (Avenant/Annulation) or by CalculateTauxOveload.
    ''' </summary>
    Private Sub CalculateTaux()
        ' When the commission is locked, neither stage runs and the displayed value stays as it
        ' is.
        If CommisionLocked Then Exit Sub

        ' In WinForms, SelectedValue returns the bound DataRowView itself when no value member is
        ' in effect, so there is no insurer id to filter on yet.
        If TypeOf cbAssureur.SelectedValue Is System.Data.DataRowView Then Exit Sub

        If Not IsNothing(cbAssureur.SelectedItem) Then


            Dim valTC As Decimal
            Dim dateCheck As DateTime
            ' An unset start date (g_DateNull) falls back to the current time, so a new policy
            ' still gets the rate in force today.
            If ucddcDateDebut.Value = g_DateNull Then
                dateCheck = Now
            Else
                dateCheck = ucddcDateDebut.Value
            End If

            ' Keeps the insurer's rows effective on or before the check date. Sorting by effective
            ' date, then by primary key descending, makes row 0 the latest rate. When two rows
            ' share a date, the higher key wins.
            m_CieDetailsTauxCommission.DefaultView.RowFilter = "CD_PKCieDetail = " & cbAssureur.SelectedValue.ToString & " AND CFTC_DateEffet <='" & dateCheck.ToString("yyyy-MM-dd") & "'"
            m_CieDetailsTauxCommission.DefaultView.Sort = "CFTC_DateEffet desc,CFTC_PKCieDetailsTauxCommissions desc"
            If m_CieDetailsTauxCommission.DefaultView.Count > 0 Then

                ' The row's CFTC_TypeCommission text is parsed into e_TypeCommission, and a Fixe
                ' type shows a dollar suffix instead of a percent.
                m_TypeCommission = [Enum].Parse(GetType(e_TypeCommission), m_CieDetailsTauxCommission.DefaultView(0).Item("CFTC_TypeCommission").ToString)
                If m_TypeCommission = e_TypeCommission.Fixe Then
                    txtCommission.SymbolAfter = " $"
                Else
                    txtCommission.SymbolAfter = " %"
                End If
                If m_data IsNot Nothing Then

                    ' For amendments and cancellations, the stored amount or percent from the
                    ' loaded policy is kept rather than the rate table, choosing the column by
                    ' commission type.
                    If m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation Then
                        If m_TypeCommission = e_TypeCommission.Fixe Then
                            Me.txtCommission.Value = Decimal.Parse(Me.m_data(0)("CommissionMontant").ToString)

                        Else
                            Me.txtCommission.Value = Decimal.Parse(Me.m_data(0)("CommissionPourcent").ToString)

                        End If
                        Dim statusPolice As Integer = Integer.Parse(Me.m_data(0)("FKStatusPolice").ToString)
                        If m_Mode = e_Mode.Consultation AndAlso (statusPolice = g_Config.PoliceStatus.NewQuote Or statusPolice = g_Config.PoliceStatus.NewProp) Then
                            txtCommission.Value = Math.Round(EvrorenCDec(m_CieDetailsTauxCommission.DefaultView(0)(CType(cbLigne.SelectedItem, DataRowView)("NomChampTaxeCieDetail").ToString)), txtCommission.DecimalPrecision)
                        End If
                    Else
                        ' The previous value is remembered so that a rate changed by the table is
                        ' painted yellow, making the automatic change visible to the user.
                        valTC = txtCommission.Value
                        ' cbLigne's row names, in NomChampTaxeCieDetail, which column of the rate
                        ' row to read. The result is rounded to the textbox's own decimal
                        ' precision.
                        txtCommission.Value = Math.Round(EvrorenCDec(m_CieDetailsTauxCommission.DefaultView(0)(CType(cbLigne.SelectedItem, DataRowView)("NomChampTaxeCieDetail").ToString)), txtCommission.DecimalPrecision)

                        If txtCommission.Value <> valTC Then
                            txtCommission.BackColor = Color.Yellow
                        End If
                    End If
                Else
                    ' Same rate lookup and yellow highlight as above, used when no policy row has
                    ' been loaded.
                    Dim oldvalueTC As Decimal = txtCommission.Value
                    txtCommission.Value = Math.Round(EvrorenCDec(m_CieDetailsTauxCommission.DefaultView(0)(CType(cbLigne.SelectedItem, DataRowView)("NomChampTaxeCieDetail").ToString)), txtCommission.DecimalPrecision)
                    If txtCommission.Value <> oldvalueTC Then
                        txtCommission.BackColor = Color.Yellow
                    End If

                End If
            Else
                ' With no rate row in force for the insurer, the commission resets to 0 percent.
                txtCommission.SymbolAfter = " %"

                txtCommission.Value = 0
                m_TypeCommission = e_TypeCommission.Pourcent
            End If
        End If

        ' Modes in which the rate is recomputed from CommissionAssureurGenre.
        Dim CommisionQuoteProposition As New List(Of e_Mode) 'action en mode ajout ou proposition
        CommisionQuoteProposition.Add(e_Mode.Ajout)
        CommisionQuoteProposition.Add(e_Mode.Proposition)
        CommisionQuoteProposition.Add(e_Mode.Deplace)
        CommisionQuoteProposition.Add(e_Mode.Integration)
        ' For amendments and cancellations with a numeric policy number, the rate is chosen by a
        ' fallback chain. An insurer flagged HisCIME gives "0". Otherwise the chain tries
        ' GetLastAsDecimal, then the earliest N or R operation, then Polices.CommissionPourcent,
        ' moving on each time the previous result is "0".
        If (m_Mode = e_Mode.Avenant Or m_Mode = e_Mode.Annulation) AndAlso IsNumeric(txtPolNum.Text) Then
            Dim str As String
            If CBool(DirectCast(cbAssureur.SelectedItem, System.Data.DataRowView).Row("HisCIME")) Then
                str = "0"
            Else
                str = cFunctions.GetLastAsDecimal("IFNULL(O.NewTauxComiComp,O.TauxComiComp)", EvrorenCInt(m_RowFicheClient("PKFicheClient"), 0), CInt(txtPolNum.Text), ucddcDateDebut.Value, False).ToString
                If str = "0" Then
                    str = G_DBConnection.GetDataScalarNumeric(String.Format("SELECT IFNULL(O.NewTauxComiComp,O.TauxComiComp) FROM Operation O WHERE O.FKClient = {0} AND O.FKPolice = {1} AND O.Code IN ('N', 'R') ORDER BY O.DateEff ASC LIMIT 1", m_RowFicheClient("PKFicheClient"), m_PoliceNum), 0).ToString
                    If str = "0" Then
                        str = G_DBConnection.GetDataScalarNumeric(String.Format("SELECT CommissionPourcent FROM Polices p WHERE p.FKFicheClient = {0} AND p.PoliceNum = {1} LIMIT 1", m_RowFicheClient("PKFicheClient"), m_PoliceNum), 0).ToString
                    End If
                End If
            End If
            ' Assigned as text, so this overrides whatever the first stage placed in the field.
            txtCommission.Text = str
        ElseIf CommisionQuoteProposition.Contains(m_Mode) Or Me.txtCommission.Enabled Then 'Pour cotation et proposition le taux ne sera pas bloqué

            ' Other modes recompute the rate here when they are in the listed set or when the user
            ' can edit the field.
            CalculateTauxOveload()
        End If

    End Sub

    ''' <summary>
    ''' Replaces txtCommission with the newest CommissionAssureurGenre row created on or before the
    ''' effective date, matching insurer, genre, branch m_fkSucc and mode. Nothing happens unless
    ''' all three combos have a value, and a query with no row leaves the field unchanged.
    ''' </summary>
    Private Sub CalculateTauxOveload()

        If cbAssureur.SelectedValue IsNot Nothing AndAlso cbGEnre.SelectedValue IsNot Nothing AndAlso cbMode.SelectedValue IsNot Nothing Then
            ' Only the date is left as the {0} placeholder, to be filled by String.Format; the ids
            ' are concatenated directly.
            Dim sQuery As String = "SELECT Taux, Amount, CreateDate FROM CommissionAssureurGenre WHERE FKAssureur = " & cbAssureur.SelectedValue.ToString & " AND FKGenre = " & cbGEnre.SelectedValue.ToString & " AND FKSuccursale = " & m_fkSucc.ToString & " AND FKMode = " & cbMode.SelectedValue.ToString & " AND CreateDate <= '{0}' ORDER BY CreateDate DESC LIMIT 1"
            Dim effectDate As String = String.Empty
            ' Without a loaded policy the start picker supplies the date; otherwise the stored
            ' DateEffective of m_data(0) is used as text.
            If m_data Is Nothing Then
                effectDate = ucddcDateDebut.Value.ToMysqlDateTimeString()
            Else
                effectDate = m_data(0)("DateEffective").ToString
            End If

            sQuery = String.Format(sQuery, effectDate)

            Dim tb As DataTable = G_DBConnection.GetDataTable(sQuery, False)

            If tb.Rows.Count > 0 Then

                ' Relies on m_TypeCommission having been set by CalculateTaux, choosing Amount for
                ' Fixe and Taux otherwise.
                If m_TypeCommission = e_TypeCommission.Fixe Then
                    txtCommission.Text = tb.Rows(0).Item("Amount").ToString
                Else
                    txtCommission.Text = tb.Rows(0).Item("Taux").ToString
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Gives a policy a group id when it has none and creation is requested. The id is "G" +
    ''' policeNum + "-" + fkFicheClient; for example, policy "12" of client "345" becomes "G12-345".
    ''' Groupe is ByRef, so the caller gets the new id, and the same value is written to the
    ''' matching Polices row.
    ''' </summary>
    Private Sub CreateGroupIdentificationAndUpdatePolice(ByRef policeNum As String, ByRef fkFicheClient As String, ByRef CreateGroupIfEmpty As Boolean, Byref Groupe As String)

        If String.IsNullOrEmpty(Groupe) And CreateGroupIfEmpty Then
            Groupe = "G" + policeNum + "-" + fkFicheClient
            G_DBConnection.Update("Polices",
                                  New List(Of String) From {"Groupe"},
                                  New List(Of String) From {Groupe},
                                  "PoliceNum =" + policeNum + " AND FKFicheClient=" + fkFicheClient)
        End If

    End Sub

    ''' <summary>
    ''' With HisVELVOVOLite set, the policy gets the next negative number for the client and it is
    ''' saved on the row whose VELVOVOLitePK is pkPolice. Otherwise the client's highest existing
    ''' PoliceNum is returned and nothing is written.
    ''' </summary>
    Private Function GetPoliceNum(pkPolice As Integer, pKFicheClient As String) As Integer
        Dim policeNum As Integer = 0
        If HisVELVOVOLite Then
            policeNum = G_DBConnection.GetDataScalar("Select MIN(PoliceNum) FROM Polices WHERE FKFicheClient = " + pKFicheClient)
            ' Negative numbers count downward: a current minimum of -3 yields -4. A minimum of
            ' zero or above starts the sequence at -1.
            If policeNum < 0 Then
                policeNum = policeNum - 1
            Else
                policeNum = -1
            End If

            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET PoliceNum = " & policeNum & " WHERE VELVOVOLitePK = " & pkPolice)
        Else
            policeNum = G_DBConnection.GetDataScalar("Select MAX(PoliceNum) FROM Polices WHERE FKFicheClient = " + pKFicheClient)
        End If
        Return policeNum
    End Function

    ''' <summary>
    ''' The honorarium split is refreshed even while the form is loading, but the producer
    ''' commission is adjusted only after loading, so loaded values are not overwritten.
    ''' </summary>
    Private Sub cbProducteur_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbProducteur.SelectedValueChanged
        GetDivisionHonoraire()
        If m_Loading Then Exit Sub
        AjusterCommissionProd()
    End Sub

    ''' <summary>
    ''' True when this client's policy has a row whose status code is Q or P and whose status is
    ''' active.
    ''' </summary>
    Private Function IsQuotationOrProposition() As Boolean
        Dim nbQuotationOrProposition As Integer = Integer.Parse(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Polices JOIN lstStatusPolice ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice WHERE PoliceNum = " & Me.m_PoliceNum.ToString & " AND FKFicheClient = " & Me.m_RowFicheClient("PKFicheClient").ToString & " AND lstStatusPolice.Code IN ('Q', 'P') AND lstStatusPolice.Active = 1").ToString)
        Return nbQuotationOrProposition > 0
    End Function

    ''' <summary>
    ''' True when this client's policy has a row whose status code is X and whose status is active.
    ''' </summary>
    Private Function IsCancellation() As Boolean
        Dim nbCancellation As Integer = Integer.Parse(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Polices JOIN lstStatusPolice ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice WHERE PoliceNum = " & Me.m_PoliceNum.ToString & " AND FKFicheClient = " & Me.m_RowFicheClient("PKFicheClient").ToString & " AND lstStatusPolice.Code IN ('X') AND lstStatusPolice.Active = 1").ToString)
        Return nbCancellation > 0
    End Function

    Public Sub SetFiancier(ByVal financier As String)
        dlkcbFinancier.SelectedValue = financier

    End Sub
    Public Sub SetFinancierPolicyNumber(ByVal policyNumber As String)
        txtNoFinancement.Text = policyNumber
    End Sub

    ''' <summary>
    ''' Sums the non-reversed PRE operations with sub-code Hon for this policy and client. Each
    ''' nonzero component is listed with its translated label, and the user is warned in one dialog.
    ''' The policy is taken from the txtPolNum text, not from m_PoliceNum.
    ''' </summary>
    Private Sub DetectPreFacturation()
        Dim dt As cEvrorenDataTable = G_DBConnection.GetDataTable(String.Format("SELECT SUM(MontantBrut) AS MontantBrut, SUM(MontantTaxe) AS MontantTaxe, SUM(MontantComiProd) AS MontantComiProd, SUM(MontantComiComp) AS MontantComiComp, SUM(Honoraire) AS Honnoraire, SUM(FDMontant) AS FDMontant, SUM(MontantBrut) + SUM(MontantTaxe) + SUM(MontantComiProd) + SUM(MontantComiComp) + SUM(Honoraire) + SUM(FDMontant) AS Total FROM Operation WHERE `Code`='PRE' AND SousCode IN ('Hon') AND Renverse = 0 AND FKPolice = '{0}' AND FKClient = {1}", txtPolNum.Text, m_RowFicheClient("PkFicheClient")), False)
        If dt.Rows.Count > 0 Then
            Dim row As DataRow = dt.Rows(0)
            Dim alError As New List(Of String)
            If EvrorenCDec(row("MontantBrut").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringPrime", m_user.GetLangueCode) + EvrorenCDec(row.Item("MontantBrut")).ToString("# ### ###0.00$"))
            End If
            If EvrorenCDec(row("MontantTaxe").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTaxe", m_user.GetLangueCode) + EvrorenCDec(row.Item("MontantTaxe")).ToString("# ### ###0.00$"))
            End If
            If EvrorenCDec(row("MontantComiProd").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringCommissionProducteur", m_user.GetLangueCode) + EvrorenCDec(row.Item("MontantComiProd")).ToString("# ### ###0.00$"))
            End If
            If EvrorenCDec(row("MontantComiComp").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringCommissionCompagnie", m_user.GetLangueCode) + EvrorenCDec(row.Item("MontantComiComp")).ToString("# ### ###0.00$"))
            End If
            If EvrorenCDec(row("Honnoraire").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringHonoraire", m_user.GetLangueCode) + EvrorenCDec(row.Item("Honnoraire")).ToString("# ### ###0.00$"))
            End If
            If EvrorenCDec(row("FDMontant").ToString) <> 0D Then
                alError.Add(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringFraisDivers", m_user.GetLangueCode) + EvrorenCDec(row.Item("FDMontant")).ToString("# ### ###0.00$"))
            End If
            ' The separator and total are added only when at least one component was listed, which
            ' in turn is the only case where the dialog appears.
            If alError.Any Then
                alError.Add("-------------------------")
                alError.Add("Total: " + EvrorenCDec(row.Item("Total")).ToString("# ### ###0.00$"))
            End If
            If alError.Any Then
                cMessageBox.Show(GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAttentionPreFacturation", m_user.GetLangueCode) + Environment.NewLine + String.Join(Environment.NewLine, alError), GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAttentionPreFacturationTitre", m_user.GetLangueCode), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, m_user.LangueCourrante)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the honorarium total and the per-line amounts are cached; the percent, type and tax
    ''' lists are not used here.
    ''' </summary>
    Private Sub uchcCommission_ValuesChanges(Pourcent As List(Of Decimal), Montant As List(Of Decimal), Types As List(Of Decimal), HonTotal As Decimal, Taxes As List(Of Decimal)) Handles uchcCommission.ValuesChanges
        m_Commission = HonTotal
        m_CommissionMontant = Montant
    End Sub

    ''' <summary>
    ''' Locks manual entry of the policy number. In group mode, listeners are told through the
    ''' "AutoNoPolice" key to number it automatically with PKEmetteur.
    ''' </summary>
    Private Sub btGenAutomatique_Click(sender As Object, e As EventArgs) Handles btGenAutomatique.Click
        txtNoPol.Enabled = False
        GenAutomatique = True

        If GroupMode Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{
                                     "AutoNoPolice", PKEmetteur}})
        End If
    End Sub

    ''' <summary>
    ''' Copies the policy number text into the Polid column of AutoProp, HabiProp and CommProp for
    ''' this client and policy, sent as one batch of three statements.
    ''' </summary>
    Private Sub UpdateFacadePolice()
        Dim ListeNotNum As New List(Of String) From {"COTATION", "QUOTATION", "PROPOSITION"}
        ' Placeholder texts for quotes and proposals are compared in upper case, so any letter
        ' case skips the update.
        If ListeNotNum.Contains(txtNoPol.Text.ToUpper()) Then
            Return
        End If
        Const cAutoProp As String = "UPDATE AutoProp SET Polid = '{0}' WHERE FKFicheCLient = {1} AND NoPolice = {2};"
        Const cHabiProp As String = "UPDATE HabiProp SET Polid = '{0}' WHERE FKFicheCLient = {1} AND NoPolice = {2};"
        Const cCommProp As String = "UPDATE CommProp SET Polid = '{0}' WHERE FKFicheCLient = {1} AND NoPolice = {2};"
        Dim strFKFicheClient As String = m_RowFicheClient("PKFicheClient").ToString
        Dim strPoliceNum As String = m_PoliceNum.ToString
        ' Backslashes and single quotes are doubled so the text stays inside the quoted SQL
        ' literal.
        Dim strNoPolice As String = txtNoPol.Text.Replace("\", "\\").Replace("'", "''")
        G_DBConnection.ExecuteNonQueryDistant(String.Format(cAutoProp, strNoPolice, strFKFicheClient, strPoliceNum) + String.Format(cHabiProp, strNoPolice, strFKFicheClient, strPoliceNum) + String.Format(cCommProp, strNoPolice, strFKFicheClient, strPoliceNum))
    End Sub

    ''' <summary>
    ''' An inactive financier stays selectable but is flagged as an error; with no selection (index
    ''' -1) the flag is left as it is.
    ''' </summary>
    Private Sub dlkcbFinancier_SelectedIndexChanged(sender As Object, e As EventArgs) Handles dlkcbFinancier.SelectedIndexChanged
        If dlkcbFinancier.SelectedIndex > -1 Then
            Dim isActif As Boolean = CBool(CType(dlkcbFinancier.SelectedItem, DataRowView).Row("Actif"))
            dlkcbFinancier.SetInError(Not isActif)
        End If
    End Sub

    ''' <summary>
    ''' Every mode other than g_PKDirect needs an invoice. Direct mode needs one only when honoraria
    ''' or miscellaneous fees are nonzero, and honoraria count as 0 when GetIgnorerHonPolice is
    ''' true. For example, direct mode with 50 in honoraria, the ignore flag set and no fees returns
    ''' False.
    ''' </summary>
    Private Function HasToMakeFacture() As Boolean
        Return EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) <> g_PKDirect Or
            (EvrorenCInt(CType(cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKDirect And (EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMontantTotal)) <> 0 Or m_FDMontantTotal <> 0 Or EvrorenCDec(IIf(GetIgnorerHonPolice(), 0, m_HonMultiLigneMontantTotal)) <> 0 Or m_FDMultiLigneMontantTotal <> 0))
    End Function

    Private Sub chkProrata_CheckedChanged(sender As Object, e As EventArgs) Handles chkProrata.CheckedChanged
        RecalculPrimeAnuel()
    End Sub


    ''' <summary>
    ''' Handles both the term premium and the non-commission amount. Totals are computed before
    ''' taxes. Multi-year lines are rebuilt only outside amendments and cancellations and only when
    ''' their premiums are not edited per year. The new term premium is then pushed to the
    ''' honorarium and fee controls, and listeners are notified unless the form is read-only.
    ''' </summary>
    Private Sub txtPrimeTerme_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrimeTerme.ValueChanged, nbMontantNonCommision.ValueChanged
        If Me.m_Loading Then Exit Sub
        Me.RecalculThisPolice()
        Me.RecalculTaxe()
        If listeMultiAnnee.Count > 0 And Not m_Mode = e_Mode.Annulation And Not m_Mode = e_Mode.Avenant And Not Me.chkPrimeMultiAnnee.Checked Then
            Me.SetMontantMultiAnnee()
            Me.setTaxeMultiAnnee()
        End If
        RecalculPrimeAnuel()
        If ucHonoraireCharger1 IsNot Nothing Then
            Me.ucHonoraireCharger1.ChangePrimeTerme(txtPrimeTerme.Value)
        End If
        If UcFraisDiversCharger1 IsNot Nothing Then
            Me.UcFraisDiversCharger1.ChangePrimeTerme(txtPrimeTerme.Value)
        End If
        If Not m_Mode = e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{
                                     "PrimeTerm", txtPrimeTerme.Value}})
        End If
    End Sub

    ''' <summary>
    ''' Unlike the premium handler, this does not check chkPrimeMultiAnnee and does not recompute
    ''' the annual premium.
    ''' </summary>
    Private Sub txtNonTax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNonTax.ValueChanged
        If Me.m_Loading Then Exit Sub
        Me.RecalculThisPolice()
        Me.RecalculTaxe()
        If listeMultiAnnee.Count > 0 And Not m_Mode = e_Mode.Annulation And Not m_Mode = e_Mode.Avenant Then
            Me.SetMontantMultiAnnee()
            Me.setTaxeMultiAnnee()
        End If
        If Not m_Mode = e_Mode.Read_Only Then
            RaiseEvent MyDataChanged(Me, New Dictionary(Of String, Object) From {{
                                     "NonTax", txtNonTax.Value}})
        End If
    End Sub

    Private Sub txtTaxTPA_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTaxTPA.ValueChanged
        If Me.m_Loading Then Exit Sub

        Me.RecalculThisPolice()

        Me.RecalculTaxe()

        ' The tax percent is copied to every multi-year line before their taxes are recomputed, so
        ' each line uses the new rate.
        For Each ligne As ucPoliceMultiAnnee In listeMultiAnnee
            ligne.PourcentTaxe = txtTaxTPA.Value
        Next
        If listeMultiAnnee.Count > 0 Then
            Me.setTaxeMultiAnnee()
        End If
    End Sub

    ''' <summary>
    ''' Editing switches between the main term premium and the per-year premiums. Removing the
    ''' handler before adding it back leaves each line with at most one calculMontantMultiAnnee
    ''' subscription, however often the box is toggled.
    ''' </summary>
    Private Sub chkPrimeMultiAnnee_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrimeMultiAnnee.CheckedChanged

        txtPrimeTerme.Enabled = Not chkPrimeMultiAnnee.Checked
        For Each policeMultiAnneeTmp As ucPoliceMultiAnnee In listeMultiAnnee
            policeMultiAnneeTmp.txtPrimeTerme.Enabled = chkPrimeMultiAnnee.Checked
            RemoveHandler policeMultiAnneeTmp.MontantChanged, AddressOf calculMontantMultiAnnee
            If Not txtPrimeTerme.Enabled Then
                AddHandler policeMultiAnneeTmp.MontantChanged, AddressOf calculMontantMultiAnnee

            End If
        Next


    End Sub

End Class
