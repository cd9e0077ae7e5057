<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSmallCalendar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.mcPoPupCalendar = New MonthCalendar()
        Me.SuspendLayout()
        '
        'mcPoPupCalendar
        '
        Me.mcPoPupCalendar.FirstDayOfWeek = System.Windows.Forms.Day.Sunday
        Me.mcPoPupCalendar.Location = New System.Drawing.Point(0, 0)
        Me.mcPoPupCalendar.MaxSelectionCount = 1
        Me.mcPoPupCalendar.Name = "mcPoPupCalendar"
        Me.mcPoPupCalendar.TabIndex = 0
        '
        'frmSmallCalendar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(227, 162)
        Me.ControlBox = False
        Me.Controls.Add(Me.mcPoPupCalendar)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSmallCalendar"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents mcPoPupCalendar As MonthCalendar
End Class
