' Declares the designer half of a Windows Forms user control that edits one person's record. It
' holds the control's Dispose override, the WithEvents fields for its child controls, the events a
' host can handle, and the private fields for the control's state. Nothing here assigns a value,
' so every field starts at its type default. The only behaviour is disposal: the component
' container is released first, and then the base control.
Imports FonctionCSharp
Imports System.Threading
Imports BelmeRen.[Const]
Imports BelmeRen.cFormatUtil

#Region "ucPersonne"
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucPersonne
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if releasing the container
        ' throws, so the control's window handle and child controls are still released.
        Try
            ' The container is released only on an explicit Dispose call (disposing True), because
            ' during finalization other managed objects may already be gone. It is also skipped
            ' when components was never created, which happens when the designer added no
            ' component to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call comes last, so UserControl disposes its child controls after the
            ' component list is released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is WithEvents, so Handles clauses can bind to it. Assigning a new
    ''' instance to one of these fields detaches those handlers from the old object and attaches
    ''' them to the new one.
    ''' </summary>
    Friend WithEvents gbPersonne As System.Windows.Forms.GroupBox
    Friend WithEvents lblNaissance As System.Windows.Forms.Label
    Friend WithEvents txtPermisConduite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblCourriel As System.Windows.Forms.Label
    Friend WithEvents lblPermisConduire As System.Windows.Forms.Label
    Friend WithEvents lblAdresse As System.Windows.Forms.Label
    Friend WithEvents lblEmployeur As System.Windows.Forms.Label
    Friend WithEvents lblOccupation As System.Windows.Forms.Label
    Friend WithEvents lblTelTrav As System.Windows.Forms.Label
    Friend WithEvents cbSexe As BelmeRen.EvrorenCombobox
    Friend WithEvents lblSexe As System.Windows.Forms.Label
    Friend WithEvents txtPrenom As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPrenom As System.Windows.Forms.Label
    Friend WithEvents txtNom As BelmeRen.EvrorenTextbox
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents ucNaissance As BelmeRen.ucDropDownCalandar
    Friend WithEvents lblTitre As BelmeRen.EvrorenLabel
    Friend WithEvents btnSize As BelmeRen.EvrorenButton
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so handlers for these two timers can
    ''' change sizes and controls directly, without Invoke.
    ''' </summary>
    Friend WithEvents timerGrowth As System.Windows.Forms.Timer
    Friend WithEvents timerShink As System.Windows.Forms.Timer
    Friend WithEvents TopMarker As System.Windows.Forms.Label
    Friend WithEvents BottomMarker As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents btnMaximize As System.Windows.Forms.PictureBox
    Friend WithEvents btnMinimize As System.Windows.Forms.PictureBox
    Friend WithEvents btnDisable As System.Windows.Forms.PictureBox
    Friend WithEvents txtAdresse As BelmeRen.ucAddresse
    Friend WithEvents cbStatus As BelmeRen.EvrorenCombobox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbCategorie As BelmeRen.EvrorenCombobox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents txtNomSalut As BelmeRen.EvrorenTextbox
    Friend WithEvents lblSalut As System.Windows.Forms.Label
    Friend WithEvents cbSalutation As BelmeRen.EvrorenCombobox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtAge As BelmeRen.EvrorenTextbox
    ''' <summary>
    ''' Radio buttons are mutually exclusive only within their container. Each panel therefore holds
    ''' one independent yes/no/unknown group, and moving a button to another panel would tie it into
    ''' that panel's group.
    ''' </summary>
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents radUnknownCote As BelmeRen.EvrorenRadioButton
    Friend WithEvents radNoCote As BelmeRen.EvrorenRadioButton
    Friend WithEvents radYesCote As BelmeRen.EvrorenRadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents radUnknownDejaAnnul As BelmeRen.EvrorenRadioButton
    Friend WithEvents radNoDejaAnnul As BelmeRen.EvrorenRadioButton
    Friend WithEvents radYesDejaAnnul As BelmeRen.EvrorenRadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents radUnknownContrat As BelmeRen.EvrorenRadioButton
    Friend WithEvents radNoContrat As BelmeRen.EvrorenRadioButton
    Friend WithEvents radYesContrat As BelmeRen.EvrorenRadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents radUnknownAntecedents As BelmeRen.EvrorenRadioButton
    Friend WithEvents radNoAntecedents As BelmeRen.EvrorenRadioButton
    Friend WithEvents radYesAntecedents As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtNoteCote As BelmeRen.EvrorenTextbox
    Friend WithEvents lblCote As System.Windows.Forms.Label
    Friend WithEvents txtNoteDejaAnnul As BelmeRen.EvrorenTextbox
    Friend WithEvents lblDejaAnnul As System.Windows.Forms.Label
    Friend WithEvents txtNoteContrat As BelmeRen.EvrorenTextbox
    Friend WithEvents lblContrat As System.Windows.Forms.Label
    Friend WithEvents txtNoteAntecedents As BelmeRen.EvrorenTextbox
    Friend WithEvents lblAntecedents As System.Windows.Forms.Label
    Friend WithEvents cbEmployeur As BelmeRen.EvrorenTextbox
    Friend WithEvents ucbtDown As ucImageButton
    Friend WithEvents ucbtUp As ucImageButton
    Friend WithEvents lblAtt As System.Windows.Forms.Label
    Friend WithEvents txtEnvoiAtt As BelmeRen.EvrorenTextbox
    Friend WithEvents lblRemarque As System.Windows.Forms.Label
    Friend WithEvents txtRemarque As BelmeRen.EvrorenTextbox
    Friend WithEvents cbOccupation As BelmeRen.EvrorenComboboxProfession
    Friend WithEvents ucEmailClient As BelmeRen.ucEmailCB
    Friend WithEvents btCopyAdress As BelmeRen.EvrorenButton
    Friend WithEvents ucddDepuisLe As ucDropDownCalandar
    Friend WithEvents lblDepuisLe As System.Windows.Forms.Label
    Friend WithEvents cbCommPar As BelmeRen.EvrorenCombobox
    Friend WithEvents lblCommPar As System.Windows.Forms.Label
    Friend WithEvents txtWebSite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblWebSite As System.Windows.Forms.Label
    Friend WithEvents btChangRel As BelmeRen.EvrorenButton
    Friend WithEvents btChangeTypeClient As BelmeRen.EvrorenButton
    Friend WithEvents chkShowInSearch As BelmeRen.EvrorenCheckBox
    Friend WithEvents chkSameAdd As EvrorenCheckBox
    ''' <summary>
    ''' This panel follows the same pattern: its three radio buttons form a group of their own,
    ''' apart from the other questions.
    ''' </summary>
    Friend WithEvents pQuestionFallite As System.Windows.Forms.Panel
    Friend WithEvents rbUnknownFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbNonFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbYesFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtFallite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblFallite As System.Windows.Forms.Label
    Friend WithEvents chkShowInFact As BelmeRen.EvrorenCheckBox
    Friend WithEvents pQuestionPropoCons As System.Windows.Forms.Panel
    Friend WithEvents rbUnknownPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbNonPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbYesPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtPropoCons As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPropoCons As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents radUnknownPermisPerdu As BelmeRen.EvrorenRadioButton
    Friend WithEvents RadNoPermisPerdu As BelmeRen.EvrorenRadioButton
    Friend WithEvents radYesPermisPerdu As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtPermisPerdu As BelmeRen.EvrorenTextbox
    Friend WithEvents lbPermisPerdu As System.Windows.Forms.Label
    Friend WithEvents ucpcNumber As BelmeRen.ucPhoneCB

