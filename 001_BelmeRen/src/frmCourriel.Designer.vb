<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCourriel
    Inherits EvrorenForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtDe = New BelmeRen.EvrorenTextbox()
        Me.txtTo = New BelmeRen.EvrorenTextbox()
        Me.txtCC = New BelmeRen.EvrorenTextbox()
        Me.txtBcc = New BelmeRen.EvrorenTextbox()
        Me.txtSujet = New BelmeRen.EvrorenTextbox()
        Me.lstAttachement = New BelmeRen.EvrorenListbox()
        Me.txtBody = New BelmeRen.EvrorenTextbox()
        Me.btnEnvoyer = New BelmeRen.EvrorenButton()
        Me.lblTmpPath = New BelmeRen.EvrorenLabel()
        Me.RichTextBoxBody = New System.Windows.Forms.RichTextBox()
        Me.txtNomSansPapier = New BelmeRen.EvrorenTextbox()
        Me.cmbPolice = New BelmeRen.EvrorenCombobox()
        Me.lblBody = New BelmeRen.EvrorenLabel()
        Me.lblSujet = New BelmeRen.EvrorenLabel()
        Me.lblTo = New BelmeRen.EvrorenLabel()
        Me.lblBcc = New BelmeRen.EvrorenLabel()
        Me.lblDe = New BelmeRen.EvrorenLabel()
        Me.lblPolice = New BelmeRen.EvrorenLabel()
        Me.lblNomDansSansPapier = New BelmeRen.EvrorenLabel()
        Me.chkSignature = New BelmeRen.EvrorenCheckBox()
        Me.chkBold = New BelmeRen.EvrorenCheckBox()
        Me.btRemove = New BelmeRen.EvrorenButton()
        Me.btAdd = New BelmeRen.EvrorenButton()
        Me.ofdBrowser = New System.Windows.Forms.OpenFileDialog()
        Me.btClose = New BelmeRen.EvrorenButton()
        Me.btCCMail = New BelmeRen.EvrorenButton()
        Me.btOpen = New BelmeRen.EvrorenButton()
        Me.btAssu = New BelmeRen.EvrorenButton()
        Me.btImportText = New BelmeRen.EvrorenButton()
        Me.bclbPolice = New BelmeRen.BoundCheckedListBox()
        Me.cbSaveSansPapier = New BelmeRen.EvrorenCheckBox()
        Me.SuspendLayout()
        '
        'txtDe
        '
        Me.txtDe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDe.BackColor = System.Drawing.SystemColors.Window
        Me.txtDe.BackColorString = "255,255,255,255"
        Me.txtDe.CapitalizeFistLetter = False
        Me.txtDe.ChangeBackColorOnFocus = True
        Me.txtDe.dataColumnName = Nothing
        Me.txtDe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtDe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDe.ForeColorString = "255,0,0,0,0"
        Me.txtDe.Location = New System.Drawing.Point(54, 29)
        Me.txtDe.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtDe.MyStatus = e_ControlStatus.Normal
        Me.txtDe.Name = "txtDe"
        Me.txtDe.SelectAllOnFocus = True
        Me.txtDe.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtDe.Size = New System.Drawing.Size(349, 20)
        Me.txtDe.TabIndex = 1
        Me.txtDe.TabOnEnter = True
        Me.txtDe.Text = "download@mailhost.example"
        '
        'txtTo
        '
        Me.txtTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTo.BackColor = System.Drawing.SystemColors.Window
        Me.txtTo.BackColorString = "255,255,255,255"
        Me.txtTo.CapitalizeFistLetter = False
        Me.txtTo.ChangeBackColorOnFocus = True
        Me.txtTo.dataColumnName = Nothing
        Me.txtTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTo.ForeColorString = "255,0,0,0,0"
        Me.txtTo.Location = New System.Drawing.Point(54, 54)
        Me.txtTo.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtTo.MyStatus = e_ControlStatus.Normal
        Me.txtTo.Name = "txtTo"
        Me.txtTo.SelectAllOnFocus = True
        Me.txtTo.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtTo.Size = New System.Drawing.Size(349, 20)
        Me.txtTo.TabIndex = 2
        Me.txtTo.TabOnEnter = True
        Me.txtTo.Text = "technique@mailhost.example"
        '
        'txtCC
        '
        Me.txtCC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCC.BackColor = System.Drawing.SystemColors.Window
        Me.txtCC.BackColorString = "255,255,255,255"
        Me.txtCC.CapitalizeFistLetter = False
        Me.txtCC.ChangeBackColorOnFocus = True
        Me.txtCC.dataColumnName = Nothing
        Me.txtCC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCC.ForeColorString = "255,0,0,0,0"
        Me.txtCC.Location = New System.Drawing.Point(54, 79)
        Me.txtCC.Multiline = True
        Me.txtCC.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtCC.MyStatus = e_ControlStatus.Normal
        Me.txtCC.Name = "txtCC"
        Me.txtCC.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCC.SelectAllOnFocus = True
        Me.txtCC.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtCC.Size = New System.Drawing.Size(349, 39)
        Me.txtCC.TabIndex = 3
        Me.txtCC.TabOnEnter = True
        Me.txtCC.Text = "logiciel@mailhost.example"
        '
        'txtBcc
        '
        Me.txtBcc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBcc.BackColor = System.Drawing.SystemColors.Window
        Me.txtBcc.BackColorString = "255,255,255,255"
        Me.txtBcc.CapitalizeFistLetter = False
        Me.txtBcc.ChangeBackColorOnFocus = True
        Me.txtBcc.dataColumnName = Nothing
        Me.txtBcc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBcc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBcc.ForeColorString = "255,0,0,0,0"
        Me.txtBcc.Location = New System.Drawing.Point(54, 122)
        Me.txtBcc.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtBcc.MyStatus = e_ControlStatus.Normal
        Me.txtBcc.Name = "txtBcc"
        Me.txtBcc.SelectAllOnFocus = True
        Me.txtBcc.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBcc.Size = New System.Drawing.Size(349, 20)
        Me.txtBcc.TabIndex = 4
        Me.txtBcc.TabOnEnter = True
        Me.txtBcc.Text = "dev@devhost.example"
        '
        'txtSujet
        '
        Me.txtSujet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSujet.BackColor = System.Drawing.SystemColors.Window
        Me.txtSujet.BackColorString = "255,255,255,255"
        Me.txtSujet.CapitalizeFistLetter = False
        Me.txtSujet.ChangeBackColorOnFocus = True
        Me.txtSujet.dataColumnName = Nothing
        Me.txtSujet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSujet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSujet.ForeColorString = "255,0,0,0,0"
        Me.txtSujet.Location = New System.Drawing.Point(54, 145)
        Me.txtSujet.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtSujet.MyStatus = e_ControlStatus.Normal
        Me.txtSujet.Name = "txtSujet"
        Me.txtSujet.SelectAllOnFocus = True
        Me.txtSujet.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSujet.Size = New System.Drawing.Size(349, 20)
        Me.txtSujet.TabIndex = 5
        Me.txtSujet.TabOnEnter = True
        Me.txtSujet.Text = "Test de courriel de VELVOVO+"
        '
        'lstAttachement
        '
        Me.lstAttachement.AllowDrop = True
        Me.lstAttachement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstAttachement.FormattingEnabled = True
        Me.lstAttachement.Location = New System.Drawing.Point(436, 102)
        Me.lstAttachement.Name = "lstAttachement"
        Me.lstAttachement.Size = New System.Drawing.Size(243, 69)
        Me.lstAttachement.TabIndex = 6
        '
        'txtBody
        '
        Me.txtBody.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBody.BackColor = System.Drawing.SystemColors.Window
        Me.txtBody.BackColorString = "255,255,255,255"
        Me.txtBody.CapitalizeFistLetter = False
        Me.txtBody.ChangeBackColorOnFocus = True
        Me.txtBody.dataColumnName = Nothing
        Me.txtBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBody.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBody.ForeColorString = "255,0,0,0,0"
        Me.txtBody.Location = New System.Drawing.Point(10, 197)
        Me.txtBody.Multiline = True
        Me.txtBody.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtBody.MyStatus = e_ControlStatus.Normal
        Me.txtBody.Name = "txtBody"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.SelectAllOnFocus = True
        Me.txtBody.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBody.Size = New System.Drawing.Size(669, 199)
        Me.txtBody.TabIndex = 7
        Me.txtBody.TabOnEnter = True
        Me.txtBody.Text = "Contenue de courriel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ligne plus pas" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "bla " & _
            "bla bla"
        '
        'btnEnvoyer
        '
        Me.btnEnvoyer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEnvoyer.BackColor = System.Drawing.SystemColors.Control
        Me.btnEnvoyer.Location = New System.Drawing.Point(521, 399)
        Me.btnEnvoyer.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnEnvoyer.MyStatus = e_ControlStatus.Normal
        Me.btnEnvoyer.Name = "btnEnvoyer"
        Me.btnEnvoyer.RelativeControlName = Nothing
        Me.btnEnvoyer.Size = New System.Drawing.Size(76, 23)
        Me.btnEnvoyer.TabIndex = 8
        Me.btnEnvoyer.Text = "Envoyer"
        Me.btnEnvoyer.UseVisualStyleBackColor = True
        '
        'lblTmpPath
        '
        Me.lblTmpPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTmpPath.AutoAddMeInTraduction = False
        Me.lblTmpPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblTmpPath.BackColorString = "255,240,240,240"
        Me.lblTmpPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTmpPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTmpPath.ForeColorString = "255,0,0,0,0"
        Me.lblTmpPath.Location = New System.Drawing.Point(12, 405)
        Me.lblTmpPath.Name = "lblTmpPath"
        Me.lblTmpPath.Size = New System.Drawing.Size(503, 13)
        Me.lblTmpPath.TabIndex = 9
        Me.lblTmpPath.Text = "temp path"
        '
        'RichTextBoxBody
        '
        Me.RichTextBoxBody.Location = New System.Drawing.Point(160, 209)
        Me.RichTextBoxBody.Name = "RichTextBoxBody"
        Me.RichTextBoxBody.Size = New System.Drawing.Size(175, 172)
        Me.RichTextBoxBody.TabIndex = 10
        Me.RichTextBoxBody.Text = ""
        Me.RichTextBoxBody.Visible = False
        '
        'txtNomSansPapier
        '
        Me.txtNomSansPapier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomSansPapier.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomSansPapier.BackColorString = "255,255,255,255"
        Me.txtNomSansPapier.CapitalizeFistLetter = False
        Me.txtNomSansPapier.ChangeBackColorOnFocus = True
        Me.txtNomSansPapier.dataColumnName = Nothing
        Me.txtNomSansPapier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNomSansPapier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNomSansPapier.ForeColorString = "255,0,0,0,0"
        Me.txtNomSansPapier.Location = New System.Drawing.Point(521, 25)
        Me.txtNomSansPapier.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtNomSansPapier.MyStatus = e_ControlStatus.Normal
        Me.txtNomSansPapier.Name = "txtNomSansPapier"
        Me.txtNomSansPapier.SelectAllOnFocus = True
        Me.txtNomSansPapier.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtNomSansPapier.Size = New System.Drawing.Size(156, 20)
        Me.txtNomSansPapier.TabIndex = 12
        Me.txtNomSansPapier.TabOnEnter = True
        '
        'cmbPolice
        '
        Me.cmbPolice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPolice.AutoOrder = False
        Me.cmbPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbPolice.BackColorString = "255,255,255,255"
        Me.cmbPolice.dataColumnName = Nothing
        Me.cmbPolice.DropDownHeight = 150
        Me.cmbPolice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPolice.DropMeDownOnFocus = False
        Me.cmbPolice.Enabled = False
        Me.cmbPolice.FKIDAsso = 0
        Me.cmbPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmbPolice.ForeColorString = "255,0,0,0,0"
        Me.cmbPolice.FormattingEnabled = True
        Me.cmbPolice.IntegralHeight = False
        Me.cmbPolice.Location = New System.Drawing.Point(249, 0)
        Me.cmbPolice.MyDefaultColors = System.Drawing.Color.Empty
        Me.cmbPolice.Name = "cmbPolice"
        Me.cmbPolice.Read_Only = False
        Me.cmbPolice.Size = New System.Drawing.Size(121, 21)
        Me.cmbPolice.TabIndex = 13
        Me.cmbPolice.TabOnEnter = True
        Me.cmbPolice.TextColorColumn = ""
        Me.cmbPolice.Visible = False
        '
        'lblBody
        '
        Me.lblBody.AutoAddMeInTraduction = True
        Me.lblBody.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBody.BackColorString = "255,240,240,240"
        Me.lblBody.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBody.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBody.ForeColorString = "255,0,0,0,0"
        Me.lblBody.Location = New System.Drawing.Point(86, 180)
        Me.lblBody.Name = "lblBody"
        Me.lblBody.Size = New System.Drawing.Size(174, 13)
        Me.lblBody.TabIndex = 14
        Me.lblBody.Text = "Contenue"
        '
        'lblSujet
        '
        Me.lblSujet.AutoAddMeInTraduction = True
        Me.lblSujet.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblSujet.BackColorString = "255,240,240,240"
        Me.lblSujet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSujet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSujet.ForeColorString = "255,0,0,0,0"
        Me.lblSujet.Location = New System.Drawing.Point(12, 148)
        Me.lblSujet.Name = "lblSujet"
        Me.lblSujet.Size = New System.Drawing.Size(37, 13)
        Me.lblSujet.TabIndex = 15
        Me.lblSujet.Text = "Sujet"
        '
        'lblTo
        '
        Me.lblTo.AutoAddMeInTraduction = True
        Me.lblTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblTo.BackColorString = "255,240,240,240"
        Me.lblTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTo.ForeColorString = "255,0,0,0,0"
        Me.lblTo.Location = New System.Drawing.Point(10, 57)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(38, 13)
        Me.lblTo.TabIndex = 16
        Me.lblTo.Text = "À"
        '
        'lblBcc
        '
        Me.lblBcc.AutoAddMeInTraduction = True
        Me.lblBcc.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBcc.BackColorString = "255,240,240,240"
        Me.lblBcc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBcc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBcc.ForeColorString = "255,0,0,0,0"
        Me.lblBcc.Location = New System.Drawing.Point(10, 125)
        Me.lblBcc.Name = "lblBcc"
        Me.lblBcc.Size = New System.Drawing.Size(38, 13)
        Me.lblBcc.TabIndex = 18
        Me.lblBcc.Text = "CCi"
        '
        'lblDe
        '
        Me.lblDe.AutoAddMeInTraduction = True
        Me.lblDe.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblDe.BackColorString = "255,240,240,240"
        Me.lblDe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDe.ForeColorString = "255,0,0,0,0"
        Me.lblDe.Location = New System.Drawing.Point(10, 32)
        Me.lblDe.Name = "lblDe"
        Me.lblDe.Size = New System.Drawing.Size(38, 13)
        Me.lblDe.TabIndex = 19
        Me.lblDe.Text = "De"
        '
        'lblPolice
        '
        Me.lblPolice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPolice.AutoAddMeInTraduction = True
        Me.lblPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblPolice.BackColorString = "255,240,240,240"
        Me.lblPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPolice.ForeColorString = "255,0,0,0,0"
        Me.lblPolice.Location = New System.Drawing.Point(406, 44)
        Me.lblPolice.Name = "lblPolice"
        Me.lblPolice.Size = New System.Drawing.Size(41, 13)
        Me.lblPolice.TabIndex = 20
        Me.lblPolice.Text = "Police"
        '
        'lblNomDansSansPapier
        '
        Me.lblNomDansSansPapier.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNomDansSansPapier.AutoAddMeInTraduction = True
        Me.lblNomDansSansPapier.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblNomDansSansPapier.BackColorString = "255,240,240,240"
        Me.lblNomDansSansPapier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblNomDansSansPapier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNomDansSansPapier.ForeColorString = "255,0,0,0,0"
        Me.lblNomDansSansPapier.Location = New System.Drawing.Point(406, 27)
        Me.lblNomDansSansPapier.Name = "lblNomDansSansPapier"
        Me.lblNomDansSansPapier.Size = New System.Drawing.Size(122, 13)
        Me.lblNomDansSansPapier.TabIndex = 21
        Me.lblNomDansSansPapier.Text = "Nom dans sans papier"
        '
        'chkSignature
        '
        Me.chkSignature.Checked = True
        Me.chkSignature.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSignature.dataColumnName = Nothing
        Me.chkSignature.Location = New System.Drawing.Point(10, 3)
        Me.chkSignature.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkSignature.MyStatus = e_ControlStatus.Normal
        Me.chkSignature.Name = "chkSignature"
        Me.chkSignature.NumValue = 1
        Me.chkSignature.Size = New System.Drawing.Size(209, 16)
        Me.chkSignature.StringValue = "1"
        Me.chkSignature.TabIndex = 22
        Me.chkSignature.Text = "Ajouter la signature de courriel"
        Me.chkSignature.UseVisualStyleBackColor = True
        '
        'chkBold
        '
        Me.chkBold.AutoSize = True
        Me.chkBold.dataColumnName = Nothing
        Me.chkBold.Location = New System.Drawing.Point(196, 261)
        Me.chkBold.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkBold.MyStatus = e_ControlStatus.Normal
        Me.chkBold.Name = "chkBold"
        Me.chkBold.NumValue = 0
        Me.chkBold.Size = New System.Drawing.Size(48, 17)
        Me.chkBold.StringValue = "0"
        Me.chkBold.TabIndex = 23
        Me.chkBold.Text = "Gras"
        Me.chkBold.UseVisualStyleBackColor = True
        Me.chkBold.Visible = False
        '
        'btRemove
        '
        Me.btRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btRemove.Location = New System.Drawing.Point(607, 173)
        Me.btRemove.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btRemove.MyStatus = e_ControlStatus.Normal
        Me.btRemove.Name = "btRemove"
        Me.btRemove.RelativeControlName = ""
        Me.btRemove.Size = New System.Drawing.Size(72, 22)
        Me.btRemove.TabIndex = 25
        Me.btRemove.Text = "Remove"
        Me.btRemove.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btAdd.Location = New System.Drawing.Point(529, 173)
        Me.btAdd.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btAdd.MyStatus = e_ControlStatus.Normal
        Me.btAdd.Name = "btAdd"
        Me.btAdd.RelativeControlName = ""
        Me.btAdd.Size = New System.Drawing.Size(72, 22)
        Me.btAdd.TabIndex = 24
        Me.btAdd.Text = "Add"
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'ofdBrowser
        '
        Me.ofdBrowser.FileName = "OpenFileDialog1"
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Location = New System.Drawing.Point(603, 399)
        Me.btClose.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClose.MyStatus = e_ControlStatus.Normal
        Me.btClose.Name = "btClose"
        Me.btClose.RelativeControlName = Nothing
        Me.btClose.Size = New System.Drawing.Size(76, 23)
        Me.btClose.TabIndex = 26
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btCCMail
        '
        Me.btCCMail.BackColor = System.Drawing.SystemColors.Control
        Me.btCCMail.Location = New System.Drawing.Point(10, 76)
        Me.btCCMail.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCCMail.MyStatus = e_ControlStatus.Normal
        Me.btCCMail.Name = "btCCMail"
        Me.btCCMail.RelativeControlName = ""
        Me.btCCMail.Size = New System.Drawing.Size(38, 22)
        Me.btCCMail.TabIndex = 27
        Me.btCCMail.Text = "CC"
        Me.btCCMail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCCMail.UseVisualStyleBackColor = True
        '
        'btOpen
        '
        Me.btOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOpen.BackColor = System.Drawing.SystemColors.Control
        Me.btOpen.Enabled = False
        Me.btOpen.Location = New System.Drawing.Point(436, 172)
        Me.btOpen.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btOpen.MyStatus = e_ControlStatus.Normal
        Me.btOpen.Name = "btOpen"
        Me.btOpen.RelativeControlName = ""
        Me.btOpen.Size = New System.Drawing.Size(72, 22)
        Me.btOpen.TabIndex = 28
        Me.btOpen.Text = "Ouvrir"
        Me.btOpen.UseVisualStyleBackColor = True
        '
        'btAssu
        '
        Me.btAssu.BackColor = System.Drawing.SystemColors.Control
        Me.btAssu.Location = New System.Drawing.Point(10, 99)
        Me.btAssu.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btAssu.MyStatus = e_ControlStatus.Normal
        Me.btAssu.Name = "btAssu"
        Me.btAssu.RelativeControlName = ""
        Me.btAssu.Size = New System.Drawing.Size(38, 22)
        Me.btAssu.TabIndex = 29
        Me.btAssu.Text = "Assu"
        Me.btAssu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAssu.UseVisualStyleBackColor = True
        '
        'btImportText
        '
        Me.btImportText.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btImportText.BackColor = System.Drawing.SystemColors.Control
        Me.btImportText.Location = New System.Drawing.Point(10, 171)
        Me.btImportText.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btImportText.MyStatus = e_ControlStatus.Normal
        Me.btImportText.Name = "btImportText"
        Me.btImportText.RelativeControlName = ""
        Me.btImportText.Size = New System.Drawing.Size(72, 22)
        Me.btImportText.TabIndex = 30
        Me.btImportText.Text = "Message"
        Me.btImportText.UseVisualStyleBackColor = True
        '
        'bclbPolice
        '
        Me.bclbPolice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bclbPolice.CheckOnClick = True
        Me.bclbPolice.CheckValues = Nothing
        Me.bclbPolice.ChildDataSource = Nothing
        Me.bclbPolice.ChildDisplayMember = Nothing
        Me.bclbPolice.ChildIDMember = Nothing
        Me.bclbPolice.ChildValueMember = Nothing
        Me.bclbPolice.dataColumnName = Nothing
        Me.bclbPolice.FormattingEnabled = True
        Me.bclbPolice.Location = New System.Drawing.Point(454, 46)
        Me.bclbPolice.Name = "bclbPolice"
        Me.bclbPolice.ParentDataSource = Nothing
        Me.bclbPolice.ParentIDMember = Nothing
        Me.bclbPolice.ParentValueMember = Nothing
        Me.bclbPolice.RelationDataSource = Nothing
        Me.bclbPolice.Size = New System.Drawing.Size(223, 49)
        Me.bclbPolice.TabIndex = 32
        '
        'cbSaveSansPapier
        '
        Me.cbSaveSansPapier.BackColor = System.Drawing.Color.Transparent
        Me.cbSaveSansPapier.Checked = True
        Me.cbSaveSansPapier.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSaveSansPapier.dataColumnName = Nothing
        Me.cbSaveSansPapier.Location = New System.Drawing.Point(409, 5)
        Me.cbSaveSansPapier.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.cbSaveSansPapier.MyStatus = e_ControlStatus.Normal
        Me.cbSaveSansPapier.Name = "cbSaveSansPapier"
        Me.cbSaveSansPapier.NumValue = 1
        Me.cbSaveSansPapier.Size = New System.Drawing.Size(209, 16)
        Me.cbSaveSansPapier.StringValue = "1"
        Me.cbSaveSansPapier.TabIndex = 33
        Me.cbSaveSansPapier.Text = "Ajouter dans le Sans-Papier"
        Me.cbSaveSansPapier.UseVisualStyleBackColor = False
        '
        'frmCourriel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(691, 453)
        Me.Controls.Add(Me.cbSaveSansPapier)
        Me.Controls.Add(Me.bclbPolice)
        Me.Controls.Add(Me.btImportText)
        Me.Controls.Add(Me.btAssu)
        Me.Controls.Add(Me.btOpen)
        Me.Controls.Add(Me.btCCMail)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btRemove)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.txtNomSansPapier)
        Me.Controls.Add(Me.chkBold)
        Me.Controls.Add(Me.chkSignature)
        Me.Controls.Add(Me.lblNomDansSansPapier)
        Me.Controls.Add(Me.lblPolice)
        Me.Controls.Add(Me.lblDe)
        Me.Controls.Add(Me.lblBcc)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblSujet)
        Me.Controls.Add(Me.lblBody)
        Me.Controls.Add(Me.cmbPolice)
        Me.Controls.Add(Me.RichTextBoxBody)
        Me.Controls.Add(Me.lblTmpPath)
        Me.Controls.Add(Me.btnEnvoyer)
        Me.Controls.Add(Me.txtBody)
        Me.Controls.Add(Me.lstAttachement)
        Me.Controls.Add(Me.txtSujet)
        Me.Controls.Add(Me.txtBcc)
        Me.Controls.Add(Me.txtCC)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.txtDe)
        Me.Name = "frmCourriel"
        Me.Text = "Courriel"
        Me.Controls.SetChildIndex(Me.txtDe, 0)
        Me.Controls.SetChildIndex(Me.txtTo, 0)
        Me.Controls.SetChildIndex(Me.txtCC, 0)
        Me.Controls.SetChildIndex(Me.txtBcc, 0)
        Me.Controls.SetChildIndex(Me.txtSujet, 0)
        Me.Controls.SetChildIndex(Me.lstAttachement, 0)
        Me.Controls.SetChildIndex(Me.txtBody, 0)
        Me.Controls.SetChildIndex(Me.btnEnvoyer, 0)
        Me.Controls.SetChildIndex(Me.lblTmpPath, 0)
        Me.Controls.SetChildIndex(Me.RichTextBoxBody, 0)
        Me.Controls.SetChildIndex(Me.cmbPolice, 0)
        Me.Controls.SetChildIndex(Me.lblBody, 0)
        Me.Controls.SetChildIndex(Me.lblSujet, 0)
        Me.Controls.SetChildIndex(Me.lblTo, 0)
        Me.Controls.SetChildIndex(Me.lblBcc, 0)
        Me.Controls.SetChildIndex(Me.lblDe, 0)
        Me.Controls.SetChildIndex(Me.lblPolice, 0)
        Me.Controls.SetChildIndex(Me.lblNomDansSansPapier, 0)
        Me.Controls.SetChildIndex(Me.chkSignature, 0)
        Me.Controls.SetChildIndex(Me.chkBold, 0)
        Me.Controls.SetChildIndex(Me.txtNomSansPapier, 0)
        Me.Controls.SetChildIndex(Me.btAdd, 0)
        Me.Controls.SetChildIndex(Me.btRemove, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.btCCMail, 0)
        Me.Controls.SetChildIndex(Me.btOpen, 0)
        Me.Controls.SetChildIndex(Me.btAssu, 0)
        Me.Controls.SetChildIndex(Me.btImportText, 0)
        Me.Controls.SetChildIndex(Me.bclbPolice, 0)
        Me.Controls.SetChildIndex(Me.cbSaveSansPapier, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDe As EvrorenTextbox
    Friend WithEvents txtTo As EvrorenTextbox
    Friend WithEvents txtCC As EvrorenTextbox
    Friend WithEvents txtBcc As EvrorenTextbox
    Friend WithEvents txtSujet As EvrorenTextbox
    Friend WithEvents lstAttachement As EvrorenListbox
    Friend WithEvents txtBody As EvrorenTextbox
    Friend WithEvents btnEnvoyer As EvrorenButton
    Friend WithEvents lblTmpPath As EvrorenLabel
    Friend WithEvents RichTextBoxBody As System.Windows.Forms.RichTextBox
    Friend WithEvents txtNomSansPapier As EvrorenTextbox
    Friend WithEvents cmbPolice As EvrorenCombobox
    Friend WithEvents lblBody As EvrorenLabel
    Friend WithEvents lblSujet As EvrorenLabel
    Friend WithEvents lblTo As EvrorenLabel
    Friend WithEvents lblBcc As EvrorenLabel
    Friend WithEvents lblDe As EvrorenLabel
    Friend WithEvents lblPolice As EvrorenLabel
    Friend WithEvents lblNomDansSansPapier As EvrorenLabel
    Friend WithEvents chkSignature As EvrorenCheckBox
    Friend WithEvents chkBold As EvrorenCheckBox
    Friend WithEvents btRemove As EvrorenButton
    Friend WithEvents btAdd As EvrorenButton
    Friend WithEvents ofdBrowser As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btClose As EvrorenButton
    Friend WithEvents btCCMail As EvrorenButton
    Friend WithEvents btOpen As EvrorenButton
    Friend WithEvents btAssu As EvrorenButton
    Friend WithEvents btImportText As EvrorenButton
    Friend WithEvents bclbPolice As BoundCheckedListBox
    Friend WithEvents cbSaveSansPapier As EvrorenCheckBox
End Class
