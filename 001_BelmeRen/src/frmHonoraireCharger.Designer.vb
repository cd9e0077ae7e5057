<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHonoraireCharger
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtHonPourcent2 = New BelmeRen.EvrorenNumbox()
        Me.txtHon2 = New BelmeRen.EvrorenNumbox()
        Me.txtHonPourcent1 = New BelmeRen.EvrorenNumbox()
        Me.txtHon1 = New BelmeRen.EvrorenNumbox()
        Me.EvrorenLabel1 = New BelmeRen.EvrorenLabel()
        Me.EvrorenLabel2 = New BelmeRen.EvrorenLabel()
        Me.chkNoPolice = New BelmeRen.EvrorenCheckBox()
        Me.SuspendLayout()
        '
        'txtHonPourcent2
        '
        Me.txtHonPourcent2.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHonPourcent2.AllowNegative = False
        Me.txtHonPourcent2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHonPourcent2.BackColorString = "255,255,255,255"
        Me.txtHonPourcent2.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHonPourcent2.ChangeColorOnFocus = True
        Me.txtHonPourcent2.dataColumnName = Nothing
        Me.txtHonPourcent2.DecimalPrecision = 2
        Me.txtHonPourcent2.DisplayFormat = "0.00"
        Me.txtHonPourcent2.FKGLConfigurationPayeTypeCompte = 0
        Me.txtHonPourcent2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHonPourcent2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHonPourcent2.ForeColorString = "255,0,0,0,0"
        Me.txtHonPourcent2.GLCode = 0
        Me.txtHonPourcent2.Location = New System.Drawing.Point(0, 27)
        Me.txtHonPourcent2.Name = "txtHonPourcent2"
        Me.txtHonPourcent2.SelectAllOnFocus = True
        Me.txtHonPourcent2.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHonPourcent2.Size = New System.Drawing.Size(44, 20)
        Me.txtHonPourcent2.SymbolAfter = " %"
        Me.txtHonPourcent2.SymbolBefore = ""
        Me.txtHonPourcent2.TabIndex = 2
        Me.txtHonPourcent2.TabOnEnter = True
        Me.txtHonPourcent2.Text = "0.00 % "
        Me.txtHonPourcent2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHonPourcent2.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtHon2
        '
        Me.txtHon2.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHon2.AllowNegative = True
        Me.txtHon2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHon2.BackColorString = "255,255,255,255"
        Me.txtHon2.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHon2.ChangeColorOnFocus = True
        Me.txtHon2.dataColumnName = Nothing
        Me.txtHon2.DecimalPrecision = 2
        Me.txtHon2.DisplayFormat = "0.00"
        Me.txtHon2.FKGLConfigurationPayeTypeCompte = 0
        Me.txtHon2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHon2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHon2.ForeColorString = "255,0,0,0,0"
        Me.txtHon2.GLCode = 0
        Me.txtHon2.Location = New System.Drawing.Point(40, 27)
        Me.txtHon2.Name = "txtHon2"
        Me.txtHon2.SelectAllOnFocus = True
        Me.txtHon2.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHon2.Size = New System.Drawing.Size(76, 20)
        Me.txtHon2.SymbolAfter = " $"
        Me.txtHon2.SymbolBefore = ""
        Me.txtHon2.TabIndex = 3
        Me.txtHon2.TabOnEnter = True
        Me.txtHon2.Text = "0.00 $"
        Me.txtHon2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHon2.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtHonPourcent1
        '
        Me.txtHonPourcent1.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHonPourcent1.AllowNegative = False
        Me.txtHonPourcent1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHonPourcent1.BackColorString = "255,255,255,255"
        Me.txtHonPourcent1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHonPourcent1.ChangeColorOnFocus = True
        Me.txtHonPourcent1.dataColumnName = Nothing
        Me.txtHonPourcent1.DecimalPrecision = 2
        Me.txtHonPourcent1.DisplayFormat = "0.00"
        Me.txtHonPourcent1.FKGLConfigurationPayeTypeCompte = 0
        Me.txtHonPourcent1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHonPourcent1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHonPourcent1.ForeColorString = "255,0,0,0,0"
        Me.txtHonPourcent1.GLCode = 0
        Me.txtHonPourcent1.Location = New System.Drawing.Point(0, 0)
        Me.txtHonPourcent1.Name = "txtHonPourcent1"
        Me.txtHonPourcent1.SelectAllOnFocus = True
        Me.txtHonPourcent1.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHonPourcent1.Size = New System.Drawing.Size(44, 20)
        Me.txtHonPourcent1.SymbolAfter = " %"
        Me.txtHonPourcent1.SymbolBefore = ""
        Me.txtHonPourcent1.TabIndex = 0
        Me.txtHonPourcent1.TabOnEnter = True
        Me.txtHonPourcent1.Text = "0.00 % "
        Me.txtHonPourcent1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHonPourcent1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtHon1
        '
        Me.txtHon1.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHon1.AllowNegative = True
        Me.txtHon1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHon1.BackColorString = "255,255,255,255"
        Me.txtHon1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHon1.ChangeColorOnFocus = True
        Me.txtHon1.dataColumnName = Nothing
        Me.txtHon1.DecimalPrecision = 2
        Me.txtHon1.DisplayFormat = "0.00"
        Me.txtHon1.FKGLConfigurationPayeTypeCompte = 0
        Me.txtHon1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHon1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHon1.ForeColorString = "255,0,0,0,0"
        Me.txtHon1.GLCode = 0
        Me.txtHon1.Location = New System.Drawing.Point(40, 0)
        Me.txtHon1.Name = "txtHon1"
        Me.txtHon1.SelectAllOnFocus = True
        Me.txtHon1.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHon1.Size = New System.Drawing.Size(76, 20)
        Me.txtHon1.SymbolAfter = " $"
        Me.txtHon1.SymbolBefore = ""
        Me.txtHon1.TabIndex = 1
        Me.txtHon1.TabOnEnter = True
        Me.txtHon1.Text = "0.00 $"
        Me.txtHon1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHon1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'EvrorenLabel1
        '
        Me.EvrorenLabel1.AutoAddMeInTraduction = True
        Me.EvrorenLabel1.AutoSize = True
        Me.EvrorenLabel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel1.BackColorString = "0,255,255,255"
        Me.EvrorenLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel1.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel1.Location = New System.Drawing.Point(122, 6)
        Me.EvrorenLabel1.Name = "EvrorenLabel1"
        Me.EvrorenLabel1.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel1.TabIndex = 9
        Me.EvrorenLabel1.Text = "EvrorenLabel1"
        '
        'EvrorenLabel2
        '
        Me.EvrorenLabel2.AutoAddMeInTraduction = True
        Me.EvrorenLabel2.AutoSize = True
        Me.EvrorenLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel2.BackColorString = "0,255,255,255"
        Me.EvrorenLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel2.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel2.Location = New System.Drawing.Point(122, 30)
        Me.EvrorenLabel2.Name = "EvrorenLabel2"
        Me.EvrorenLabel2.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel2.TabIndex = 10
        Me.EvrorenLabel2.Text = "EvrorenLabel2"
        '
        'chkNoPolice
        '
        Me.chkNoPolice.BackColor = System.Drawing.Color.Transparent
        Me.chkNoPolice.dataColumnName = Nothing
        Me.chkNoPolice.Enabled = False
        Me.chkNoPolice.Location = New System.Drawing.Point(198, 2)
        Me.chkNoPolice.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkNoPolice.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkNoPolice.Name = "chkNoPolice"
        Me.chkNoPolice.NumValue = 0
        Me.chkNoPolice.Size = New System.Drawing.Size(94, 45)
        Me.chkNoPolice.StringValue = "0"
        Me.chkNoPolice.TabIndex = 4
        Me.chkNoPolice.Text = "Récolter par l'assureur"
        Me.chkNoPolice.UseVisualStyleBackColor = False
        Me.chkNoPolice.Visible = False
        '
        'frmHonoraireCharger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 51)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkNoPolice)
        Me.Controls.Add(Me.EvrorenLabel1)
        Me.Controls.Add(Me.txtHonPourcent2)
        Me.Controls.Add(Me.txtHon2)
        Me.Controls.Add(Me.txtHonPourcent1)
        Me.Controls.Add(Me.txtHon1)
        Me.Controls.Add(Me.EvrorenLabel2)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHonoraireCharger"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtHonPourcent1 As BelmeRen.EvrorenNumbox
    Friend WithEvents txtHon1 As BelmeRen.EvrorenNumbox
    Friend WithEvents txtHonPourcent2 As BelmeRen.EvrorenNumbox
    Friend WithEvents txtHon2 As BelmeRen.EvrorenNumbox
    Friend WithEvents EvrorenLabel1 As BelmeRen.EvrorenLabel
    Friend WithEvents EvrorenLabel2 As BelmeRen.EvrorenLabel
    Friend WithEvents chkNoPolice As BelmeRen.EvrorenCheckBox
End Class
