Public Class ucMyActivity

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub
    Private m_User As cEmployee
    Private m_PKTache As Integer

    Public WriteOnly Property SetUser() As cEmployee
        Set(ByVal value As cEmployee)
            m_User = value
        End Set
    End Property

    Public Sub LoadActivite(ByVal FKTache As Integer)

        m_PKTache = FKTache
        Dim tk As New TaskInterpreter(FKTache)
        tk.Dock = DockStyle.Fill
        Me.Controls.Add(tk)
        AddHandler tk.TextBoxFocus, New TaskInterpreter.TextBoxFocusEventHandler(AddressOf TaskInterpreter_GotFocus)
    End Sub
    ''' <summary>
    ''' Raised whenever a loaded task's text box gains focus; the host receives that task view.
    ''' </summary>
    Public Event ActiviteSelected(ByRef sender As TaskInterpreter)
    Private Sub TaskInterpreter_GotFocus(ByRef sender As TaskInterpreter)
        RaiseEvent ActiviteSelected(sender)
    End Sub

    ''' <summary>
    ''' Completes or postpones the task; like a completed ucLigneTache, the row then stays visible but disabled.
    ''' </summary>
    Private Sub btCompleter_Click(sender As Object, e As EventArgs) Handles btCompleter.Click
        TacheModule.CompleteTache(m_PKTache, m_User.ID)
        Me.Enabled = False
    End Sub

    Private Sub btRepousser_Click(sender As Object, e As EventArgs) Handles btRepousser.Click
        TacheModule.RepousserTache(m_PKTache, m_User.ID)
        Me.Enabled = False
    End Sub

End Class
