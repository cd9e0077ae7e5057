<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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

    'REQUIRED BY THE WINDOWS FORM DESIGNER
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.cbCabinets = New System.Windows.Forms.ComboBox()
        Me.lblCabinet = New System.Windows.Forms.Label()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.cmdLangue = New BelmeRen.EvrorenButton()
        Me.Cancel = New BelmeRen.EvrorenButton()
        Me.CheckBox1 = New BelmeRen.EvrorenCheckBox()
        Me.chkRememberMe = New BelmeRen.EvrorenCheckBox()
        Me.txtUser = New BelmeRen.EvrorenTextbox()
        Me.OK = New BelmeRen.EvrorenButton()
        Me.txtPassword = New BelmeRen.EvrorenTextbox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.wbUpdate = New System.Windows.Forms.WebBrowser()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = My.Resources.Resources.logo_final_sphère
        Me.LogoPictureBox.Location = New System.Drawing.Point(12, 12)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(165, 193)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoPictureBox.TabIndex = 12
        Me.LogoPictureBox.TabStop = False
        '
        'cbCabinets
        '
        Me.cbCabinets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCabinets.FormattingEnabled = True
        Me.cbCabinets.Location = New System.Drawing.Point(186, 128)
        Me.cbCabinets.Name = "cbCabinets"
        Me.cbCabinets.Size = New System.Drawing.Size(221, 21)
        Me.cbCabinets.TabIndex = 3
        '
        'lblCabinet
        '
        Me.lblCabinet.Location = New System.Drawing.Point(184, 108)
        Me.lblCabinet.Name = "lblCabinet"
        Me.lblCabinet.Size = New System.Drawing.Size(220, 23)
        Me.lblCabinet.TabIndex = 22
        Me.lblCabinet.Text = "Cabinet"
        Me.lblCabinet.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Location = New System.Drawing.Point(184, 22)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(220, 23)
        Me.UsernameLabel.TabIndex = 11
        Me.UsernameLabel.Text = "&Utilisateur"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Location = New System.Drawing.Point(184, 65)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(220, 23)
        Me.PasswordLabel.TabIndex = 14
        Me.PasswordLabel.Text = "Mot de &Passe"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdLangue
        '
        Me.cmdLangue.BackColor = System.Drawing.SystemColors.Control
        Me.cmdLangue.Enabled = False
        Me.cmdLangue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdLangue.Location = New System.Drawing.Point(331, 12)
        Me.cmdLangue.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.cmdLangue.Name = "cmdLangue"
        Me.cmdLangue.RelativeControlName = ""
        Me.cmdLangue.Size = New System.Drawing.Size(75, 23)
        Me.cmdLangue.TabIndex = 0
        Me.cmdLangue.Text = "Langue"
        Me.cmdLangue.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Cancel.Location = New System.Drawing.Point(313, 183)
        Me.Cancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RelativeControlName = ""
        Me.Cancel.Size = New System.Drawing.Size(94, 23)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "&Annuler"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(310, 160)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.NumValue = 0
        Me.CheckBox1.Size = New System.Drawing.Size(48, 17)
        Me.CheckBox1.StringValue = "0"
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Text = "Auto"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'chkRememberMe
        '
        Me.chkRememberMe.AutoSize = True
        Me.chkRememberMe.Checked = True
        Me.chkRememberMe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRememberMe.Location = New System.Drawing.Point(188, 160)
        Me.chkRememberMe.Name = "chkRememberMe"
        Me.chkRememberMe.NumValue = 1
        Me.chkRememberMe.Size = New System.Drawing.Size(116, 17)
        Me.chkRememberMe.StringValue = "1"
        Me.chkRememberMe.TabIndex = 4
        Me.chkRememberMe.Text = "Se souvenir de moi"
        Me.chkRememberMe.UseVisualStyleBackColor = True
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtUser.BackColorString = "255,255,255,255"
        Me.txtUser.ChangeBackColorOnFocus = True
        Me.txtUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUser.ForeColorString = "255,0,0,0,0"
        Me.txtUser.Location = New System.Drawing.Point(186, 42)
        Me.txtUser.MaxLength = 10
        Me.txtUser.Name = "txtUser"
        Me.txtUser.SelectAllOnFocus = True
        Me.txtUser.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtUser.Size = New System.Drawing.Size(220, 20)
        Me.txtUser.TabIndex = 1
        Me.txtUser.TabOnEnter = True
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.SystemColors.Control
        Me.OK.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.OK.Location = New System.Drawing.Point(210, 183)
        Me.OK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.OK.Name = "OK"
        Me.OK.RelativeControlName = ""
        Me.OK.Size = New System.Drawing.Size(94, 23)
        Me.OK.TabIndex = 6
        Me.OK.Text = "&OK"
        Me.OK.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsTab = True
        Me.txtPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPassword.BackColorString = "255,255,255,255"
        Me.txtPassword.ChangeBackColorOnFocus = True
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPassword.ForeColorString = "255,0,0,0,0"
        Me.txtPassword.Location = New System.Drawing.Point(186, 85)
        Me.txtPassword.MaxLength = 200
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.SelectAllOnFocus = True
        Me.txtPassword.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.txtPassword.TabIndex = 2
        Me.txtPassword.TabOnEnter = True
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(12, 194)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(192, 23)
        Me.lblVersion.TabIndex = 23
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'wbUpdate
        '
        Me.wbUpdate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbUpdate.Location = New System.Drawing.Point(12, 220)
        Me.wbUpdate.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbUpdate.Name = "wbUpdate"
        Me.wbUpdate.Size = New System.Drawing.Size(674, 402)
        Me.wbUpdate.TabIndex = 24
        '
        'frmLogin
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(704, 634)
        Me.Controls.Add(Me.wbUpdate)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.cbCabinets)
        Me.Controls.Add(Me.lblCabinet)
        Me.Controls.Add(Me.cmdLangue)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.chkRememberMe)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.PasswordLabel)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(76, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(438, 257)
        Me.Name = "frmLogin"
        Me.Text = "Ouverture"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents cbCabinets As System.Windows.Forms.ComboBox
    Friend WithEvents lblCabinet As System.Windows.Forms.Label
    Friend WithEvents cmdLangue As BelmeRen.EvrorenButton
    Friend WithEvents Cancel As BelmeRen.EvrorenButton
    Friend WithEvents CheckBox1 As BelmeRen.EvrorenCheckBox
    Friend WithEvents chkRememberMe As BelmeRen.EvrorenCheckBox
    Friend WithEvents txtUser As BelmeRen.EvrorenTextbox
    Friend WithEvents OK As BelmeRen.EvrorenButton
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents txtPassword As BelmeRen.EvrorenTextbox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents wbUpdate As System.Windows.Forms.WebBrowser

End Class