#Region "Declaration Variables"
    ''' <summary>
    ''' These public fields have no initializer, so Colors and JobList are Nothing until a caller
    ''' assigns them. Any code that reads them before then must allow for Nothing.
    ''' </summary>
    Public Colors As mEvroren.Colors
    Public JobList As cEvrorenDataTable
    Private Langues As String

#End Region

#Region "Évènements de control"
    ''' <summary>
    ''' A host can subscribe to every one of these events.
    ''' </summary>
    Public Event DeleteMe As DeleteMeEventHandler
    Public Event Extend As ExtendEventHandler
    Public Event Minimize As MinimizeEventHandler
    Public Event ChangeToAddPrinc As ChangeToAddPrincEventHandler
    Public Event DisplaySizeChange As DisplaySizeChangeEventHandler
    Public Event C2CClick As C2CClickEventHandler
    Public Event SMSClick As SMSClickEventHandler

#End Region

#Region "Variables"
    ''' <summary>
    ''' This stays 0 until it is assigned, so a zero key is the only way to tell that no record has
    ''' been set.
    ''' </summary>
    Private m_PKPersonne As Integer
    Private m_data As cEvrorenDataTable
    Private m_HeightModifier As Integer 'Hauteur à 'ajouter à la hauteur de base
    Private m_BasePadding As Integer
    Private m_CurrentPadding As Integer
    ''' <summary>
    ''' Both sizes start as Size.Empty (0 by 0) until assigned, so any resize based on them before
    ''' then works toward a zero size.
    ''' </summary>
    Private m_SizeMinimize As Size
    Private m_SizeExtended As Size
    ''' <summary>
    ''' All of these Boolean flags start False: the control begins not extended, not deletable, not
    ''' fully disabled and not validated.
    ''' </summary>
    Private m_StartMinimize As Boolean
    Private m_Interval As Integer 'Intervale d'incrémentation de taille pour le "timer"
    Private m_Extended As Boolean
    Private m_Deleteable As Boolean
    Private m_disableAll As Boolean
    Private m_IsValidated As Boolean
    ''' <summary>
    ''' m_user and the lookup tables below it are Nothing until they are filled, so code that binds
    ''' combo boxes to them needs them set first.
    ''' </summary>
    Private m_user As cEmployee
    Private m_CodeLangueCourrante As String
    Private m_Salutations As cEvrorenDataTable
    Private m_SexeList As cEvrorenDataTable
    Private m_EmployerList As cEvrorenDataTable
    Private m_lstLangueControl As List(Of cLangue)
    Private m_Categories As cEvrorenDataTable
    Private m_Statuts As cEvrorenDataTable
    ''' <summary>
    ''' An enum field starts at the underlying value 0, whether or not e_Mode names a member with
    ''' that value.
    ''' </summary>
    Private m_Mode As e_Mode
    Private m_ParentFormName As String
    ''' <summary>
    ''' These two integers start at 0, like m_PKPersonne.
    ''' </summary>
    Private _PKRelIndividus As Integer
    Private _Position As Integer
#End Region

End Class
#End Region
