' Sets up fee handling and checks a policy before saving in the policy add/edit control.
' SetHonoraireType reads the branch's fee display type. When that type is "Automatique", it
' switches the fee control to automatic mode and calls GetDivisionHonoraire. GetDivisionHonoraire
' fetches the producer's fee rate valid at the policy start date, and UpdateHonMultiAnnee passes
' the flag and rate on to every multi-year entry. GetCurrentTaux resolves either a percentage or a
' fixed commission and reports which kind through its ByRef argument. CanWeSave stops at the first
' blocking field error, then asks confirmation questions that can still cancel the save.
Imports BelmeRen.Classe

Partial Public Class ucPoliceAddEdit
    Inherits UserControl
    Implements ICloneable

#Region "Declaration"

#End Region

    Private Sub SetHonoraireType()

        ' IFNULL turns a branch with no display setting into -1 rather than NULL, so the
        ' concatenated query on the next line is still well formed.
        Dim nFKTypeHon As Integer = mEvroren.G_DBConnection.GetDataScalar(String.Format("SELECT IFNULL(FKHonoraireAffichage,-1) FROM Succursales WHERE ID = {0}", m_fkSucc), -1)
        Dim dt As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM HonoraireAffichage WHERE PKHonoraireAffichage = " & nFKTypeHon, False)
        ' Only an exact "Automatique" description enables automatic mode. Any other description,
        ' or no row, leaves the control and m_HonAutomatique as they were, so this method never
        ' turns automatic mode off.
        If dt.Rows.Count > 0 AndAlso dt.Rows(0).Item("DescFR").ToString = "Automatique" Then
            ucHonoraireCharger1.Read_Only = False
            ucHonoraireCharger1.Automatique = True
            m_HonAutomatique = True
            ' m_HonAutomatique is set before this call because GetDivisionHonoraire ends by
            ' copying that flag to the multi-year entries.
            GetDivisionHonoraire()
        End If
    End Sub

    ''' <summary>
    ''' Must run after m_HonAutomatique or m_PartitionHon changes, or the multi-year entries keep
    ''' the old values.
    ''' </summary>
    Private Sub UpdateHonMultiAnnee()
        For Each u In listeMultiAnnee
            u.SetAutomatique = m_HonAutomatique
            u.SetPartitionHon = m_PartitionHon
        Next
    End Sub

    Private Sub GetDivisionHonoraire()
        ' With no producer selected, the rate lookup is skipped and the previous percentage stays
        ' in place, but the multi-year entries are still refreshed below.
        If cbProducteur.SelectedIndex > -1 Then
            ' {4} is used twice: a history row matches only if the start date lies strictly
            ' between its Cree and Expire values.
            Dim sqlDiv As String = "SELECT TauxHon FROM CommissionsHistory WHERE FKEmployer = {0} AND  FKSuccursale = {1} and FKType = {2} and FKModule = {3} AND Expire > '{4}' AND `Cree` < '{4}'"
            Dim DeleteID As Integer = cbProducteur.SelectedValue
            '2013-09-09,#TVA#,Doit avoir le taux période pour le type de commission qui est utilisé pour sauvegarder le client
            Dim NewType As Integer
            ' Any mode not listed here, such as Consultation, leaves NewType at 0.
            Select Case m_Mode
                Case e_Mode.Ajout, e_Mode.Fact_Proposition, e_Mode.PreFacturation
                    NewType = mEvroren.g_Config.CommisionTauxType.NewPolice
                Case e_Mode.Renouvellement
                    NewType = mEvroren.g_Config.CommisionTauxType.RenewPolice
                Case e_Mode.Avenant
                    NewType = mEvroren.g_Config.CommisionTauxType.AvenentPolice
            End Select


            Dim nModule As Object = m_RowFicheClient("FKModule")
            Dim dtDiv As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(sqlDiv, DeleteID, m_fkSucc, NewType, nModule, ucddcDateDebut.Value.ToMysqlDateTimeString), False)
            ' Only the first returned row is used, and the query has no ORDER BY. If no rate is
            ' found, the fee percentage and partition fall back to 0.
            If dtDiv.Rows.Count > 0 Then
                ucHonoraireCharger1.SetHonPourcent = dtDiv.Rows(0)("TauxHon")
                m_PartitionHon = dtDiv.Rows(0)("TauxHon")
            Else
                ucHonoraireCharger1.SetHonPourcent = 0
                m_PartitionHon = 0
            End If
        End If

        UpdateHonMultiAnnee()
    End Sub

    ''' <summary>
    ''' Lookup order: first the newest CommissionAssureurGenre row created on or before the start
    ''' date, then the insurer's detail rates in m_CieDetailsTauxCommission, and otherwise 0 as a
    ''' percentage.
    ''' </summary>
    Private Function GetCurrentTaux(ByRef NewType As e_TypeCommission) As Decimal
        Dim dateDebut As Date
        ' A null-sentinel start date is replaced by the current time, so rates are looked up as of
        ' now.
        If ucddcDateDebut.Value = mEvroren.g_DateNull Then
            dateDebut = Now
        Else
            dateDebut = ucddcDateDebut.Value
        End If
        If Not cbAssureur.SelectedValue Is Nothing Then
            Dim Sql As String = "SELECT Taux, Amount, CreateDate FROM CommissionAssureurGenre WHERE FKAssureur = " & cbAssureur.SelectedValue.ToString &
                                " AND FKGenre = " & cbGEnre.SelectedValue.ToString &
                                " AND FKSuccursale = " & m_fkSucc.ToString &
                                " AND FKMode = " & cbMode.SelectedValue.ToString &
                                " AND CreateDate <= '{0}' ORDER BY CreateDate DESC LIMIT 1"
            Dim dt As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTable(String.Format(Sql, dateDebut.ToMysqlDateString), False)
            If dt.Rows.Count > 0 Then
                ' A NULL Amount means the row holds a percentage in Taux. A non-null Amount makes
                ' the commission fixed, whatever Taux contains.
                If IsDBNull(dt.Rows(0)("Amount")) Then
                    GetCurrentTaux = CDec(dt.Rows(0)("Taux"))
                    NewType = e_TypeCommission.Pourcent
                Else
                    GetCurrentTaux = CDec(dt.Rows(0)("Amount"))
                    NewType = e_TypeCommission.Fixe
                End If
            Else
                '2013-09-09,#TVA#,On obtient le % selon la date de début de police au lieu de la date courante
                With m_CieDetailsTauxCommission.DefaultView
                    ' This changes the RowFilter of the table's shared DefaultView, and the filter
                    ' stays in place for any later reader of that view.
                    .RowFilter = "CD_PKCieDetail = " & cbAssureur.SelectedValue.ToString & " AND CFTC_DateEffet <='" & dateDebut.ToMysqlDateString & "'"
                    ' Newest effective date first, with ties going to the highest key, so row 0 is
                    ' the latest applicable rate.
                    m_CieDetailsTauxCommission.DefaultView.Sort = "CFTC_DateEffet desc,CFTC_PKCieDetailsTauxCommissions desc"
                End With
                If m_CieDetailsTauxCommission.DefaultView.Count > 0 Then
                    NewType = [Enum].Parse(GetType(e_TypeCommission), m_CieDetailsTauxCommission.DefaultView(0)("CFTC_TypeCommission").ToString)
                    ' The column read is named by the selected line's NomChampTaxeCieDetail value,
                    ' so each line of business reads its own rate column. The result is rounded to
                    ' 3 decimals, e.g. 12.34567 becomes 12.346.
                    Return Math.Round(mEvroren.EvrorenCDec(m_CieDetailsTauxCommission.DefaultView(0)(CType(cbLigne.SelectedItem, DataRowView)("NomChampTaxeCieDetail").ToString)), 3)
                End If
                NewType = e_TypeCommission.Pourcent
                Return 0
            End If
        Else
            NewType = e_TypeCommission.Pourcent
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The field checks form one ElseIf chain, so at most one error message is shown. The
    ''' zero-commission question at the end runs separately and can still prompt after an error has
    ''' already blocked the save.
    ''' </summary>
    Public Function CanWeSave() As Boolean
        Dim bCanSave As Boolean = True

        'valide les données d'une police. permet de sauver
        If txtNoPol.Text.Trim.IsNullOrEmpty() AndAlso GenAutomatique = False Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringNoPolNum", m_user.GetLangueCode))
            bCanSave = False
        ElseIf (txtNoPol.Text = mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringPolNumCote", m_user.GetLangueCode) Or txtNoPol.Text = mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringPolNumProp", m_user.GetLangueCode)) And (m_Mode <> e_Mode.Ajout And m_Mode = e_Mode.Renouvellement) Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringBadPolNum", m_user.GetLangueCode))
            bCanSave = False
        ElseIf ucddcDateDebut.Value = mEvroren.g_DateNull Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringNoDateSelected", m_user.GetLangueCode))
            bCanSave = False
        ElseIf cbAssureur.SelectedValue Is Nothing Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringNoAssureurSelected", m_user.GetLangueCode))
            bCanSave = False
        ElseIf cbAssureur.HisInError Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAssuPasActifMode", m_user.GetLangueCode))
            bCanSave = False
        ElseIf cbProducteur.SelectedValue Is Nothing Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringNoProducerSelected", m_user.GetLangueCode))
            bCanSave = False
        ElseIf cbGEnre.SelectedValue Is Nothing Then
            MessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringNoGenderSelected", m_user.GetLangueCode))
            bCanSave = False
        Else
            ' Both dates go through a date-only string, which drops the time part. The warning
            ' fires when the start date falls before the server's current date minus one month.
            If (m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Fact_Proposition Or m_Mode = e_Mode.Renouvellement) AndAlso CDate(ucddcDateDebut.Value.ToMysqlDateString()) < CDate(mEvroren.G_DBConnection.GetCurrentDateTime().ToMysqlDateString()).AddMonths(-1) Then
                If cMessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringDateDansLePasse", m_user.GetLangueCode), "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, m_user.LangueCourrante) = Windows.Forms.DialogResult.No Then
                    bCanSave = False
                End If
            ElseIf CBool(CType(cbAssureur.SelectedItem, DataRowView)("VerificationFraisFacturer")) AndAlso UcFraisDiversCharger1.txtHonMontant.Value = 0 AndAlso isNR() Then '2014-04-01, ajout du isNR
                If cMessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringAucunFraisVoulezVousContinuer", m_user.GetLangueCode), "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, m_user.LangueCourrante) = Windows.Forms.DialogResult.No Then
                    bCanSave = False
                End If
            End If
        End If

        ' Applies in every mode except Consultation: a percent-based commission of 0 while
        ' uchcCommission is hidden asks for confirmation.
        If m_Mode <> e_Mode.Consultation And txtCommission.SymbolAfter.Trim = "%" And txtCommission.Value = 0 And uchcCommission.Visible = False Then
            If cMessageBox.Show(mEvroren.GetTraduction(Me.ParentForm.Name, m_CustomString, "CustomStringTauxComiCompZero", m_user.GetLangueCode), "", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, m_user.LangueCourrante) = Windows.Forms.DialogResult.No Then
                bCanSave = False
            End If
        End If

        Return bCanSave
    End Function
    ''' <summary>
    ''' Covers the same three modes as the past-date check: new policy, renewal and proposition
    ''' billing.
    ''' </summary>
    Private Function isNR() As Boolean
        Return m_Mode = e_Mode.Ajout Or m_Mode = e_Mode.Renouvellement Or m_Mode = e_Mode.Fact_Proposition
    End Function

    ''' <summary>
    ''' Only the listed fields are carried over. m_GenresList and m_AssureurList receive the result
    ''' of their own Clone, and the other fields are assigned directly. Control selections and fee
    ''' controls are not copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cloned As New ucPoliceAddEdit
        cloned.m_GenresList = m_GenresList.Clone()
        cloned.m_AssureurList = m_AssureurList.Clone()
        cloned.m_Mode = m_Mode
        cloned.m_PoliceNum = m_PoliceNum
        cloned.m_TauxTaxeHon = m_TauxTaxeHon
        cloned.m_user = m_user
        cloned.m_Solde = m_Solde
        cloned.m_SoldeCumul = m_SoldeCumul
        cloned.m_Debit = m_Debit
        cloned.m_Credit = m_Credit
        cloned.m_Taxe = m_Taxe
        cloned.m_Commission = m_Commission
        cloned.m_RowFicheClient = m_RowFicheClient
        Return cloned
    End Function

    ''' <summary>
    ''' Returns the stored m_dateDebutOri as it is; no other member in this part of the class reads
    ''' or changes it.
    ''' </summary>
    Public Function GetDateDebutOri() As Date
        Return m_dateDebutOri
    End Function
    Public Function GetDateFinOri() As Date
        Return m_dateFinOri
    End Function
End Class
