<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewIni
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
        Me.lblBDName = New BelmeRen.EvrorenLabel()
        Me.cbName = New BelmeRen.EvrorenCombobox()
        Me.btCancel = New BelmeRen.EvrorenButton()
        Me.btAddNew = New BelmeRen.EvrorenButton()
        Me.btSave = New BelmeRen.EvrorenButton()
        Me.lblPwd = New BelmeRen.EvrorenLabel()
        Me.txtPwd = New BelmeRen.EvrorenTextbox()
        Me.lblUser = New BelmeRen.EvrorenLabel()
        Me.lblIP = New BelmeRen.EvrorenLabel()
        Me.txtUser = New BelmeRen.EvrorenTextbox()
        Me.txtIP = New BelmeRen.EvrorenTextbox()
        Me.txtBDName = New BelmeRen.EvrorenTextbox()
        Me.SuspendLayout()
        '
        'lblBDName
        '
        Me.lblBDName.AutoAddMeInTraduction = True
        Me.lblBDName.AutoSize = True
        Me.lblBDName.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBDName.BackColorString = "255,240,240,240"
        Me.lblBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBDName.ForeColorString = "255,0,0,0,0"
        Me.lblBDName.Location = New System.Drawing.Point(14, 17)
        Me.lblBDName.Name = "lblBDName"
        Me.lblBDName.Size = New System.Drawing.Size(53, 13)
        Me.lblBDName.TabIndex = 10
        Me.lblBDName.Text = "BD Name"
        '
        'cbName
        '
        Me.cbName.AutoOrder = False
        Me.cbName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbName.BackColorString = "255,255,255,255"
        Me.cbName.dataColumnName = Nothing
        Me.cbName.DropDownHeight = 150
        Me.cbName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbName.DropMeDownOnFocus = False
        Me.cbName.FKIDAsso = 0
        Me.cbName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbName.ForeColorString = "255,0,0,0,0"
        Me.cbName.FormattingEnabled = True
        Me.cbName.IntegralHeight = False
        Me.cbName.Location = New System.Drawing.Point(95, 14)
        Me.cbName.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbName.Name = "cbName"
        Me.cbName.Read_Only = False
        Me.cbName.Size = New System.Drawing.Size(179, 21)
        Me.cbName.TabIndex = 9
        Me.cbName.TabOnEnter = True
        Me.cbName.TextColorColumn = ""
        '
        'btCancel
        '
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Location = New System.Drawing.Point(215, 130)
        Me.btCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCancel.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RelativeControlName = ""
        Me.btCancel.Size = New System.Drawing.Size(59, 22)
        Me.btCancel.TabIndex = 8
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btAddNew
        '
        Me.btAddNew.BackColor = System.Drawing.SystemColors.Control
        Me.btAddNew.Location = New System.Drawing.Point(12, 130)
        Me.btAddNew.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btAddNew.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btAddNew.Name = "btAddNew"
        Me.btAddNew.RelativeControlName = ""
        Me.btAddNew.Size = New System.Drawing.Size(64, 22)
        Me.btAddNew.TabIndex = 7
        Me.btAddNew.Text = "Nouveau"
        Me.btAddNew.UseVisualStyleBackColor = True
        '
        'btSave
        '
        Me.btSave.BackColor = System.Drawing.SystemColors.Control
        Me.btSave.Location = New System.Drawing.Point(150, 130)
        Me.btSave.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSave.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btSave.Name = "btSave"
        Me.btSave.RelativeControlName = ""
        Me.btSave.Size = New System.Drawing.Size(59, 22)
        Me.btSave.TabIndex = 6
        Me.btSave.Text = "Sauver"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'lblPwd
        '
        Me.lblPwd.AutoAddMeInTraduction = True
        Me.lblPwd.AutoSize = True
        Me.lblPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblPwd.BackColorString = "255,240,240,240"
        Me.lblPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPwd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPwd.ForeColorString = "255,0,0,0,0"
        Me.lblPwd.Location = New System.Drawing.Point(14, 103)
        Me.lblPwd.Name = "lblPwd"
        Me.lblPwd.Size = New System.Drawing.Size(75, 13)
        Me.lblPwd.TabIndex = 5
        Me.lblPwd.Text = "Nouveau Pwd"
        '
        'txtPwd
        '
        Me.txtPwd.BackColor = System.Drawing.SystemColors.Window
        Me.txtPwd.BackColorString = "255,255,255,255"
        Me.txtPwd.CapitalizeFistLetter = False
        Me.txtPwd.ChangeBackColorOnFocus = True
        Me.txtPwd.dataColumnName = Nothing
        Me.txtPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPwd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPwd.ForeColorString = "255,0,0,0,0"
        Me.txtPwd.Location = New System.Drawing.Point(95, 100)
        Me.txtPwd.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPwd.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.SelectAllOnFocus = False
        Me.txtPwd.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPwd.Size = New System.Drawing.Size(179, 20)
        Me.txtPwd.TabIndex = 4
        Me.txtPwd.TabOnEnter = True
        '
        'lblUser
        '
        Me.lblUser.AutoAddMeInTraduction = True
        Me.lblUser.AutoSize = True
        Me.lblUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUser.BackColorString = "255,240,240,240"
        Me.lblUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUser.ForeColorString = "255,0,0,0,0"
        Me.lblUser.Location = New System.Drawing.Point(14, 75)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(76, 13)
        Me.lblUser.TabIndex = 3
        Me.lblUser.Text = "Nouveau User"
        '
        'lblIP
        '
        Me.lblIP.AutoAddMeInTraduction = True
        Me.lblIP.AutoSize = True
        Me.lblIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblIP.BackColorString = "255,240,240,240"
        Me.lblIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblIP.ForeColorString = "255,0,0,0,0"
        Me.lblIP.Location = New System.Drawing.Point(14, 46)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(62, 13)
        Me.lblIP.TabIndex = 2
        Me.lblIP.Text = "Nouvelle IP"
        '
        'txtUser
        '
        Me.txtUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtUser.BackColorString = "255,255,255,255"
        Me.txtUser.CapitalizeFistLetter = False
        Me.txtUser.ChangeBackColorOnFocus = True
        Me.txtUser.dataColumnName = Nothing
        Me.txtUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUser.ForeColorString = "255,0,0,0,0"
        Me.txtUser.Location = New System.Drawing.Point(95, 71)
        Me.txtUser.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtUser.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtUser.Name = "txtUser"
        Me.txtUser.SelectAllOnFocus = False
        Me.txtUser.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUser.Size = New System.Drawing.Size(179, 20)
        Me.txtUser.TabIndex = 1
        Me.txtUser.TabOnEnter = True
        '
        'txtIP
        '
        Me.txtIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtIP.BackColorString = "255,255,255,255"
        Me.txtIP.CapitalizeFistLetter = False
        Me.txtIP.ChangeBackColorOnFocus = True
        Me.txtIP.dataColumnName = Nothing
        Me.txtIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtIP.ForeColorString = "255,0,0,0,0"
        Me.txtIP.Location = New System.Drawing.Point(95, 43)
        Me.txtIP.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtIP.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtIP.Name = "txtIP"
        Me.txtIP.SelectAllOnFocus = False
        Me.txtIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtIP.Size = New System.Drawing.Size(179, 20)
        Me.txtIP.TabIndex = 0
        Me.txtIP.TabOnEnter = True
        '
        'txtBDName
        '
        Me.txtBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtBDName.BackColorString = "255,255,255,255"
        Me.txtBDName.CapitalizeFistLetter = False
        Me.txtBDName.ChangeBackColorOnFocus = True
        Me.txtBDName.dataColumnName = Nothing
        Me.txtBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBDName.ForeColorString = "255,0,0,0,0"
        Me.txtBDName.Location = New System.Drawing.Point(95, 14)
        Me.txtBDName.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtBDName.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtBDName.Name = "txtBDName"
        Me.txtBDName.SelectAllOnFocus = False
        Me.txtBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBDName.Size = New System.Drawing.Size(179, 20)
        Me.txtBDName.TabIndex = 11
        Me.txtBDName.TabOnEnter = True
        Me.txtBDName.Visible = False
        '
        'frmNewIni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(286, 164)
        Me.Controls.Add(Me.lblBDName)
        Me.Controls.Add(Me.cbName)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btAddNew)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.lblPwd)
        Me.Controls.Add(Me.txtPwd)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.txtIP)
        Me.Controls.Add(Me.txtBDName)
        Me.Name = "frmNewIni"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtIP As BelmeRen.EvrorenTextbox
    Friend WithEvents txtUser As BelmeRen.EvrorenTextbox
    Friend WithEvents lblIP As BelmeRen.EvrorenLabel
    Friend WithEvents lblUser As BelmeRen.EvrorenLabel
    Friend WithEvents lblPwd As BelmeRen.EvrorenLabel
    Friend WithEvents txtPwd As BelmeRen.EvrorenTextbox
    Friend WithEvents btSave As BelmeRen.EvrorenButton
    Friend WithEvents btAddNew As BelmeRen.EvrorenButton
    Friend WithEvents btCancel As BelmeRen.EvrorenButton
    Friend WithEvents cbName As BelmeRen.EvrorenCombobox
    Friend WithEvents lblBDName As BelmeRen.EvrorenLabel
    Friend WithEvents txtBDName As BelmeRen.EvrorenTextbox
End Class
