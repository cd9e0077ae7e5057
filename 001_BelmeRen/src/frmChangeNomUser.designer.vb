<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeNomUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangeNomUser))
        Me.EvrorenLabel1 = New BelmeRen.EvrorenLabel
        Me.txtCode = New BelmeRen.EvrorenTextbox
        Me.EvrorenLabel2 = New BelmeRen.EvrorenLabel
        Me.btnCancel = New BelmeRen.EvrorenButton
        Me.btnSave = New BelmeRen.EvrorenButton
        Me.EvrorenLabel3 = New BelmeRen.EvrorenLabel
        Me.txtPrenom = New BelmeRen.EvrorenTextbox
        Me.EvrorenLabel4 = New BelmeRen.EvrorenLabel
        Me.txtNom = New BelmeRen.EvrorenTextbox
        Me.EvrorenLabel5 = New BelmeRen.EvrorenLabel
        Me.txtConfCode = New BelmeRen.EvrorenTextbox
        Me.SuspendLayout()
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
        Me.EvrorenLabel1.Location = New System.Drawing.Point(10, 9)
        Me.EvrorenLabel1.Name = "EvrorenLabel1"
        Me.EvrorenLabel1.Size = New System.Drawing.Size(151, 13)
        Me.EvrorenLabel1.TabIndex = 0
        Me.EvrorenLabel1.Text = "Changer le nom d'un utilisateur"
        '
        'txtCode
        '
        Me.txtCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCode.BackColorString = "255,255,255,255"
        Me.txtCode.ChangeBackColorOnFocus = True
        Me.txtCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCode.ForeColorString = "255,0,0,0,0"
        Me.txtCode.Location = New System.Drawing.Point(86, 150)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.SelectAllOnFocus = True
        Me.txtCode.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCode.Size = New System.Drawing.Size(351, 20)
        Me.txtCode.TabIndex = 6
        Me.txtCode.TabOnEnter = True
        '
        'EvrorenLabel2
        '
        Me.EvrorenLabel2.AutoAddMeInTraduction = True
        Me.EvrorenLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel2.BackColorString = "0,255,255,255"
        Me.EvrorenLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel2.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel2.Location = New System.Drawing.Point(10, 153)
        Me.EvrorenLabel2.Name = "EvrorenLabel2"
        Me.EvrorenLabel2.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel2.TabIndex = 5
        Me.EvrorenLabel2.Text = "Code"
        Me.EvrorenLabel2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(280, 207)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.Location = New System.Drawing.Point(361, 207)
        Me.btnSave.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSave.Name = "btnSave"
        Me.btnSave.RelativeControlName = ""
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Enregistrer"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'EvrorenLabel3
        '
        Me.EvrorenLabel3.AutoAddMeInTraduction = True
        Me.EvrorenLabel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel3.BackColorString = "0,255,255,255"
        Me.EvrorenLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel3.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel3.Location = New System.Drawing.Point(10, 127)
        Me.EvrorenLabel3.Name = "EvrorenLabel3"
        Me.EvrorenLabel3.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel3.TabIndex = 3
        Me.EvrorenLabel3.Text = "Prenom"
        Me.EvrorenLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPrenom
        '
        Me.txtPrenom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrenom.BackColorString = "255,255,255,255"
        Me.txtPrenom.ChangeBackColorOnFocus = True
        Me.txtPrenom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPrenom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPrenom.ForeColorString = "255,0,0,0,0"
        Me.txtPrenom.Location = New System.Drawing.Point(86, 124)
        Me.txtPrenom.Name = "txtPrenom"
        Me.txtPrenom.SelectAllOnFocus = True
        Me.txtPrenom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrenom.Size = New System.Drawing.Size(351, 20)
        Me.txtPrenom.TabIndex = 4
        Me.txtPrenom.TabOnEnter = True
        '
        'EvrorenLabel4
        '
        Me.EvrorenLabel4.AutoAddMeInTraduction = True
        Me.EvrorenLabel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel4.BackColorString = "0,255,255,255"
        Me.EvrorenLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel4.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel4.Location = New System.Drawing.Point(10, 101)
        Me.EvrorenLabel4.Name = "EvrorenLabel4"
        Me.EvrorenLabel4.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel4.TabIndex = 1
        Me.EvrorenLabel4.Text = "Nom"
        Me.EvrorenLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNom
        '
        Me.txtNom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.BackColorString = "255,255,255,255"
        Me.txtNom.ChangeBackColorOnFocus = True
        Me.txtNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNom.ForeColorString = "255,0,0,0,0"
        Me.txtNom.Location = New System.Drawing.Point(86, 98)
        Me.txtNom.Name = "txtNom"
        Me.txtNom.SelectAllOnFocus = True
        Me.txtNom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.Size = New System.Drawing.Size(351, 20)
        Me.txtNom.TabIndex = 2
        Me.txtNom.TabOnEnter = True
        '
        'EvrorenLabel5
        '
        Me.EvrorenLabel5.AutoAddMeInTraduction = True
        Me.EvrorenLabel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenLabel5.BackColorString = "0,255,255,255"
        Me.EvrorenLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenLabel5.ForeColorString = "255,0,0,0,0"
        Me.EvrorenLabel5.Location = New System.Drawing.Point(10, 179)
        Me.EvrorenLabel5.Name = "EvrorenLabel5"
        Me.EvrorenLabel5.Size = New System.Drawing.Size(70, 13)
        Me.EvrorenLabel5.TabIndex = 7
        Me.EvrorenLabel5.Text = "Confirmation"
        Me.EvrorenLabel5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtConfCode
        '
        Me.txtConfCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtConfCode.BackColorString = "255,255,255,255"
        Me.txtConfCode.ChangeBackColorOnFocus = True
        Me.txtConfCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtConfCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtConfCode.ForeColorString = "255,0,0,0,0"
        Me.txtConfCode.Location = New System.Drawing.Point(86, 176)
        Me.txtConfCode.Name = "txtConfCode"
        Me.txtConfCode.SelectAllOnFocus = True
        Me.txtConfCode.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtConfCode.Size = New System.Drawing.Size(351, 20)
        Me.txtConfCode.TabIndex = 8
        Me.txtConfCode.TabOnEnter = True
        '
        'frmChangeNomUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(448, 242)
        Me.Controls.Add(Me.EvrorenLabel5)
        Me.Controls.Add(Me.txtConfCode)
        Me.Controls.Add(Me.EvrorenLabel4)
        Me.Controls.Add(Me.txtNom)
        Me.Controls.Add(Me.EvrorenLabel3)
        Me.Controls.Add(Me.txtPrenom)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.EvrorenLabel2)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.EvrorenLabel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChangeNomUser"
        Me.Text = "Changer le nom d'un utilisateur"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EvrorenLabel1 As BelmeRen.EvrorenLabel
    Friend WithEvents txtCode As BelmeRen.EvrorenTextbox
    Friend WithEvents EvrorenLabel2 As BelmeRen.EvrorenLabel
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Friend WithEvents btnSave As BelmeRen.EvrorenButton
    Friend WithEvents EvrorenLabel3 As BelmeRen.EvrorenLabel
    Friend WithEvents txtPrenom As BelmeRen.EvrorenTextbox
    Friend WithEvents EvrorenLabel4 As BelmeRen.EvrorenLabel
    Friend WithEvents txtNom As BelmeRen.EvrorenTextbox
    Friend WithEvents EvrorenLabel5 As BelmeRen.EvrorenLabel
    Friend WithEvents txtConfCode As BelmeRen.EvrorenTextbox
End Class
