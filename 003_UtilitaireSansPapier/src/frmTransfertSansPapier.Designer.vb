<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTransfertSansPapier
    Inherits BelmeRen.EvrorenForm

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
        Me.components = New System.ComponentModel.Container()
        Me.btClose = New BelmeRen.EvrorenButton()
        Me.btGo = New BelmeRen.EvrorenButton()
        Me.lstFile = New BelmeRen.EvrorenListbox()
        Me.cbFiche = New BelmeRen.EvrorenCombobox()
        Me.lblPolice = New BelmeRen.EvrorenLabel()
        Me.lblFiche = New BelmeRen.EvrorenLabel()
        Me.ctmMenuList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EnleverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenomerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjouterDescriptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblVersion = New BelmeRen.EvrorenLabel()
        Me.lstDoc = New BelmeRen.EvrorenListbox()
        Me.btOpen = New BelmeRen.EvrorenButton()
        Me.cbSin = New BelmeRen.EvrorenCombobox()
        Me.lblSin = New BelmeRen.EvrorenLabel()
        Me.btTrfInv = New BelmeRen.EvrorenButton()
        Me.fdbBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkPoliceAnnul = New BelmeRen.EvrorenCheckBox()
        Me.tmrAutoParseFolder = New System.Windows.Forms.Timer(Me.components)
        Me.lblInfoAutoParseFolder = New System.Windows.Forms.Label()
        Me.btFaireMaintenant = New BelmeRen.EvrorenButton()
        Me.tmrDecompte = New System.Windows.Forms.Timer(Me.components)
        Me.rbAlpha = New BelmeRen.EvrorenRadioButton()
        Me.rbDate = New BelmeRen.EvrorenRadioButton()
        Me.btnSousDossier = New BelmeRen.EvrorenButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblDrag = New BelmeRen.EvrorenLabel()
        Me.pgbTransfers = New System.Windows.Forms.ProgressBar()
        Me.cmbTaches = New BelmeRen.EvrorenCombobox()
        Me.btImportExcel = New BelmeRen.EvrorenButton()
        Me.bclbPolice = New BelmeRen.BoundCheckedListBox()
        Me.cbSousDossier = New BelmeRen.EvrorenCombobox()
        Me.btTest = New BelmeRen.EvrorenButton()
        Me.btSearch = New BelmeRen.EvrorenButton()
        Me.btnSupport = New BelmeRen.EvrorenButton()
        Me.btRefresh = New BelmeRen.EvrorenButton()
        Me.btnRefresh = New BelmeRen.EvrorenButton()
        Me.ctmMenuList.SuspendLayout()
        Me.SuspendLayout()
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Location = New System.Drawing.Point(312, 291)
        Me.btClose.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClose.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btClose.Name = "btClose"
        Me.btClose.RelativeControlName = Nothing
        Me.btClose.Size = New System.Drawing.Size(105, 24)
        Me.btClose.TabIndex = 14
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = False
        '
        'btGo
        '
        Me.btGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btGo.BackColor = System.Drawing.SystemColors.Control
        Me.btGo.Location = New System.Drawing.Point(193, 290)
        Me.btGo.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btGo.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btGo.Name = "btGo"
        Me.btGo.RelativeControlName = Nothing
        Me.btGo.Size = New System.Drawing.Size(105, 24)
        Me.btGo.TabIndex = 13
        Me.btGo.Text = "Transferez"
        Me.btGo.UseVisualStyleBackColor = False
        '
        'lstFile
        '
        Me.lstFile.AllowDrop = True
        Me.lstFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstFile.FormattingEnabled = True
        Me.lstFile.Location = New System.Drawing.Point(193, 11)
        Me.lstFile.Name = "lstFile"
        Me.lstFile.Size = New System.Drawing.Size(224, 251)
        Me.lstFile.TabIndex = 12
        '
        'cbFiche
        '
        Me.cbFiche.AutoOrder = False
        Me.cbFiche.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbFiche.BackColorString = "255,255,255,255"
        Me.cbFiche.dataColumnName = Nothing
        Me.cbFiche.DropDownHeight = 150
        Me.cbFiche.DropMeDownOnFocus = False
        Me.cbFiche.FKIDAsso = CType(0, Long)
        Me.cbFiche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFiche.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbFiche.ForeColorString = "255,0,0,0,0"
        Me.cbFiche.FormattingEnabled = True
        Me.cbFiche.IntegralHeight = False
        Me.cbFiche.Location = New System.Drawing.Point(15, 53)
        Me.cbFiche.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbFiche.Name = "cbFiche"
        Me.cbFiche.Read_Only = False
        Me.cbFiche.Size = New System.Drawing.Size(172, 21)
        Me.cbFiche.TabIndex = 2
        Me.cbFiche.TabOnEnter = True
        Me.cbFiche.TextColorColumn = ""
        '
        'lblPolice
        '
        Me.lblPolice.AutoAddMeInTraduction = True
        Me.lblPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPolice.BackColorString = "0,255,255,255"
        Me.lblPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPolice.ForeColorString = "255,0,0,0,0"
        Me.lblPolice.Location = New System.Drawing.Point(12, 110)
        Me.lblPolice.Name = "lblPolice"
        Me.lblPolice.Size = New System.Drawing.Size(149, 12)
        Me.lblPolice.TabIndex = 4
        Me.lblPolice.Text = "Police Sous Dossier"
        '
        'lblFiche
        '
        Me.lblFiche.AutoAddMeInTraduction = True
        Me.lblFiche.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFiche.BackColorString = "0,255,255,255"
        Me.lblFiche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFiche.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFiche.ForeColorString = "255,0,0,0,0"
        Me.lblFiche.Location = New System.Drawing.Point(16, 38)
        Me.lblFiche.Name = "lblFiche"
        Me.lblFiche.Size = New System.Drawing.Size(146, 12)
        Me.lblFiche.TabIndex = 7
        Me.lblFiche.Text = "Fiche Client"
        '
        'ctmMenuList
        '
        Me.ctmMenuList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnleverToolStripMenuItem, Me.RenomerToolStripMenuItem, Me.AjouterDescriptionToolStripMenuItem})
        Me.ctmMenuList.Name = "ContextMenuStrip1"
        Me.ctmMenuList.Size = New System.Drawing.Size(176, 70)
        '
        'EnleverToolStripMenuItem
        '
        Me.EnleverToolStripMenuItem.Name = "EnleverToolStripMenuItem"
        Me.EnleverToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.EnleverToolStripMenuItem.Text = "Enlever"
        '
        'RenomerToolStripMenuItem
        '
        Me.RenomerToolStripMenuItem.Name = "RenomerToolStripMenuItem"
        Me.RenomerToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.RenomerToolStripMenuItem.Text = "Renomer"
        '
        'AjouterDescriptionToolStripMenuItem
        '
        Me.AjouterDescriptionToolStripMenuItem.Name = "AjouterDescriptionToolStripMenuItem"
        Me.AjouterDescriptionToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.AjouterDescriptionToolStripMenuItem.Text = "Ajouter description"
        '
        'lblVersion
        '
        Me.lblVersion.AutoAddMeInTraduction = True
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblVersion.BackColorString = "0,255,255,255"
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblVersion.ForeColorString = "255,0,0,0,0"
        Me.lblVersion.Location = New System.Drawing.Point(12, 312)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(28, 13)
        Me.lblVersion.TabIndex = 14
        Me.lblVersion.Text = "v2.2"
        '
        'lstDoc
        '
        Me.lstDoc.AllowDrop = True
        Me.lstDoc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDoc.FormattingEnabled = True
        Me.lstDoc.Location = New System.Drawing.Point(448, 11)
        Me.lstDoc.Name = "lstDoc"
        Me.lstDoc.Size = New System.Drawing.Size(224, 251)
        Me.lstDoc.TabIndex = 18
        '
        'btOpen
        '
        Me.btOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOpen.BackColor = System.Drawing.SystemColors.Control
        Me.btOpen.Location = New System.Drawing.Point(448, 290)
        Me.btOpen.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btOpen.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btOpen.Name = "btOpen"
        Me.btOpen.RelativeControlName = Nothing
        Me.btOpen.Size = New System.Drawing.Size(105, 24)
        Me.btOpen.TabIndex = 21
        Me.btOpen.Text = "Ouvrir"
        Me.btOpen.UseVisualStyleBackColor = False
        '
        'cbSin
        '
        Me.cbSin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbSin.AutoOrder = False
        Me.cbSin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbSin.BackColorString = "255,255,255,255"
        Me.cbSin.dataColumnName = Nothing
        Me.cbSin.DropDownHeight = 150
        Me.cbSin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSin.DropMeDownOnFocus = False
        Me.cbSin.FKIDAsso = CType(0, Long)
        Me.cbSin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbSin.ForeColorString = "255,0,0,0,0"
        Me.cbSin.FormattingEnabled = True
        Me.cbSin.IntegralHeight = False
        Me.cbSin.Location = New System.Drawing.Point(16, 231)
        Me.cbSin.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbSin.Name = "cbSin"
        Me.cbSin.Read_Only = False
        Me.cbSin.Size = New System.Drawing.Size(171, 21)
        Me.cbSin.TabIndex = 8
        Me.cbSin.TabOnEnter = True
        Me.cbSin.TextColorColumn = ""
        '
        'lblSin
        '
        Me.lblSin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSin.AutoAddMeInTraduction = True
        Me.lblSin.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSin.BackColorString = "0,255,255,255"
        Me.lblSin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSin.ForeColorString = "255,0,0,0,0"
        Me.lblSin.Location = New System.Drawing.Point(13, 215)
        Me.lblSin.Name = "lblSin"
        Me.lblSin.Size = New System.Drawing.Size(149, 14)
        Me.lblSin.TabIndex = 18
        Me.lblSin.Text = "Sinistres"
        '
        'btTrfInv
        '
        Me.btTrfInv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btTrfInv.BackColor = System.Drawing.SystemColors.Control
        Me.btTrfInv.Location = New System.Drawing.Point(386, 286)
        Me.btTrfInv.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btTrfInv.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btTrfInv.Name = "btTrfInv"
        Me.btTrfInv.RelativeControlName = Nothing
        Me.btTrfInv.Size = New System.Drawing.Size(100, 21)
        Me.btTrfInv.TabIndex = 17
        Me.btTrfInv.Text = "trf Inverse"
        Me.btTrfInv.UseVisualStyleBackColor = True
        Me.btTrfInv.Visible = False
        '
        'chkPoliceAnnul
        '
        Me.chkPoliceAnnul.AutoSize = True
        Me.chkPoliceAnnul.dataColumnName = Nothing
        Me.chkPoliceAnnul.Location = New System.Drawing.Point(12, 85)
        Me.chkPoliceAnnul.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkPoliceAnnul.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.chkPoliceAnnul.Name = "chkPoliceAnnul"
        Me.chkPoliceAnnul.NumValue = 0
        Me.chkPoliceAnnul.Size = New System.Drawing.Size(160, 17)
        Me.chkPoliceAnnul.StringValue = "0"
        Me.chkPoliceAnnul.TabIndex = 4
        Me.chkPoliceAnnul.Text = "Afficher les polices annulées"
        Me.chkPoliceAnnul.UseVisualStyleBackColor = True
        '
        'tmrAutoParseFolder
        '
        Me.tmrAutoParseFolder.Interval = 600000
        '
        'lblInfoAutoParseFolder
        '
        Me.lblInfoAutoParseFolder.BackColor = System.Drawing.Color.Transparent
        Me.lblInfoAutoParseFolder.Location = New System.Drawing.Point(190, 11)
        Me.lblInfoAutoParseFolder.Name = "lblInfoAutoParseFolder"
        Me.lblInfoAutoParseFolder.Size = New System.Drawing.Size(482, 67)
        Me.lblInfoAutoParseFolder.TabIndex = 22
        Me.lblInfoAutoParseFolder.UseMnemonic = False
        Me.lblInfoAutoParseFolder.Visible = False
        '
        'btFaireMaintenant
        '
        Me.btFaireMaintenant.BackColor = System.Drawing.SystemColors.Control
        Me.btFaireMaintenant.Location = New System.Drawing.Point(386, 128)
        Me.btFaireMaintenant.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btFaireMaintenant.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btFaireMaintenant.Name = "btFaireMaintenant"
        Me.btFaireMaintenant.RelativeControlName = Nothing
        Me.btFaireMaintenant.Size = New System.Drawing.Size(105, 24)
        Me.btFaireMaintenant.TabIndex = 16
        Me.btFaireMaintenant.Text = "Faire maintenant"
        Me.btFaireMaintenant.UseVisualStyleBackColor = False
        Me.btFaireMaintenant.Visible = False
        '
        'tmrDecompte
        '
        Me.tmrDecompte.Interval = 1000
        '
        'rbAlpha
        '
        Me.rbAlpha.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbAlpha.AutoSize = True
        Me.rbAlpha.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbAlpha.BackColorString = "0,255,255,255"
        Me.rbAlpha.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbAlpha.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbAlpha.ForeColorString = "255,0,0,0,0"
        Me.rbAlpha.Location = New System.Drawing.Point(579, 269)
        Me.rbAlpha.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbAlpha.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.rbAlpha.Name = "rbAlpha"
        Me.rbAlpha.NumValue = 0
        Me.rbAlpha.Size = New System.Drawing.Size(87, 17)
        Me.rbAlpha.StringValue = "0"
        Me.rbAlpha.TabIndex = 20
        Me.rbAlpha.Text = "Alphabétique"
        Me.rbAlpha.UseVisualStyleBackColor = False
        '
        'rbDate
        '
        Me.rbDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbDate.AutoSize = True
        Me.rbDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbDate.BackColorString = "0,255,255,255"
        Me.rbDate.Checked = True
        Me.rbDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbDate.ForeColorString = "255,0,0,0,0"
        Me.rbDate.Location = New System.Drawing.Point(454, 269)
        Me.rbDate.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbDate.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.rbDate.Name = "rbDate"
        Me.rbDate.NumValue = 0
        Me.rbDate.Size = New System.Drawing.Size(48, 17)
        Me.rbDate.StringValue = "0"
        Me.rbDate.TabIndex = 19
        Me.rbDate.TabStop = True
        Me.rbDate.Text = "Date"
        Me.rbDate.UseVisualStyleBackColor = False
        '
        'btnSousDossier
        '
        Me.btnSousDossier.BackColor = System.Drawing.SystemColors.Control
        Me.btnSousDossier.Enabled = False
        Me.btnSousDossier.Location = New System.Drawing.Point(107, 104)
        Me.btnSousDossier.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSousDossier.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btnSousDossier.Name = "btnSousDossier"
        Me.btnSousDossier.RelativeControlName = Nothing
        Me.btnSousDossier.Size = New System.Drawing.Size(81, 24)
        Me.btnSousDossier.TabIndex = 5
        Me.btnSousDossier.Text = "Sous Dossier"
        Me.btnSousDossier.UseVisualStyleBackColor = False
        Me.btnSousDossier.Visible = False
        '
        'lblDrag
        '
        Me.lblDrag.AutoAddMeInTraduction = False
        Me.lblDrag.AutoSize = True
        Me.lblDrag.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDrag.BackColorString = "255,192,192,255"
        Me.lblDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDrag.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDrag.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDrag.ForeColorString = "255,0,0,0,0"
        Me.lblDrag.Location = New System.Drawing.Point(423, 11)
        Me.lblDrag.Name = "lblDrag"
        Me.lblDrag.Size = New System.Drawing.Size(17, 15)
        Me.lblDrag.TabIndex = 15
        Me.lblDrag.Text = "D"
        Me.ToolTip1.SetToolTip(Me.lblDrag, "Cliquer attendre que le bouton soit vert pour glisser le fichier")
        '
        'pgbTransfers
        '
        Me.pgbTransfers.Location = New System.Drawing.Point(193, 265)
        Me.pgbTransfers.Name = "pgbTransfers"
        Me.pgbTransfers.Size = New System.Drawing.Size(224, 19)
        Me.pgbTransfers.TabIndex = 24
        '
        'cmbTaches
        '
        Me.cmbTaches.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbTaches.AutoOrder = False
        Me.cmbTaches.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbTaches.BackColorString = "255,255,255,255"
        Me.cmbTaches.dataColumnName = Nothing
        Me.cmbTaches.DropDownHeight = 150
        Me.cmbTaches.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaches.DropDownWidth = 300
        Me.cmbTaches.DropMeDownOnFocus = False
        Me.cmbTaches.FKIDAsso = CType(0, Long)
        Me.cmbTaches.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbTaches.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmbTaches.ForeColorString = "255,0,0,0,0"
        Me.cmbTaches.FormattingEnabled = True
        Me.cmbTaches.IntegralHeight = False
        Me.cmbTaches.Location = New System.Drawing.Point(15, 255)
        Me.cmbTaches.MyDefaultColors = System.Drawing.Color.Empty
        Me.cmbTaches.Name = "cmbTaches"
        Me.cmbTaches.Read_Only = False
        Me.cmbTaches.Size = New System.Drawing.Size(172, 21)
        Me.cmbTaches.TabIndex = 9
        Me.cmbTaches.TabOnEnter = True
        Me.cmbTaches.TextColorColumn = ""
        '
        'btImportExcel
        '
        Me.btImportExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btImportExcel.BackColor = System.Drawing.SystemColors.Control
        Me.btImportExcel.Enabled = False
        Me.btImportExcel.Location = New System.Drawing.Point(76, 278)
        Me.btImportExcel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btImportExcel.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btImportExcel.Name = "btImportExcel"
        Me.btImportExcel.RelativeControlName = Nothing
        Me.btImportExcel.Size = New System.Drawing.Size(112, 37)
        Me.btImportExcel.TabIndex = 11
        Me.btImportExcel.Text = "Importation doc assureur Excel"
        Me.btImportExcel.UseVisualStyleBackColor = False
        Me.btImportExcel.Visible = False
        '
        'bclbPolice
        '
        Me.bclbPolice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bclbPolice.CheckOnClick = True
        Me.bclbPolice.CheckValues = Nothing
        Me.bclbPolice.ChildDataSource = Nothing
        Me.bclbPolice.ChildDisplayMember = Nothing
        Me.bclbPolice.ChildIDMember = Nothing
        Me.bclbPolice.ChildValueMember = Nothing
        Me.bclbPolice.dataColumnName = Nothing
        Me.bclbPolice.FormattingEnabled = True
        Me.bclbPolice.Location = New System.Drawing.Point(15, 151)
        Me.bclbPolice.Name = "bclbPolice"
        Me.bclbPolice.ParentDataSource = Nothing
        Me.bclbPolice.ParentIDMember = Nothing
        Me.bclbPolice.ParentValueMember = Nothing
        Me.bclbPolice.RelationDataSource = Nothing
        Me.bclbPolice.Size = New System.Drawing.Size(172, 64)
        Me.bclbPolice.TabIndex = 7
        '
        'cbSousDossier
        '
        Me.cbSousDossier.AutoOrder = False
        Me.cbSousDossier.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbSousDossier.BackColorString = "255,255,255,255"
        Me.cbSousDossier.dataColumnName = Nothing
        Me.cbSousDossier.DropDownHeight = 150
        Me.cbSousDossier.DropMeDownOnFocus = False
        Me.cbSousDossier.FKIDAsso = CType(0, Long)
        Me.cbSousDossier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSousDossier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbSousDossier.ForeColorString = "255,0,0,0,0"
        Me.cbSousDossier.FormattingEnabled = True
        Me.cbSousDossier.IntegralHeight = False
        Me.cbSousDossier.Location = New System.Drawing.Point(15, 128)
        Me.cbSousDossier.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbSousDossier.Name = "cbSousDossier"
        Me.cbSousDossier.Read_Only = False
        Me.cbSousDossier.Size = New System.Drawing.Size(172, 21)
        Me.cbSousDossier.TabIndex = 6
        Me.cbSousDossier.TabOnEnter = True
        Me.cbSousDossier.TextColorColumn = ""
        '
        'btTest
        '
        Me.btTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btTest.BackColor = System.Drawing.SystemColors.Control
        Me.btTest.Enabled = False
        Me.btTest.Location = New System.Drawing.Point(15, 282)
        Me.btTest.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btTest.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btTest.Name = "btTest"
        Me.btTest.RelativeControlName = Nothing
        Me.btTest.Size = New System.Drawing.Size(43, 28)
        Me.btTest.TabIndex = 10
        Me.btTest.Text = "Test"
        Me.btTest.UseVisualStyleBackColor = False
        Me.btTest.Visible = False
        '
        'btSearch
        '
        Me.btSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btSearch.Location = New System.Drawing.Point(12, 11)
        Me.btSearch.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSearch.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btSearch.Name = "btSearch"
        Me.btSearch.RelativeControlName = Nothing
        Me.btSearch.Size = New System.Drawing.Size(68, 24)
        Me.btSearch.TabIndex = 0
        Me.btSearch.Text = "Recherche"
        Me.btSearch.UseVisualStyleBackColor = False
        '
        'btnSupport
        '
        Me.btnSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSupport.BackColor = System.Drawing.SystemColors.Control
        Me.btnSupport.Location = New System.Drawing.Point(567, 290)
        Me.btnSupport.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSupport.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btnSupport.Name = "btnSupport"
        Me.btnSupport.RelativeControlName = Nothing
        Me.btnSupport.Size = New System.Drawing.Size(105, 24)
        Me.btnSupport.TabIndex = 22
        Me.btnSupport.Text = "Support"
        Me.btnSupport.UseVisualStyleBackColor = False
        '
        'btRefresh
        '
        Me.btRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btRefresh.BackgroundImage = Global.UtilitaireSansPapier.My.Resources.Resources.FinTransFond1
        Me.btRefresh.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.btRefresh.Enabled = False
        Me.btRefresh.Location = New System.Drawing.Point(166, 52)
        Me.btRefresh.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btRefresh.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btRefresh.Name = "btRefresh"
        Me.btRefresh.RelativeControlName = Nothing
        Me.btRefresh.Size = New System.Drawing.Size(24, 24)
        Me.btRefresh.TabIndex = 3
        Me.btRefresh.UseVisualStyleBackColor = False
        Me.btRefresh.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.Location = New System.Drawing.Point(86, 11)
        Me.btnRefresh.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnRefresh.MyStatus = BelmeRen.e_ControlStatus.Read
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.RelativeControlName = Nothing
        Me.btnRefresh.Size = New System.Drawing.Size(98, 24)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "Rafraîchir client"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'frmTransfertSansPapier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(687, 348)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btRefresh)
        Me.Controls.Add(Me.btnSupport)
        Me.Controls.Add(Me.btTest)
        Me.Controls.Add(Me.cbSousDossier)
        Me.Controls.Add(Me.lblPolice)
        Me.Controls.Add(Me.bclbPolice)
        Me.Controls.Add(Me.btImportExcel)
        Me.Controls.Add(Me.lblDrag)
        Me.Controls.Add(Me.cmbTaches)
        Me.Controls.Add(Me.pgbTransfers)
        Me.Controls.Add(Me.btnSousDossier)
        Me.Controls.Add(Me.rbAlpha)
        Me.Controls.Add(Me.rbDate)
        Me.Controls.Add(Me.btFaireMaintenant)
        Me.Controls.Add(Me.chkPoliceAnnul)
        Me.Controls.Add(Me.btTrfInv)
        Me.Controls.Add(Me.cbSin)
        Me.Controls.Add(Me.lblSin)
        Me.Controls.Add(Me.btOpen)
        Me.Controls.Add(Me.btSearch)
        Me.Controls.Add(Me.lstDoc)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btGo)
        Me.Controls.Add(Me.lstFile)
        Me.Controls.Add(Me.cbFiche)
        Me.Controls.Add(Me.lblFiche)
        Me.Controls.Add(Me.lblInfoAutoParseFolder)
        Me.MinimumSize = New System.Drawing.Size(462, 379)
        Me.Name = "frmTransfertSansPapier"
        Me.Controls.SetChildIndex(Me.lblInfoAutoParseFolder, 0)
        Me.Controls.SetChildIndex(Me.lblFiche, 0)
        Me.Controls.SetChildIndex(Me.cbFiche, 0)
        Me.Controls.SetChildIndex(Me.lstFile, 0)
        Me.Controls.SetChildIndex(Me.btGo, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.lblVersion, 0)
        Me.Controls.SetChildIndex(Me.lstDoc, 0)
        Me.Controls.SetChildIndex(Me.btSearch, 0)
        Me.Controls.SetChildIndex(Me.btOpen, 0)
        Me.Controls.SetChildIndex(Me.lblSin, 0)
        Me.Controls.SetChildIndex(Me.cbSin, 0)
        Me.Controls.SetChildIndex(Me.btTrfInv, 0)
        Me.Controls.SetChildIndex(Me.chkPoliceAnnul, 0)
        Me.Controls.SetChildIndex(Me.btFaireMaintenant, 0)
        Me.Controls.SetChildIndex(Me.rbDate, 0)
        Me.Controls.SetChildIndex(Me.rbAlpha, 0)
        Me.Controls.SetChildIndex(Me.btnSousDossier, 0)
        Me.Controls.SetChildIndex(Me.pgbTransfers, 0)
        Me.Controls.SetChildIndex(Me.cmbTaches, 0)
        Me.Controls.SetChildIndex(Me.lblDrag, 0)
        Me.Controls.SetChildIndex(Me.btImportExcel, 0)
        Me.Controls.SetChildIndex(Me.bclbPolice, 0)
        Me.Controls.SetChildIndex(Me.lblPolice, 0)
        Me.Controls.SetChildIndex(Me.cbSousDossier, 0)
        Me.Controls.SetChildIndex(Me.btTest, 0)
        Me.Controls.SetChildIndex(Me.btnSupport, 0)
        Me.Controls.SetChildIndex(Me.btRefresh, 0)
        Me.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.ctmMenuList.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btClose As BelmeRen.EvrorenButton
    Friend WithEvents btGo As BelmeRen.EvrorenButton
    Friend WithEvents lstFile As BelmeRen.EvrorenListbox
    Friend WithEvents cbFiche As BelmeRen.EvrorenCombobox
    Friend WithEvents lblPolice As BelmeRen.EvrorenLabel
    Friend WithEvents lblFiche As BelmeRen.EvrorenLabel
    Friend WithEvents ctmMenuList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EnleverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVersion As BelmeRen.EvrorenLabel
    Friend WithEvents lstDoc As BelmeRen.EvrorenListbox
    Friend WithEvents btOpen As BelmeRen.EvrorenButton
    Friend WithEvents RenomerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbSin As BelmeRen.EvrorenCombobox
    Friend WithEvents lblSin As BelmeRen.EvrorenLabel
    Friend WithEvents btTrfInv As BelmeRen.EvrorenButton
    Friend WithEvents fdbBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkPoliceAnnul As BelmeRen.EvrorenCheckBox
    Friend WithEvents tmrAutoParseFolder As System.Windows.Forms.Timer
    Friend WithEvents lblInfoAutoParseFolder As System.Windows.Forms.Label
    Friend WithEvents btFaireMaintenant As BelmeRen.EvrorenButton
    Friend WithEvents tmrDecompte As System.Windows.Forms.Timer
    Friend WithEvents rbAlpha As BelmeRen.EvrorenRadioButton
    Friend WithEvents rbDate As BelmeRen.EvrorenRadioButton
    Friend WithEvents btnSousDossier As BelmeRen.EvrorenButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents AjouterDescriptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pgbTransfers As System.Windows.Forms.ProgressBar
    Friend WithEvents cmbTaches As BelmeRen.EvrorenCombobox
    Friend WithEvents lblDrag As BelmeRen.EvrorenLabel
    Friend WithEvents btImportExcel As BelmeRen.EvrorenButton
    Friend WithEvents bclbPolice As BelmeRen.BoundCheckedListBox
    Friend WithEvents cbSousDossier As BelmeRen.EvrorenCombobox
    Friend WithEvents btTest As BelmeRen.EvrorenButton
    Friend WithEvents btSearch As BelmeRen.EvrorenButton
    Friend WithEvents btnSupport As BelmeRen.EvrorenButton
    Friend WithEvents btRefresh As BelmeRen.EvrorenButton
    Friend WithEvents btnRefresh As BelmeRen.EvrorenButton
End Class
