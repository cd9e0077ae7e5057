Partial Class MonthCalendar
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'MonthCalendar
        '
        Me.ResumeLayout(False)

    End Sub
End Class
