Imports System.ComponentModel
Imports BelmeRen.mEvroren

''' <summary>
''' Header editor that sits above a set of ucPoliceAddEdit child editors. It pushes shared values
''' (producer, dates, policy number, financier) down through its events, and SlavesChangeData pulls
''' the children's amounts and choices back up into its labels and public totals.
''' </summary>
Public Class ucPoliceAddEditMaster
    ''' <summary>
    ''' Public totals are filled by SlavesChangeData. Except m_HonTotal, each one sums only editable
    ''' children whose selected cbMode row has PKMode equal to g_PKAgence, while the matching label
    ''' sums every editable child.
    ''' </summary>
    Public m_FDTotal As Decimal = 0
    Public m_HonTotal As Decimal = 0
    Public m_mode As e_Mode
    Public m_MontantTaxeTotal As Decimal = 0
    Public m_NonTaxableTotal As Decimal = 0
    Public m_PrimeTermTotal As Decimal = 0
    Private m_ProducteurList As cEvrorenDataTable
    Private m_RowFicheClient As DataRow
    ''' <summary>
    ''' Set by the start-date handler, which may move the end date itself. The end-date handler
    ''' clears it and skips its own MasterDataChange so that listeners are notified once, by the
    ''' start-date handler.
    ''' </summary>
    Private DateDebutChanging As Boolean = False
    Private Souscription As Boolean = False
    ''' <summary>
    ''' Last start and end dates already handled; a ValueChange that repeats the stored value is
    ''' ignored. Both begin at g_DateNull, so the first change away from it is processed.
    ''' </summary>
    Private OldDateDebut As Date = g_DateNull
    Private OldDateFin As Date = g_DateNull
    Public m_SoldeTotal As Decimal = 0
    Private m_user As cEmployee
    Private MyEmetteur As Integer
    ''' <summary>
    ''' Set to True by the "AutoNoPolice" request, together with disabling txtNoPol.
    ''' </summary>
    Private AutoGenerateName As Boolean = False

    ''' <summary>
    ''' Raised when the producer selection, the start date or the end date changes, carrying the
    ''' selected producer value and both dates.
    ''' </summary>
    Public Event MasterDataChange(ByVal PKProducteur As Integer, ByVal DateEff As Date, ByVal DateEch As Date)
    ''' <summary>
    ''' Raised on every keystroke in txtNoPol and on programmatic changes such as "auto" or a
    ''' generated number.
    ''' </summary>
    Public Event SetSlavePoliceNo(ByVal PolNo As String)
    Public Event SetSlaveFinancier(ByVal selectedValue As String)
    Public Event SetSlaveFinancierPolicyNumber(contractNo As String)
    ''' <summary>
    ''' The setter stores the flag. In Avenant mode it also enables the start-date control whatever
    ''' value is assigned.
    ''' </summary>
    Public Property isSouscription() As Boolean
        Get
            Return Souscription
        End Get
        Set(value As Boolean)
            Souscription = value
            If Me.m_mode = e_Mode.Avenant Then
                Me.ucddcDateDebut.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' User and client row are stored before InitializeComponent, but the mode is only assigned
    ''' after it. Load reads the row's FKSucc, FKModule and FKEmploye and the user's FKCabinet, so
    ''' neither may be Nothing by the time the control loads.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee, ByVal FicheClient As DataRow, ByVal Mode As e_Mode)

        ' This call is required by the Windows Form Designer.
        m_user = user
        m_RowFicheClient = FicheClient
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_mode = Mode
    End Sub

    ''' <summary>
    ''' Only a producer selection change is handled here; the date controls raise the same event
    ''' through their own handlers below.
    ''' </summary>
    Private Sub DataChange() Handles cbProducteur.SelectedIndexChanged
        RaiseEvent MasterDataChange(Me.cbProducteur.SelectedValue, Me.ucddcDateDebut.Value, Me.ucddcDateFin.Value)
    End Sub

    Private Sub SetPoliceNo() Handles txtNoPol.TextChanged
        RaiseEvent SetSlavePoliceNo(Me.txtNoPol.Text)
    End Sub

    ''' <summary>
    ''' Champ names which aggregate to rebuild from the child editors. A name matching no Case does
    ''' nothing. An empty list ignores Champ and resets every total, summary text and label to zero.
    ''' Exceptions inside the Select are caught and shown in a message box; anything already updated
    ''' in the same call stays updated.
    ''' </summary>
    Public Sub SlavesChangeData(ByVal Champ As String, ByVal Polices As List(Of ucPoliceAddEdit))
        ' Scratch list of distinct display texts, reused by each combo summary and cleared after
        ' each one so the four passes in "Reload" do not mix.
        Dim SalesRepsI As New List(Of String)
        ' With no children, even "AutoNoPolice" and "GenEmetteurNoPolice" fall into this reset
        ' branch.
        If Not Polices.Count > 0 Then
            Dim Montant As Decimal = 0
            Me.txtMode.Text = ""
            Me.txtGEnre.Text = ""
            Me.txtAssureur.Text = ""
            Me.txtLigne.Text = ""
            Me.m_HonTotal = 0
            Me.m_MontantTaxeTotal = 0
            Me.m_NonTaxableTotal = 0
            Me.m_PrimeTermTotal = 0
            Me.m_SoldeTotal = 0
            Me.m_FDTotal = 0

            ' Formats as two decimals followed by a dollar sign with no space, so zero shows
            ' "0.00$".
            lblDebitResult.Text = Montant.ToString("0.00$")
            lblFD.Text = Montant.ToString("0.00$")
            lblPrimeTerme.Text = Montant.ToString("0.00$")
            lblNonTax.Text = Montant.ToString("0.00$")
            lblPrimAnuel.Text = Montant.ToString("0.00$")
            lblHon.Text = Montant.ToString("0.00$")
            lblResultTaxTPA.Text = Montant.ToString("0.00$")
            lblCommissionResult.Text = Montant.ToString("0.00$")

            lblSoldeCumuleResult.Text = Montant.ToString("0.00$")

        Else

            Try
                Select Case Champ
                    ' Example: two editable children with soldes 100 and 50, only the first in the
                    ' g_PKAgence mode. The label shows "150.00$" and m_SoldeTotal becomes 100.
                    Case "Solde"
                        Dim Montant As Decimal = 0
                        m_SoldeTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            ' Read-only children are left out of both the label and the stored
                            ' total.
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Solde
                                ' The mode combo's SelectedItem is cast to DataRowView without a
                                ' Nothing check; if it has no selection, indexing it throws and
                                ' the Catch below reports it.
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_SoldeTotal += Police.m_Solde
                                End If
                            End If
                        Next
                        lblDebitResult.Text = Montant.ToString("0.00$")
                    Case "PrimeTerm"
                        Dim Montant As Decimal = 0
                        m_PrimeTermTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtPrimeTerme.Value
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_PrimeTermTotal += Police.txtPrimeTerme.Value
                                End If
                            End If
                        Next
                        lblPrimeTerme.Text = Montant.ToString("0.00$")
                    Case "NonTax"
                        Dim Montant As Decimal = 0
                        m_NonTaxableTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtNonTax.Value
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_NonTaxableTotal += Police.txtNonTax.Value
                                End If
                            End If
                        Next
                        lblNonTax.Text = Montant.ToString("0.00$")
                    ' Besides the annual premium, this case also rebuilds the cumulative solde
                    ' label, as "Reload" does.
                    Case "PrimAnuel"
                        Dim Montant As Decimal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtPrimAnuel.Value
                            End If
                        Next
                        lblPrimAnuel.Text = Montant.ToString("0.00$")

                        Dim Solde As Decimal
                        Montant = 0
                        ' Debits and credits of every editable child are summed. Solde is
                        ' overwritten on each pass, so only the m_SoldeFC of the last editable
                        ' child in list order is added. With none editable, Solde stays 0.
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += (Police.m_Debit + Police.m_Credit)
                                Solde = Police.m_SoldeFC
                            End If
                        Next
                        ' Example: debit plus credit of 200 and -50 with a last m_SoldeFC of 1000
                        ' gives "1150.00 $". This format puts a space before the sign.
                        lblSoldeCumuleResult.Text = (Solde + Montant).ToString("0.00 $")
                    Case "Hon"
                        Dim Montant As Decimal = 0
                        ' Unlike the other stored totals, m_HonTotal counts every editable child
                        ' regardless of its mode.
                        m_HonTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_HonMontantTotal
                                m_HonTotal += Police.m_HonMontantTotal
                            End If
                        Next
                        lblHon.Text = Montant.ToString("0.00$")
                    Case "FD"
                        Dim Montant As Decimal = 0
                        m_FDTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_FDMontantTotal
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_FDTotal += Police.m_FDMontantTotal
                                End If
                            End If
                        Next
                        lblFD.Text = Montant.ToString("0.00$")
                    Case "Taxe"
                        Dim Montant As Decimal = 0
                        m_MontantTaxeTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Taxe
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_MontantTaxeTotal += Police.m_Taxe
                                End If
                            End If
                        Next
                        lblResultTaxTPA.Text = Montant.ToString("0.00$")
                    ' Commission is only displayed; no public total is kept for it.
                    Case "Commission"
                        Dim Montant As Decimal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Commission
                            End If
                        Next
                        lblCommissionResult.Text = Montant.ToString("0.00$")

                    ' Summaries from the combos include read-only children as well, since no
                    ' m_Mode test is applied here. Example: modes "B", "A", "B" become "A / B".
                    Case "cbMode"
                        Me.txtMode.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not SalesRepsI.Contains(DirectCast(Police.cbMode.SelectedItem, DataRowView)(Police.cbMode.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbMode.SelectedItem, DataRowView)(Police.cbMode.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtMode.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                    ' The line combo is not checked for Nothing before the cast, unlike the genre
                    ' and insurer combos below.
                    Case "cbLigne"
                        Me.txtLigne.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not SalesRepsI.Contains(DirectCast(Police.cbLigne.SelectedItem, DataRowView)(Police.cbLigne.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbLigne.SelectedItem, DataRowView)(Police.cbLigne.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtLigne.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()
                    Case "cbGEnre"
                        Me.txtGEnre.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.cbGEnre.SelectedItem IsNot Nothing AndAlso Not SalesRepsI.Contains(DirectCast(Police.cbGEnre.SelectedItem, DataRowView)(Police.cbGEnre.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbGEnre.SelectedItem, DataRowView)(Police.cbGEnre.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtGEnre.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()
                    ' This single-field case does not sort, so insurers appear in first-seen
                    ' order; the "Reload" pass sorts them.
                    Case "cbAssureur"
                        Me.txtAssureur.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.cbAssureur.SelectedItem IsNot Nothing AndAlso Not SalesRepsI.Contains(DirectCast(Police.cbAssureur.SelectedItem, DataRowView)(Police.cbAssureur.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbAssureur.SelectedItem, DataRowView)(Police.cbAssureur.DisplayMember).ToString)
                            End If
                        Next
                        txtAssureur.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                    ' Full rebuild: all four summaries, every label and stored total, then
                    ' producer and dates copied from the first child. Montant is reset between
                    ' blocks because one variable serves them all.
                    Case "Reload"
                        Me.txtMode.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not SalesRepsI.Contains(DirectCast(Police.cbMode.SelectedItem, DataRowView)(Police.cbMode.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbMode.SelectedItem, DataRowView)(Police.cbMode.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtMode.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                        Me.txtLigne.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not SalesRepsI.Contains(DirectCast(Police.cbLigne.SelectedItem, DataRowView)(Police.cbLigne.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbLigne.SelectedItem, DataRowView)(Police.cbLigne.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtLigne.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                        Me.txtGEnre.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not IsNothing(Police.cbGEnre.SelectedItem) AndAlso Not SalesRepsI.Contains(DirectCast(Police.cbGEnre.SelectedItem, DataRowView)(Police.cbGEnre.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbGEnre.SelectedItem, DataRowView)(Police.cbGEnre.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtGEnre.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                        Me.txtAssureur.Text = ""
                        For Each Police As ucPoliceAddEdit In Polices
                            If Not IsNothing(Police.cbAssureur.SelectedItem) AndAlso Not SalesRepsI.Contains(DirectCast(Police.cbAssureur.SelectedItem, DataRowView)(Police.cbAssureur.DisplayMember).ToString) Then
                                SalesRepsI.Add(DirectCast(Police.cbAssureur.SelectedItem, DataRowView)(Police.cbAssureur.DisplayMember).ToString)
                            End If
                        Next
                        SalesRepsI.Sort()
                        txtAssureur.Text = String.Join(" / ", SalesRepsI.ToArray())
                        SalesRepsI.Clear()

                        Dim Montant As Decimal = 0
                        m_SoldeTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Solde
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_SoldeTotal += Police.m_Solde
                                End If
                            End If
                        Next
                        lblDebitResult.Text = Montant.ToString("0.00$")
                        Montant = 0

                        m_PrimeTermTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtPrimeTerme.Value
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_PrimeTermTotal += Police.txtPrimeTerme.Value
                                End If
                            End If
                        Next
                        lblPrimeTerme.Text = Montant.ToString("0.00$")
                        Montant = 0

                        m_NonTaxableTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtNonTax.Value
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_NonTaxableTotal += Police.txtNonTax.Value
                                End If
                            End If
                        Next
                        lblNonTax.Text = Montant.ToString("0.00$")
                        Montant = 0

                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.txtPrimAnuel.Value
                            End If
                        Next
                        lblPrimAnuel.Text = Montant.ToString("0.00$")
                        Montant = 0

                        m_HonTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_HonMontantTotal
                                m_HonTotal += Police.m_HonMontantTotal
                            End If
                        Next
                        lblHon.Text = Montant.ToString("0.00$")
                        Montant = 0

                        m_MontantTaxeTotal = 0
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Taxe
                                If EvrorenCInt(DirectCast(Police.cbMode.SelectedItem, DataRowView)("PKMode"), 0) = g_PKAgence Then
                                    m_MontantTaxeTotal += Police.m_Taxe
                                End If
                            End If
                        Next
                        lblResultTaxTPA.Text = Montant.ToString("0.00$")
                        Montant = 0

                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += Police.m_Commission
                            End If
                        Next
                        lblCommissionResult.Text = Montant.ToString("0.00$")
                        Montant = 0

                        Dim Solde As Decimal
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.m_Mode <> e_Mode.Read_Only Then
                                Montant += (Police.m_Debit + Police.m_Credit)
                                Solde = Police.m_SoldeFC
                            End If
                        Next
                        lblSoldeCumuleResult.Text = (Solde + Montant).ToString("0.00 $")
                        ' CInt of an empty selection gives 0, so any nonzero child producer
                        ' differs from it. Assigning SelectedValue raises SelectedIndexChanged,
                        ' which runs DataChange and raises MasterDataChange.
                        If Polices(0).Producteur <> CInt(Me.cbProducteur.SelectedValue) Then
                            Me.cbProducteur.SelectedValue = Polices(0).Producteur
                        End If
                        ' Or evaluates both sides. If either original date is set, both are
                        ' copied, so a missing one is copied as g_DateNull.
                        If Not (Polices(0).GetDateDebutOri() = g_DateNull) Or Not (Polices(0).GetDateFinOri() = g_DateNull) Then
                            Me.ucddcDateDebut.Value = Polices(0).GetDateDebutOri()
                            Me.ucddcDateFin.Value = Polices(0).GetDateFinOri()
                            ' In Avenant mode the copied start is cleared again, so the amendment
                            ' start must be entered anew.
                            If Me.m_mode = e_Mode.Avenant Then
                                Me.ucddcDateDebut.Value = g_DateNull
                            End If
                        End If

                    ' Setting the text to "auto" fires TextChanged, which pushes "auto" to the
                    ' children through SetSlavePoliceNo.
                    Case "AutoNoPolice"
                        Me.txtNoPol.Enabled = False
                        Me.txtNoPol.Text = "auto"
                        AutoGenerateName = True
                    Case "GenEmetteurNoPolice"
                        ' Only the first child with a positive emitter drives the number; Exit For
                        ' stops after it, and children without an emitter are skipped.
                        For Each Police As ucPoliceAddEdit In Polices
                            If Police.getEmetteur > 0 Then
                                ' Rows whose LstFKGenre list contains the child's genre qualify,
                                ' as do rows with no list. Sorting LstFKGenre descending places
                                ' NULL lists after specific ones in MySQL, so a genre-specific
                                ' group wins. With no qualifying row, Rows(0) throws and the Catch
                                ' reports it.
                                Dim Rw As DataRow = G_DBConnection.GetDataTable(
                                    String.Format("SELECT PKEmetteurGroupe, Patern, Compteur, CompteurLength FROM EmetteurGroupe WHERE FKEmetteur = {0} AND (FIND_IN_SET({1},LstFKGenre) OR LstFKGenre IS NULL)" & vbNewLine & "ORDER BY LstFKGenre DESC",
                                                  Police.getEmetteur, Police.cbGEnre.SelectedValue), False).Rows(0)

                                Dim Patern As String = Rw("Patern").ToString
                                ' The stored counter is the last value used; the new number takes
                                ' the next one.
                                Dim Compteur As Integer = CInt(Rw("Compteur")) + 1
                                Dim zeroFormat As String = String.Empty
                                Dim Index As Integer
                                ' Builds a run of zeros CompteurLength long to pad the counter.
                                ' Example: Patern "P-", Compteur 41 and length 5 give format
                                ' "00000" and "P-00042". A length of 0 leaves the format empty and
                                ' the counter unpadded.
                                For Index = 0 To CInt(Rw("CompteurLength")) - 1
                                    zeroFormat = String.Concat(zeroFormat, "0")
                                Next
                                Dim NewNoPolice As String = Patern & Compteur.ToString(zeroFormat)
                                ' Setting the text raises SetSlavePoliceNo before the counter is
                                ' saved.
                                Me.txtNoPol.Text = NewNoPolice
                                ' Writes the incremented counter back to the group row that
                                ' supplied the pattern, so the next request gets the following
                                ' number.
                                G_DBConnection.Update("EmetteurGroupe", New Dictionary(Of String, String) From {{"Compteur", Compteur.ToString}}, "PKEmetteurGroupe = " & Rw("PKEmetteurGroupe").ToString, False)
                                Exit For
                            End If

                        Next

                End Select

            Catch ex As Exception
                MessageBox.Show("Erreur:" & ex.Message & vbNewLine & "Juste le prendre en note, erreur controler a linterne MErci")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs only when the control is shown, the mode is not Consultation, and the value differs
    ''' from the last one handled. It raises MasterDataChange even when the new start is g_DateNull.
    ''' </summary>
    Private Sub ucddcDateDebut_ValueChange() Handles ucddcDateDebut.ValueChange

        If Me.Visible AndAlso m_mode <> e_Mode.Consultation _
        AndAlso Not OldDateDebut = Me.ucddcDateDebut.Value Then
            Me.OldDateDebut = Me.ucddcDateDebut.Value

            ' Set before touching the end date so that a ValueChange raised by that change does
            ' not send a second MasterDataChange.
            Me.DateDebutChanging = True
            If Me.ucddcDateDebut.Value <> g_DateNull Then
                ' With the end date editable, the end defaults to the start moved forward one
                ' calendar year with AddYears.
                If Me.ucddcDateFin.Enabled Then
                    Me.ucddcDateFin.Value = Me.ucddcDateDebut.Value.AddYears(1)
                ElseIf Me.m_mode = e_Mode.Avenant AndAlso Not String.IsNullOrEmpty(Me.txtNoPol.Text) AndAlso Me.m_RowFicheClient IsNot Nothing Then
                    Dim Rws As DataTable = G_DBConnection.GetDataTable("SELECT DateEffective, DateEcheance FROM Polices WHERE NoPolice = '" & Me.txtNoPol.Text.Replace("\", "\\").Replace("'", "''") & "' AND FKFicheClient = " & Me.m_RowFicheClient("PKFicheClient").ToString, False)
                    If Rws.Rows.Count > 0 Then
                        Dim Rw As DataRow = Rws.Rows(0)
                        ' An amendment starting before the policy's effective date ends on that
                        ' effective date; otherwise it ends on the policy's expiry date. If no
                        ' policy matches, the end date is left unchanged.
                        Me.ucddcDateFin.Value = If(Me.ucddcDateDebut.Value.Date < DateTime.Parse(Rw("DateEffective").ToString).Date, DateTime.Parse(Rw("DateEffective").ToString),
                                                   DateTime.Parse(Rw("DateEcheance").ToString))
                    End If
                End If
                ' An end earlier than the start is flagged with the error colour and status. A
                ' start whose year is 1 is not flagged. And evaluates both comparisons.
                If Me.ucddcDateFin.Value < Me.ucddcDateDebut.Value And Me.ucddcDateDebut.Value.Year > 1 Then
                    Me.ucddcDateFin.MskBackColor = g_DisplayColors.ErrorColor
                    Me.ucddcDateFin.MyStatus = e_ControlStatus.ValidatedNotOK
                Else
                    Me.ucddcDateFin.MskBackColor = g_DisplayColors.DefaultColor
                    Me.ucddcDateFin.MyStatus = e_ControlStatus.Normal
                End If
            End If
            ' Raised here, after any end-date adjustment, so listeners receive the final pair of
            ' dates.
            RaiseEvent MasterDataChange(Me.cbProducteur.SelectedValue, Me.ucddcDateDebut.Value, Me.ucddcDateFin.Value)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the start-date handler, this one does not check for Consultation mode.
    ''' </summary>
    Private Sub ucddcDateFin_ValueChange() Handles ucddcDateFin.ValueChange
        If Me.Visible AndAlso Not OldDateFin = Me.ucddcDateFin.Value Then
            Me.OldDateFin = Me.ucddcDateFin.Value
            ' Same rule as the start-date handler: end before start is an error unless the start
            ' year is 1.
            If Me.ucddcDateFin.Value < Me.ucddcDateDebut.Value And Me.ucddcDateDebut.Value.Year > 1 Then
                Me.ucddcDateFin.MskBackColor = g_DisplayColors.ErrorColor
                Me.ucddcDateFin.MyStatus = e_ControlStatus.ValidatedNotOK
            Else
                Me.ucddcDateFin.MskBackColor = g_DisplayColors.DefaultColor
                Me.ucddcDateFin.MyStatus = e_ControlStatus.Normal
            End If
            ' When the change came from the start-date handler, the flag is consumed and that
            ' handler raises the event instead.
            If Me.DateDebutChanging Then
                Me.DateDebutChanging = False
            Else
                RaiseEvent MasterDataChange(Me.cbProducteur.SelectedValue, Me.ucddcDateDebut.Value, Me.ucddcDateFin.Value)

            End If
        End If
    End Sub
#Region "Form Event"
    Private Sub ucPoliceAddEditMaster_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Releases the user reference when the control is disposed.
        m_user = Nothing
    End Sub

    Private Sub ucPoliceAddEditMaster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Producers come from the stored procedure filtered by the user's cabinet, the client's
        ' branch and module, and active rows. The WHERE text is built by concatenation with the
        ' key values.
        m_ProducteurList = G_DBConnection.GetDataTableFromStoredProcedure("SP_V_ListConfigProducteur", New Dictionary(Of String, Object) From {
            {"pWhere", "WHERE DP.FKCabinet = " & m_user.FKCabinet.ToString & " AND FKSuccursale = " & Me.m_RowFicheClient("FKSucc").ToString _
                        & " AND FKModule = " & m_RowFicheClient("FKModule").ToString & " AND Actif <> 0"},
            {"pOrder", ""},
            {"pChamps", ""},
            {"pGroup", ""}
        })
        Me.cbProducteur.DataSource = Me.m_ProducteurList
        Me.cbProducteur.DisplayMember = "Nom"
        ' The value member is FKEmployer, so SelectedValue is an employee key comparable with
        ' FKEmploye and the user ID below.
        Me.cbProducteur.ValueMember = "FKEmployer"

        If Me.m_mode = e_Mode.Annulation Then
            Me.cbRaisonAnnulation.Visible = True
            ' Cancellation reasons are filtered by the code pair from configuration. The display
            ' column is "Desc" followed by the user's current language code.
            Me.cbRaisonAnnulation.DataSource = G_DBConnection.GetDataTable("SELECT * FROM OperRaisons WHERE CODE = '" & g_Config.Codes.Raison_Annul(0) & "' AND `SousCode` = '" & g_Config.Codes.Raison_Annul(1) & "' ORDER BY CustomOrder;", False)
            Me.cbRaisonAnnulation.ValueMember = "PKOperRaison"
            Me.cbRaisonAnnulation.DisplayMember = "Desc" & m_user.CodeLangueCourrante

            ' In Annulation mode the end date is locked and no default start handling is applied.
            Me.ucddcDateFin.Enabled = False
        ElseIf Me.m_mode = e_Mode.Avenant Then
            ' In Avenant mode the start is cleared and the end locked; entering a start later
            ' fills the end from the stored policy.
            Me.ucddcDateDebut.Value = g_DateNull
            Me.ucddcDateFin.Enabled = False

        End If

        ' The client's own employee is the default producer. In Ajout or Proposition mode, a user
        ' holding the "D_PutMeAsProd" right for this branch and module becomes the producer
        ' instead.
        Dim EmpID As Integer = CInt(Me.m_RowFicheClient("FKEmploye"))

        If (Me.m_mode = e_Mode.Ajout Or Me.m_mode = e_Mode.Proposition) And Me.m_user.DoesHeHasThisUserRights("D_PutMeAsProd", Me.m_RowFicheClient("FKSucc"), Me.m_RowFicheClient("FKModule")) Then
            EmpID = Me.m_user.ID
        End If

        Me.cbProducteur.SelectedValue = EmpID
        ' If the chosen ID is not among the listed producers, the selection is empty and the
        ' client's employee is tried instead. That key may also be absent, leaving no producer
        ' selected.
        If Me.cbProducteur.SelectedValue Is Nothing Then
            Me.cbProducteur.SelectedValue = Me.m_RowFicheClient("FKEmploye")
        End If

        'Financier pour Commission
        Dim Rws As DataTable = G_DBConnection.GetDataTable("Select PKFinancier, NomLongFR, NomLongEN, TypeFinancier FROM Financiers", False)
        ' A "none" entry with key 0 is inserted at the top of the financier list, with French and
        ' English names and type "Cie".
        Dim Rw As DataRow = Rws.NewRow
        Rw("PKFinancier") = "0"
        Rw("NomLongFR") = "Aucun"
        Rw("NomLongEN") = "None"
        Rw("TypeFinancier") = "Cie"
        Rws.Rows.InsertAt(Rw, 0)

        ddlFinancier.DataSource = Rws
        ddlFinancier.ValueMember = "PKFinancier"
        ' The display column is "NomLong" followed by the user's language code, matching the
        ' NomLongFR and NomLongEN columns.
        ddlFinancier.DisplayMember = "NomLong" & m_user.CodeLangueCourrante
    End Sub
#End Region


    Private Sub ddlFinancier_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlFinancier.SelectedIndexChanged
        ' The key is sent as text, so the "none" entry reaches the children as "0".
        RaiseEvent SetSlaveFinancier(Me.ddlFinancier.SelectedValue.ToString)
    End Sub

    Private Sub txtNoFinancement_TextChanged(sender As Object, e As EventArgs) Handles txtNoFinancement.TextChanged
        ' The financing contract number is pushed to the children on every text change.
        RaiseEvent SetSlaveFinancierPolicyNumber(txtNoFinancement.Text)
    End Sub
End Class
