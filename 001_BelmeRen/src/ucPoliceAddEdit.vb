' Defines the designer-managed half of a Windows Forms user control. It declares the child
' controls as WithEvents fields, seven public events that hosting code can subscribe to, and the
' private and public fields that hold the control's state. It also overrides Dispose so that
' designer-created components are released together with the control.
Imports SharedClasses
Imports System.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucPoliceAddEdit
    Inherits System.Windows.Forms.UserControl
    Implements System.ICloneable

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, handlers declared with a Handles clause bind to them,
    ''' and assigning a new instance to a field moves those handlers from the old object to the new
    ''' one.
    ''' </summary>
    Friend WithEvents txtPolNum As EvrorenLabel
    Friend WithEvents lblSoldeResult As EvrorenLabel
    Friend WithEvents lblSoldeCumuleResult As EvrorenLabel
    Friend WithEvents lblCreditResult As EvrorenLabel
    Friend WithEvents lblDebitResult As EvrorenLabel
    Friend WithEvents lblResultTaxTPA As EvrorenLabel
    Friend WithEvents txtTaxTPA As EvrorenNumbox
    Friend WithEvents txtPrimAnuel As EvrorenNumbox
    Friend WithEvents txtNonTax As EvrorenNumbox
    Friend WithEvents txtPrimeTerme As EvrorenNumbox
    Friend WithEvents cbAssureur As EvrorenCombobox
    Friend WithEvents cbGEnre As EvrorenCombobox
    Friend WithEvents cbLigne As EvrorenCombobox
    Friend WithEvents cbMode As EvrorenCombobox
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' This field and uchcCommission are two separate instances of the same control type, so each
    ''' keeps its own state.
    ''' </summary>
    Friend WithEvents ucHonoraireCharger1 As ucHonoraireCharger
    Friend WithEvents cbRaisonAnnulation As EvrorenCombobox
    Friend WithEvents UcFraisDiversCharger1 As ucFraisDiversCharger
    Friend WithEvents dlkcbFinancier As EvrorenCombobox
    Friend WithEvents lblHonTotal As EvrorenLabel
    Friend WithEvents lblFDTotal As EvrorenLabel
    Friend WithEvents txtCommission As EvrorenNumbox
    Friend WithEvents lblCommissionResult As EvrorenLabel
    Friend WithEvents cbProducteur As EvrorenCombobox
    Friend WithEvents uchcCommission As ucHonoraireCharger
    Friend WithEvents btGenAutomatique As EvrorenButton
    Friend WithEvents chkProrata As EvrorenCheckBox
    Friend WithEvents chkPrimeMultiAnnee As EvrorenCheckBox
    Friend WithEvents nbMontantNonCommision As EvrorenNumbox
    Friend WithEvents txtCommissionProd As EvrorenNumbox

#Region "Evènements"
    ''' <summary>
    ''' Each event's handler signature is fixed by its named delegate type, so subscribers must
    ''' match that delegate exactly.
    ''' </summary>
    Public Event DeleteMe As DeleteMeEventHandler
    Public Event ModeChanged As ModeChangedEventHandler
    Public Event MyDataChanged As MyDataChangedEventHandler
    Public Event PoliceSizeChanged As PoliceSizeChangedEventHandler
    Public Event RaisonAnnulation As RaisonAnnulationEventHandler
    Public Event UpdateClientData As UpdateClientDataEventHandler
    Public Event PrimeSplitChange As PrimeSplitChangeEventHandler
#End Region
#Region "Public Variable"

    Private m_CieDetailsTauxCommission As cEvrorenDataTable

    Private m_CustomString As Dictionary(Of String, String)
    Private m_data As cEvrorenDataTable
    ''' <summary>
    ''' Public fields like this one can be written by any outside code without going through a
    ''' property, so nothing in this file sees or reacts to those writes.
    ''' </summary>
    Public m_FDMontantTotal As Decimal
    Public m_FDMultiLigneMontantTotal As Decimal
    Public m_HonMontantTotal As Decimal
    Public m_HonMultiLigneMontantTotal As Decimal
    Private m_parent As System.Windows.Forms.Form
    Private m_CommissionMontant As List(Of Decimal)
    Private AssuFacturableColumn As String
    Private m_LigneList As cEvrorenDataTable
    Private m_ListeFinancier As cEvrorenDataTable
    Private m_MemoireMontantDepart As Decimal
    Public m_Mode As e_Mode
    Private m_ModeList As cEvrorenDataTable
    Private m_NewRowFicheClient As DataRow
    Public m_PoliceNum As Integer
    Public m_SoldeFC As Decimal
    Private m_ProducteurList As cEvrorenDataTable
    Private m_ListAssureur As cEvrorenDataTable
    Private m_RowFicheClient As DataRow

    Private m_user As cEmployee

#End Region

    Private PKEmetteur As Integer
    Private _Comment As String

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base class still releases its window handle and resources
        ' even if disposing the components throws.
        Try
            ' components is Nothing when the designer added no components, and a false disposing
            ' means a finalizer call, where other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
