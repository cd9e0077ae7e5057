''' <summary>
''' Edits a list of miscellaneous fee rows for a policy operation. Each row is a percent box, an
''' amount box and a fee-type combobox, tracked in m_ControlsData under the row index stored in each
''' control's Tag. The constructor picks the fee code from the mode, loads the fee types and their
''' defaults from the database, registers the designer row as row 0, and may pre-fill default rows.
''' LoadFrais instead rebuilds rows from fees already stored for an operation. Edits go through
''' SetHonPourcent or SetHonMontant, which keep percent and amount consistent with the premium, and
''' each change is reported to the owner through ValuesChanges.
''' </summary>
Public Class frmFraisDiversCharger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Records which box last drove a row: Pourcent means the amount is derived from the premium;
    ''' Montant means the amount was typed and the percent is zero.
    ''' </summary>
    Public Enum HonType
        Pourcent = 1
        Montant = 2
    End Enum

    ''' <summary>
    ''' Per-row state: the three controls plus the values last processed, which the handlers compare
    ''' with the controls to tell a real edit from a repeat.
    ''' </summary>
    Public Class FraisDiversChargerStruct
        Sub New(ByVal p_MontantControl As EvrorenNumbox, ByVal p_PourcentControl As EvrorenNumbox, ByVal p_TypeFraisControl As EvrorenCombobox, ByVal p_HonCanChangeType As Boolean, ByVal p_CurrentHonType As HonType, ByVal p_Montant As Decimal, ByVal p_Pourcent As Decimal, ByVal p_HonTypePK As Integer)
            MontantControl = p_MontantControl
            PourcentControl = p_PourcentControl
            HonCanChangeType = p_HonCanChangeType
            CurrentHonType = p_CurrentHonType
            Montant = p_Montant
            Pourcent = p_Pourcent
            HonTypePK = p_HonTypePK
            TypeFraisControl = p_TypeFraisControl
        End Sub
        Public MontantControl As EvrorenNumbox
        Public PourcentControl As EvrorenNumbox
        Public TypeFraisControl As EvrorenCombobox
        ''' <summary>
        ''' Cleared while SetHonPourcent or SetHonMontant writes into this row's boxes, so a
        ''' ValueChange raised by that write stops at the guard instead of running the other setter.
        ''' </summary>
        Public HonCanChangeType As Boolean
        Public CurrentHonType As HonType
        ''' <summary>
        ''' Amount and percent as last accepted by SetHonMontant or SetHonPourcent; a control value
        ''' equal to these is not treated as a change unless forced.
        ''' </summary>
        Public Montant As Decimal
        Public Pourcent As Decimal
        ''' <summary>
        ''' Key of the selected fee type, reported to the owner in the Types list of ValuesChanges.
        ''' </summary>
        Public HonTypePK As Integer
        ''' <summary>
        ''' Filled only by LoadFrais from stored fees; getHonTypesAndTaxes reports zero taxes
        ''' instead.
        ''' </summary>
        Public HonTauxTaxe As Decimal = 0
        ''' <summary>
        ''' Values last written by a default. A default overwrites the row only while both boxes
        ''' still hold these values, so a user edit survives a change of fee type. Example:
        ''' baselines 0/0 and boxes at 0/0 let a default amount of 15 be applied.
        ''' </summary>
        Public LastMontantAutoset As Decimal = 0
        Public LastPourcentAutoset As Decimal = 0
    End Class

    ''' <summary>
    ''' Raised after each change with per-row percents, amounts, fee-type keys and taxes in row
    ''' order, plus the summed amount.
    ''' </summary>
    Public Event ValuesChanges(ByVal Pourcent As List(Of Decimal), ByVal Montant As List(Of Decimal), ByVal Types As List(Of Decimal), ByVal HonTotal As Decimal, ByVal Taxes As List(Of Decimal))
    Public Event NoMoreFocus()
    ''' <summary>
    ''' The flag is kept so that rows added later by AddFraisControls also hide their percent box.
    ''' </summary>
    Public WriteOnly Property HidePourcent As Boolean
        Set(value As Boolean)
            NoPourcent = value
            txtHonPourcent1.Visible = Not value
            txtHonPourcent1.Enabled = Not value
        End Set
    End Property
    Private m_Mode As e_Mode
    Private m_Data As cEvrorenDataTable
    Private m_DefaultValues As cEvrorenDataTable
    Private m_PKCabinet As Integer
    Private m_PKSuccursale As Integer
    Private m_CurrentLangCode As String
    Private m_PrimeTermeValue As Decimal
    Private m_CurrentHonType As HonType = HonType.Montant
    ''' <summary>
    ''' Fee code chosen by the constructor from the mode; it filters the fee types loaded from the
    ''' database. It stays "-" for a mode not listed there.
    ''' </summary>
    Private m_CodeCourant As String = "-"
    Private m_SousCodeCourant As String = "-"
    Private m_parent As ucFraisDiversCharger
    ''' <summary>
    ''' Maps row index to row state. Keys run 0, 1, 2 … because each new row is added under the
    ''' current count, and no row is removed in this class.
    ''' </summary>
    Private m_ControlsData As New Dictionary(Of Integer, FraisDiversChargerStruct)
    Private NoPourcent As Boolean = False
    ''' <summary>
    ''' Compared with the configured status values to pick the cancellation and renewal sub-codes.
    ''' </summary>
    Property PoliceStatus As Integer = 0
    ''' <summary>
    ''' Read-only state lives on txtHon1. The other rows' boxes and comboboxes are data-bound to its
    ''' ReadOnly, so setting it here locks or unlocks every row and hides the add buttons.
    ''' </summary>
    Public Property [Read_Only] As Boolean
        Get
            Return txtHon1.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txtHon1.ReadOnly = value
            btnAddPolice.Visible = Not value
            btnBackground.Visible = Not value
        End Set
    End Property
    ''' <summary>
    ''' The mode decides the fee code and whether default fees are pre-filled; Consultation and
    ''' Annulation open with only the first row.
    ''' </summary>
    Public Sub New(ByVal Caller As ucFraisDiversCharger, ByVal PKCabinet As Integer, ByVal PKSuccursale As Integer, ByVal CurrentLangCode As String, ByVal PrimeTermeValue As Decimal, ByVal Mode As e_Mode)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        m_PKCabinet = PKCabinet
        m_PKSuccursale = PKSuccursale
        m_CurrentLangCode = CurrentLangCode
        m_PrimeTermeValue = PrimeTermeValue
        m_Mode = Mode
        m_parent = Caller

        ' Binding the first row's percent box and combobox to txtHon1 makes Read_Only apply to
        ' them as well.
        Me.txtHonPourcent1.DataBindings.Add("ReadOnly", txtHon1, "ReadOnly")
        Me.cbHonType1.DataBindings.Add("Read_Only", txtHon1, "ReadOnly")

        'Récupére les frais divers
        Select Case m_Mode
            Case e_Mode.Ajout
                m_CodeCourant = mEvroren.G_Config.Codes.NewPolice(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.NewPolice(1)
            Case e_Mode.Proposition
                m_CodeCourant = mEvroren.G_Config.Codes.NewProp(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.NewProp(1)
            ' For cancellation the sub-code depends on PoliceStatus; a status not listed leaves it
            ' at "-".
            Case e_Mode.Annulation
                m_CodeCourant = mEvroren.G_Config.Codes.Raison_Annul(0)

                Select Case PoliceStatus
                    Case mEvroren.G_Config.PoliceStatus.m_NewPolice
                        m_SousCodeCourant = mEvroren.G_Config.Codes.NewCancelNonRequis(1)
                    Case mEvroren.G_Config.PoliceStatus.m_Renew
                        m_SousCodeCourant = mEvroren.G_Config.Codes.RenewCancelNonRequis(1)
                    Case mEvroren.G_Config.PoliceStatus.m_NewProp
                        m_SousCodeCourant = mEvroren.G_Config.Codes.PropCancel(1)
                    Case mEvroren.G_Config.PoliceStatus.m_NewQuote
                        m_SousCodeCourant = mEvroren.G_Config.Codes.QuoteCancel(1)
                End Select

            Case e_Mode.Avenant
                m_CodeCourant = mEvroren.G_Config.Codes.Avenant(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.Avenant(1)
            Case e_Mode.Fact_Proposition
                m_CodeCourant = mEvroren.G_Config.Codes.Prop2New(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.Prop2New(1)
            Case e_Mode.Quote_Prop
                m_CodeCourant = mEvroren.G_Config.Codes.Quote2Prop(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.Quote2Prop(1)
            Case e_Mode.Renouvellement
                m_CodeCourant = mEvroren.G_Config.Codes.Renew(0)

                Select Case PoliceStatus
                    Case mEvroren.G_Config.PoliceStatus.m_NewPolice
                        m_SousCodeCourant = mEvroren.G_Config.Codes.Renew(1)
                    Case mEvroren.G_Config.PoliceStatus.m_Renew
                        m_SousCodeCourant = mEvroren.G_Config.Codes.RenewAgain(1)
                End Select

            Case e_Mode.Duplicata
                m_CodeCourant = mEvroren.G_Config.Codes.NewDuplicata(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.NewDuplicata(1)
            Case e_Mode.Deplace
                m_CodeCourant = mEvroren.G_Config.Codes.RenewDeplace(0)
                m_SousCodeCourant = mEvroren.G_Config.Codes.RenewDeplace(1)
        End Select

        ' Fee types of the cabinet and branch for the current code, left-joined to their default
        ' values so that a type without defaults still appears, with null default columns. The
        ' Interest type and inactive types are excluded, and the rows are sorted by display order.
        Me.m_Data = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT H.*, HDV.* FROM FraisDivers H LEFT JOIN FraisDiversDefaultValues HDV ON H.PKFraisDivers = HDV.FKFraisDivers AND HDV.`FKSuccursale` = H.`FKSuccursale` WHERE H.`PKFraisDivers` <> 0 AND FKCabinet = " & m_PKCabinet & " AND H.FKSuccursale = " & m_PKSuccursale & " AND (CODE = '" & Replace(m_CodeCourant, "'", "''") & "' ) AND H.DescEN <> 'Interest' AND H.Active = 1 ORDER BY H.DisplayOrder", False)
        ' Only defaults flagged ChargerDefault are loaded; LoadDefaultCharged turns each one into
        ' a pre-filled row.
        Me.m_DefaultValues = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT * FROM FraisDiversDefaultValues HDV INNER JOIN FraisDivers H ON H.PKFraisDivers = HDV.FKFraisDivers AND H.FKSuccursale = HDV.FKSuccursale WHERE FKCabinet = " & m_PKCabinet & " AND HDV.FKSuccursale = " & m_PKSuccursale & " AND (CODE = '" & Replace(m_CodeCourant, "'", "''") & "') AND ChargerDefault <> 0", False)

        ' With no type for the code, falls back to every non-interest type of the branch.
        ' ChargerDefault, Montant and Pourcent are set to 0 so that the combobox handler finds the
        ' same columns.
        If Me.m_Data.Rows.Count = 0 Then
            Me.m_Data = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT 0 AS ChargerDefault,0 AS Montant,0 AS Pourcent, H.* FROM FraisDivers H WHERE DescEN <> 'Interest' AND FKSuccursale = " & m_PKSuccursale & " ORDER BY H.DisplayOrder", False)
        End If
        ' The designer row becomes row 0; reading m_Data(0) needs at least one fee-type row.
        m_ControlsData.Add(0, New FraisDiversChargerStruct(txtHon1, txtHonPourcent1, cbHonType1, True, HonType.Montant, txtHon1.Value, txtHonPourcent1.Value, m_Data(0)("PKFraisDivers")))
        ' The handler is detached while the data source is bound. This keeps the selection made by
        ' binding from applying defaults or raising ValuesChanges during construction.
        RemoveHandler cbHonType1.SelectedIndexChanged, AddressOf cbHonType5_SelectedIndexChanged
        ' Each combobox gets its own copy of the table, so the rows' selections do not move
        ' together through a shared binding position.
        Me.cbHonType1.DataSource = Me.m_Data.Copy
        Me.cbHonType1.DisplayMember = "Desc" & m_CurrentLangCode
        Me.cbHonType1.ValueMember = "PKFraisDivers"
        AddHandler cbHonType1.SelectedIndexChanged, AddressOf cbHonType5_SelectedIndexChanged
        btnBackground.BackColor = SystemColors.Control

        If m_Mode <> e_Mode.Consultation And m_Mode <> e_Mode.Annulation Then
            LoadDefaultCharged()
        End If
    End Sub

    ''' <summary>
    ''' Returns each row's amount in row order, with the sum appended as the last item; callers pop
    ''' that item as the total. Example: rows of 10 and 25 give [10, 25, 35].
    ''' </summary>
    Private Function getMontants() As List(Of Decimal)
        Dim ts As New List(Of Decimal)
        Dim i As Decimal = 0
        For Each t In m_ControlsData
            i = i + t.Value.MontantControl.Value
            ts.Add(t.Value.MontantControl.Value)
        Next
        ts.Add(i)
        Return ts
    End Function
    ''' <summary>
    ''' Percent of each row, read from the controls in the same order as getMontants.
    ''' </summary>
    Private Function getPourcent() As List(Of Decimal)
        Dim ts As New List(Of Decimal)
        For Each t In m_ControlsData
            ts.Add(t.Value.PourcentControl.Value)
        Next
        Return ts
    End Function
    ''' <summary>
    ''' Applies each flagged default to the last row and then appends a fresh row, so N defaults
    ''' produce N filled rows followed by one empty row.
    ''' </summary>
    Private Sub LoadDefaultCharged()
        If m_DefaultValues IsNot Nothing Then
            For Each r As DataRow In m_DefaultValues.Rows
                If CInt(r("ChargerDefault")) <> 0 Then
                    ' A default overwrites the boxes only while both still equal the values last
                    ' autoset, so anything the user typed is kept.
                    If Not IsDBNull(r("Montant")) And m_ControlsData.Last.Value.MontantControl.Value = m_ControlsData.Last.Value.LastMontantAutoset And m_ControlsData.Last.Value.PourcentControl.Value = m_ControlsData.Last.Value.LastPourcentAutoset Then
                        m_ControlsData.Last.Value.MontantControl.Value = EvrorenCDec(r("Montant"))
                    End If
                    If Not IsDBNull(r("Pourcent")) And m_ControlsData.Last.Value.PourcentControl.Value = m_ControlsData.Last.Value.LastPourcentAutoset And m_ControlsData.Last.Value.MontantControl.Value = m_ControlsData.Last.Value.LastMontantAutoset Then
                        m_ControlsData.Last.Value.PourcentControl.Value = EvrorenCDec(r("Pourcent"))
                    End If
                    ' When this changes the selection, the combobox handler also runs for this row
                    ' and may apply the type's own values.
                    m_ControlsData.Last.Value.TypeFraisControl.SelectedValue = r("PKFraisDivers")
                End If
                ' The new baseline comes from the struct's Montant and Pourcent, not from the
                ' boxes.
                m_ControlsData.Last.Value.LastMontantAutoset = m_ControlsData.Last.Value.Montant
                m_ControlsData.Last.Value.LastPourcentAutoset = m_ControlsData.Last.Value.Pourcent
                m_ControlsData.Last.Value.HonTypePK = r("PKFraisDivers")
                Dim Montants As List(Of Decimal) = getMontants()
                Dim Total As Decimal = Montants.Last
                Montants.RemoveAt(Montants.Count - 1)
                Dim Types As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
                RaiseEvent ValuesChanges(getPourcent(), Montants, Types("Type"), Total, Types("Tax"))
                ' Appending after the event leaves an empty last row for the next default or for
                ' the user.
                AddFraisControls()
            Next
        End If

    End Sub

    ''' <summary>
    ''' The sender's Tag is its row key in m_ControlsData.
    ''' </summary>
    Private Sub txtHon_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles txtHon1.ValueChange
        SetHonMontant(EvrorenCInt(sender.Tag))
    End Sub
    Private Sub txtHonPourcent_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles txtHonPourcent1.ValueChange
        SetHonPourcent(EvrorenCInt(sender.Tag))
    End Sub
    ''' <summary>
    ''' Detaches the handlers attached in AddFraisControls. Numboxes are told apart by the Name
    ''' given there: FD for amount, Pourcent for percent.
    ''' </summary>
    Private Sub frmFraisDiversCharger_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        For Each c As Control In pnlInner.Controls
            If Not TypeOf c Is PictureBox Then
                RemoveHandler c.LostFocus, AddressOf btnAddPolice_LostFocus
                If TypeOf c Is ComboBox Then
                    RemoveHandler DirectCast(c, ComboBox).SelectedIndexChanged, AddressOf cbHonType5_SelectedIndexChanged
                ElseIf TypeOf c Is EvrorenNumbox Then
                    If c.Name = "FD" Then
                        RemoveHandler DirectCast(c, EvrorenNumbox).ValueChange, AddressOf txtHon_ValueChange
                    ElseIf c.Name = "Pourcent" Then
                        RemoveHandler DirectCast(c, EvrorenNumbox).ValueChange, AddressOf txtHonPourcent_ValueChange
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports the initial rows to the owner once the form loads, splitting the total off the end
    ''' of getMontants.
    ''' </summary>
    Private Sub frmFraisDiversCharger_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Récupére le montant totaux
        Dim Montants As List(Of Decimal) = getMontants()
        Dim Total As Decimal = Montants.Last
        Montants.RemoveAt(Montants.Count - 1)
        Dim Types As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
        RaiseEvent ValuesChanges(getPourcent(), Montants, Types("Type"), Total, Types("Tax"))
    End Sub

    ''' <summary>
    ''' Stores the new premium and reprocesses every row with Force, since the boxes themselves have
    ''' not changed. Percent rows get a new amount (for example, 5 % of 1200 gives 60). Amount rows
    ''' keep their amount, with the percent set to 0.
    ''' </summary>
    Public Sub PrimeTermValueChanged(ByVal Value As Decimal)
        m_PrimeTermeValue = Value
        For Each item In m_ControlsData
            If item.Value.CurrentHonType = HonType.Montant Then
                SetHonMontant(item.Key, True)
            Else
                SetHonPourcent(item.Key, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles every row's fee-type combobox; the combobox Tag is the row key.
    ''' </summary>
    Private Sub cbHonType5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbHonType1.SelectedIndexChanged
        Dim J As Integer = DirectCast(sender, ComboBox).Tag
        Dim dr As DataRowView = DirectCast(sender, ComboBox).SelectedItem

        ' A null ChargerDefault, which comes from a type with no default row, skips the filling.
        If Not IsDBNull(dr("ChargerDefault")) Then
            ' A type not flagged as default-charged but with stored values fills the boxes, again
            ' only while they still hold the last autoset values.
            If CInt(dr("ChargerDefault")) = 0 And CInt(dr("PKFraisDivers")) > 0 Then
                If Not IsDBNull(dr("Montant")) And m_ControlsData(J).MontantControl.Value = m_ControlsData(J).LastMontantAutoset And m_ControlsData(J).PourcentControl.Value = m_ControlsData(J).LastPourcentAutoset Then
                    m_ControlsData(J).MontantControl.Value = EvrorenCDec(dr("Montant"))
                End If
                If Not IsDBNull(dr("Pourcent")) And m_ControlsData(J).PourcentControl.Value = m_ControlsData(J).LastPourcentAutoset And m_ControlsData(J).MontantControl.Value = m_ControlsData(J).LastMontantAutoset Then
                    m_ControlsData(J).PourcentControl.Value = EvrorenCDec(dr("Pourcent"))
                End If
            Else
                ' A type keyed 0 clears both boxes.
                If CInt(dr("PKFraisDivers")) = 0 Then
                    m_ControlsData(J).MontantControl.Value = 0
                    m_ControlsData(J).PourcentControl.Value = 0
                End If
            End If
        End If
        ' The baselines are reset after every selection, so the next type change compares against
        ' the current values.
        m_ControlsData(J).LastMontantAutoset = m_ControlsData(J).Montant
        m_ControlsData(J).LastPourcentAutoset = m_ControlsData(J).Pourcent
        m_ControlsData(J).HonTypePK = dr("PKFraisDivers")

        Dim Montants As List(Of Decimal) = getMontants()
        Dim Total As Decimal = Montants.Last
        Montants.RemoveAt(Montants.Count - 1)
        Dim Types As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
        RaiseEvent ValuesChanges(getPourcent(), Montants, Types("Type"), Total, Types("Tax"))
    End Sub
    ''' <summary>
    ''' Runs when a row's percent changes, or when forced. The amount becomes premium × percent /
    ''' 100 (for example, 800 at 2.5 gives 20); then the row is marked Pourcent and ValuesChanges is
    ''' raised.
    ''' </summary>
    Private Sub SetHonPourcent(ByRef Data As Integer, Optional ByVal Force As Boolean = False)
        If m_ControlsData.Any Then
            If m_ControlsData(Data).HonCanChangeType And (Not m_ControlsData(Data).Pourcent = m_ControlsData(Data).PourcentControl.Value Or Force) Then
                ' Cleared before writing the amount, so any ValueChange from the amount box
                ' reaches SetHonMontant and stops at its guard instead of zeroing this percent.
                m_ControlsData(Data).HonCanChangeType = False
                m_ControlsData(Data).MontantControl.Value = m_PrimeTermeValue * (m_ControlsData(Data).PourcentControl.Value / 100)
                m_ControlsData(Data).Montant = m_ControlsData(Data).MontantControl.Value
                m_ControlsData(Data).CurrentHonType = HonType.Pourcent
                m_ControlsData(Data).Pourcent = m_ControlsData(Data).PourcentControl.Value
                m_ControlsData(Data).HonCanChangeType = True
                Dim Montants As List(Of Decimal) = getMontants()
                Dim Total As Decimal = Montants.Last
                Montants.RemoveAt(Montants.Count - 1)
                Dim Types As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
                RaiseEvent ValuesChanges(getPourcent(), Montants, Types("Type"), Total, Types("Tax"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when a typed amount differs from the stored one, or when forced. The percent is reset
    ''' to 0 and the row is marked Montant, keeping the amount as typed.
    ''' </summary>
    Private Sub SetHonMontant(ByRef Data As Integer, Optional ByVal Force As Boolean = False)
        If m_ControlsData.Any Then
            If m_ControlsData(Data).HonCanChangeType And (Not m_ControlsData(Data).Montant = m_ControlsData(Data).MontantControl.Value Or Force) Then
                m_ControlsData(Data).HonCanChangeType = False
                ' The guard is off while the percent is zeroed, so SetHonPourcent does not
                ' recompute the amount from 0 %.
                m_ControlsData(Data).PourcentControl.Value = 0
                m_ControlsData(Data).CurrentHonType = HonType.Montant
                m_ControlsData(Data).Pourcent = m_ControlsData(Data).PourcentControl.Value
                m_ControlsData(Data).HonCanChangeType = True
                m_ControlsData(Data).Montant = m_ControlsData(Data).MontantControl.Value
                Dim Montants As List(Of Decimal) = getMontants()
                Dim Total As Decimal = Montants.Last
                Montants.RemoveAt(Montants.Count - 1)
                Dim Types As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
                RaiseEvent ValuesChanges(getPourcent(), Montants, Types("Type"), Total, Types("Tax"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one more row below the others and registers it under the next key. A positive FKFrais
    ''' preselects that fee type; 0 takes the first type.
    ''' </summary>
    Private Sub AddFraisControls(Optional ByVal FKFrais As Integer = 0)
        Dim txtHon As New EvrorenNumbox
        Dim txtHonPourcent As New EvrorenNumbox
        Dim cbHonType As New EvrorenCombobox
        ' Rows are spaced one box height apart, plus 1 pixel. Example: top 3, height 20 and two
        ' existing rows give 3 + 1 + 40 = 44.
        Dim Top As Integer = txtHon1.Top + (1 + txtHon1.Height * m_ControlsData.Count)

        txtHon.Name = "FD"
        txtHonPourcent.Name = "Pourcent"

        pnlInner.Controls.Add(txtHonPourcent)
        pnlInner.Controls.Add(txtHon)
        pnlInner.Controls.Add(cbHonType)

        cbHonType.DisplayMember = "Desc" & m_CurrentLangCode
        cbHonType.ValueMember = "PKFraisDivers"
        ' A separate copy per combobox keeps each row's selection independent.
        cbHonType.DataSource = Me.m_Data.Copy

        cbHonType.DropDownStyle = ComboBoxStyle.DropDownList
        cbHonType.DataBindings.Add("Read_Only", txtHon1, "ReadOnly")
        cbHonType.Top = Top
        cbHonType.Left = cbHonType1.Left
        cbHonType.Size = cbHonType1.Size
        ' The Tag is the key this row receives in m_ControlsData below, which the handlers read
        ' back.
        cbHonType.Tag = m_ControlsData.Count
        ' Tab order within a row runs percent, amount, then type: 1, 2, 3 for row 0, then 4, 5, 6
        ' for row 1.
        cbHonType.TabIndex = 3 + (3 * (m_ControlsData.Count))
        ' The selection is made before any handler is attached and before the row is registered,
        ' so the handler never looks up a missing key.
        If FKFrais > 0 Then
            cbHonType.SelectedValue = FKFrais
        Else
            cbHonType.SelectedIndex = 0
        End If

        txtHonPourcent.Top = Top
        txtHonPourcent.Left = txtHonPourcent1.Left
        txtHonPourcent.Size = txtHonPourcent1.Size
        txtHonPourcent.Tag = m_ControlsData.Count
        txtHonPourcent.TabIndex = 1 + (3 * (m_ControlsData.Count))
        txtHonPourcent.SymbolAfter = " %"
        txtHonPourcent.DisplayFormat = "0.00"
        txtHonPourcent.Text = "0.00 %"
        txtHonPourcent.Value = 0
        txtHonPourcent.TextAlign = HorizontalAlignment.Right
        txtHonPourcent.DataBindings.Add("ReadOnly", txtHon1, "ReadOnly")
        ' Follows the HidePourcent setting, as the first row does.
        txtHonPourcent.Visible = Not NoPourcent
        txtHonPourcent.Enabled = Not NoPourcent

        txtHon.Top = Top
        txtHon.Left = txtHon1.Left
        txtHon.Size = txtHon1.Size
        txtHon.Tag = m_ControlsData.Count
        txtHon.TabIndex = 2 + (3 * (m_ControlsData.Count))
        txtHon.TextAlign = HorizontalAlignment.Right
        txtHon.SymbolAfter = " $"
        txtHon.Text = "0.00 $"

        txtHon.Value = 0
        txtHon.DataBindings.Add("ReadOnly", txtHon1, "ReadOnly")
        ' The form and panel grow to end just below the new combobox.
        Me.Height = cbHonType.Top + cbHonType.Height + 10
        pnlInner.Height = cbHonType.Top + cbHonType.Height + 1
        AddHandler txtHon.ValueChange, AddressOf txtHon_ValueChange
        AddHandler txtHonPourcent.ValueChange, AddressOf txtHonPourcent_ValueChange
        AddHandler cbHonType.SelectedIndexChanged, AddressOf cbHonType5_SelectedIndexChanged

        ' Every control of the row reports losing focus, so NoMoreFocus can fire once focus leaves
        ' the whole list.
        AddHandler txtHon.LostFocus, AddressOf btnAddPolice_LostFocus
        AddHandler cbHonType.LostFocus, AddressOf btnAddPolice_LostFocus
        AddHandler txtHonPourcent.LostFocus, AddressOf btnAddPolice_LostFocus

        ' The fee-type key comes from the selected item, or from FKFrais when nothing is selected.
        m_ControlsData.Add(m_ControlsData.Count, New FraisDiversChargerStruct(txtHon, txtHonPourcent, cbHonType, True, HonType.Montant, txtHon.Value, txtHonPourcent.Value, If(cbHonType.SelectedItem Is Nothing, FKFrais, CType(cbHonType.SelectedItem, System.Data.DataRowView)("PKFraisDivers"))))
        Me.Panel1.ResumeLayout(True)
        pnlInner.ResumeLayout(True)
    End Sub

    Private Sub btnAddPolice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPolice.Click
        AddFraisControls()
        SelectNumBox()
    End Sub

    ''' <summary>
    ''' Focuses the last row's first editable box: the amount when percent is hidden, the percent
    ''' otherwise.
    ''' </summary>
    Sub SelectNumBox()
        If NoPourcent Then
            m_ControlsData.Last.Value.MontantControl.Focus()
        Else
            m_ControlsData.Last.Value.PourcentControl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fee-type keys per row in row order, with a tax of 0 for each; only LoadFrais reports real
    ''' tax rates.
    ''' </summary>
    Private Function getHonTypesAndTaxes() As Dictionary(Of String, List(Of Decimal))
        Dim Dic As New Dictionary(Of String, List(Of Decimal))
        Dic.Add("Type", New List(Of Decimal))
        Dic.Add("Tax", New List(Of Decimal))
        For Each Item In m_ControlsData
            Dic("Type").Add(Item.Value.HonTypePK)
            Dic("Tax").Add(0)
        Next
        Return Dic
    End Function

    ''' <summary>
    ''' Space on the background button adds a row. Tab leaves the list, either from the background
    ''' button when editable or from the first percent box when read-only.
    ''' </summary>
    Private Sub btnBackground_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles btnBackground.PreviewKeyDown, txtHonPourcent1.PreviewKeyDown
        If e.KeyCode = Keys.Space And DirectCast(sender, Control).Name = btnBackground.Name Then
            AddFraisControls()
            SelectNumBox()
        ElseIf e.KeyCode = Keys.Tab And ((DirectCast(sender, Control).Name = btnBackground.Name And Not Read_Only) Or (DirectCast(sender, Control).Name = Me.txtHonPourcent1.Name And Read_Only)) Then
            'Envoi le focus à la colonne suivante du grid
            m_parent.DontReopent = True
            txtHonPourcent1.Focus()
            If m_parent.ParentForm IsNot Nothing Then
                m_parent.ParentForm.Focus()
            End If
            ' SendWait blocks until the Tab is processed, so the flag is reset only after focus
            ' has moved.
            SendKeys.SendWait("{TAB}")
            m_parent.DontReopent = False
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds rows from the fees stored for the client's last operation up to DateFin, appending
    ''' them after the existing rows, then reports all rows once.
    ''' </summary>
    Sub LoadFrais(ByVal FKCabinet As Integer, ByVal FKFicheClient As Integer, ByVal FKPolice As Integer, ByVal DateDebu As String, ByVal DateFin As String)
        Dim LastDebutOper As String = cFunctions.GetLastAsString("NumOperation", FKFicheClient, FKPolice, CDate(DateFin))
        ' With no previous operation, the number falls back to "0".
        If LastDebutOper.IsNullOrEmpty Then
            LastDebutOper = "0"
        End If
        ' GROUP_CONCAT returns the operation keys as one comma-separated string for the IN list
        ' below; "0" is passed as GetDataScalar's default.
        Dim OperArr As String = BelmeRen.mEvroren.G_DBConnection.GetDataScalar("SELECT GROUP_CONCAT(PkOperation) FROM Operation WHERE NumOperation = '" & Replace(LastDebutOper, "'", "''") & "'", "0").ToString
        Dim FraisIns As cEvrorenDataTable = BelmeRen.mEvroren.G_DBConnection.GetDataTable("SELECT F.* FROM Frais AS F LEFT JOIN FraisDivers AS FD ON F.FKTypeFrais = FD.PKFraisDivers WHERE FKOper in (" & OperArr & ") AND FD.DescEN <> 'Interest';", False)
        For Each row As DataRow In FraisIns.Rows
            AddFraisControls(BelmeRen.mEvroren.EvrorenCInt(row("FKTypeFrais")))
            Me.m_ControlsData.Last.Value.HonTypePK = BelmeRen.mEvroren.EvrorenCInt(row("FKTypeFrais"))
            Me.m_ControlsData.Last.Value.MontantControl.Value = BelmeRen.mEvroren.EvrorenCDec(row("Montant"))
            ' A positive stored percent marks the row as percent-driven; otherwise it is
            ' amount-driven and keeps a percent of 0.
            If BelmeRen.mEvroren.EvrorenCDec(row("Pourcent")) > 0 Then
                Me.m_ControlsData.Last.Value.PourcentControl.Value = BelmeRen.mEvroren.EvrorenCDec(row("Pourcent"))
                Me.m_ControlsData.Last.Value.CurrentHonType = BelmeRen.frmFraisDiversCharger.HonType.Pourcent
            Else
                Me.m_ControlsData.Last.Value.CurrentHonType = BelmeRen.frmFraisDiversCharger.HonType.Montant
            End If
            ' DoEvents lets pending events for the new row run before its tax rate is stored.
            Application.DoEvents()
            Me.m_ControlsData.Last.Value.HonTauxTaxe = BelmeRen.mEvroren.EvrorenCDec(row("Taxe"))
        Next
        ' Built from the struct fields rather than getMontants and getHonTypesAndTaxes, so that
        ' the stored tax rates are reported; the total is the sum of the rows' Montant.
        RaiseEvent ValuesChanges(getPourcent, (From item In Me.m_ControlsData Select item.Value.Montant).ToList, (From item In Me.m_ControlsData Select CDec(item.Value.HonTypePK)).ToList, (From item In Me.m_ControlsData Select item.Value.Montant).Sum, (From item In Me.m_ControlsData Select item.Value.HonTauxTaxe).ToList)
    End Sub
    Private Sub txtHonPourcent1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    End Sub

    ''' <summary>
    ''' Enter and Escape are turned into Tab, moving to the next control, and the original key is
    ''' suppressed.
    ''' </summary>
    Private Sub EvrorenForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            e.Handled = True
            e.SuppressKeyPress = True
            SendKeys.SendWait("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' True when any control in the inner panel has focus.
    ''' </summary>
    Private Function HasFocus() As Boolean
        Dim Focused As Boolean = False

        For Each ctrll As Control In pnlInner.Controls
            If ctrll.Focused Then
                Focused = True
                Exit For
            End If
        Next

        Return Focused
    End Function
    ''' <summary>
    ''' Shared by all rows' controls; NoMoreFocus fires only when no control in the inner panel
    ''' holds focus at that moment.
    ''' </summary>
    Private Sub btnAddPolice_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPolice.LostFocus, txtHonPourcent1.LostFocus, txtHon1.LostFocus, cbHonType1.LostFocus
        If Not HasFocus() Then
            RaiseEvent NoMoreFocus()
        End If
    End Sub

    ''' <summary>
    ''' Starts on the first row's percent box, or on its amount box when percent is hidden.
    ''' </summary>
    Private Sub frmFraisDiversCharger_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        If NoPourcent Then
            Me.txtHon1.Focus()
        Else
            Me.txtHonPourcent1.Focus()
        End If
    End Sub

End Class
