''' <summary>
''' Edits two fee lines, each entered either as a fixed amount or as a percentage of the term
''' premium, and reports every change through ValuesChanges. The constructor chooses the current
''' code from the mode and loads fee rows and default values. Load then calls ChargerHonoraire for
''' types 1 and 2 to set captions and apply defaults. Edits in the four number boxes go to
''' SetHonMontant or SetHonPourcent, which update the per-line state in m_ControlsData, use
''' HonCanChangeType to block the re-entrant calls their own assignments cause, and then raise the
''' event. Tab and Enter handlers move focus back out to the parent form.
''' </summary>
Public Class frmHonoraireCharger

    Public Event ValuesChanges(Pourcent As List(Of Decimal), Montant As List(Of Decimal), Types As List(Of Decimal), HonTotal As Decimal, ByVal Taxes As List(Of Decimal))
    ''' <summary>
    ''' Raised only when focus leaves all five input controls of this form.
    ''' </summary>
    Public Event NoMoreFocus()
    ''' <summary>
    ''' Records which box last drove a line: the percentage, with the amount derived from it, or the
    ''' amount alone.
    ''' </summary>
    Public Enum HonType
        Pourcent = 1
        Montant = 2
    End Enum
    Private m_Mode As e_Mode
    Private m_Data As cEvrorenDataTable
    Private m_DefaultValues As cEvrorenDataTable
    Private m_PKCabinet As Integer
    Private m_PKSuccursale As Integer
    Private m_CurrentLangCode As String
    Private m_PrimeTermeValue As Decimal
    Private m_CurrentHonType As HonType = HonType.Montant
    ''' <summary>
    ''' Keys 0 and 1 are the two fee lines; ChargerHonoraire reaches them as FKType - 1.
    ''' </summary>
    Private m_ControlsData As New Dictionary(Of Integer, HonChargerStruct)
    ''' <summary>
    ''' Stays "-" for any mode the constructor's Select Case does not list, and is placed straight
    ''' into the default-value queries.
    ''' </summary>
    Private m_CodeCourant As String = "-"
    Private m_SousCodeCourant As String = "-"
    ''' <summary>
    ''' Hosting control; its Parent decides whether ChargerHonoraire applies values, and its
    ''' DontReopent flag is raised while Tab moves focus out.
    ''' </summary>
    Private m_parent As ucHonoraireCharger
    Private m_ShowJustMoney As Boolean = False
    Private MontantOriCabinet As Decimal = 0
    Private MontantOriProducteur As Decimal = 0
    Public WriteOnly Property SetHisDirect As Boolean
        Set(value As Boolean)
            Me.chkNoPolice.Enabled = value
            Me.chkNoPolice.Visible = value
            Me.chkNoPolice.TabStop = value
        End Set
    End Property
    ''' <summary>
    ''' True only when SetHisDirect has enabled the checkbox and it is checked, so a check left on
    ''' while the box is disabled does not count.
    ''' </summary>
    Public ReadOnly Property IgnoreHonOnPol As Boolean
        Get
            Return Me.chkNoPolice.Enabled AndAlso Me.chkNoPolice.Checked
        End Get
    End Property
    Private HisDirect As Boolean = False
    ''' <summary>
    ''' Indexed directly with m_CurrentLangCode at the end of ChargerHonoraire, so the language code
    ''' must be FR or EN by then.
    ''' </summary>
    Private txHonParCie As New Dictionary(Of String, String) From {
        {"FR", "Honoraire perçu par l'assureur"},
        {"EN", "Fees collected by the insurer"}
    }
    Public WriteOnly Property justMoney As Boolean
        Set(putJustMoney As Boolean)
            changeJustMoney(putJustMoney)
        End Set
    End Property
    ''' <summary>
    ''' Only hides the percentage boxes; unlike changeJustMoney it neither widens the amount boxes
    ''' nor updates m_ShowJustMoney.
    ''' </summary>
    Public WriteOnly Property HidePourcent As Boolean
        Set(value As Boolean)
            Me.txtHonPourcent1.Visible = Not value
            Me.txtHonPourcent1.Enabled = Not value
            Me.txtHonPourcent2.Visible = Not value
            Me.txtHonPourcent2.Enabled = Not value
        End Set
    End Property
    ''' <summary>
    ''' Does nothing when the mode is unchanged. In money-only mode the amount boxes move from Left
    ''' 40 to 0 and grow from 76 to 116 wide, filling the 40 pixels the hidden percentage box used.
    ''' </summary>
    Private Sub changeJustMoney(ByRef putJustMoney As Boolean)
        If m_ShowJustMoney <> putJustMoney Then
            m_ShowJustMoney = putJustMoney
            Select Case putJustMoney
                Case False
                    txtHonPourcent1.Visible = True
                    txtHonPourcent1.Enabled = True
                    txtHonPourcent2.Visible = True
                    txtHonPourcent2.Enabled = True
                    txtHon1.Width = 76
                    txtHon1.Left = 40
                    txtHon2.Width = 76
                    txtHon2.Left = 40
                Case True
                    txtHonPourcent1.Visible = False
                    txtHonPourcent1.Enabled = False
                    txtHonPourcent2.Visible = False
                    txtHonPourcent2.Enabled = False
                    txtHon1.Width = 116
                    txtHon1.Left = 0
                    txtHon2.Width = 116
                    txtHon2.Left = 0

            End Select

        End If
    End Sub
    Public Property PoliceStatus As Integer = 0
    ''' <summary>
    ''' The getter reads only txtHon1, since the setter always sets all four boxes together.
    ''' </summary>
    Public Property Read_Only As Boolean
        Set(ByVal value As Boolean)
            Me.txtHon1.ReadOnly = value
            Me.txtHon2.ReadOnly = value
            Me.txtHonPourcent1.ReadOnly = value
            Me.txtHonPourcent2.ReadOnly = value
        End Set
        Get
            Return Me.txtHon1.ReadOnly
        End Get
    End Property
    ''' <summary>
    ''' Returns each line's amount followed by their sum as the last element; for amounts 25 and 10
    ''' it gives [25, 10, 35]. Callers take Last as the total and then remove it.
    ''' </summary>
    Private Function getMontants() As List(Of Decimal)
        Dim tmp As New List(Of Decimal)
        Dim total As Decimal = 0
        For Each c As KeyValuePair(Of Integer, HonChargerStruct) In m_ControlsData
            total = total + c.Value.MontantControl.Value()
            tmp.Add(c.Value.MontantControl.Value())
        Next
        tmp.Add(total)
        Return tmp
    End Function
    Private Function getPourcent() As List(Of Decimal)
        Dim tmp As New List(Of Decimal)
        For Each c As KeyValuePair(Of Integer, HonChargerStruct) In m_ControlsData
            tmp.Add(c.Value.PourcentControl.Value())
        Next
        Return tmp
    End Function
    ''' <summary>
    ''' Builds two parallel lists keyed "Type" and "Tax", one entry per line, with the Tax entry
    ''' always 0.
    ''' </summary>
    Private Function getHonTypesAndTaxes() As Dictionary(Of String, List(Of Decimal))
        Dim tmp As New Dictionary(Of String, List(Of Decimal))
        tmp.Add("Type", New List(Of Decimal))
        tmp.Add("Tax", New List(Of Decimal))
        For Each c As KeyValuePair(Of Integer, HonChargerStruct) In m_ControlsData
            tmp("Type").Add(c.Value.HonTypePK)
            tmp("Tax").Add(0)
        Next
        Return tmp
    End Function

    Public Sub New(ByRef Caller As ucHonoraireCharger, PKCabinet As Integer, PKSuccursale As Integer, CurrentLangCode As String, PrimeTermeValue As Decimal, Mode As e_Mode)

        InitializeComponent()
        m_PKCabinet = PKCabinet
        m_PKSuccursale = PKSuccursale
        m_CurrentLangCode = CurrentLangCode
        m_PrimeTermeValue = PrimeTermeValue
        m_Mode = Mode
        m_parent = Caller
        ' Both lines start in amount mode with re-entry allowed and HonTypePK 1 and 2. Montant and
        ' Pourcent are snapshotted from the boxes, so the first SetHon call acts only if a box has
        ' changed since construction.
        m_ControlsData.Add(0, New HonChargerStruct(txtHon1, txtHonPourcent1, True, HonType.Montant, txtHon1.Value, txtHonPourcent1.Value, 1))
        m_ControlsData.Add(1, New HonChargerStruct(txtHon2, txtHonPourcent2, True, HonType.Montant, txtHon2.Value, txtHonPourcent2.Value, 2))
        ' Each mode picks a code pair from g_Config.Codes: index 0 is the code used to filter the
        ' queries below, index 1 the sub-code.
        Select Case m_Mode
            Case e_Mode.Ajout
                m_CodeCourant = g_Config.Codes.NewPolice(0)
                m_SousCodeCourant = g_Config.Codes.NewPolice(1)
            Case e_Mode.Proposition
                m_CodeCourant = g_Config.Codes.NewProp(0)
                m_SousCodeCourant = g_Config.Codes.NewProp(1)
            Case e_Mode.Annulation
                m_CodeCourant = g_Config.Codes.Raison_Annul(0)
                Select Case PoliceStatus
                    Case g_Config.PoliceStatus.m_NewPolice
                        m_SousCodeCourant = g_Config.Codes.NewCancelNonRequis(1)
                    Case g_Config.PoliceStatus.m_Renew
                        m_SousCodeCourant = g_Config.Codes.RenewCancelNonRequis(1)
                    Case g_Config.PoliceStatus.m_NewProp
                        m_SousCodeCourant = g_Config.Codes.PropCancel(1)
                    Case g_Config.PoliceStatus.m_NewQuote
                        m_SousCodeCourant = g_Config.Codes.QuoteCancel(1)
                End Select
            Case e_Mode.Avenant
                m_CodeCourant = g_Config.Codes.Avenant(0)
                m_SousCodeCourant = g_Config.Codes.Avenant(1)
            Case e_Mode.Fact_Proposition
                m_CodeCourant = g_Config.Codes.Prop2New(0)
                m_SousCodeCourant = g_Config.Codes.Prop2New(1)
            Case e_Mode.Quote_Prop
                m_CodeCourant = g_Config.Codes.Quote2Prop(0)
                m_SousCodeCourant = g_Config.Codes.Quote2Prop(1)
            Case e_Mode.Renouvellement
                m_CodeCourant = g_Config.Codes.Renew(0)
                Select Case PoliceStatus
                    Case g_Config.PoliceStatus.m_NewPolice
                        m_SousCodeCourant = g_Config.Codes.Renew(1)
                    Case g_Config.PoliceStatus.m_Renew
                        m_SousCodeCourant = g_Config.Codes.RenewAgain(1)
                End Select
            Case e_Mode.Duplicata
                m_CodeCourant = g_Config.Codes.NewDuplicata(0)
                m_SousCodeCourant = g_Config.Codes.NewDuplicata(1)
            Case e_Mode.Deplace
                m_CodeCourant = g_Config.Codes.RenewDeplace(0)
                m_SousCodeCourant = g_Config.Codes.RenewDeplace(1)
        End Select

        ' Fee rows for this cabinet and branch, left-joined to their default values for the same
        ' branch. A row is kept when its default matches the current code or when it has no
        ' default at all.
        m_Data = G_DBConnection.GetDataTable(g_Config.DefaultRowTypeHon &
                                         "SELECT H.`PKHon`,H.`FKType`,H.`FKCabinet`,H.`FKSuccursale`,H.`DescFR`,H.`DescEN`,H.`TauxTax`,H.`UpdateDate`, " &
                                         "HDV.`PKHonoraireDefault`, HDV.`FKProducteur`, HDV.`FKUsager`, HDV.`FKHon`, HDV.`FKCie`, HDV.`Code`, HDV.`FKCodeCategorie`, HDV.`Montant`, HDV.`Pourcent`, HDV.`ChargerAgence`, HDV.`UpdateDate` " &
                                         "FROM Honoraires H " &
                                         "LEFT JOIN HonoraireDefaultValues HDV ON H.PKHon = HDV.FKHon AND HDV.FKSuccursale = H.FKSuccursale " &
                                         "WHERE FKCabinet = " & m_PKCabinet & " AND H.FKSuccursale = " & m_PKSuccursale & " AND (CODE = '" & m_CodeCourant & "' OR CODE IS NULL)", False)

        ' For professional fees, defaults are limited to rows of the current code, ordered by
        ' FKType so that Select in ChargerHonoraire meets them in type order.
        If Caller.HonnoraireProf Then
            m_DefaultValues = G_DBConnection.GetDataTable("SELECT *" & vbCrLf &
                                                          "FROM HonoraireDefaultValues HDV" & vbCrLf &
                                                          "INNER JOIN Honoraires H" & vbCrLf &
                                                          "  ON H.PKHon = HDV.FKHon" & vbCrLf &
                                                          "  AND H.FKSuccursale = HDV.FKSuccursale" & vbCrLf &
                                                          "WHERE FKCabinet = " & m_PKCabinet & vbCrLf &
                                                          "  AND HDV.FKSuccursale = " & m_PKSuccursale & vbCrLf &
                                                          "  AND (CODE = '" & m_CodeCourant & "')" & vbCrLf &
                                                          "Order by FKType", False)
        End If

        ' Fallback when there are no defaults: every fee row of the cabinet and branch, with
        ' ChargerAgence and ChargerDirect forced to 0 and no company grouping. ChargerHonoraire
        ' can then still set captions, but its flag test fails, so no default amount or percentage
        ' is applied.
        If IsNothing(m_DefaultValues) OrElse m_DefaultValues.Rows.Count = 0 Then
            m_DefaultValues = G_DBConnection.GetDataTable("SELECT 0 AS ChargerAgence, 0 AS ChargerDirect, NULL AS RegroupementDeCieList, H.* " &
                                                          " FROM `Honoraires` AS H where FKCabinet = " & m_PKCabinet & " AND FKSuccursale = " & m_PKSuccursale & "  ORDER BY FKType", False)
        End If
    End Sub


    'Nouvelle procédure qui permet le chargement des valeurs par défaut basés sur le CODE.
    Public Sub ChargerHonoraire(ByRef FKType As Integer)
        ' Default values are applied only when the host sits on ucPoliceAddEdit; otherwise only
        ' captions are set.
        If TypeOf (m_parent.Parent) Is ucPoliceAddEdit Then
            Dim IsDirect As Integer = CType(m_parent.Parent, ucPoliceAddEdit).GetAgenceDirect
            Dim FKRegroupementDeCie As String = CType(m_parent.Parent, ucPoliceAddEdit).GetFKRegroupementDeCie.ToString
            Dim CompCodeInReg As Boolean = True
            Dim WhatDB As String
            Dim MontantTempOri As Decimal = 0
            Dim RowsSpecifics() As DataRow
            Dim RegFKCieList As String = Nothing
            Dim RegFKCieSplitedList As List(Of String)
            ' Only the first matching row for the type is used.
            RowsSpecifics = m_DefaultValues.Select("FKType = " & FKType)
            If RowsSpecifics.Count > 0 Then RegFKCieList = RowsSpecifics(0)("RegroupementDeCieList").ToString

            ' The flag column to test depends on GetAgenceDirect: the value 1 selects
            ' ChargerAgence, and anything else selects ChargerDirect.
            If IsDirect = 1 Then
                WhatDB = "ChargerAgence"
            Else
                WhatDB = "ChargerDirect"
            End If
            If FKType = 1 Then
                MontantTempOri = MontantOriCabinet
                If RowsSpecifics.Count > 0 Then
                    Me.EvrorenLabel1.Text = RowsSpecifics(0)("Desc" & m_CurrentLangCode).ToString
                End If
            ElseIf FKType = 2 Then
                MontantTempOri = MontantOriProducteur
                If RowsSpecifics.Count > 0 Then
                    Me.EvrorenLabel2.Text = RowsSpecifics(0)("Desc" & m_CurrentLangCode).ToString
                End If
            End If
            ' In VB, comparing a String with Nothing treats Nothing as empty, so a NULL or empty
            ' grouping list leaves CompCodeInReg True and the default applies to every grouping.
            If RegFKCieList <> Nothing Then
                ' Entries must match exactly after splitting on commas; "3, 5" splits into "3" and
                ' " 5", so grouping "5" would not be found.
                RegFKCieSplitedList = New List(Of String)(RegFKCieList.Split(","c))
                CompCodeInReg = RegFKCieSplitedList.Contains(FKRegroupementDeCie)
            End If
            ' A default applies only if a row exists, its flag column is true and the company
            ' grouping qualifies.
            If RowsSpecifics.Count > 0 AndAlso RowsSpecifics(0)(WhatDB) AndAlso CompCodeInReg Then
                ' A nonzero default amount wins; otherwise the row's percentage is used.
                If CDec(RowsSpecifics(0)("Montant")) <> 0 Then
                    ' The box is replaced only while it still shows the previously applied
                    ' default. Example: the memory is 20 and the box shows 20, and the new default
                    ' is 30, so the box becomes Max(20 + (30 - 20), 0) = 30 and the memory becomes
                    ' 30. If the user had typed 25, both stay as they are. On the first call the
                    ' memory and the box are both 0, so the box takes the default.
                    If MontantTempOri <> CDec(RowsSpecifics(0)("Montant")) AndAlso MontantTempOri = m_ControlsData(FKType - 1).MontantControl.Value Then

                        m_ControlsData(FKType - 1).MontantControl.Value = Math.Max(m_ControlsData(FKType - 1).MontantControl.Value + (CDec(RowsSpecifics(0)("Montant")) - MontantTempOri), 0)
                        MontantTempOri = CDec(RowsSpecifics(0)("Montant"))
                    End If
                    ' Reports the amount; SetHonMontant acts only if the box's ValueChange handler
                    ' has not already stored the same value.
                    SetHonMontant(FKType - 1)
                Else
                    ' Setting the box fires SetHonPourcent through its handler, which derives the
                    ' amount from the premium. The explicit call covers the case where the handler
                    ' did not act.
                    m_ControlsData(FKType - 1).PourcentControl.Value = CDec(RowsSpecifics(0)("Pourcent"))
                    SetHonPourcent(FKType - 1)
                End If
            Else
                ' No default applies now, so a previously applied one is withdrawn if the box
                ' still shows it. For example, memory 30 and box 30 become box 0 and memory 0,
                ' while a value the user typed is kept.
                If MontantTempOri <> 0 Then
                    If MontantTempOri = m_ControlsData(FKType - 1).MontantControl.Value Then
                        m_ControlsData(FKType - 1).MontantControl.Value = Math.Max(m_ControlsData(FKType - 1).MontantControl.Value - MontantTempOri, 0)
                        MontantTempOri = 0
                    End If
                End If
                SetHonMontant(FKType - 1)
            End If
            ' Stores the memory back so the next call, for example after the agency or grouping
            ' changes, can compare against it.
            If FKType = 1 Then
                MontantOriCabinet = MontantTempOri
            ElseIf FKType = 2 Then
                MontantOriProducteur = MontantTempOri
            End If
        Else
            Dim RowsSpecifics() As DataRow
            RowsSpecifics = m_DefaultValues.Select("FKType = " & FKType)
            If FKType = 1 Then
                If RowsSpecifics.Count > 0 Then
                    Me.EvrorenLabel1.Text = RowsSpecifics(0)("Desc" & m_CurrentLangCode).ToString
                End If
            ElseIf FKType = 2 Then

                If RowsSpecifics.Count > 0 Then
                    Me.EvrorenLabel2.Text = RowsSpecifics(0)("Desc" & m_CurrentLangCode).ToString
                End If
            End If

            ' With no default rows at all, captions come from any Honoraires rows of types 1 and
            ' 2, grouped by type. This query has no cabinet filter, and the language falls back to
            ' FR when it is empty.
            If m_DefaultValues.Rows.Count = 0 Then
                If m_CurrentLangCode = "" Then
                    m_CurrentLangCode = "FR"
                End If
                Using tmp As DataTable = G_DBConnection.GetDataTable("SELECT FKType,DescFR,DescEN FROM Honoraires H WHERE FKType IN (1,2) GROUP BY FKType ORDER BY FKType", False)
                    For Each item As DataRow In tmp.Rows()
                        If item("FKType").ToString = "1" Then
                            Me.EvrorenLabel1.Text = item("Desc" & m_CurrentLangCode).ToString
                        ElseIf item("FKType").ToString = "2" Then
                            Me.EvrorenLabel2.Text = item("Desc" & m_CurrentLangCode).ToString
                        End If
                    Next
                End Using
            End If
        End If
        Me.chkNoPolice.Text = txHonParCie(m_CurrentLangCode)
    End Sub

    Private Sub frmHonoraireCharger_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer = 0
        If m_DefaultValues.Rows.Count > 0 AndAlso m_Mode <> e_Mode.Proposition Then
            ChargerHonoraire(1)
            ChargerHonoraire(2)
        End If

    End Sub

    ''' <summary>
    ''' Only lines in percentage mode with a nonzero percentage follow the premium. Force is needed
    ''' because the percentage itself has not changed, so the inequality test would otherwise skip
    ''' the line. For example, 5% with the premium going from 1000 to 1200 gives an amount of 60.
    ''' </summary>
    Public Sub PrimeTermValueChanged(Value As Decimal)
        m_PrimeTermeValue = Value
        If m_ControlsData(0).CurrentHonType = HonType.Pourcent AndAlso txtHonPourcent1.Value <> 0 Then
            SetHonPourcent(0, True)
        End If
        If m_ControlsData(1).CurrentHonType = HonType.Pourcent AndAlso txtHonPourcent2.Value <> 0 Then
            SetHonPourcent(1, True)
        End If
    End Sub

    ''' <summary>
    ''' Shared by all five controls. Focus moving between them raises nothing.
    ''' </summary>
    Private Sub txtHon1_LostFocus(sender As Object, e As EventArgs) Handles txtHon1.LostFocus, txtHon2.LostFocus, txtHonPourcent1.LostFocus, txtHonPourcent2.LostFocus, chkNoPolice.LostFocus
        If Not (txtHon1.Focused Or txtHon2.Focused Or txtHonPourcent1.Focused Or txtHonPourcent2.Focused Or chkNoPolice.Focused) Then
            RaiseEvent NoMoreFocus()
        End If
    End Sub

    Private Sub txtHon1_ValueChange(sender As BelmeRen.EvrorenNumbox, Value As Decimal) Handles txtHon1.ValueChange
        SetHonMontant(0)
    End Sub

    Private Sub txtHonPourcent1_ValueChange(sender As BelmeRen.EvrorenNumbox, Value As Decimal) Handles txtHonPourcent1.ValueChange
        SetHonPourcent(0)
    End Sub

    Private Sub txtHon2_ValueChange(sender As BelmeRen.EvrorenNumbox, Value As Decimal) Handles txtHon2.ValueChange
        SetHonMontant(1)
    End Sub

    Private Sub txtHonPourcent2_ValueChange(sender As BelmeRen.EvrorenNumbox, Value As Decimal) Handles txtHonPourcent2.ValueChange
        SetHonPourcent(1)
    End Sub

    ''' <summary>
    ''' Acts on a changed percentage, or always when forced. Clearing HonCanChangeType first makes
    ''' the amount box's ValueChange, and so SetHonMontant, do nothing; otherwise it would reset the
    ''' percentage to 0 and switch the line back to amount mode.
    ''' </summary>
    Private Sub SetHonPourcent(ByRef Data As Integer, Optional Force As Boolean = False)
        If m_ControlsData.Count > 0 AndAlso m_ControlsData(Data).HonCanChangeType AndAlso (m_ControlsData(Data).Pourcent <> m_ControlsData(Data).PourcentControl.Value Or Force) Then
            m_ControlsData(Data).HonCanChangeType = False
            ' For example, a premium of 1000 and 2.5% give an amount of 25.
            m_ControlsData(Data).MontantControl.Value = m_PrimeTermeValue * (m_ControlsData(Data).PourcentControl.Value / 100)
            m_ControlsData(Data).Montant = m_ControlsData(Data).MontantControl.Value
            m_ControlsData(Data).CurrentHonType = HonType.Pourcent
            m_ControlsData(Data).Pourcent = m_ControlsData(Data).PourcentControl.Value
            m_ControlsData(Data).HonCanChangeType = True
            Dim HonMontantTotal As Decimal
            Dim tmp As List(Of Decimal) = getMontants()
            HonMontantTotal = tmp.Last
            tmp.RemoveAt(tmp.Count - 1)
            Dim tmpHonTaxe As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
            RaiseEvent ValuesChanges(getPourcent, tmp, tmpHonTaxe("Type"), HonMontantTotal, tmpHonTaxe("Tax"))
        End If
    End Sub
    ''' <summary>
    ''' A changed amount switches the line to amount mode and clears its percentage. The flag stops
    ''' the percentage box's ValueChange from recomputing the amount from the premium.
    ''' </summary>
    Private Sub SetHonMontant(ByRef Data As Integer, Optional Force As Boolean = False)
        If m_ControlsData.Count > 0 AndAlso m_ControlsData(Data).HonCanChangeType AndAlso (m_ControlsData(Data).Montant <> m_ControlsData(Data).MontantControl.Value Or Force) Then
            m_ControlsData(Data).HonCanChangeType = False
            m_ControlsData(Data).PourcentControl.Value = 0
            m_ControlsData(Data).CurrentHonType = HonType.Montant
            m_ControlsData(Data).Pourcent = m_ControlsData(Data).PourcentControl.Value
            m_ControlsData(Data).HonCanChangeType = True
            m_ControlsData(Data).Montant = m_ControlsData(Data).MontantControl.Value
            Dim HonMontantTotal As Decimal
            Dim tmp As List(Of Decimal) = getMontants()
            HonMontantTotal = tmp.Last
            tmp.RemoveAt(tmp.Count - 1)
            Dim tmpHonTaxe As Dictionary(Of String, List(Of Decimal)) = getHonTypesAndTaxes()
            RaiseEvent ValuesChanges(getPourcent, tmp, tmpHonTaxe("Type"), HonMontantTotal, tmpHonTaxe("Tax"))
        End If
    End Sub
    ''' <summary>
    ''' A class rather than a Structure, so assignments such as m_ControlsData(i).Montant = ...
    ''' change the object stored in the dictionary.
    ''' </summary>
    Public Class HonChargerStruct
        Public Sub New(p_MontantControl As EvrorenNumbox,
                       p_PourcentControl As EvrorenNumbox,
                       p_HonCanChangeType As Boolean,
                       p_CurrentHonType As HonType,
                       p_Montant As Decimal,
                       p_Pourcent As Decimal,
                       p_HonTypePK As Integer)
            MontantControl = p_MontantControl
            PourcentControl = p_PourcentControl
            HonCanChangeType = p_HonCanChangeType
            CurrentHonType = p_CurrentHonType
            Montant = p_Montant
            Pourcent = p_Pourcent
            HonTypePK = p_HonTypePK
        End Sub
        Public MontantControl As EvrorenNumbox
        Public PourcentControl As EvrorenNumbox
        ''' <summary>
        ''' Re-entry guard: SetHon calls act only while it is True.
        ''' </summary>
        Public HonCanChangeType As Boolean
        Public CurrentHonType As HonType
        ''' <summary>
        ''' Last amount and percentage that SetHonMontant or SetHonPourcent processed; a box
        ''' differing from these is what counts as a change.
        ''' </summary>
        Public Montant As Decimal
        Public Pourcent As Decimal
        Public HonTypePK As Integer
        ''' <summary>
        ''' Set by SetValues.
        ''' </summary>
        Public HonTauxTaxe As Decimal = 0
        ''' <summary>
        ''' Baselines that cbHonType5_SelectedIndexChanged uses to tell values it set itself from
        ''' values the user typed.
        ''' </summary>
        Public LastMontantAutoset As Decimal = 0
        Public LastPourcentAutoset As Decimal = 0
    End Class

    ''' <summary>
    ''' The combo's Tag holds the line index. When the selected row's ChargerDefault is false and
    ''' its PKHon is positive, the row's amount or percentage is copied in only while both boxes
    ''' still equal the last auto-set pair. A PKHon of 0 clears the line.
    ''' </summary>
    Private Sub cbHonType5_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Index As Integer = EvrorenCInt(CType(sender, ComboBox).Tag, 0)
        Dim drv As DataRowView = CType(CType(sender, ComboBox).SelectedItem, DataRowView)
        If Not IsDBNull(drv("ChargerDefault")) Then
            If Not CType(drv("ChargerDefault"), Boolean) And EvrorenCInt(drv("PKHon"), 0) > 0 Then
                If Not IsDBNull(drv("Montant")) And (m_ControlsData(Index).MontantControl.Value = m_ControlsData(Index).LastMontantAutoset And m_ControlsData(Index).PourcentControl.Value = m_ControlsData(Index).LastPourcentAutoset) Then
                    m_ControlsData(Index).MontantControl.Value = EvrorenCDec(drv("Montant"))
                End If

                If Not IsDBNull(drv("Pourcent")) And (m_ControlsData(Index).PourcentControl.Value = m_ControlsData(Index).LastPourcentAutoset And m_ControlsData(Index).MontantControl.Value = m_ControlsData(Index).LastMontantAutoset) Then
                    m_ControlsData(Index).PourcentControl.Value = EvrorenCDec(drv("Pourcent"))
                End If
            ElseIf EvrorenCInt(drv("PKHon"), 0) = 0 Then
                m_ControlsData(Index).MontantControl.Value = 0
                m_ControlsData(Index).PourcentControl.Value = 0
            End If
        End If
        ' Records the values after any handlers ran as the new baseline for the next selection.
        m_ControlsData(Index).LastMontantAutoset = m_ControlsData(Index).Montant
        m_ControlsData(Index).LastPourcentAutoset = m_ControlsData(Index).Pourcent
    End Sub

    Public Sub SetValues(Pourcent As List(Of Decimal), Montant As List(Of Decimal), Types As List(Of Integer), Taxes As List(Of Decimal))
        For i As Integer = 0 To m_ControlsData.Count - 1
            m_ControlsData(i).HonTypePK = Types(i)
            m_ControlsData(i).HonTauxTaxe = Taxes(i)
            If Pourcent(i) > 0 Then
                m_ControlsData(i).PourcentControl.Value() = Pourcent(i)
                SetHonPourcent(i)
            Else
                m_ControlsData(i).MontantControl.Value() = Montant(i)
                SetHonMontant(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' In VB, And binds tighter than Or. Tab leaves the form from the percentage box when
    ''' read-only, from the second amount box when editable and the checkbox is hidden, and from the
    ''' checkbox when editable. DontReopent is held True while focus goes to the parent form and a
    ''' Tab is sent, so focus moves on to the parent's next control.
    ''' </summary>
    Private Sub cbHonType5_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtHonPourcent1.PreviewKeyDown, txtHon2.PreviewKeyDown, chkNoPolice.PreviewKeyDown
        If e.KeyCode = Keys.Tab Then
            If ((Read_Only And DirectCast(sender, Control).Name = Me.txtHonPourcent1.Name) _
                Or (Not Read_Only AndAlso chkNoPolice.Visible = False) And DirectCast(sender, Control).Name = txtHon2.Name) _
                Or (Not Read_Only And DirectCast(sender, Control).Name = chkNoPolice.Name) Then
                m_parent.DontReopent = True
                Me.txtHonPourcent1.Focus()
                m_parent.ParentForm.Focus()
                SendKeys.SendWait("{TAB}")
                m_parent.DontReopent = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter acts like Tab; SuppressKeyPress keeps the Enter key from reaching the focused box.
    ''' </summary>
    Private Sub frmHonoraireCharger_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            e.SuppressKeyPress = True
            SendKeys.SendWait("{TAB}")
        End If
    End Sub
End Class
