<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMineTeamActivite
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlActivite = New System.Windows.Forms.Panel
        Me.grbMineTeam = New BelmeRen.EvrorenGroupRadioBox
        Me.rbMine = New BelmeRen.EvrorenRadioButton
        Me.rbAll = New BelmeRen.EvrorenRadioButton
        Me.grbMineTeam.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlActivite
        '
        Me.pnlActivite.AutoScroll = True
        Me.pnlActivite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlActivite.Location = New System.Drawing.Point(0, 63)
        Me.pnlActivite.Name = "pnlActivite"
        Me.pnlActivite.Size = New System.Drawing.Size(150, 184)
        Me.pnlActivite.TabIndex = 1
        '
        'grbMineTeam
        '
        Me.grbMineTeam.Controls.Add(Me.rbMine)
        Me.grbMineTeam.Controls.Add(Me.rbAll)
        Me.grbMineTeam.Dock = System.Windows.Forms.DockStyle.Top
        Me.grbMineTeam.Location = New System.Drawing.Point(0, 0)
        Me.grbMineTeam.Name = "grbMineTeam"
        Me.grbMineTeam.SelectedRadionButtonNumValue = 0
        Me.grbMineTeam.SelectedRadionButtonStringValue = "0"
        Me.grbMineTeam.Size = New System.Drawing.Size(150, 63)
        Me.grbMineTeam.TabIndex = 0
        Me.grbMineTeam.TabStop = False
        Me.grbMineTeam.Text = "Activite personnel"
        '
        'rbMine
        '
        Me.rbMine.AutoSize = True
        Me.rbMine.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbMine.BackColorString = "0,255,255,255"
        Me.rbMine.Checked = True
        Me.rbMine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbMine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbMine.ForeColorString = "255,0,0,0,0"
        Me.rbMine.Location = New System.Drawing.Point(16, 17)
        Me.rbMine.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbMine.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.rbMine.Name = "rbMine"
        Me.rbMine.NumValue = 0
        Me.rbMine.Size = New System.Drawing.Size(48, 17)
        Me.rbMine.StringValue = "0"
        Me.rbMine.TabIndex = 1
        Me.rbMine.TabStop = True
        Me.rbMine.Text = "Mien"
        Me.rbMine.UseVisualStyleBackColor = False
        '
        'rbAll
        '
        Me.rbAll.AutoSize = True
        Me.rbAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbAll.BackColorString = "0,255,255,255"
        Me.rbAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbAll.ForeColorString = "255,0,0,0,0"
        Me.rbAll.Location = New System.Drawing.Point(16, 40)
        Me.rbAll.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbAll.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.rbAll.Name = "rbAll"
        Me.rbAll.NumValue = 0
        Me.rbAll.Size = New System.Drawing.Size(58, 17)
        Me.rbAll.StringValue = "0"
        Me.rbAll.TabIndex = 0
        Me.rbAll.Text = "Equipe"
        Me.rbAll.UseVisualStyleBackColor = False
        '
        'ucMineTeamActivite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlActivite)
        Me.Controls.Add(Me.grbMineTeam)
        Me.Name = "ucMineTeamActivite"
        Me.Size = New System.Drawing.Size(150, 247)
        Me.grbMineTeam.ResumeLayout(False)
        Me.grbMineTeam.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbMineTeam As EvrorenGroupRadioBox
    Friend WithEvents rbAll As EvrorenRadioButton
    Friend WithEvents rbMine As EvrorenRadioButton
    Friend WithEvents pnlActivite As System.Windows.Forms.Panel

End Class
