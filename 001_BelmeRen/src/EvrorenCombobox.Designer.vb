Partial Class EvrorenCombobox
    Inherits ComboBox

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'EvrorenCombobox
        '

        Me.ResumeLayout(False)

    End Sub

End Class
