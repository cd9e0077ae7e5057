' Holds one year of a multi-year policy: a term premium, a non-taxable part and a non-commissioned
' premium, from which it derives a policy tax and a commission, and it adds the totals reported by
' the two child controls UcHonoraireCharger1 and UcFraisDiversCharger1. When a child raises
' ValuesChanges, its handler stores the lists and total, then calls CalculSolde, which refreshes
' the balance and then the debit and credit labels. A premium edit recomputes tax and commission,
' passes the premium to UcHonoraireCharger1 and raises MontantChanged. The isEnabled flag,
' switched through setEnabled, makes the balance and most getters report zero without clearing the
' stored values.
Imports FonctionCSharp.EvrorenFunction

Public Class ucPoliceMultiAnnee

    Private Title As String
    ''' <summary>
    ''' Months covered by this year, capped at 12. Only the term-based constructors set it, and it
    ''' is used only to derive EndDate.
    ''' </summary>
    Private Lenght As Integer
    Dim year As Integer
    Dim term As Integer
    ''' <summary>
    ''' Written only by the nonTaxe setter; updateTax reads txtNonTaxable directly rather than this
    ''' field.
    ''' </summary>
    Dim noTax As Decimal = 0
    Dim taxePolice As Decimal = 0
    ''' <summary>
    ''' Shown and exposed through comish, but never added to the balance or to debit and credit.
    ''' </summary>
    Dim comishPolice As Decimal = 0
    Dim charge As Decimal = 0
    Dim chargeNonComish As Decimal = 0
    Dim startDate As Date
    Dim EndDate As Date
    Dim m_mode As e_Mode
    ''' <summary>
    ''' Percentages in whole units (9 means 9%); updateTax and UpdateCom divide them by 100.
    ''' </summary>
    Dim m_PourcentCommission As Decimal
    Dim m_PourcentTaxe As Decimal


    ''' <summary>
    ''' Replaced by the child's own list references on each ValuesChanges, so they start empty.
    ''' </summary>
    Public m_FDMontants As New List(Of Decimal)
    Public m_FDPourcents As New List(Of Decimal)
    Public m_FDTypes As New List(Of Decimal)
    Public m_FDTaxes As New List(Of Decimal)
    Dim m_FDMontantTotal As Decimal = 0

    ''' <summary>
    ''' Seeded with two zeros so GetMontantHon1/2, GetTaxeHon1/2 and GetTauxHon1/2 can index 0 and 1
    ''' before the first ValuesChanges; after that the child's lists are used whatever their length.
    ''' </summary>
    Public m_HonMontants As New List(Of Decimal) From {0D, 0D}
    Public m_HonPourcents As New List(Of Decimal) From {0D, 0D}
    Public m_HonTaxes As New List(Of Decimal) From {0D, 0D}
    Dim m_HonMontantTotal As Decimal = 0

    Dim isEnabled As Boolean = True

    Public Event FDValueChanged()
    Public Event HonValueChanged()
    Public Event MontantChanged()

    ''' <summary>
    ''' Term-based constructor: child properties are set before each child's InitializeMe runs, and
    ''' EndDate is derived from the capped term.
    ''' </summary>
    Sub New(ByRef parent As Form, ByRef user As cEmployee, ByVal annee As Integer, ByVal titre As String, ByVal moisDebut As Date, ByVal termeRestant As Integer, ByVal PKCabinet As Integer, ByVal PKSucc As Integer, ByVal mode As e_Mode, ByVal honoraireProf As Boolean, ByVal poucentTaxe As Decimal, ByVal poucentCommission As Decimal)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        UcHonoraireCharger1.PKCabinet = PKCabinet
        UcHonoraireCharger1.PKSuccursale = PKSucc
        UcHonoraireCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcHonoraireCharger1.PrimeTerme = 0
        UcHonoraireCharger1.Mode = mode

        UcFraisDiversCharger1.PKCabinet = PKCabinet
        UcFraisDiversCharger1.PKSuccursale = PKSucc
        UcFraisDiversCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcFraisDiversCharger1.PrimeTerme = 0
        UcFraisDiversCharger1.Mode = mode

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        Lenght = IIf(termeRestant > 12, 12, termeRestant)
        year = annee
        Title = titre
        startDate = moisDebut
        m_mode = mode
        ' For example, a remaining term of 18 months is capped at 12, so a start of 1 March gives
        ' an end of 1 March the next year; a term of 5 gives an end five months after the start.
        EndDate = startDate.AddMonths(Lenght)
        m_PourcentTaxe = poucentTaxe
        m_PourcentCommission = poucentCommission
        Me.Parent = parent
        UcHonoraireCharger1.InitializeMe(honoraireProf)
        UcFraisDiversCharger1.InitializeMe()

    End Sub
    ''' <summary>
    ''' Same as the Form overload, but for a Panel parent.
    ''' </summary>
    Sub New(ByRef parent As Panel, ByRef user As cEmployee, ByVal annee As Integer, ByVal titre As String, ByVal moisDebut As Date, ByVal termeRestant As Integer, ByVal PKCabinet As Integer, ByVal PKSucc As Integer, ByVal mode As e_Mode, ByVal honoraireProf As Boolean, ByVal poucentTaxe As Decimal, ByVal poucentCommission As Decimal)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        UcHonoraireCharger1.PKCabinet = PKCabinet
        UcHonoraireCharger1.PKSuccursale = PKSucc
        UcHonoraireCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcHonoraireCharger1.PrimeTerme = 0
        UcHonoraireCharger1.Mode = mode

        UcFraisDiversCharger1.PKCabinet = PKCabinet
        UcFraisDiversCharger1.PKSuccursale = PKSucc
        UcFraisDiversCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcFraisDiversCharger1.PrimeTerme = 0
        UcFraisDiversCharger1.Mode = mode

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        Lenght = IIf(termeRestant > 12, 12, termeRestant)
        year = annee
        Title = titre
        startDate = moisDebut
        m_mode = mode
        EndDate = startDate.AddMonths(Lenght)
        m_PourcentTaxe = poucentTaxe
        m_PourcentCommission = poucentCommission
        Me.Parent = parent
        UcHonoraireCharger1.InitializeMe(honoraireProf)
        UcFraisDiversCharger1.InitializeMe()

    End Sub

    ''' <summary>
    ''' Date-range constructor: it takes the end date as given, leaves Lenght at 0 and sets no
    ''' percentages, so tax and commission compute as 0 until PourcentTaxe and ComishPour are set.
    ''' </summary>
    Sub New(ByRef parent As Form, ByRef user As cEmployee, ByVal annee As Integer, ByVal titre As String, ByVal moisDebut As Date, ByVal DateFin As Date, ByVal PKCabinet As Integer, ByVal PKSucc As Integer, ByVal mode As e_Mode, ByVal honoraireProf As Boolean)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        year = annee
        Title = titre
        startDate = moisDebut
        EndDate = DateFin
        m_mode = mode

        UcHonoraireCharger1.PKCabinet = PKCabinet
        UcHonoraireCharger1.PKSuccursale = PKSucc
        UcHonoraireCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcHonoraireCharger1.PrimeTerme = 0
        UcHonoraireCharger1.Mode = mode

        UcFraisDiversCharger1.PKCabinet = PKCabinet
        UcFraisDiversCharger1.PKSuccursale = PKSucc
        UcFraisDiversCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcFraisDiversCharger1.PrimeTerme = 0
        UcFraisDiversCharger1.Mode = mode

        ' Enables the premium and non-taxable inputs here; the term-based constructors leave them
        ' in their designer state.
        txtPrimeTerme.Enabled = True
        txtNonTaxable.Enabled = True

        Me.Parent = parent
        UcHonoraireCharger1.InitializeMe(honoraireProf)
        UcFraisDiversCharger1.InitializeMe()


    End Sub

    Sub New(ByRef parent As Panel, ByRef user As cEmployee, ByVal annee As Integer, ByVal titre As String, ByVal moisDebut As Date, ByVal DateFin As Date, ByVal PKCabinet As Integer, ByVal PKSucc As Integer, ByVal mode As e_Mode, ByVal honoraireProf As Boolean)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        year = annee
        Title = titre
        startDate = moisDebut
        EndDate = DateFin
        m_mode = mode

        UcHonoraireCharger1.PKCabinet = PKCabinet
        UcHonoraireCharger1.PKSuccursale = PKSucc
        UcHonoraireCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcHonoraireCharger1.PrimeTerme = 0
        UcHonoraireCharger1.Mode = mode

        UcFraisDiversCharger1.PKCabinet = PKCabinet
        UcFraisDiversCharger1.PKSuccursale = PKSucc
        UcFraisDiversCharger1.CurrentLangCode = user.CodeLangueCourrante
        UcFraisDiversCharger1.PrimeTerme = 0
        UcFraisDiversCharger1.Mode = mode

        txtPrimeTerme.Enabled = True
        txtNonTaxable.Enabled = True

        Me.Parent = parent
        UcHonoraireCharger1.InitializeMe(honoraireProf)
        UcFraisDiversCharger1.InitializeMe()


    End Sub

    ''' <summary>
    ''' Copies the stored state into the controls. In Consultation mode both child controls are
    ''' hidden.
    ''' </summary>
    Private Sub ucPoliceMultiAnnee_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtTitle.Text = Title.ToString & " " & year.ToString
        dateDebut.Value = startDate
        dateFin.Value = EndDate
        txtNonTaxable.Value = noTax
        txtPrimeTerme.Value = charge

        Select Case m_mode
            Case e_Mode.Consultation
                UcFraisDiversCharger1.Visible = False
                UcHonoraireCharger1.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Balance is premium + policy tax + Hon total + FD total + non-commissioned premium, or 0 when
    ''' disabled. For example, 1000 + 90 + 50 + 25 + 0 shows 1165.00$. Commission is not included.
    ''' </summary>
    Private Sub CalculSolde()

        Dim solde As Decimal = 0
        If isEnabled Then
            solde = charge + taxePolice + m_HonMontantTotal + m_FDMontantTotal + chargeNonComish
        End If

        lblSoldeCumuleResult.Text = solde.ToString("0.00$")
        setDebitCredit()

    End Sub

    ''' <summary>
    ''' Each component goes to debit when positive and to credit otherwise, so credit keeps its
    ''' negative sign. For example, a cancelled premium of -500 with tax -45 shows credit -545.00$.
    ''' When disabled, both labels show 0.
    ''' </summary>
    Private Sub setDebitCredit()

        Dim debit As Decimal = 0
        Dim credit As Decimal = 0

        If isEnabled Then
            If charge > 0 Then
                debit += charge
            Else
                credit += charge
            End If

            ' Uses >= unlike the other components, but a zero adds nothing either way.
            If chargeNonComish >= 0 Then
                debit += chargeNonComish
            Else
                credit += chargeNonComish
            End If

            If taxePolice > 0 Then
                debit += taxePolice
            Else
                credit += taxePolice
            End If

            If m_FDMontantTotal > 0 Then
                debit += m_FDMontantTotal
            Else
                credit += m_FDMontantTotal
            End If

            If m_HonMontantTotal > 0 Then
                debit += m_HonMontantTotal
            Else
                credit += m_HonMontantTotal
            End If
        End If

        lblDebitResult.Text = debit.ToString("0.00$")
        lblCreditResult.Text = credit.ToString("0.00$")

    End Sub

    ''' <summary>
    ''' Keeps the child's list references rather than copies, recomputes the balance, and only
    ''' re-raises outside Consultation mode.
    ''' </summary>
    Private Sub FDValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal Total As Decimal, ByVal Taxes As List(Of Decimal)) Handles UcFraisDiversCharger1.ValuesChanges

        m_FDMontantTotal = Total
        m_FDPourcents = Pourcent
        m_FDMontants = Montant
        m_FDTypes = Types
        m_FDTaxes = Taxes

        CalculSolde()
        If m_mode <> e_Mode.Consultation Then
            RaiseEvent FDValueChanged()
        End If

    End Sub

    ''' <summary>
    ''' The Types list is received here but not stored.
    ''' </summary>
    Private Sub HonValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As List(Of Decimal)) Handles UcHonoraireCharger1.ValuesChanges

        m_HonMontantTotal = HonTotal
        m_HonPourcents = Pourcent
        m_HonMontants = Montant
        m_HonTaxes = Taxes

        CalculSolde()
        If m_mode <> e_Mode.Consultation Then
            RaiseEvent HonValueChanged()
        End If

    End Sub

    ''' <summary>
    ''' Unlike getHonMontantTotal, this and getFDTotal ignore isEnabled.
    ''' </summary>
    Public Function getHonTotal() As Decimal

        Return m_HonMontantTotal

    End Function
    Public Function getFDTotal() As Decimal

        Return m_FDMontantTotal

    End Function

    ''' <summary>
    ''' Only acts on a change of state: hiding moves the premium input to y=187 and the non-taxable
    ''' input to y=210, and showing restores 183 and 226. After hiding, the second check sees the
    ''' control hidden but value True, so it does nothing.
    ''' </summary>
    Public WriteOnly Property hideNonComish() As Boolean
        Set(value As Boolean)
            If nbPrimeNonCommis.Visible Then
                If value Then
                    txtPrimeTerme.Location = New Point(0, 187)
                    nbPrimeNonCommis.Visible = False
                    txtNonTaxable.Location = New Point(0, 210)
                End If
            End If
            If Not nbPrimeNonCommis.Visible Then
                If Not value Then
                    txtPrimeTerme.Location = New Point(0, 183)
                    nbPrimeNonCommis.Visible = True
                    txtNonTaxable.Location = New Point(0, 226)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' charge follows the control only while it is enabled, but tax and commission always read the
    ''' control's current value. The premium is then passed to UcHonoraireCharger1 before
    ''' MontantChanged is raised.
    ''' </summary>
    Private Sub txtPrimeTerme_ValueChanged(sender As Object, e As EventArgs) Handles txtPrimeTerme.ValueChanged
        If txtPrimeTerme.Enabled Then
            charge = txtPrimeTerme.Value
        End If
        updateTax()
        UpdateCom()
        CalculSolde()
        UcHonoraireCharger1.ChangePrimeTerme(charge)
        RaiseEvent MontantChanged()
    End Sub

    ''' <summary>
    ''' Recomputes from m_PourcentCommission, which ComishPour updates before setting this control,
    ''' not from the control's value.
    ''' </summary>
    Private Sub txtPourCom_ValueChanged(sender As Object, e As EventArgs) Handles txtPourCom.ValueChanged
        UpdateCom()
        RaiseEvent MontantChanged()
    End Sub

    Private Sub txtPourTax_ValueChanged(sender As Object, e As EventArgs) Handles txtPourTax.ValueChanged
        updateTax()
        RaiseEvent MontantChanged()
    End Sub

    ''' <summary>
    ''' Taxes the premium minus the non-taxable part. For example, (1000 - 200) * 9 / 100 = 72.00.
    ''' Math.Round rounds midpoints to even by default, so 0.125 gives 0.12.
    ''' </summary>
    Private Sub updateTax()
        taxePolice = Math.Round((txtPrimeTerme.Value - txtNonTaxable.Value) * (m_PourcentTaxe / 100), 2)
        ' Shown without the currency format that the taxe setter uses.
        lblResultTaxTPA.Text = taxePolice.ToString
    End Sub

    ''' <summary>
    ''' For example, 1000 * 15 / 100 gives a commission of 150.00.
    ''' </summary>
    Private Sub UpdateCom()
        comishPolice = Math.Round((txtPrimeTerme.Value * (m_PourcentCommission / 100)), 2)
        lblCommissionResult.Text = comishPolice.ToString
    End Sub
    ''' <summary>
    ''' In Annulation mode, the premium is forced negative on leaving the field (250 becomes -250).
    ''' This sets Value, which fires ValueChanged and recomputes everything.
    ''' </summary>
    Private Sub txtPrimeTerme_LostFocus(sender As Object, e As EventArgs) Handles txtPrimeTerme.LostFocus
        If m_mode = e_Mode.Annulation Then
            txtPrimeTerme.Value = Math.Abs(txtPrimeTerme.Value) * -1
        End If
    End Sub

    ''' <summary>
    ''' The setter stores the field first, so the txtPourCom ValueChanged it triggers computes with
    ''' the new percentage.
    ''' </summary>
    Public Property ComishPour As Decimal
        Get
            Return m_PourcentCommission
        End Get
        Set(value As Decimal)
            m_PourcentCommission = value
            txtPourCom.Value = m_PourcentCommission
        End Set
    End Property

    ''' <summary>
    ''' Same order as ComishPour: the field is stored before txtPourTax, so updateTax uses the new
    ''' rate.
    ''' </summary>
    Public Property PourcentTaxe As Decimal
        Get
            Return m_PourcentTaxe
        End Get
        Set(value As Decimal)
            m_PourcentTaxe = value
            txtPourTax.Value = m_PourcentTaxe
        End Set
    End Property

    Public WriteOnly Property SetAutomatique() As Boolean
        Set(value As Boolean)
            If value Then
                UcHonoraireCharger1.Automatique = True
            Else
                UcHonoraireCharger1.Automatique = False
            End If
        End Set
    End Property
    Public WriteOnly Property SetPartitionHon() As Decimal
        Set(value As Decimal)
            UcHonoraireCharger1.SetHonPourcent = value
        End Set
    End Property
    ''' <summary>
    ''' Only moves the picker; the EndDate field is not updated.
    ''' </summary>
    Public WriteOnly Property SetEndDate() As Date
        Set(value As Date)
            dateFin.Value = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 when disabled. The setter stores charge and then sets the control,
    ''' whose ValueChanged recomputes tax and commission and raises MontantChanged if the value
    ''' differs.
    ''' </summary>
    Public Property montant() As Decimal
        Get
            If isEnabled Then
                Return charge
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            charge = value
            txtPrimeTerme.Value = value
            CalculSolde()
        End Set
    End Property

    ''' <summary>
    ''' Sets the field and the control, then refreshes the balance. The getter returns 0 when
    ''' disabled.
    ''' </summary>
    Public Property montantNonComish() As Decimal
        Get
            If isEnabled Then
                Return chargeNonComish
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            chargeNonComish = value
            nbPrimeNonCommis.Value = value
            CalculSolde()
        End Set
    End Property

    ''' <summary>
    ''' Raw control value, reported even when the control is disabled.
    ''' </summary>
    Public ReadOnly Property GetMontantPrime() As Decimal
        Get
            Return txtPrimeTerme.Value
        End Get
    End Property

    ''' <summary>
    ''' The Hon getters index positions 0 and 1 directly, so the lists must hold at least two
    ''' entries.
    ''' </summary>
    Public ReadOnly Property GetMontantHon1() As Decimal
        Get
            Return m_HonMontants(0)
        End Get
    End Property
    Public ReadOnly Property GetMontantHon2() As Decimal
        Get
            Return m_HonMontants(1)
        End Get
    End Property

    Public ReadOnly Property GetTaxeHon1() As Decimal
        Get
            Return m_HonTaxes(0)
        End Get
    End Property
    Public ReadOnly Property GetTaxeHon2() As Decimal
        Get
            Return m_HonTaxes(1)
        End Get
    End Property

    Public ReadOnly Property GetTauxHon1() As Decimal
        Get
            Return m_HonPourcents(0)
        End Get
    End Property
    Public ReadOnly Property GetTauxHon2() As Decimal
        Get
            Return m_HonPourcents(1)
        End Get
    End Property

    ''' <summary>
    ''' The setter recomputes tax from the control values, then refreshes the balance.
    ''' </summary>
    Public Property nonTaxe() As Decimal
        Get
            If isEnabled Then
                Return noTax
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            noTax = value
            txtNonTaxable.Value = value
            updateTax()
            CalculSolde()
        End Set
    End Property
    ''' <summary>
    ''' The setter overrides the computed tax until the next updateTax call, which runs on any
    ''' premium or rate change.
    ''' </summary>
    Public Property taxe() As Decimal
        Get
            If isEnabled Then
                Return taxePolice
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Decimal)
            taxePolice = value
            lblResultTaxTPA.Text = value.ToString("0.00$")
            CalculSolde()
        End Set
    End Property
    ''' <summary>
    ''' The setter only updates the field and label; the balance does not include commission.
    ''' </summary>
    Public Property comish() As Decimal
        Get
            Return comishPolice
        End Get
        Set(ByVal value As Decimal)
            comishPolice = value
            lblCommissionResult.Text = value.ToString("0.00$")
        End Set
    End Property

    ''' <summary>
    ''' Disabling hides both children and zeroes the balance labels and enabled-aware getters. Both
    ''' change events are raised regardless of mode so listeners re-read the now-zero totals.
    ''' </summary>
    Public Property setEnabled() As Boolean
        Get
            Return isEnabled
        End Get
        Set(ByVal setEnabled As Boolean)
            isEnabled = setEnabled
            Me.Enabled = setEnabled
            UcFraisDiversCharger1.Visible = setEnabled
            UcHonoraireCharger1.Visible = setEnabled
            CalculSolde()

            RaiseEvent FDValueChanged()
            RaiseEvent HonValueChanged()
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 while disabled, so callers summing several years skip disabled ones.
    ''' </summary>
    Public Function getFDMontantTotal() As Decimal
        If isEnabled Then
            Return m_FDMontantTotal
        Else
            Return 0
        End If
    End Function

    Public Function getHonMontantTotal() As Decimal
        If isEnabled Then
            Return m_HonMontantTotal
        Else
            Return 0
        End If
    End Function

End Class
