<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddresse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddresse))
        Dim Colors1 As mEvroren.Colors = New mEvroren.Colors
        Me.cbVille = New BelmeRen.ucFilterCombobox
        Me.cbApp = New BelmeRen.EvrorenCombobox
        Me.txtCodePostal = New BelmeRen.EvrorenTextbox
        Me.lblCPostal = New BelmeRen.EvrorenLabel
        Me.txtProvince = New BelmeRen.EvrorenTextbox
        Me.lblProv = New BelmeRen.EvrorenLabel
        Me.lblVille = New BelmeRen.EvrorenLabel
        Me.txtApp = New BelmeRen.EvrorenTextbox
        Me.txtRue = New BelmeRen.EvrorenTextbox
        Me.lblRue = New BelmeRen.EvrorenLabel
        Me.SuspendLayout()
        '
        'cbVille
        '
        Me.cbVille.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbVille.BackColor = System.Drawing.Color.Transparent
        Me.cbVille.CurrentLangCode = "FR"
        Me.cbVille.DisplayMember = ""
        Me.cbVille.DropDownWidth = 150
        Me.cbVille.Location = New System.Drawing.Point(73, 39)
        Me.cbVille.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.cbVille.MinimumSize = New System.Drawing.Size(0, 20)
        Me.cbVille.MskBackColor = System.Drawing.SystemColors.Window
        Me.cbVille.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbVille.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.cbVille.Name = "cbVille"
        Me.cbVille.Read_Only = False
        Me.cbVille.ScanMyChildrenForTraduction = False
        Me.cbVille.SearchMember = Nothing
        Me.cbVille.SelectedText = ""
        Me.cbVille.SelectedValue = "System.Object"
        Me.cbVille.Size = New System.Drawing.Size(151, 20)
        Me.cbVille.TabIndex = 6
        Me.cbVille.UiColors = Colors1
        Me.cbVille.ValueMember = ""
        '
        'cbApp
        '
        Me.cbApp.AutoOrder = False
        Me.cbApp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbApp.BackColorString = "255,255,255,255"
        Me.cbApp.dataColumnName = Nothing
        Me.cbApp.DropDownHeight = 150
        Me.cbApp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbApp.DropMeDownOnFocus = False
        Me.cbApp.FKIDAsso = CType(0, Long)
        Me.cbApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbApp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbApp.ForeColorString = "255,0,0,0,0"
        Me.cbApp.FormattingEnabled = True
        Me.cbApp.IntegralHeight = False
        Me.cbApp.Location = New System.Drawing.Point(0, 19)
        Me.cbApp.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbApp.Name = "cbApp"
        Me.cbApp.Read_Only = False
        Me.cbApp.Size = New System.Drawing.Size(74, 21)
        Me.cbApp.TabIndex = 2
        Me.cbApp.TabOnEnter = True
        Me.cbApp.TextColorColumn = ""
        '
        'txtCodePostal
        '
        Me.txtCodePostal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodePostal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCodePostal.BackColorString = "255,255,255,255"
        Me.txtCodePostal.CapitalizeFistLetter = False
        Me.txtCodePostal.ChangeBackColorOnFocus = True
        Me.txtCodePostal.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCodePostal.dataColumnName = Nothing
        Me.txtCodePostal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCodePostal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCodePostal.ForeColorString = "255,0,0,0,0"
        Me.txtCodePostal.Location = New System.Drawing.Point(73, 79)
        Me.txtCodePostal.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCodePostal.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtCodePostal.Name = "txtCodePostal"
        Me.txtCodePostal.SelectAllOnFocus = True
        Me.txtCodePostal.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCodePostal.Size = New System.Drawing.Size(151, 20)
        Me.txtCodePostal.TabIndex = 9
        Me.txtCodePostal.TabOnEnter = True
        '
        'lblCPostal
        '
        Me.lblCPostal.AutoAddMeInTraduction = True
        Me.lblCPostal.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblCPostal.BackColorString = "0,255,255,255"
        Me.lblCPostal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblCPostal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCPostal.ForeColorString = "255,0,0,0,0"
        Me.lblCPostal.Location = New System.Drawing.Point(-3, 82)
        Me.lblCPostal.Name = "lblCPostal"
        Me.lblCPostal.Size = New System.Drawing.Size(70, 13)
        Me.lblCPostal.TabIndex = 8
        Me.lblCPostal.Text = "Code Postal"
        Me.lblCPostal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtProvince
        '
        Me.txtProvince.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProvince.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtProvince.BackColorString = "255,255,255,255"
        Me.txtProvince.CapitalizeFistLetter = False
        Me.txtProvince.ChangeBackColorOnFocus = True
        Me.txtProvince.dataColumnName = Nothing
        Me.txtProvince.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtProvince.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtProvince.ForeColorString = "255,0,0,0,0"
        Me.txtProvince.Location = New System.Drawing.Point(73, 59)
        Me.txtProvince.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtProvince.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtProvince.Name = "txtProvince"
        Me.txtProvince.SelectAllOnFocus = True
        Me.txtProvince.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtProvince.Size = New System.Drawing.Size(151, 20)
        Me.txtProvince.TabIndex = 7
        Me.txtProvince.TabOnEnter = True
        '
        'lblProv
        '
        Me.lblProv.AutoAddMeInTraduction = True
        Me.lblProv.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblProv.BackColorString = "0,255,255,255"
        Me.lblProv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblProv.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblProv.ForeColorString = "255,0,0,0,0"
        Me.lblProv.Location = New System.Drawing.Point(-3, 62)
        Me.lblProv.Name = "lblProv"
        Me.lblProv.Size = New System.Drawing.Size(70, 13)
        Me.lblProv.TabIndex = 6
        Me.lblProv.Text = "Province"
        Me.lblProv.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVille
        '
        Me.lblVille.AutoAddMeInTraduction = True
        Me.lblVille.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblVille.BackColorString = "0,255,255,255"
        Me.lblVille.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblVille.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblVille.ForeColorString = "255,0,0,0,0"
        Me.lblVille.Location = New System.Drawing.Point(-3, 42)
        Me.lblVille.Name = "lblVille"
        Me.lblVille.Size = New System.Drawing.Size(70, 13)
        Me.lblVille.TabIndex = 4
        Me.lblVille.Text = "Ville"
        Me.lblVille.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtApp
        '
        Me.txtApp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtApp.BackColorString = "255,255,255,255"
        Me.txtApp.CapitalizeFistLetter = False
        Me.txtApp.ChangeBackColorOnFocus = True
        Me.txtApp.dataColumnName = Nothing
        Me.txtApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtApp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtApp.ForeColorString = "255,0,0,0,0"
        Me.txtApp.Location = New System.Drawing.Point(73, 19)
        Me.txtApp.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtApp.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtApp.Name = "txtApp"
        Me.txtApp.SelectAllOnFocus = True
        Me.txtApp.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtApp.Size = New System.Drawing.Size(151, 20)
        Me.txtApp.TabIndex = 3
        Me.txtApp.TabOnEnter = True
        '
        'txtRue
        '
        Me.txtRue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRue.BackColorString = "255,255,255,255"
        Me.txtRue.CapitalizeFistLetter = False
        Me.txtRue.ChangeBackColorOnFocus = True
        Me.txtRue.dataColumnName = Nothing
        Me.txtRue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtRue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtRue.ForeColorString = "255,0,0,0,0"
        Me.txtRue.Location = New System.Drawing.Point(73, -1)
        Me.txtRue.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRue.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtRue.Name = "txtRue"
        Me.txtRue.SelectAllOnFocus = True
        Me.txtRue.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRue.Size = New System.Drawing.Size(151, 20)
        Me.txtRue.TabIndex = 1
        Me.txtRue.TabOnEnter = True
        '
        'lblRue
        '
        Me.lblRue.AutoAddMeInTraduction = True
        Me.lblRue.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRue.BackColorString = "0,255,255,255"
        Me.lblRue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblRue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblRue.ForeColorString = "255,0,0,0,0"
        Me.lblRue.Location = New System.Drawing.Point(-3, 2)
        Me.lblRue.Name = "lblRue"
        Me.lblRue.Size = New System.Drawing.Size(70, 13)
        Me.lblRue.TabIndex = 0
        Me.lblRue.Text = "Rue"
        Me.lblRue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmAddresse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(226, 99)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbVille)
        Me.Controls.Add(Me.cbApp)
        Me.Controls.Add(Me.txtCodePostal)
        Me.Controls.Add(Me.lblCPostal)
        Me.Controls.Add(Me.txtProvince)
        Me.Controls.Add(Me.lblProv)
        Me.Controls.Add(Me.lblVille)
        Me.Controls.Add(Me.txtApp)
        Me.Controls.Add(Me.txtRue)
        Me.Controls.Add(Me.lblRue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(232, 105)
        Me.Name = "frmAddresse"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRue As BelmeRen.EvrorenLabel
    Friend WithEvents txtRue As BelmeRen.EvrorenTextbox
    Friend WithEvents txtApp As BelmeRen.EvrorenTextbox
    Friend WithEvents lblVille As BelmeRen.EvrorenLabel
    Friend WithEvents txtProvince As BelmeRen.EvrorenTextbox
    Friend WithEvents lblProv As BelmeRen.EvrorenLabel
    Friend WithEvents txtCodePostal As BelmeRen.EvrorenTextbox
    Friend WithEvents lblCPostal As BelmeRen.EvrorenLabel
    Friend WithEvents cbApp As BelmeRen.EvrorenCombobox
    Friend WithEvents cbVille As BelmeRen.ucFilterCombobox
End Class
