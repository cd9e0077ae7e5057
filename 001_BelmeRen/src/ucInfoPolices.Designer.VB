<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucInfoPolices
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucInfoPolices))
        Me.txtPoliceText = New EvrorenTextbox()
        Me.btnShortCutSansPapier = New EvrorenButton()
        Me.SuspendLayout()
        '
        'txtPoliceText
        '
        Me.txtPoliceText.BackColor = System.Drawing.SystemColors.Control
        Me.txtPoliceText.BackColorString = "255,240,240,240"
        Me.txtPoliceText.CapitalizeFistLetter = False
        Me.txtPoliceText.ChangeBackColorOnFocus = True
        Me.txtPoliceText.dataColumnName = Nothing
        Me.txtPoliceText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPoliceText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPoliceText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPoliceText.ForeColorString = "255,0,0,0,0"
        Me.txtPoliceText.Location = New System.Drawing.Point(0, 0)
        Me.txtPoliceText.Multiline = True
        Me.txtPoliceText.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.txtPoliceText.MyStatus = e_ControlStatus.Normal
        Me.txtPoliceText.Name = "txtPoliceText"
        Me.txtPoliceText.ReadOnly = True
        Me.txtPoliceText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPoliceText.SelectAllOnFocus = True
        Me.txtPoliceText.SetBackColor = System.Drawing.SystemColors.Control
        Me.txtPoliceText.Size = New System.Drawing.Size(187, 107)
        Me.txtPoliceText.TabIndex = 0
        Me.txtPoliceText.TabOnEnter = True
        '
        'btnShortCutSansPapier
        '
        Me.btnShortCutSansPapier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShortCutSansPapier.BackColor = System.Drawing.SystemColors.Control
        Me.btnShortCutSansPapier.Image = CType(resources.GetObject("btnShortCutSansPapier.Image"), System.Drawing.Image)
        Me.btnShortCutSansPapier.Location = New System.Drawing.Point(140, 78)
        Me.btnShortCutSansPapier.Margin = New System.Windows.Forms.Padding(0)
        Me.btnShortCutSansPapier.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnShortCutSansPapier.MyStatus = e_ControlStatus.Normal
        Me.btnShortCutSansPapier.Name = "btnShortCutSansPapier"
        Me.btnShortCutSansPapier.RelativeControlName = "SansPapierToolStripMenuItem"
        Me.btnShortCutSansPapier.Size = New System.Drawing.Size(26, 26)
        Me.btnShortCutSansPapier.TabIndex = 24
        Me.btnShortCutSansPapier.UseVisualStyleBackColor = True
        '
        'ucInfoPolices
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnShortCutSansPapier)
        Me.Controls.Add(Me.txtPoliceText)
        Me.Name = "ucInfoPolices"
        Me.Size = New System.Drawing.Size(187, 107)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPoliceText As EvrorenTextbox
    Friend WithEvents btnShortCutSansPapier As EvrorenButton

End Class
