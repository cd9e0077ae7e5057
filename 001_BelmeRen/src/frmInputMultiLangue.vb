' Shows a question in a dialog and collects a French and an English text, returned through trimmed
' properties once OK or Cancel closes the form. One constructor sets the question and caption. The
' other sets the form name and the user. Both bind the labels' background to the form's and then
' set up logging.
Imports FonctionCSharp
Public Class frmInputMultiLangue
    Inherits BelmeRen.EvrorenForm
    Public Sub New(ByVal Question As String, ByVal Titre As String)

        ' Cet appel est requis par le designer.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.lblFrancais.DataBindings.Add("BackColor", Me, "BackColor")
        Me.lblAnglais.DataBindings.Add("BackColor", Me, "BackColor")
        Me.lblQuestion.DataBindings.Add("BackColor", Me, "BackColor")
        Me.lblQuestion.Text = Question
        Me.Text = Titre
        SetLogParameter()
    End Sub

    ''' <summary>
    ''' This overload leaves the question and caption as designed unless LaQuestion and LeTitre are
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal NomFrm As String, _
               ByRef User As cEmployee)

        ' Cet appel est requis par le concepteur.
        m_user = User
        InitializeComponent()

        Me.Name = NomFrm
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.lblFrancais.DataBindings.Add("BackColor", Me, "BackColor")
        Me.lblAnglais.DataBindings.Add("BackColor", Me, "BackColor")
        Me.lblQuestion.DataBindings.Add("BackColor", Me, "BackColor")
        SetLogParameter()

    End Sub


    Private Sub SetLogParameter()
        ' The base setup runs before LogInformation is initialized.
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' ShowDialog returns OK, so the caller knows Francais and Anglais hold accepted input.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Property LeTitre() As String
        Get
            Return Me.Text.ToString.Trim
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property LaQuestion() As String
        Get
            Return lblQuestion.Text.ToString.Trim
        End Get
        Set(ByVal value As String)
            lblQuestion.Text = value
        End Set
    End Property
    Public Property Francais() As String
        Get
            ' Getters trim, so "  abc " reads back as "abc", while setters store values untrimmed.
            Return txtFrancais.Text.ToString.Trim
        End Get
        Set(ByVal value As String)
            txtFrancais.Text = value
        End Set
    End Property

    Public Property Anglais() As String
        Get
            Return txtAnglais.Text.ToString.Trim
        End Get
        Set(ByVal value As String)
            txtAnglais.Text = value
        End Set
    End Property

End Class
