' A user control that offers two labelled combo boxes, each bound to its own table with its own
' display and value columns. The constructor only stores these settings, and the binding happens
' on Load. Callers check isSavable before reading getResult.
Imports FonctionCSharp

Public Class ucChoixCombobox
    Private FromTexte As String
    Private ToTexte As String
    Private FromTable As cEvrorenDataTable
    Private FromDisplayMember As String
    Private FromValueMember As String
    Private ToTable As cEvrorenDataTable
    Private ToDisplayMember As String
    Private ToValueMember As String

    Public ReadOnly Property isSavable() As Boolean
        Get
            ' Both lists must have a selection.
            Return cbFrom.SelectedIndex > -1 AndAlso cbTo.SelectedIndex > -1
        End Get
    End Property

    Public ReadOnly Property getResult() As Dictionary(Of String, String)
        Get
            ' Holds the selected value of each list under the keys "From" and "To". It calls
            ' ToString on SelectedValue, so both lists need a selection, as isSavable checks.
            Dim retour As New Dictionary(Of String, String)
            retour.Add("From", cbFrom.SelectedValue.ToString)
            retour.Add("To", cbTo.SelectedValue.ToString)
            Return retour
        End Get
    End Property

    ''' <summary>
    ''' Stores the settings before InitializeComponent, and the Load handler uses them later.
    ''' </summary>
    Public Sub New(ByRef FromLabel As String, ByRef ToLabel As String, ByRef TableFrom As cEvrorenDataTable, ByRef DisplayMemberFrom As String, ByRef ValueMemberFrom As String, ByRef TableTo As cEvrorenDataTable, ByRef DisplayMemberTo As String, ByRef ValueMemberTo As String)
        FromTexte = FromLabel
        ToTexte = ToLabel
        FromTable = TableFrom
        FromDisplayMember = DisplayMemberFrom
        FromValueMember = ValueMemberFrom
        ToTable = TableTo
        ToDisplayMember = DisplayMemberTo
        ToValueMember = ValueMemberTo

        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each combo box shows its DisplayMember column and returns its ValueMember column as
    ''' SelectedValue.
    ''' </summary>
    Private Sub ucChoixCombobox_Load(sender As Object, e As EventArgs) Handles Me.Load
        cbFrom.DataSource = FromTable
        cbFrom.DisplayMember = FromDisplayMember
        cbFrom.ValueMember = FromValueMember
        cbTo.DataSource = ToTable
        cbTo.DisplayMember = ToDisplayMember
        cbTo.ValueMember = ToValueMember

        lblFrom.Text = FromTexte
        lblTo.Text = ToTexte
    End Sub
End Class
