' Exposes the policy edit control's combo selections, dates and premium as properties, and holds
' the state used when dates and premiums are recalculated. The mode, line and genre properties
' read and write the combo boxes' selected values directly. ChangeDates assigns both date pickers
' with updateDateValue switched off, then runs calculTerme and RecalculPrimeAnuel once.
' SetMontantPrime sends an amount to SplitMoney when a multi-year list has entries, and otherwise
' puts it in the term premium field.
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    Public WithEvents txtNoPol As System.Windows.Forms.TextBox
    Public WithEvents ucddcDateDebut As BelmeRen.ucDropDownCalandar
    Public WithEvents txtNoFinancement As System.Windows.Forms.TextBox
    Public WithEvents ucddcDateFin As BelmeRen.ucDropDownCalandar

#Region "Events"

#End Region

    Public Property SelectedMode() As Integer
        Get
            ' With nothing selected, SelectedValue is Nothing, which converts to 0.
            Return cbMode.SelectedValue
        End Get
        Set(value As Integer)
            cbMode.SelectedValue = value
        End Set
    End Property

    Public ReadOnly Property Getm_mode() As e_Mode
        Get
            Return m_Mode
        End Get
    End Property

    Public ReadOnly Property getEmetteur() As Integer
        Get
            Return mEvroren.EvrorenCInt(PKEmetteur, 0)
        End Get
    End Property

    Public Property SelectedLigne() As Integer
        Get
            Return cbLigne.SelectedValue
        End Get
        Set(value As Integer)
            cbLigne.SelectedValue = value
        End Set
    End Property

    Public Property SelectedGenre() As Integer
        Get
            Return cbGEnre.SelectedValue
        End Get
        Set(value As Integer)
            cbGEnre.SelectedValue = value
        End Set
    End Property

    WriteOnly Property SetDateEffective() As Date
        Set(value As Date)

            ucddcDateDebut.Value = value
        End Set
    End Property


    WriteOnly Property SetMontantPrime() As Decimal
        Set(value As Decimal)
            ' An empty multi-year list means a single term, so the whole amount goes into
            ' txtPrimeTerme.
            If listeMultiAnnee.Count > 0 Then
                Me.SplitMoney(value)
            Else
                txtPrimeTerme.Value = value
            End If
        End Set
    End Property

    ReadOnly Property GetFKRegroupementDeCie() As Integer
        Get
            ' With no insurer selected this returns 0; otherwise the combo items must be
            ' DataRowView rows with an FKRegroupementDeCies column.
            If IsNothing(cbAssureur.SelectedItem) Then
                Return 0
            Else
                Return DirectCast(cbAssureur.SelectedItem, DataRowView).Row("FKRegroupementDeCies")
            End If
        End Get
    End Property

    ReadOnly Property GetAgenceDirect() As Integer
        Get
            ' Reads the same cbMode value as SelectedMode, but with an explicit CInt.
            Return CInt(cbMode.SelectedValue)
        End Get
    End Property


    ReadOnly Property GetFicheClient() As String
        Get
            Return m_RowFicheClient("PKFicheClient").ToString
        End Get
    End Property

    ReadOnly Property GetFKPolice() As String
        Get
            Return m_PoliceNum.ToString
        End Get
    End Property

    Sub New()
        ' The lists are built before InitializeComponent, so they already exist when the designer
        ' code runs.
        m_FDMontants = New List(Of Decimal)
        m_FDPourcents = New List(Of Decimal)
        m_FDTaxes = New List(Of Decimal)
        m_FDTypes = New List(Of Decimal)
        ' The honorarium lists start with two zero entries, while the fee lists start empty.
        m_HonMontants = New List(Of Decimal) From {0, 0}
        m_HonPourcents = New List(Of Decimal) From {0, 0}
        m_HonTaxes = New List(Of Decimal) From {0, 0}

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Public Sub ChangeDates(DateDebut As Date, dateFin As Date)


        ' The flag stays off while both dates are assigned, and the term and annual premium are
        ' then recalculated once from the final pair.
        Me.updateDateValue = False

        Me.ucddcDateFin.Value = dateFin
        Me.ucddcDateDebut.Value = DateDebut
        Me.updateDateValue = True

        Me.calculTerme()
        Me.RecalculPrimeAnuel()

    End Sub

    Dim m_AssureurList As New cEvrorenDataSet

    Dim m_GenresList As New cEvrorenDataSet
    Dim m_isLocalLoading As Boolean
    ''' <summary>
    ''' While True, calculTerme leaves the term and the year split as they are.
    ''' </summary>
    Dim IsSetup As Boolean = False
    Dim m_RenewDateChange As Boolean = False

    Public MultiAnneeLoaded As Boolean = False
    Dim m_fkSucc As Integer = 0
    Public GenAutomatique As Boolean = False

    ''' <summary>
    ''' Starts True; ChangeDates turns it off only while it assigns the dates.
    ''' </summary>
    Public Property updateDateValue As Boolean = True


End Class
