' Shows a modal prompt with a question label and a combo box bound to a caller-supplied DataTable,
' then exposes the chosen value or source row. The constructor binds the list and stores the
' question and title so the language-change handler can reapply them. OK and Cancel set
' DialogResult before closing.
Imports LibEvrorenModel.BusinessLibrary.BL

Public Class frmPopupDropDown
    Inherits EvrorenForm

#Region "Declaration des variables"
    Private m_Question As String = String.Empty
    Private m_Titre As String = String.Empty
#End Region

#Region "Champs"
    Public ReadOnly Property SelectedValue As Object
        Get
            Return cboList.SelectedValue
        End Get
    End Property

    Public ReadOnly Property SelectedRow As DataRow
        Get
            ' Each item of a DataTable-bound list is a DataRowView, so its Row is the source
            ' record; an item must be selected.
            Return CType(cboList.SelectedItem, DataRowView).Row
        End Get
    End Property
#End Region

#Region "New"
    Public Sub New(ByRef user As cEmployee,
                   ByRef questionText As String,
                   ByRef dropdownDataSource As DataTable,
                   dropdownDisplayText As String,
                   dropDownValueMember As String,
                   Optional ByRef TitreText As String = "")

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ' Récuperation de m_user
        m_user = user

        Me.lblQuestion.Text = questionText
        ' Kept so the language-change handler can restore the caller's texts.
        m_Question = questionText
        m_Titre = TitreText
        ' Display and value members are set before DataSource, so binding uses these columns from
        ' the start.
        cboList.DisplayMember = dropdownDisplayText
        cboList.ValueMember = dropDownValueMember
        cboList.DataSource = dropdownDataSource

        ' Renseignement des paramètres du log
        SetLogParameter()
    End Sub
#End Region

#Region "Gestion du log"
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub
#End Region

#Region "Evenements"

    Private Sub frmPopupDropDown_ChangingLanguage(ByVal idNewLangue As Integer, ByVal strNewLangue As String, ByVal strNewCode As String) Handles Me.ChangingLanguage
        Me.lblQuestion.Text = m_Question

        ' A blank or whitespace-only title leaves the current caption unchanged.
        If m_Titre.Trim.Length > 0 Then
            Me.Text = m_Titre
        End If
    End Sub

    Private Sub frmPopupDropDown_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult before Close lets the caller of ShowDialog see OK and then read
        ' SelectedValue or SelectedRow.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
#End Region

End Class
