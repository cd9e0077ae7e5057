' Declares the designer-managed half of a partial user control: fields for its child controls
' (labels, text boxes, combo boxes, address, phone and e-mail controls, buttons, two timers and
' several panels of radio-button triplets with note boxes), the components container that Dispose
' releases, six public events, and private state (data tables, an employee, language codes, two
' sizes, flags and integers). Every control field is declared WithEvents, so handlers in the class
' can bind to them with Handles clauses. Dispose cleans up the components container before handing
' off to the base UserControl disposal.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucCompagnie
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally guarantees that the base disposal still runs even if disposing the
        ' components container throws.
        Try
            ' components is released only on an explicit Dispose (disposing True), not during
            ' finalization; it stays Nothing when the designer added no non-visual components, and
            ' the check skips it in that case.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base UserControl disposal releases the window handle and the child controls, so
            ' it runs after the components are released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these fields WithEvents means that assigning a new instance to one of them
    ''' detaches handlers bound with Handles from the old control and reattaches them to the new
    ''' one.
    ''' </summary>
    Friend WithEvents gbPersonne As System.Windows.Forms.GroupBox
    Friend WithEvents lblNaissance As System.Windows.Forms.Label
    Friend WithEvents lblCourriel As System.Windows.Forms.Label
    Friend WithEvents lblAdresse As System.Windows.Forms.Label
    Friend WithEvents lblOccupation As System.Windows.Forms.Label
    Friend WithEvents lblTelTrav As System.Windows.Forms.Label
    Friend WithEvents txtPrenom As BelmeRen.EvrorenTextbox
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents ucNaissance As BelmeRen.ucDropDownCalandar
    Friend WithEvents lblTitre As BelmeRen.EvrorenLabel
    Friend WithEvents btnSize As BelmeRen.EvrorenButton
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can update controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents timerGrowth As System.Windows.Forms.Timer
    Friend WithEvents timerShink As System.Windows.Forms.Timer
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents btnDisable As System.Windows.Forms.PictureBox
    Friend WithEvents txtAdresse As BelmeRen.ucAddresse
    Friend WithEvents cbCategorie As BelmeRen.EvrorenCombobox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbSalutation As BelmeRen.EvrorenCombobox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtAge As BelmeRen.EvrorenTextbox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Radio buttons are mutually exclusive only within their own container, so each panel holds
    ''' one independent yes/no/unknown choice; moving a button to another panel would join it to
    ''' that panel's group.
    ''' </summary>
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
    Friend WithEvents ucbtUp As BelmeRen.ucImageButton
    Friend WithEvents TopMarker As System.Windows.Forms.Label
    Friend WithEvents BottomMarker As System.Windows.Forms.Label
    Friend WithEvents ucbtDown As BelmeRen.ucImageButton
    Friend WithEvents lblAtt As System.Windows.Forms.Label
    Friend WithEvents txtEnvoiAtt As BelmeRen.EvrorenTextbox
    Friend WithEvents txtNomSalut As BelmeRen.EvrorenTextbox
    Friend WithEvents lblSalut As System.Windows.Forms.Label
    Friend WithEvents txtPermisConduite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPermisConduire As System.Windows.Forms.Label
    Friend WithEvents ucEmailCie As BelmeRen.ucEmailCB
    Friend WithEvents lblRemarque As System.Windows.Forms.Label
    Friend WithEvents txtRemarque As BelmeRen.EvrorenTextbox
    Friend WithEvents cbOccupation As BelmeRen.EvrorenComboboxProfession
    Friend WithEvents txtProprioActio As BelmeRen.EvrorenTextbox
    Friend WithEvents lblProprioActio As System.Windows.Forms.Label
    Friend WithEvents cbCommPar As BelmeRen.EvrorenCombobox
    Friend WithEvents lblCommPar As System.Windows.Forms.Label
    Friend WithEvents txtWebSite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblWebSite As System.Windows.Forms.Label
    Friend WithEvents btChangeTypeClient As BelmeRen.EvrorenButton
    Friend WithEvents btChangRel As BelmeRen.EvrorenButton
    ''' <summary>
    ''' This panel forms its own exclusive group for the three rb...Fallite buttons, on the same
    ''' pattern as Panel1 to Panel4.
    ''' </summary>
    Friend WithEvents pQuestionFallite As System.Windows.Forms.Panel
    Friend WithEvents rbUnknownFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbNonFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbYesFallite As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtFallite As BelmeRen.EvrorenTextbox
    Friend WithEvents lblFallite As System.Windows.Forms.Label
    Friend WithEvents txtAdressSec As BelmeRen.ucAddresse
    Friend WithEvents lblAdressSec As System.Windows.Forms.Label
    Friend WithEvents btGestionAddresse As BelmeRen.EvrorenButton
    Friend WithEvents chkShowInFact As BelmeRen.EvrorenCheckBox
    ''' <summary>
    ''' A separate container again, so the PropoCons choice does not clear any other question's
    ''' selection.
    ''' </summary>
    Friend WithEvents pQuestionPropoCons As System.Windows.Forms.Panel
    Friend WithEvents rbUnknownPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbNonPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbYesPropoCons As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtPropoCons As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPropoCons As System.Windows.Forms.Label
    Friend WithEvents ucpcNumber As BelmeRen.ucPhoneCB

    ''' <summary>
    ''' Stays Nothing until assigned.
    ''' </summary>
    Private Langues As String

    ''' <summary>
    ''' Raising any of these events with RaiseEvent does nothing when no handler is subscribed, so
    ''' no null check is needed before raising.
    ''' </summary>
    Public Event DeleteMe As DeleteMeEventHandler
    Public Event DisplaySizeChange As DisplaySizeChangeEventHandler
    Public Event Extend As ExtendEventHandler
    Public Event Minimize As MinimizeEventHandler
    Public Event C2CClick As C2CClickEventHandler
    Public Event SMSClick As SMSClickEventHandler

    ''' <summary>
    ''' Like the other reference fields here, the data tables are Nothing until assigned, so reading
    ''' them before that raises a NullReferenceException.
    ''' </summary>
    Private m_Categories As cEvrorenDataTable
    Private m_CodeLangueCourrante As String
    Private m_data As cEvrorenDataTable
    Private m_lstLangueControl As List(Of cLangue)
    Private m_ProfessionList As cEvrorenDataTable
    Private m_Salutations As cEvrorenDataTable
    Private m_SexeList As cEvrorenDataTable
    Private m_EmployerList As cEvrorenDataTable
    ''' <summary>
    ''' Size is a structure, so storing a Size here copies its width and height rather than keeping
    ''' a link to the control's current size.
    ''' </summary>
    Private m_SizeExtended As System.Drawing.Size
    Private m_SizeMinimize As System.Drawing.Size
    ''' <summary>
    ''' Defaults to False until set.
    ''' </summary>
    Private m_StartMinimize As Boolean
    Private m_Statuts As cEvrorenDataTable
    Private m_user As cEmployee
    Private m_ParentFormName As String
    ''' <summary>
    ''' Both integers start at 0 until assigned, so 0 cannot be told apart from a value that was
    ''' never set.
    ''' </summary>
    Private _PKRelIndividus As Integer
    Private _Position As Integer

End Class
