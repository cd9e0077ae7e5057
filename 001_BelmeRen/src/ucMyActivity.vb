Public Class ucMyActivity

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub
    Public Sub LoadActivite(ByVal FKTache As Integer)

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

End Class
