Partial Class frmConfigCreator
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCreator))
        Me.ofdFileBrowser = New System.Windows.Forms.OpenFileDialog()
        Me.fbdBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.dtcConfigs = New BelmeRen.EvrorenTabControl()
        Me.tpVELVOVO = New System.Windows.Forms.TabPage()
        Me.gbApplicationCourriel = New System.Windows.Forms.GroupBox()
        Me.btnCourriel = New BelmeRen.EvrorenButton()
        Me.txtCourriel = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel5 = New BelmeRen.EvrorenLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnTraitementDeTexte = New BelmeRen.EvrorenButton()
        Me.txtTraitementDeTexte = New BelmeRen.EvrorenTextbox()
        Me.lblTraitementDeTexte = New BelmeRen.EvrorenLabel()
        Me.lblVersion = New BelmeRen.EvrorenLabel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnEntrepotScan = New BelmeRen.EvrorenButton()
        Me.txtEntrepotScan = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel15 = New BelmeRen.EvrorenLabel()
        Me.btVELVOVOAnnuler = New BelmeRen.EvrorenButton()
        Me.btVELVOVOOk = New BelmeRen.EvrorenButton()
        Me.gbPW = New System.Windows.Forms.GroupBox()
        Me.btPWExe = New BelmeRen.EvrorenButton()
        Me.txtPWExe = New BelmeRen.EvrorenTextbox()
        Me.lblPWExe = New BelmeRen.EvrorenLabel()
        Me.gbCQ = New System.Windows.Forms.GroupBox()
        Me.btCQMain = New BelmeRen.EvrorenButton()
        Me.txtCQMain = New BelmeRen.EvrorenTextbox()
        Me.lblCQMain = New BelmeRen.EvrorenLabel()
        Me.btCQPath = New BelmeRen.EvrorenButton()
        Me.btCQexe = New BelmeRen.EvrorenButton()
        Me.txtCQPath = New BelmeRen.EvrorenTextbox()
        Me.lblCQPath = New BelmeRen.EvrorenLabel()
        Me.txtCQExe = New BelmeRen.EvrorenTextbox()
        Me.lblCQExe = New BelmeRen.EvrorenLabel()
        Me.gbInfoBD = New System.Windows.Forms.GroupBox()
        Me.lblRunOnClientMachine = New BelmeRen.EvrorenLabel()
        Me.chkRunOnClientMachine = New BelmeRen.EvrorenCheckBox()
        Me.txtBDName = New BelmeRen.EvrorenTextbox()
        Me.lblBDName = New BelmeRen.EvrorenLabel()
        Me.txtBDUserPass = New BelmeRen.EvrorenTextbox()
        Me.lblDBUserPass = New BelmeRen.EvrorenLabel()
        Me.txtBDUserName = New BelmeRen.EvrorenTextbox()
        Me.lblDBUserName = New BelmeRen.EvrorenLabel()
        Me.txtBDIP = New BelmeRen.EvrorenTextbox()
        Me.lblBDIP = New BelmeRen.EvrorenLabel()
        Me.tpLite = New System.Windows.Forms.TabPage()
        Me.btLiteAnnuler = New BelmeRen.EvrorenButton()
        Me.btLiteOk = New BelmeRen.EvrorenButton()
        Me.gbInfoLiteBD = New System.Windows.Forms.GroupBox()
        Me.txtLiteBDName = New BelmeRen.EvrorenTextbox()
        Me.lblLiteBDName = New BelmeRen.EvrorenLabel()
        Me.txtLiteBDPass = New BelmeRen.EvrorenTextbox()
        Me.lblLiteBDUserPass = New BelmeRen.EvrorenLabel()
        Me.txtLiteBDUser = New BelmeRen.EvrorenTextbox()
        Me.lblLiteBDUser = New BelmeRen.EvrorenLabel()
        Me.txtLiteIP = New BelmeRen.EvrorenTextbox()
        Me.lblLiteIP = New BelmeRen.EvrorenLabel()
        Me.tpUpdate = New System.Windows.Forms.TabPage()
        Me.btUpdateAnnuler = New BelmeRen.EvrorenButton()
        Me.btUpdateOk = New BelmeRen.EvrorenButton()
        Me.gbUpdatePath = New System.Windows.Forms.GroupBox()
        Me.btVelvovoLocation = New BelmeRen.EvrorenButton()
        Me.txtVelvovoLocation = New BelmeRen.EvrorenTextbox()
        Me.lblUpdatePath = New BelmeRen.EvrorenLabel()
        Me.gbInfoUpdateBD = New System.Windows.Forms.GroupBox()
        Me.txtUpdateBDName = New BelmeRen.EvrorenTextbox()
        Me.lblUpdateBDName = New BelmeRen.EvrorenLabel()
        Me.txtUpdateUserPass = New BelmeRen.EvrorenTextbox()
        Me.lblUpdateUserPass = New BelmeRen.EvrorenLabel()
        Me.txtUpdateUser = New BelmeRen.EvrorenTextbox()
        Me.lblUpdateUser = New BelmeRen.EvrorenLabel()
        Me.txtUpdateIP = New BelmeRen.EvrorenTextbox()
        Me.lblUpdateIP = New BelmeRen.EvrorenLabel()
        Me.tpRepository = New System.Windows.Forms.TabPage()
        Me.gbSSH = New System.Windows.Forms.GroupBox()
        Me.txtSSHPort = New BelmeRen.EvrorenTextbox()
        Me.lblPort = New BelmeRen.EvrorenLabel()
        Me.txtSSHForwardPort = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel10 = New BelmeRen.EvrorenLabel()
        Me.txtSSHForwardIP = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel9 = New BelmeRen.EvrorenLabel()
        Me.txtSSHUserPass = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel6 = New BelmeRen.EvrorenLabel()
        Me.txtSSHUserName = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel7 = New BelmeRen.EvrorenLabel()
        Me.txtSSHIP = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel8 = New BelmeRen.EvrorenLabel()
        Me.gbRepSQL = New System.Windows.Forms.GroupBox()
        Me.txtSQLBDName = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel1 = New BelmeRen.EvrorenLabel()
        Me.txtSQLUserPass = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel2 = New BelmeRen.EvrorenLabel()
        Me.txtSQLUser = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel3 = New BelmeRen.EvrorenLabel()
        Me.txtSQLIP = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel4 = New BelmeRen.EvrorenLabel()
        Me.tpUpdaterGen = New System.Windows.Forms.TabPage()
        Me.gbProgLocation = New System.Windows.Forms.GroupBox()
        Me.btZipLocation = New BelmeRen.EvrorenButton()
        Me.txtZipLocation = New BelmeRen.EvrorenTextbox()
        Me.btFileLocation = New BelmeRen.EvrorenButton()
        Me.DeltekLabel17 = New BelmeRen.EvrorenLabel()
        Me.txtFichierLocation = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel18 = New BelmeRen.EvrorenLabel()
        Me.gbUpdaterGen = New System.Windows.Forms.GroupBox()
        Me.txtUpdateGenBDName = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel11 = New BelmeRen.EvrorenLabel()
        Me.txtUpdateGenUserPass = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel12 = New BelmeRen.EvrorenLabel()
        Me.txtUpdateGenUserName = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel13 = New BelmeRen.EvrorenLabel()
        Me.txtUpdateGenIP = New BelmeRen.EvrorenTextbox()
        Me.DeltekLabel14 = New BelmeRen.EvrorenLabel()
        Me.dtcConfigs.SuspendLayout()
        Me.tpVELVOVO.SuspendLayout()
        Me.gbApplicationCourriel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbPW.SuspendLayout()
        Me.gbCQ.SuspendLayout()
        Me.gbInfoBD.SuspendLayout()
        Me.tpLite.SuspendLayout()
        Me.gbInfoLiteBD.SuspendLayout()
        Me.tpUpdate.SuspendLayout()
        Me.gbUpdatePath.SuspendLayout()
        Me.gbInfoUpdateBD.SuspendLayout()
        Me.tpRepository.SuspendLayout()
        Me.gbSSH.SuspendLayout()
        Me.gbRepSQL.SuspendLayout()
        Me.tpUpdaterGen.SuspendLayout()
        Me.gbProgLocation.SuspendLayout()
        Me.gbUpdaterGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'ofdFileBrowser
        '
        '
        'fbdBrowser
        '
        '
        'dtcConfigs
        '
        Me.dtcConfigs.Controls.Add(Me.tpVELVOVO)
        Me.dtcConfigs.Controls.Add(Me.tpLite)
        Me.dtcConfigs.Controls.Add(Me.tpUpdate)
        Me.dtcConfigs.Controls.Add(Me.tpRepository)
        Me.dtcConfigs.Controls.Add(Me.tpUpdaterGen)
        Me.dtcConfigs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dtcConfigs.ItemSize = New System.Drawing.Size(0, 15)
        Me.dtcConfigs.Location = New System.Drawing.Point(0, 0)
        Me.dtcConfigs.Name = "dtcConfigs"
        Me.dtcConfigs.Padding = New System.Drawing.Point(9, 0)
        Me.dtcConfigs.SelectedIndex = 0
        Me.dtcConfigs.Size = New System.Drawing.Size(582, 526)
        Me.dtcConfigs.TabIndex = 0
        '
        'tpVELVOVO
        '
        Me.tpVELVOVO.BackColor = System.Drawing.Color.Transparent
        Me.tpVELVOVO.Controls.Add(Me.gbApplicationCourriel)
        Me.tpVELVOVO.Controls.Add(Me.GroupBox1)
        Me.tpVELVOVO.Controls.Add(Me.lblVersion)
        Me.tpVELVOVO.Controls.Add(Me.GroupBox3)
        Me.tpVELVOVO.Controls.Add(Me.btVELVOVOAnnuler)
        Me.tpVELVOVO.Controls.Add(Me.btVELVOVOOk)
        Me.tpVELVOVO.Controls.Add(Me.gbPW)
        Me.tpVELVOVO.Controls.Add(Me.gbCQ)
        Me.tpVELVOVO.Controls.Add(Me.gbInfoBD)
        Me.tpVELVOVO.Location = New System.Drawing.Point(4, 19)
        Me.tpVELVOVO.Name = "tpVELVOVO"
        Me.tpVELVOVO.Padding = New System.Windows.Forms.Padding(3)
        Me.tpVELVOVO.Size = New System.Drawing.Size(574, 503)
        Me.tpVELVOVO.TabIndex = 0
        Me.tpVELVOVO.Text = "VELVOVO *  "
        '
        'gbApplicationCourriel
        '
        Me.gbApplicationCourriel.Controls.Add(Me.btnCourriel)
        Me.gbApplicationCourriel.Controls.Add(Me.txtCourriel)
        Me.gbApplicationCourriel.Controls.Add(Me.DeltekLabel5)
        Me.gbApplicationCourriel.Location = New System.Drawing.Point(8, 412)
        Me.gbApplicationCourriel.Name = "gbApplicationCourriel"
        Me.gbApplicationCourriel.Size = New System.Drawing.Size(557, 45)
        Me.gbApplicationCourriel.TabIndex = 11
        Me.gbApplicationCourriel.TabStop = False
        Me.gbApplicationCourriel.Text = "Application de courriel"
        '
        'btnCourriel
        '
        Me.btnCourriel.Location = New System.Drawing.Point(521, 15)
        Me.btnCourriel.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnCourriel.Name = "btnCourriel"
        Me.btnCourriel.RelativeControlName = ""
        Me.btnCourriel.Size = New System.Drawing.Size(30, 19)
        Me.btnCourriel.TabIndex = 1
        Me.btnCourriel.Text = "..."
        Me.btnCourriel.UseVisualStyleBackColor = True
        '
        'txtCourriel
        '
        Me.txtCourriel.BackColor = System.Drawing.SystemColors.Window
        Me.txtCourriel.BackColorString = "255,255,255,255"
        Me.txtCourriel.ChangeBackColorOnFocus = True
        Me.txtCourriel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCourriel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCourriel.ForeColorString = "255,0,0,0,0"
        Me.txtCourriel.Location = New System.Drawing.Point(204, 16)
        Me.txtCourriel.Name = "txtCourriel"
        Me.txtCourriel.SelectAllOnFocus = True
        Me.txtCourriel.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtCourriel.Size = New System.Drawing.Size(313, 20)
        Me.txtCourriel.TabIndex = 0
        Me.txtCourriel.TabOnEnter = True
        '
        'DeltekLabel5
        '
        Me.DeltekLabel5.AutoAddMeInTraduction = True
        Me.DeltekLabel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel5.BackColorString = "255,240,240,240"
        Me.DeltekLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel5.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel5.Location = New System.Drawing.Point(6, 20)
        Me.DeltekLabel5.Name = "DeltekLabel5"
        Me.DeltekLabel5.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel5.TabIndex = 0
        Me.DeltekLabel5.Text = "Emplacement application courriel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnTraitementDeTexte)
        Me.GroupBox1.Controls.Add(Me.txtTraitementDeTexte)
        Me.GroupBox1.Controls.Add(Me.lblTraitementDeTexte)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 361)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(557, 45)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Traitement de texte"
        '
        'btnTraitementDeTexte
        '
        Me.btnTraitementDeTexte.Location = New System.Drawing.Point(521, 15)
        Me.btnTraitementDeTexte.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnTraitementDeTexte.Name = "btnTraitementDeTexte"
        Me.btnTraitementDeTexte.RelativeControlName = ""
        Me.btnTraitementDeTexte.Size = New System.Drawing.Size(30, 19)
        Me.btnTraitementDeTexte.TabIndex = 1
        Me.btnTraitementDeTexte.Text = "..."
        Me.btnTraitementDeTexte.UseVisualStyleBackColor = True
        '
        'txtTraitementDeTexte
        '
        Me.txtTraitementDeTexte.BackColor = System.Drawing.SystemColors.Window
        Me.txtTraitementDeTexte.BackColorString = "255,255,255,255"
        Me.txtTraitementDeTexte.ChangeBackColorOnFocus = True
        Me.txtTraitementDeTexte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTraitementDeTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTraitementDeTexte.ForeColorString = "255,0,0,0,0"
        Me.txtTraitementDeTexte.Location = New System.Drawing.Point(204, 16)
        Me.txtTraitementDeTexte.Name = "txtTraitementDeTexte"
        Me.txtTraitementDeTexte.SelectAllOnFocus = True
        Me.txtTraitementDeTexte.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtTraitementDeTexte.Size = New System.Drawing.Size(313, 20)
        Me.txtTraitementDeTexte.TabIndex = 0
        Me.txtTraitementDeTexte.TabOnEnter = True
        '
        'lblTraitementDeTexte
        '
        Me.lblTraitementDeTexte.AutoAddMeInTraduction = True
        Me.lblTraitementDeTexte.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblTraitementDeTexte.BackColorString = "255,240,240,240"
        Me.lblTraitementDeTexte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTraitementDeTexte.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTraitementDeTexte.ForeColorString = "255,0,0,0,0"
        Me.lblTraitementDeTexte.Location = New System.Drawing.Point(6, 20)
        Me.lblTraitementDeTexte.Name = "lblTraitementDeTexte"
        Me.lblTraitementDeTexte.Size = New System.Drawing.Size(192, 14)
        Me.lblTraitementDeTexte.TabIndex = 0
        Me.lblTraitementDeTexte.Text = "Emplacement traitement de texte"
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.AutoAddMeInTraduction = True
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblVersion.BackColorString = "0,255,255,255"
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblVersion.ForeColorString = "255,0,0,0,0"
        Me.lblVersion.Location = New System.Drawing.Point(14, 485)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(28, 13)
        Me.lblVersion.TabIndex = 12
        Me.lblVersion.Text = "v2.2"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnEntrepotScan)
        Me.GroupBox3.Controls.Add(Me.txtEntrepotScan)
        Me.GroupBox3.Controls.Add(Me.DeltekLabel15)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 310)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(557, 45)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Entrepot des scan"
        '
        'btnEntrepotScan
        '
        Me.btnEntrepotScan.Location = New System.Drawing.Point(521, 15)
        Me.btnEntrepotScan.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnEntrepotScan.Name = "btnEntrepotScan"
        Me.btnEntrepotScan.RelativeControlName = ""
        Me.btnEntrepotScan.Size = New System.Drawing.Size(30, 19)
        Me.btnEntrepotScan.TabIndex = 1
        Me.btnEntrepotScan.Text = "..."
        Me.btnEntrepotScan.UseVisualStyleBackColor = True
        '
        'txtEntrepotScan
        '
        Me.txtEntrepotScan.BackColor = System.Drawing.SystemColors.Window
        Me.txtEntrepotScan.BackColorString = "255,255,255,255"
        Me.txtEntrepotScan.ChangeBackColorOnFocus = True
        Me.txtEntrepotScan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtEntrepotScan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtEntrepotScan.ForeColorString = "255,0,0,0,0"
        Me.txtEntrepotScan.Location = New System.Drawing.Point(204, 16)
        Me.txtEntrepotScan.Name = "txtEntrepotScan"
        Me.txtEntrepotScan.SelectAllOnFocus = True
        Me.txtEntrepotScan.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtEntrepotScan.Size = New System.Drawing.Size(313, 20)
        Me.txtEntrepotScan.TabIndex = 0
        Me.txtEntrepotScan.TabOnEnter = True
        '
        'DeltekLabel15
        '
        Me.DeltekLabel15.AutoAddMeInTraduction = True
        Me.DeltekLabel15.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel15.BackColorString = "255,240,240,240"
        Me.DeltekLabel15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel15.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel15.Location = New System.Drawing.Point(6, 20)
        Me.DeltekLabel15.Name = "DeltekLabel15"
        Me.DeltekLabel15.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel15.TabIndex = 0
        Me.DeltekLabel15.Text = "Location de l'entrepot"
        '
        'btVELVOVOAnnuler
        '
        Me.btVELVOVOAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btVELVOVOAnnuler.Location = New System.Drawing.Point(485, 472)
        Me.btVELVOVOAnnuler.MyDefaultColors = System.Drawing.Color.Empty
        Me.btVELVOVOAnnuler.Name = "btVELVOVOAnnuler"
        Me.btVELVOVOAnnuler.RelativeControlName = ""
        Me.btVELVOVOAnnuler.Size = New System.Drawing.Size(74, 23)
        Me.btVELVOVOAnnuler.TabIndex = 11
        Me.btVELVOVOAnnuler.Text = "Annuler"
        Me.btVELVOVOAnnuler.UseVisualStyleBackColor = True
        '
        'btVELVOVOOk
        '
        Me.btVELVOVOOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btVELVOVOOk.Enabled = False
        Me.btVELVOVOOk.Location = New System.Drawing.Point(405, 472)
        Me.btVELVOVOOk.MyDefaultColors = System.Drawing.Color.Empty
        Me.btVELVOVOOk.Name = "btVELVOVOOk"
        Me.btVELVOVOOk.RelativeControlName = ""
        Me.btVELVOVOOk.Size = New System.Drawing.Size(74, 23)
        Me.btVELVOVOOk.TabIndex = 10
        Me.btVELVOVOOk.Text = "Ok"
        Me.btVELVOVOOk.UseVisualStyleBackColor = True
        '
        'gbPW
        '
        Me.gbPW.Controls.Add(Me.btPWExe)
        Me.gbPW.Controls.Add(Me.txtPWExe)
        Me.gbPW.Controls.Add(Me.lblPWExe)
        Me.gbPW.Location = New System.Drawing.Point(8, 257)
        Me.gbPW.Name = "gbPW"
        Me.gbPW.Size = New System.Drawing.Size(557, 47)
        Me.gbPW.TabIndex = 8
        Me.gbPW.TabStop = False
        Me.gbPW.Text = "Information Policy Works"
        '
        'btPWExe
        '
        Me.btPWExe.Location = New System.Drawing.Point(521, 16)
        Me.btPWExe.MyDefaultColors = System.Drawing.Color.Empty
        Me.btPWExe.Name = "btPWExe"
        Me.btPWExe.RelativeControlName = ""
        Me.btPWExe.Size = New System.Drawing.Size(30, 19)
        Me.btPWExe.TabIndex = 1
        Me.btPWExe.Text = "..."
        Me.btPWExe.UseVisualStyleBackColor = True
        '
        'txtPWExe
        '
        Me.txtPWExe.BackColor = System.Drawing.SystemColors.Window
        Me.txtPWExe.BackColorString = "255,255,255,255"
        Me.txtPWExe.ChangeBackColorOnFocus = True
        Me.txtPWExe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPWExe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPWExe.ForeColorString = "255,0,0,0,0"
        Me.txtPWExe.Location = New System.Drawing.Point(204, 17)
        Me.txtPWExe.Name = "txtPWExe"
        Me.txtPWExe.SelectAllOnFocus = True
        Me.txtPWExe.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPWExe.Size = New System.Drawing.Size(313, 20)
        Me.txtPWExe.TabIndex = 0
        Me.txtPWExe.TabOnEnter = True
        '
        'lblPWExe
        '
        Me.lblPWExe.AutoAddMeInTraduction = True
        Me.lblPWExe.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblPWExe.BackColorString = "255,240,240,240"
        Me.lblPWExe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPWExe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPWExe.ForeColorString = "255,0,0,0,0"
        Me.lblPWExe.Location = New System.Drawing.Point(6, 21)
        Me.lblPWExe.Name = "lblPWExe"
        Me.lblPWExe.Size = New System.Drawing.Size(192, 14)
        Me.lblPWExe.TabIndex = 0
        Me.lblPWExe.Text = "Location de l'application"
        '
        'gbCQ
        '
        Me.gbCQ.Controls.Add(Me.btCQMain)
        Me.gbCQ.Controls.Add(Me.txtCQMain)
        Me.gbCQ.Controls.Add(Me.lblCQMain)
        Me.gbCQ.Controls.Add(Me.btCQPath)
        Me.gbCQ.Controls.Add(Me.btCQexe)
        Me.gbCQ.Controls.Add(Me.txtCQPath)
        Me.gbCQ.Controls.Add(Me.lblCQPath)
        Me.gbCQ.Controls.Add(Me.txtCQExe)
        Me.gbCQ.Controls.Add(Me.lblCQExe)
        Me.gbCQ.Location = New System.Drawing.Point(8, 160)
        Me.gbCQ.Name = "gbCQ"
        Me.gbCQ.Size = New System.Drawing.Size(557, 91)
        Me.gbCQ.TabIndex = 7
        Me.gbCQ.TabStop = False
        Me.gbCQ.Text = "Information Compu-Quote"
        '
        'btCQMain
        '
        Me.btCQMain.Location = New System.Drawing.Point(521, 72)
        Me.btCQMain.MyDefaultColors = System.Drawing.Color.Empty
        Me.btCQMain.Name = "btCQMain"
        Me.btCQMain.RelativeControlName = ""
        Me.btCQMain.Size = New System.Drawing.Size(30, 20)
        Me.btCQMain.TabIndex = 6
        Me.btCQMain.Text = "..."
        Me.btCQMain.UseVisualStyleBackColor = True
        '
        'txtCQMain
        '
        Me.txtCQMain.BackColor = System.Drawing.SystemColors.Window
        Me.txtCQMain.BackColorString = "255,255,255,255"
        Me.txtCQMain.ChangeBackColorOnFocus = True
        Me.txtCQMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCQMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCQMain.ForeColorString = "255,0,0,0,0"
        Me.txtCQMain.Location = New System.Drawing.Point(204, 72)
        Me.txtCQMain.Name = "txtCQMain"
        Me.txtCQMain.SelectAllOnFocus = True
        Me.txtCQMain.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtCQMain.Size = New System.Drawing.Size(313, 20)
        Me.txtCQMain.TabIndex = 5
        Me.txtCQMain.TabOnEnter = True
        '
        'lblCQMain
        '
        Me.lblCQMain.AutoAddMeInTraduction = True
        Me.lblCQMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblCQMain.BackColorString = "255,240,240,240"
        Me.lblCQMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblCQMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCQMain.ForeColorString = "255,0,0,0,0"
        Me.lblCQMain.Location = New System.Drawing.Point(6, 72)
        Me.lblCQMain.Name = "lblCQMain"
        Me.lblCQMain.Size = New System.Drawing.Size(192, 14)
        Me.lblCQMain.TabIndex = 4
        Me.lblCQMain.Text = "Location de l'application (CQ.exe)"
        '
        'btCQPath
        '
        Me.btCQPath.Location = New System.Drawing.Point(521, 46)
        Me.btCQPath.MyDefaultColors = System.Drawing.Color.Empty
        Me.btCQPath.Name = "btCQPath"
        Me.btCQPath.RelativeControlName = ""
        Me.btCQPath.Size = New System.Drawing.Size(30, 19)
        Me.btCQPath.TabIndex = 3
        Me.btCQPath.Text = "..."
        Me.btCQPath.UseVisualStyleBackColor = True
        '
        'btCQexe
        '
        Me.btCQexe.Location = New System.Drawing.Point(521, 20)
        Me.btCQexe.MyDefaultColors = System.Drawing.Color.Empty
        Me.btCQexe.Name = "btCQexe"
        Me.btCQexe.RelativeControlName = ""
        Me.btCQexe.Size = New System.Drawing.Size(30, 20)
        Me.btCQexe.TabIndex = 1
        Me.btCQexe.Text = "..."
        Me.btCQexe.UseVisualStyleBackColor = True
        '
        'txtCQPath
        '
        Me.txtCQPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtCQPath.BackColorString = "255,255,255,255"
        Me.txtCQPath.ChangeBackColorOnFocus = True
        Me.txtCQPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCQPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCQPath.ForeColorString = "255,0,0,0,0"
        Me.txtCQPath.Location = New System.Drawing.Point(204, 46)
        Me.txtCQPath.Name = "txtCQPath"
        Me.txtCQPath.SelectAllOnFocus = True
        Me.txtCQPath.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtCQPath.Size = New System.Drawing.Size(313, 20)
        Me.txtCQPath.TabIndex = 2
        Me.txtCQPath.TabOnEnter = True
        '
        'lblCQPath
        '
        Me.lblCQPath.AutoAddMeInTraduction = True
        Me.lblCQPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblCQPath.BackColorString = "255,240,240,240"
        Me.lblCQPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblCQPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCQPath.ForeColorString = "255,0,0,0,0"
        Me.lblCQPath.Location = New System.Drawing.Point(6, 46)
        Me.lblCQPath.Name = "lblCQPath"
        Me.lblCQPath.Size = New System.Drawing.Size(192, 14)
        Me.lblCQPath.TabIndex = 2
        Me.lblCQPath.Text = "Location des fichiers temporaires"
        '
        'txtCQExe
        '
        Me.txtCQExe.BackColor = System.Drawing.SystemColors.Window
        Me.txtCQExe.BackColorString = "255,255,255,255"
        Me.txtCQExe.ChangeBackColorOnFocus = True
        Me.txtCQExe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCQExe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCQExe.ForeColorString = "255,0,0,0,0"
        Me.txtCQExe.Location = New System.Drawing.Point(204, 20)
        Me.txtCQExe.Name = "txtCQExe"
        Me.txtCQExe.SelectAllOnFocus = True
        Me.txtCQExe.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtCQExe.Size = New System.Drawing.Size(313, 20)
        Me.txtCQExe.TabIndex = 0
        Me.txtCQExe.TabOnEnter = True
        '
        'lblCQExe
        '
        Me.lblCQExe.AutoAddMeInTraduction = True
        Me.lblCQExe.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblCQExe.BackColorString = "255,240,240,240"
        Me.lblCQExe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblCQExe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCQExe.ForeColorString = "255,0,0,0,0"
        Me.lblCQExe.Location = New System.Drawing.Point(6, 20)
        Me.lblCQExe.Name = "lblCQExe"
        Me.lblCQExe.Size = New System.Drawing.Size(192, 14)
        Me.lblCQExe.TabIndex = 0
        Me.lblCQExe.Text = "Location de l'application d'intégration"
        '
        'gbInfoBD
        '
        Me.gbInfoBD.Controls.Add(Me.lblRunOnClientMachine)
        Me.gbInfoBD.Controls.Add(Me.chkRunOnClientMachine)
        Me.gbInfoBD.Controls.Add(Me.txtBDName)
        Me.gbInfoBD.Controls.Add(Me.lblBDName)
        Me.gbInfoBD.Controls.Add(Me.txtBDUserPass)
        Me.gbInfoBD.Controls.Add(Me.lblDBUserPass)
        Me.gbInfoBD.Controls.Add(Me.txtBDUserName)
        Me.gbInfoBD.Controls.Add(Me.lblDBUserName)
        Me.gbInfoBD.Controls.Add(Me.txtBDIP)
        Me.gbInfoBD.Controls.Add(Me.lblBDIP)
        Me.gbInfoBD.Location = New System.Drawing.Point(8, 6)
        Me.gbInfoBD.Name = "gbInfoBD"
        Me.gbInfoBD.Size = New System.Drawing.Size(557, 148)
        Me.gbInfoBD.TabIndex = 6
        Me.gbInfoBD.TabStop = False
        Me.gbInfoBD.Text = "Information de la base de donnée"
        '
        'lblRunOnClientMachine
        '
        Me.lblRunOnClientMachine.AutoAddMeInTraduction = True
        Me.lblRunOnClientMachine.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblRunOnClientMachine.BackColorString = "255,240,240,240"
        Me.lblRunOnClientMachine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblRunOnClientMachine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblRunOnClientMachine.ForeColorString = "255,0,0,0,0"
        Me.lblRunOnClientMachine.Location = New System.Drawing.Point(6, 125)
        Me.lblRunOnClientMachine.Name = "lblRunOnClientMachine"
        Me.lblRunOnClientMachine.Size = New System.Drawing.Size(192, 14)
        Me.lblRunOnClientMachine.TabIndex = 8
        Me.lblRunOnClientMachine.Text = "Installé sur l'ordinateur du client"
        '
        'chkRunOnClientMachine
        '
        Me.chkRunOnClientMachine.AutoSize = True
        Me.chkRunOnClientMachine.Location = New System.Drawing.Point(204, 125)
        Me.chkRunOnClientMachine.Name = "chkRunOnClientMachine"
        Me.chkRunOnClientMachine.NumValue = CType(0, Short)
        Me.chkRunOnClientMachine.Size = New System.Drawing.Size(15, 14)
        Me.chkRunOnClientMachine.StringValue = "0"
        Me.chkRunOnClientMachine.TabIndex = 7
        Me.chkRunOnClientMachine.UseVisualStyleBackColor = True
        '
        'txtBDName
        '
        Me.txtBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtBDName.BackColorString = "255,255,255,255"
        Me.txtBDName.ChangeBackColorOnFocus = True
        Me.txtBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBDName.ForeColorString = "255,0,0,0,0"
        Me.txtBDName.Location = New System.Drawing.Point(204, 99)
        Me.txtBDName.Name = "txtBDName"
        Me.txtBDName.SelectAllOnFocus = True
        Me.txtBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBDName.Size = New System.Drawing.Size(347, 20)
        Me.txtBDName.TabIndex = 3
        Me.txtBDName.TabOnEnter = True
        '
        'lblBDName
        '
        Me.lblBDName.AutoAddMeInTraduction = True
        Me.lblBDName.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBDName.BackColorString = "255,240,240,240"
        Me.lblBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBDName.ForeColorString = "255,0,0,0,0"
        Me.lblBDName.Location = New System.Drawing.Point(6, 99)
        Me.lblBDName.Name = "lblBDName"
        Me.lblBDName.Size = New System.Drawing.Size(192, 14)
        Me.lblBDName.TabIndex = 6
        Me.lblBDName.Text = "Nom de la BD *"
        '
        'txtBDUserPass
        '
        Me.txtBDUserPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtBDUserPass.BackColorString = "255,255,255,255"
        Me.txtBDUserPass.ChangeBackColorOnFocus = True
        Me.txtBDUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBDUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBDUserPass.ForeColorString = "255,0,0,0,0"
        Me.txtBDUserPass.Location = New System.Drawing.Point(204, 73)
        Me.txtBDUserPass.Name = "txtBDUserPass"
        Me.txtBDUserPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBDUserPass.SelectAllOnFocus = True
        Me.txtBDUserPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBDUserPass.Size = New System.Drawing.Size(347, 20)
        Me.txtBDUserPass.TabIndex = 2
        Me.txtBDUserPass.TabOnEnter = True
        '
        'lblDBUserPass
        '
        Me.lblDBUserPass.AutoAddMeInTraduction = True
        Me.lblDBUserPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblDBUserPass.BackColorString = "255,240,240,240"
        Me.lblDBUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDBUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDBUserPass.ForeColorString = "255,0,0,0,0"
        Me.lblDBUserPass.Location = New System.Drawing.Point(6, 73)
        Me.lblDBUserPass.Name = "lblDBUserPass"
        Me.lblDBUserPass.Size = New System.Drawing.Size(192, 14)
        Me.lblDBUserPass.TabIndex = 4
        Me.lblDBUserPass.Text = "Mot de passe de l'utilisateur de la BD *"
        '
        'txtBDUserName
        '
        Me.txtBDUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtBDUserName.BackColorString = "255,255,255,255"
        Me.txtBDUserName.ChangeBackColorOnFocus = True
        Me.txtBDUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBDUserName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBDUserName.ForeColorString = "255,0,0,0,0"
        Me.txtBDUserName.Location = New System.Drawing.Point(204, 47)
        Me.txtBDUserName.Name = "txtBDUserName"
        Me.txtBDUserName.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBDUserName.SelectAllOnFocus = True
        Me.txtBDUserName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBDUserName.Size = New System.Drawing.Size(347, 20)
        Me.txtBDUserName.TabIndex = 1
        Me.txtBDUserName.TabOnEnter = True
        '
        'lblDBUserName
        '
        Me.lblDBUserName.AutoAddMeInTraduction = True
        Me.lblDBUserName.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblDBUserName.BackColorString = "255,240,240,240"
        Me.lblDBUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDBUserName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDBUserName.ForeColorString = "255,0,0,0,0"
        Me.lblDBUserName.Location = New System.Drawing.Point(6, 47)
        Me.lblDBUserName.Name = "lblDBUserName"
        Me.lblDBUserName.Size = New System.Drawing.Size(192, 14)
        Me.lblDBUserName.TabIndex = 2
        Me.lblDBUserName.Text = "Nom Utilisateur de la BD *"
        '
        'txtBDIP
        '
        Me.txtBDIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtBDIP.BackColorString = "255,255,255,255"
        Me.txtBDIP.ChangeBackColorOnFocus = True
        Me.txtBDIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtBDIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtBDIP.ForeColorString = "255,0,0,0,0"
        Me.txtBDIP.Location = New System.Drawing.Point(204, 21)
        Me.txtBDIP.Name = "txtBDIP"
        Me.txtBDIP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtBDIP.SelectAllOnFocus = True
        Me.txtBDIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtBDIP.Size = New System.Drawing.Size(347, 20)
        Me.txtBDIP.TabIndex = 0
        Me.txtBDIP.TabOnEnter = True
        '
        'lblBDIP
        '
        Me.lblBDIP.AutoAddMeInTraduction = True
        Me.lblBDIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblBDIP.BackColorString = "255,240,240,240"
        Me.lblBDIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblBDIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblBDIP.ForeColorString = "255,0,0,0,0"
        Me.lblBDIP.Location = New System.Drawing.Point(6, 21)
        Me.lblBDIP.Name = "lblBDIP"
        Me.lblBDIP.Size = New System.Drawing.Size(192, 14)
        Me.lblBDIP.TabIndex = 0
        Me.lblBDIP.Text = "Address IP *"
        '
        'tpLite
        '
        Me.tpLite.CausesValidation = False
        Me.tpLite.Controls.Add(Me.btLiteAnnuler)
        Me.tpLite.Controls.Add(Me.btLiteOk)
        Me.tpLite.Controls.Add(Me.gbInfoLiteBD)
        Me.tpLite.Location = New System.Drawing.Point(4, 19)
        Me.tpLite.Name = "tpLite"
        Me.tpLite.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLite.Size = New System.Drawing.Size(574, 503)
        Me.tpLite.TabIndex = 1
        Me.tpLite.Text = "VELVOVOLite  "
        Me.tpLite.UseVisualStyleBackColor = True
        '
        'btLiteAnnuler
        '
        Me.btLiteAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLiteAnnuler.Location = New System.Drawing.Point(492, 283)
        Me.btLiteAnnuler.MyDefaultColors = System.Drawing.Color.Empty
        Me.btLiteAnnuler.Name = "btLiteAnnuler"
        Me.btLiteAnnuler.RelativeControlName = ""
        Me.btLiteAnnuler.Size = New System.Drawing.Size(74, 23)
        Me.btLiteAnnuler.TabIndex = 9
        Me.btLiteAnnuler.Text = "Annuler"
        Me.btLiteAnnuler.UseVisualStyleBackColor = True
        '
        'btLiteOk
        '
        Me.btLiteOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLiteOk.Enabled = False
        Me.btLiteOk.Location = New System.Drawing.Point(412, 283)
        Me.btLiteOk.MyDefaultColors = System.Drawing.Color.Empty
        Me.btLiteOk.Name = "btLiteOk"
        Me.btLiteOk.RelativeControlName = ""
        Me.btLiteOk.Size = New System.Drawing.Size(74, 23)
        Me.btLiteOk.TabIndex = 8
        Me.btLiteOk.Text = "Ok"
        Me.btLiteOk.UseVisualStyleBackColor = True
        '
        'gbInfoLiteBD
        '
        Me.gbInfoLiteBD.Controls.Add(Me.txtLiteBDName)
        Me.gbInfoLiteBD.Controls.Add(Me.lblLiteBDName)
        Me.gbInfoLiteBD.Controls.Add(Me.txtLiteBDPass)
        Me.gbInfoLiteBD.Controls.Add(Me.lblLiteBDUserPass)
        Me.gbInfoLiteBD.Controls.Add(Me.txtLiteBDUser)
        Me.gbInfoLiteBD.Controls.Add(Me.lblLiteBDUser)
        Me.gbInfoLiteBD.Controls.Add(Me.txtLiteIP)
        Me.gbInfoLiteBD.Controls.Add(Me.lblLiteIP)
        Me.gbInfoLiteBD.Location = New System.Drawing.Point(6, 6)
        Me.gbInfoLiteBD.Name = "gbInfoLiteBD"
        Me.gbInfoLiteBD.Size = New System.Drawing.Size(557, 127)
        Me.gbInfoLiteBD.TabIndex = 7
        Me.gbInfoLiteBD.TabStop = False
        Me.gbInfoLiteBD.Text = "Information de la base de donnée"
        '
        'txtLiteBDName
        '
        Me.txtLiteBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDName.BackColorString = "255,255,255,255"
        Me.txtLiteBDName.ChangeBackColorOnFocus = True
        Me.txtLiteBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLiteBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtLiteBDName.ForeColorString = "255,0,0,0,0"
        Me.txtLiteBDName.Location = New System.Drawing.Point(204, 99)
        Me.txtLiteBDName.Name = "txtLiteBDName"
        Me.txtLiteBDName.SelectAllOnFocus = True
        Me.txtLiteBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDName.Size = New System.Drawing.Size(347, 20)
        Me.txtLiteBDName.TabIndex = 3
        Me.txtLiteBDName.TabOnEnter = True
        '
        'lblLiteBDName
        '
        Me.lblLiteBDName.AutoAddMeInTraduction = True
        Me.lblLiteBDName.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblLiteBDName.BackColorString = "255,240,240,240"
        Me.lblLiteBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblLiteBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLiteBDName.ForeColorString = "255,0,0,0,0"
        Me.lblLiteBDName.Location = New System.Drawing.Point(6, 99)
        Me.lblLiteBDName.Name = "lblLiteBDName"
        Me.lblLiteBDName.Size = New System.Drawing.Size(192, 14)
        Me.lblLiteBDName.TabIndex = 6
        Me.lblLiteBDName.Text = "Nom de la BD"
        '
        'txtLiteBDPass
        '
        Me.txtLiteBDPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDPass.BackColorString = "255,255,255,255"
        Me.txtLiteBDPass.ChangeBackColorOnFocus = True
        Me.txtLiteBDPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLiteBDPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtLiteBDPass.ForeColorString = "255,0,0,0,0"
        Me.txtLiteBDPass.Location = New System.Drawing.Point(204, 73)
        Me.txtLiteBDPass.Name = "txtLiteBDPass"
        Me.txtLiteBDPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLiteBDPass.SelectAllOnFocus = True
        Me.txtLiteBDPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDPass.Size = New System.Drawing.Size(347, 20)
        Me.txtLiteBDPass.TabIndex = 2
        Me.txtLiteBDPass.TabOnEnter = True
        '
        'lblLiteBDUserPass
        '
        Me.lblLiteBDUserPass.AutoAddMeInTraduction = True
        Me.lblLiteBDUserPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblLiteBDUserPass.BackColorString = "255,240,240,240"
        Me.lblLiteBDUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblLiteBDUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLiteBDUserPass.ForeColorString = "255,0,0,0,0"
        Me.lblLiteBDUserPass.Location = New System.Drawing.Point(6, 73)
        Me.lblLiteBDUserPass.Name = "lblLiteBDUserPass"
        Me.lblLiteBDUserPass.Size = New System.Drawing.Size(192, 14)
        Me.lblLiteBDUserPass.TabIndex = 4
        Me.lblLiteBDUserPass.Text = "Mot de passe de l'utilisateur de la BD"
        '
        'txtLiteBDUser
        '
        Me.txtLiteBDUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDUser.BackColorString = "255,255,255,255"
        Me.txtLiteBDUser.ChangeBackColorOnFocus = True
        Me.txtLiteBDUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLiteBDUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtLiteBDUser.ForeColorString = "255,0,0,0,0"
        Me.txtLiteBDUser.Location = New System.Drawing.Point(204, 47)
        Me.txtLiteBDUser.Name = "txtLiteBDUser"
        Me.txtLiteBDUser.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLiteBDUser.SelectAllOnFocus = True
        Me.txtLiteBDUser.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtLiteBDUser.Size = New System.Drawing.Size(347, 20)
        Me.txtLiteBDUser.TabIndex = 1
        Me.txtLiteBDUser.TabOnEnter = True
        '
        'lblLiteBDUser
        '
        Me.lblLiteBDUser.AutoAddMeInTraduction = True
        Me.lblLiteBDUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblLiteBDUser.BackColorString = "255,240,240,240"
        Me.lblLiteBDUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblLiteBDUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLiteBDUser.ForeColorString = "255,0,0,0,0"
        Me.lblLiteBDUser.Location = New System.Drawing.Point(6, 47)
        Me.lblLiteBDUser.Name = "lblLiteBDUser"
        Me.lblLiteBDUser.Size = New System.Drawing.Size(192, 14)
        Me.lblLiteBDUser.TabIndex = 2
        Me.lblLiteBDUser.Text = "Nom Utilisateur de la BD"
        '
        'txtLiteIP
        '
        Me.txtLiteIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtLiteIP.BackColorString = "255,255,255,255"
        Me.txtLiteIP.ChangeBackColorOnFocus = True
        Me.txtLiteIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtLiteIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtLiteIP.ForeColorString = "255,0,0,0,0"
        Me.txtLiteIP.Location = New System.Drawing.Point(204, 21)
        Me.txtLiteIP.Name = "txtLiteIP"
        Me.txtLiteIP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLiteIP.SelectAllOnFocus = True
        Me.txtLiteIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtLiteIP.Size = New System.Drawing.Size(347, 20)
        Me.txtLiteIP.TabIndex = 0
        Me.txtLiteIP.TabOnEnter = True
        '
        'lblLiteIP
        '
        Me.lblLiteIP.AutoAddMeInTraduction = True
        Me.lblLiteIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblLiteIP.BackColorString = "255,240,240,240"
        Me.lblLiteIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblLiteIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLiteIP.ForeColorString = "255,0,0,0,0"
        Me.lblLiteIP.Location = New System.Drawing.Point(6, 21)
        Me.lblLiteIP.Name = "lblLiteIP"
        Me.lblLiteIP.Size = New System.Drawing.Size(192, 14)
        Me.lblLiteIP.TabIndex = 0
        Me.lblLiteIP.Text = "Address IP"
        '
        'tpUpdate
        '
        Me.tpUpdate.Controls.Add(Me.btUpdateAnnuler)
        Me.tpUpdate.Controls.Add(Me.btUpdateOk)
        Me.tpUpdate.Controls.Add(Me.gbUpdatePath)
        Me.tpUpdate.Controls.Add(Me.gbInfoUpdateBD)
        Me.tpUpdate.Location = New System.Drawing.Point(4, 19)
        Me.tpUpdate.Name = "tpUpdate"
        Me.tpUpdate.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUpdate.Size = New System.Drawing.Size(574, 503)
        Me.tpUpdate.TabIndex = 2
        Me.tpUpdate.Text = "Update *  "
        Me.tpUpdate.UseVisualStyleBackColor = True
        '
        'btUpdateAnnuler
        '
        Me.btUpdateAnnuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btUpdateAnnuler.Location = New System.Drawing.Point(491, 283)
        Me.btUpdateAnnuler.MyDefaultColors = System.Drawing.Color.Empty
        Me.btUpdateAnnuler.Name = "btUpdateAnnuler"
        Me.btUpdateAnnuler.RelativeControlName = ""
        Me.btUpdateAnnuler.Size = New System.Drawing.Size(74, 23)
        Me.btUpdateAnnuler.TabIndex = 11
        Me.btUpdateAnnuler.Text = "Annuler"
        Me.btUpdateAnnuler.UseVisualStyleBackColor = True
        '
        'btUpdateOk
        '
        Me.btUpdateOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btUpdateOk.Enabled = False
        Me.btUpdateOk.Location = New System.Drawing.Point(411, 283)
        Me.btUpdateOk.MyDefaultColors = System.Drawing.Color.Empty
        Me.btUpdateOk.Name = "btUpdateOk"
        Me.btUpdateOk.RelativeControlName = ""
        Me.btUpdateOk.Size = New System.Drawing.Size(74, 23)
        Me.btUpdateOk.TabIndex = 10
        Me.btUpdateOk.Text = "Ok"
        Me.btUpdateOk.UseVisualStyleBackColor = True
        '
        'gbUpdatePath
        '
        Me.gbUpdatePath.Controls.Add(Me.btVelvovoLocation)
        Me.gbUpdatePath.Controls.Add(Me.txtVelvovoLocation)
        Me.gbUpdatePath.Controls.Add(Me.lblUpdatePath)
        Me.gbUpdatePath.Location = New System.Drawing.Point(8, 139)
        Me.gbUpdatePath.Name = "gbUpdatePath"
        Me.gbUpdatePath.Size = New System.Drawing.Size(557, 56)
        Me.gbUpdatePath.TabIndex = 9
        Me.gbUpdatePath.TabStop = False
        Me.gbUpdatePath.Text = "Location"
        '
        'btVelvovoLocation
        '
        Me.btVelvovoLocation.Location = New System.Drawing.Point(521, 19)
        Me.btVelvovoLocation.MyDefaultColors = System.Drawing.Color.Empty
        Me.btVelvovoLocation.Name = "btVelvovoLocation"
        Me.btVelvovoLocation.RelativeControlName = ""
        Me.btVelvovoLocation.Size = New System.Drawing.Size(30, 19)
        Me.btVelvovoLocation.TabIndex = 1
        Me.btVelvovoLocation.Text = "..."
        Me.btVelvovoLocation.UseVisualStyleBackColor = True
        '
        'txtVelvovoLocation
        '
        Me.txtVelvovoLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtVelvovoLocation.BackColorString = "255,255,255,255"
        Me.txtVelvovoLocation.ChangeBackColorOnFocus = True
        Me.txtVelvovoLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtVelvovoLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtVelvovoLocation.ForeColorString = "255,0,0,0,0"
        Me.txtVelvovoLocation.Location = New System.Drawing.Point(204, 20)
        Me.txtVelvovoLocation.Name = "txtVelvovoLocation"
        Me.txtVelvovoLocation.SelectAllOnFocus = True
        Me.txtVelvovoLocation.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtVelvovoLocation.Size = New System.Drawing.Size(313, 20)
        Me.txtVelvovoLocation.TabIndex = 0
        Me.txtVelvovoLocation.TabOnEnter = True
        '
        'lblUpdatePath
        '
        Me.lblUpdatePath.AutoAddMeInTraduction = True
        Me.lblUpdatePath.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUpdatePath.BackColorString = "255,240,240,240"
        Me.lblUpdatePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUpdatePath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdatePath.ForeColorString = "255,0,0,0,0"
        Me.lblUpdatePath.Location = New System.Drawing.Point(6, 24)
        Me.lblUpdatePath.Name = "lblUpdatePath"
        Me.lblUpdatePath.Size = New System.Drawing.Size(192, 14)
        Me.lblUpdatePath.TabIndex = 0
        Me.lblUpdatePath.Text = "Location d'VELVOVO *"
        '
        'gbInfoUpdateBD
        '
        Me.gbInfoUpdateBD.Controls.Add(Me.txtUpdateBDName)
        Me.gbInfoUpdateBD.Controls.Add(Me.lblUpdateBDName)
        Me.gbInfoUpdateBD.Controls.Add(Me.txtUpdateUserPass)
        Me.gbInfoUpdateBD.Controls.Add(Me.lblUpdateUserPass)
        Me.gbInfoUpdateBD.Controls.Add(Me.txtUpdateUser)
        Me.gbInfoUpdateBD.Controls.Add(Me.lblUpdateUser)
        Me.gbInfoUpdateBD.Controls.Add(Me.txtUpdateIP)
        Me.gbInfoUpdateBD.Controls.Add(Me.lblUpdateIP)
        Me.gbInfoUpdateBD.Location = New System.Drawing.Point(8, 6)
        Me.gbInfoUpdateBD.Name = "gbInfoUpdateBD"
        Me.gbInfoUpdateBD.Size = New System.Drawing.Size(557, 127)
        Me.gbInfoUpdateBD.TabIndex = 8
        Me.gbInfoUpdateBD.TabStop = False
        Me.gbInfoUpdateBD.Text = "Information de la base de donnée"
        '
        'txtUpdateBDName
        '
        Me.txtUpdateBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateBDName.BackColorString = "255,255,255,255"
        Me.txtUpdateBDName.ChangeBackColorOnFocus = True
        Me.txtUpdateBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateBDName.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateBDName.Location = New System.Drawing.Point(204, 99)
        Me.txtUpdateBDName.Name = "txtUpdateBDName"
        Me.txtUpdateBDName.SelectAllOnFocus = True
        Me.txtUpdateBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateBDName.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateBDName.TabIndex = 3
        Me.txtUpdateBDName.TabOnEnter = True
        '
        'lblUpdateBDName
        '
        Me.lblUpdateBDName.AutoAddMeInTraduction = True
        Me.lblUpdateBDName.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUpdateBDName.BackColorString = "255,240,240,240"
        Me.lblUpdateBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUpdateBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdateBDName.ForeColorString = "255,0,0,0,0"
        Me.lblUpdateBDName.Location = New System.Drawing.Point(6, 99)
        Me.lblUpdateBDName.Name = "lblUpdateBDName"
        Me.lblUpdateBDName.Size = New System.Drawing.Size(192, 14)
        Me.lblUpdateBDName.TabIndex = 6
        Me.lblUpdateBDName.Text = "Nom de la BD *"
        '
        'txtUpdateUserPass
        '
        Me.txtUpdateUserPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateUserPass.BackColorString = "255,255,255,255"
        Me.txtUpdateUserPass.ChangeBackColorOnFocus = True
        Me.txtUpdateUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateUserPass.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateUserPass.Location = New System.Drawing.Point(204, 73)
        Me.txtUpdateUserPass.Name = "txtUpdateUserPass"
        Me.txtUpdateUserPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUpdateUserPass.SelectAllOnFocus = True
        Me.txtUpdateUserPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateUserPass.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateUserPass.TabIndex = 2
        Me.txtUpdateUserPass.TabOnEnter = True
        '
        'lblUpdateUserPass
        '
        Me.lblUpdateUserPass.AutoAddMeInTraduction = True
        Me.lblUpdateUserPass.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUpdateUserPass.BackColorString = "255,240,240,240"
        Me.lblUpdateUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUpdateUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdateUserPass.ForeColorString = "255,0,0,0,0"
        Me.lblUpdateUserPass.Location = New System.Drawing.Point(6, 73)
        Me.lblUpdateUserPass.Name = "lblUpdateUserPass"
        Me.lblUpdateUserPass.Size = New System.Drawing.Size(192, 14)
        Me.lblUpdateUserPass.TabIndex = 4
        Me.lblUpdateUserPass.Text = "Mot de passe de l'utilisateur de la BD *"
        '
        'txtUpdateUser
        '
        Me.txtUpdateUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateUser.BackColorString = "255,255,255,255"
        Me.txtUpdateUser.ChangeBackColorOnFocus = True
        Me.txtUpdateUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateUser.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateUser.Location = New System.Drawing.Point(204, 47)
        Me.txtUpdateUser.Name = "txtUpdateUser"
        Me.txtUpdateUser.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUpdateUser.SelectAllOnFocus = True
        Me.txtUpdateUser.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateUser.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateUser.TabIndex = 1
        Me.txtUpdateUser.TabOnEnter = True
        '
        'lblUpdateUser
        '
        Me.lblUpdateUser.AutoAddMeInTraduction = True
        Me.lblUpdateUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUpdateUser.BackColorString = "255,240,240,240"
        Me.lblUpdateUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUpdateUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdateUser.ForeColorString = "255,0,0,0,0"
        Me.lblUpdateUser.Location = New System.Drawing.Point(6, 47)
        Me.lblUpdateUser.Name = "lblUpdateUser"
        Me.lblUpdateUser.Size = New System.Drawing.Size(192, 14)
        Me.lblUpdateUser.TabIndex = 2
        Me.lblUpdateUser.Text = "Nom Utilisateur de la BD *"
        '
        'txtUpdateIP
        '
        Me.txtUpdateIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateIP.BackColorString = "255,255,255,255"
        Me.txtUpdateIP.ChangeBackColorOnFocus = True
        Me.txtUpdateIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateIP.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateIP.Location = New System.Drawing.Point(204, 21)
        Me.txtUpdateIP.Name = "txtUpdateIP"
        Me.txtUpdateIP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUpdateIP.SelectAllOnFocus = True
        Me.txtUpdateIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateIP.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateIP.TabIndex = 0
        Me.txtUpdateIP.TabOnEnter = True
        '
        'lblUpdateIP
        '
        Me.lblUpdateIP.AutoAddMeInTraduction = True
        Me.lblUpdateIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblUpdateIP.BackColorString = "255,240,240,240"
        Me.lblUpdateIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblUpdateIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblUpdateIP.ForeColorString = "255,0,0,0,0"
        Me.lblUpdateIP.Location = New System.Drawing.Point(6, 21)
        Me.lblUpdateIP.Name = "lblUpdateIP"
        Me.lblUpdateIP.Size = New System.Drawing.Size(192, 14)
        Me.lblUpdateIP.TabIndex = 0
        Me.lblUpdateIP.Text = "Address IP *"
        '
        'tpRepository
        '
        Me.tpRepository.Controls.Add(Me.gbSSH)
        Me.tpRepository.Controls.Add(Me.gbRepSQL)
        Me.tpRepository.Location = New System.Drawing.Point(4, 19)
        Me.tpRepository.Name = "tpRepository"
        Me.tpRepository.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRepository.Size = New System.Drawing.Size(574, 503)
        Me.tpRepository.TabIndex = 3
        Me.tpRepository.Text = "Info SSH*  "
        Me.tpRepository.UseVisualStyleBackColor = True
        '
        'gbSSH
        '
        Me.gbSSH.Controls.Add(Me.txtSSHPort)
        Me.gbSSH.Controls.Add(Me.lblPort)
        Me.gbSSH.Controls.Add(Me.txtSSHForwardPort)
        Me.gbSSH.Controls.Add(Me.DeltekLabel10)
        Me.gbSSH.Controls.Add(Me.txtSSHForwardIP)
        Me.gbSSH.Controls.Add(Me.DeltekLabel9)
        Me.gbSSH.Controls.Add(Me.txtSSHUserPass)
        Me.gbSSH.Controls.Add(Me.DeltekLabel6)
        Me.gbSSH.Controls.Add(Me.txtSSHUserName)
        Me.gbSSH.Controls.Add(Me.DeltekLabel7)
        Me.gbSSH.Controls.Add(Me.txtSSHIP)
        Me.gbSSH.Controls.Add(Me.DeltekLabel8)
        Me.gbSSH.Location = New System.Drawing.Point(6, 6)
        Me.gbSSH.Name = "gbSSH"
        Me.gbSSH.Size = New System.Drawing.Size(557, 182)
        Me.gbSSH.TabIndex = 10
        Me.gbSSH.TabStop = False
        Me.gbSSH.Text = "SSH"
        '
        'txtSSHPort
        '
        Me.txtSSHPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHPort.BackColorString = "255,255,255,255"
        Me.txtSSHPort.ChangeBackColorOnFocus = True
        Me.txtSSHPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHPort.ForeColorString = "255,0,0,0,0"
        Me.txtSSHPort.Location = New System.Drawing.Point(204, 45)
        Me.txtSSHPort.Name = "txtSSHPort"
        Me.txtSSHPort.SelectAllOnFocus = True
        Me.txtSSHPort.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHPort.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHPort.TabIndex = 1
        Me.txtSSHPort.TabOnEnter = True
        '
        'lblPort
        '
        Me.lblPort.AutoAddMeInTraduction = True
        Me.lblPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblPort.BackColorString = "255,240,240,240"
        Me.lblPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPort.ForeColorString = "255,0,0,0,0"
        Me.lblPort.Location = New System.Drawing.Point(6, 45)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(192, 14)
        Me.lblPort.TabIndex = 11
        Me.lblPort.Text = "Port *"
        '
        'txtSSHForwardPort
        '
        Me.txtSSHForwardPort.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHForwardPort.BackColorString = "255,255,255,255"
        Me.txtSSHForwardPort.ChangeBackColorOnFocus = True
        Me.txtSSHForwardPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHForwardPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHForwardPort.ForeColorString = "255,0,0,0,0"
        Me.txtSSHForwardPort.Location = New System.Drawing.Point(204, 148)
        Me.txtSSHForwardPort.Name = "txtSSHForwardPort"
        Me.txtSSHForwardPort.SelectAllOnFocus = True
        Me.txtSSHForwardPort.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHForwardPort.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHForwardPort.TabIndex = 5
        Me.txtSSHForwardPort.TabOnEnter = True
        '
        'DeltekLabel10
        '
        Me.DeltekLabel10.AutoAddMeInTraduction = True
        Me.DeltekLabel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel10.BackColorString = "255,240,240,240"
        Me.DeltekLabel10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel10.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel10.Location = New System.Drawing.Point(6, 148)
        Me.DeltekLabel10.Name = "DeltekLabel10"
        Me.DeltekLabel10.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel10.TabIndex = 10
        Me.DeltekLabel10.Text = "Forward Port *"
        '
        'txtSSHForwardIP
        '
        Me.txtSSHForwardIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHForwardIP.BackColorString = "255,255,255,255"
        Me.txtSSHForwardIP.ChangeBackColorOnFocus = True
        Me.txtSSHForwardIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHForwardIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHForwardIP.ForeColorString = "255,0,0,0,0"
        Me.txtSSHForwardIP.Location = New System.Drawing.Point(204, 122)
        Me.txtSSHForwardIP.Name = "txtSSHForwardIP"
        Me.txtSSHForwardIP.SelectAllOnFocus = True
        Me.txtSSHForwardIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHForwardIP.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHForwardIP.TabIndex = 4
        Me.txtSSHForwardIP.TabOnEnter = True
        '
        'DeltekLabel9
        '
        Me.DeltekLabel9.AutoAddMeInTraduction = True
        Me.DeltekLabel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel9.BackColorString = "255,240,240,240"
        Me.DeltekLabel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel9.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel9.Location = New System.Drawing.Point(6, 122)
        Me.DeltekLabel9.Name = "DeltekLabel9"
        Me.DeltekLabel9.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel9.TabIndex = 8
        Me.DeltekLabel9.Text = "Forward IP *"
        '
        'txtSSHUserPass
        '
        Me.txtSSHUserPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHUserPass.BackColorString = "255,255,255,255"
        Me.txtSSHUserPass.ChangeBackColorOnFocus = True
        Me.txtSSHUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHUserPass.ForeColorString = "255,0,0,0,0"
        Me.txtSSHUserPass.Location = New System.Drawing.Point(204, 96)
        Me.txtSSHUserPass.Name = "txtSSHUserPass"
        Me.txtSSHUserPass.SelectAllOnFocus = True
        Me.txtSSHUserPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHUserPass.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHUserPass.TabIndex = 3
        Me.txtSSHUserPass.TabOnEnter = True
        '
        'DeltekLabel6
        '
        Me.DeltekLabel6.AutoAddMeInTraduction = True
        Me.DeltekLabel6.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel6.BackColorString = "255,240,240,240"
        Me.DeltekLabel6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel6.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel6.Location = New System.Drawing.Point(6, 96)
        Me.DeltekLabel6.Name = "DeltekLabel6"
        Me.DeltekLabel6.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel6.TabIndex = 4
        Me.DeltekLabel6.Text = "Mot de passe de l'utilisateur *"
        '
        'txtSSHUserName
        '
        Me.txtSSHUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHUserName.BackColorString = "255,255,255,255"
        Me.txtSSHUserName.ChangeBackColorOnFocus = True
        Me.txtSSHUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHUserName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHUserName.ForeColorString = "255,0,0,0,0"
        Me.txtSSHUserName.Location = New System.Drawing.Point(204, 70)
        Me.txtSSHUserName.Name = "txtSSHUserName"
        Me.txtSSHUserName.SelectAllOnFocus = True
        Me.txtSSHUserName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHUserName.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHUserName.TabIndex = 2
        Me.txtSSHUserName.TabOnEnter = True
        '
        'DeltekLabel7
        '
        Me.DeltekLabel7.AutoAddMeInTraduction = True
        Me.DeltekLabel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel7.BackColorString = "255,240,240,240"
        Me.DeltekLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel7.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel7.Location = New System.Drawing.Point(6, 70)
        Me.DeltekLabel7.Name = "DeltekLabel7"
        Me.DeltekLabel7.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel7.TabIndex = 2
        Me.DeltekLabel7.Text = "Nom Utilisateur *"
        '
        'txtSSHIP
        '
        Me.txtSSHIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSHIP.BackColorString = "255,255,255,255"
        Me.txtSSHIP.ChangeBackColorOnFocus = True
        Me.txtSSHIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSSHIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSSHIP.ForeColorString = "255,0,0,0,0"
        Me.txtSSHIP.Location = New System.Drawing.Point(204, 21)
        Me.txtSSHIP.Name = "txtSSHIP"
        Me.txtSSHIP.SelectAllOnFocus = True
        Me.txtSSHIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSSHIP.Size = New System.Drawing.Size(347, 20)
        Me.txtSSHIP.TabIndex = 0
        Me.txtSSHIP.TabOnEnter = True
        '
        'DeltekLabel8
        '
        Me.DeltekLabel8.AutoAddMeInTraduction = True
        Me.DeltekLabel8.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel8.BackColorString = "255,240,240,240"
        Me.DeltekLabel8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel8.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel8.Location = New System.Drawing.Point(6, 21)
        Me.DeltekLabel8.Name = "DeltekLabel8"
        Me.DeltekLabel8.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel8.TabIndex = 0
        Me.DeltekLabel8.Text = "Address IP *"
        '
        'gbRepSQL
        '
        Me.gbRepSQL.Controls.Add(Me.txtSQLBDName)
        Me.gbRepSQL.Controls.Add(Me.DeltekLabel1)
        Me.gbRepSQL.Controls.Add(Me.txtSQLUserPass)
        Me.gbRepSQL.Controls.Add(Me.DeltekLabel2)
        Me.gbRepSQL.Controls.Add(Me.txtSQLUser)
        Me.gbRepSQL.Controls.Add(Me.DeltekLabel3)
        Me.gbRepSQL.Controls.Add(Me.txtSQLIP)
        Me.gbRepSQL.Controls.Add(Me.DeltekLabel4)
        Me.gbRepSQL.Location = New System.Drawing.Point(6, 194)
        Me.gbRepSQL.Name = "gbRepSQL"
        Me.gbRepSQL.Size = New System.Drawing.Size(557, 127)
        Me.gbRepSQL.TabIndex = 9
        Me.gbRepSQL.TabStop = False
        Me.gbRepSQL.Text = "MySql"
        '
        'txtSQLBDName
        '
        Me.txtSQLBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQLBDName.BackColorString = "255,255,255,255"
        Me.txtSQLBDName.ChangeBackColorOnFocus = True
        Me.txtSQLBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSQLBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSQLBDName.ForeColorString = "255,0,0,0,0"
        Me.txtSQLBDName.Location = New System.Drawing.Point(204, 99)
        Me.txtSQLBDName.Name = "txtSQLBDName"
        Me.txtSQLBDName.SelectAllOnFocus = True
        Me.txtSQLBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSQLBDName.Size = New System.Drawing.Size(347, 20)
        Me.txtSQLBDName.TabIndex = 3
        Me.txtSQLBDName.TabOnEnter = True
        '
        'DeltekLabel1
        '
        Me.DeltekLabel1.AutoAddMeInTraduction = True
        Me.DeltekLabel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel1.BackColorString = "255,240,240,240"
        Me.DeltekLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel1.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel1.Location = New System.Drawing.Point(6, 99)
        Me.DeltekLabel1.Name = "DeltekLabel1"
        Me.DeltekLabel1.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel1.TabIndex = 6
        Me.DeltekLabel1.Text = "Nom de la BD *"
        '
        'txtSQLUserPass
        '
        Me.txtSQLUserPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQLUserPass.BackColorString = "255,255,255,255"
        Me.txtSQLUserPass.ChangeBackColorOnFocus = True
        Me.txtSQLUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSQLUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSQLUserPass.ForeColorString = "255,0,0,0,0"
        Me.txtSQLUserPass.Location = New System.Drawing.Point(204, 73)
        Me.txtSQLUserPass.Name = "txtSQLUserPass"
        Me.txtSQLUserPass.SelectAllOnFocus = True
        Me.txtSQLUserPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSQLUserPass.Size = New System.Drawing.Size(347, 20)
        Me.txtSQLUserPass.TabIndex = 2
        Me.txtSQLUserPass.TabOnEnter = True
        '
        'DeltekLabel2
        '
        Me.DeltekLabel2.AutoAddMeInTraduction = True
        Me.DeltekLabel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel2.BackColorString = "255,240,240,240"
        Me.DeltekLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel2.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel2.Location = New System.Drawing.Point(6, 73)
        Me.DeltekLabel2.Name = "DeltekLabel2"
        Me.DeltekLabel2.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel2.TabIndex = 4
        Me.DeltekLabel2.Text = "Mot de passe de l'utilisateur de la BD *"
        '
        'txtSQLUser
        '
        Me.txtSQLUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQLUser.BackColorString = "255,255,255,255"
        Me.txtSQLUser.ChangeBackColorOnFocus = True
        Me.txtSQLUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSQLUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSQLUser.ForeColorString = "255,0,0,0,0"
        Me.txtSQLUser.Location = New System.Drawing.Point(204, 47)
        Me.txtSQLUser.Name = "txtSQLUser"
        Me.txtSQLUser.SelectAllOnFocus = True
        Me.txtSQLUser.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSQLUser.Size = New System.Drawing.Size(347, 20)
        Me.txtSQLUser.TabIndex = 1
        Me.txtSQLUser.TabOnEnter = True
        '
        'DeltekLabel3
        '
        Me.DeltekLabel3.AutoAddMeInTraduction = True
        Me.DeltekLabel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel3.BackColorString = "255,240,240,240"
        Me.DeltekLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel3.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel3.Location = New System.Drawing.Point(6, 47)
        Me.DeltekLabel3.Name = "DeltekLabel3"
        Me.DeltekLabel3.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel3.TabIndex = 2
        Me.DeltekLabel3.Text = "Nom Utilisateur de la BD *"
        '
        'txtSQLIP
        '
        Me.txtSQLIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtSQLIP.BackColorString = "255,255,255,255"
        Me.txtSQLIP.ChangeBackColorOnFocus = True
        Me.txtSQLIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSQLIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtSQLIP.ForeColorString = "255,0,0,0,0"
        Me.txtSQLIP.Location = New System.Drawing.Point(204, 21)
        Me.txtSQLIP.Name = "txtSQLIP"
        Me.txtSQLIP.SelectAllOnFocus = True
        Me.txtSQLIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtSQLIP.Size = New System.Drawing.Size(347, 20)
        Me.txtSQLIP.TabIndex = 0
        Me.txtSQLIP.TabOnEnter = True
        '
        'DeltekLabel4
        '
        Me.DeltekLabel4.AutoAddMeInTraduction = True
        Me.DeltekLabel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel4.BackColorString = "255,240,240,240"
        Me.DeltekLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel4.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel4.Location = New System.Drawing.Point(6, 21)
        Me.DeltekLabel4.Name = "DeltekLabel4"
        Me.DeltekLabel4.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel4.TabIndex = 0
        Me.DeltekLabel4.Text = "Address IP *  "
        '
        'tpUpdaterGen
        '
        Me.tpUpdaterGen.Controls.Add(Me.gbProgLocation)
        Me.tpUpdaterGen.Controls.Add(Me.gbUpdaterGen)
        Me.tpUpdaterGen.Location = New System.Drawing.Point(4, 19)
        Me.tpUpdaterGen.Name = "tpUpdaterGen"
        Me.tpUpdaterGen.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUpdaterGen.Size = New System.Drawing.Size(574, 503)
        Me.tpUpdaterGen.TabIndex = 4
        Me.tpUpdaterGen.Text = "Updater Gen*  "
        Me.tpUpdaterGen.UseVisualStyleBackColor = True
        '
        'gbProgLocation
        '
        Me.gbProgLocation.Controls.Add(Me.btZipLocation)
        Me.gbProgLocation.Controls.Add(Me.txtZipLocation)
        Me.gbProgLocation.Controls.Add(Me.btFileLocation)
        Me.gbProgLocation.Controls.Add(Me.DeltekLabel17)
        Me.gbProgLocation.Controls.Add(Me.txtFichierLocation)
        Me.gbProgLocation.Controls.Add(Me.DeltekLabel18)
        Me.gbProgLocation.Location = New System.Drawing.Point(8, 139)
        Me.gbProgLocation.Name = "gbProgLocation"
        Me.gbProgLocation.Size = New System.Drawing.Size(557, 79)
        Me.gbProgLocation.TabIndex = 10
        Me.gbProgLocation.TabStop = False
        Me.gbProgLocation.Text = "Location des fichiers d'update"
        '
        'btZipLocation
        '
        Me.btZipLocation.Location = New System.Drawing.Point(521, 46)
        Me.btZipLocation.MyDefaultColors = System.Drawing.Color.Empty
        Me.btZipLocation.Name = "btZipLocation"
        Me.btZipLocation.RelativeControlName = ""
        Me.btZipLocation.Size = New System.Drawing.Size(30, 19)
        Me.btZipLocation.TabIndex = 12
        Me.btZipLocation.Text = "..."
        Me.btZipLocation.UseVisualStyleBackColor = True
        '
        'txtZipLocation
        '
        Me.txtZipLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtZipLocation.BackColorString = "255,255,255,255"
        Me.txtZipLocation.ChangeBackColorOnFocus = True
        Me.txtZipLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtZipLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtZipLocation.ForeColorString = "255,0,0,0,0"
        Me.txtZipLocation.Location = New System.Drawing.Point(204, 47)
        Me.txtZipLocation.Name = "txtZipLocation"
        Me.txtZipLocation.SelectAllOnFocus = True
        Me.txtZipLocation.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtZipLocation.Size = New System.Drawing.Size(311, 20)
        Me.txtZipLocation.TabIndex = 1
        Me.txtZipLocation.TabOnEnter = True
        '
        'btFileLocation
        '
        Me.btFileLocation.Location = New System.Drawing.Point(521, 20)
        Me.btFileLocation.MyDefaultColors = System.Drawing.Color.Empty
        Me.btFileLocation.Name = "btFileLocation"
        Me.btFileLocation.RelativeControlName = ""
        Me.btFileLocation.Size = New System.Drawing.Size(30, 20)
        Me.btFileLocation.TabIndex = 11
        Me.btFileLocation.Text = "..."
        Me.btFileLocation.UseVisualStyleBackColor = True
        '
        'DeltekLabel17
        '
        Me.DeltekLabel17.AutoAddMeInTraduction = True
        Me.DeltekLabel17.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel17.BackColorString = "255,240,240,240"
        Me.DeltekLabel17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel17.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel17.Location = New System.Drawing.Point(6, 47)
        Me.DeltekLabel17.Name = "DeltekLabel17"
        Me.DeltekLabel17.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel17.TabIndex = 2
        Me.DeltekLabel17.Text = "Location ou mettre le zip *"
        '
        'txtFichierLocation
        '
        Me.txtFichierLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtFichierLocation.BackColorString = "255,255,255,255"
        Me.txtFichierLocation.ChangeBackColorOnFocus = True
        Me.txtFichierLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFichierLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtFichierLocation.ForeColorString = "255,0,0,0,0"
        Me.txtFichierLocation.Location = New System.Drawing.Point(204, 21)
        Me.txtFichierLocation.Name = "txtFichierLocation"
        Me.txtFichierLocation.SelectAllOnFocus = True
        Me.txtFichierLocation.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtFichierLocation.Size = New System.Drawing.Size(311, 20)
        Me.txtFichierLocation.TabIndex = 0
        Me.txtFichierLocation.TabOnEnter = True
        '
        'DeltekLabel18
        '
        Me.DeltekLabel18.AutoAddMeInTraduction = True
        Me.DeltekLabel18.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel18.BackColorString = "255,240,240,240"
        Me.DeltekLabel18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel18.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel18.Location = New System.Drawing.Point(6, 21)
        Me.DeltekLabel18.Name = "DeltekLabel18"
        Me.DeltekLabel18.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel18.TabIndex = 0
        Me.DeltekLabel18.Text = "Location des fichiers *"
        '
        'gbUpdaterGen
        '
        Me.gbUpdaterGen.Controls.Add(Me.txtUpdateGenBDName)
        Me.gbUpdaterGen.Controls.Add(Me.DeltekLabel11)
        Me.gbUpdaterGen.Controls.Add(Me.txtUpdateGenUserPass)
        Me.gbUpdaterGen.Controls.Add(Me.DeltekLabel12)
        Me.gbUpdaterGen.Controls.Add(Me.txtUpdateGenUserName)
        Me.gbUpdaterGen.Controls.Add(Me.DeltekLabel13)
        Me.gbUpdaterGen.Controls.Add(Me.txtUpdateGenIP)
        Me.gbUpdaterGen.Controls.Add(Me.DeltekLabel14)
        Me.gbUpdaterGen.Location = New System.Drawing.Point(8, 6)
        Me.gbUpdaterGen.Name = "gbUpdaterGen"
        Me.gbUpdaterGen.Size = New System.Drawing.Size(557, 127)
        Me.gbUpdaterGen.TabIndex = 10
        Me.gbUpdaterGen.TabStop = False
        Me.gbUpdaterGen.Text = "Update Gen"
        '
        'txtUpdateGenBDName
        '
        Me.txtUpdateGenBDName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenBDName.BackColorString = "255,255,255,255"
        Me.txtUpdateGenBDName.ChangeBackColorOnFocus = True
        Me.txtUpdateGenBDName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateGenBDName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateGenBDName.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateGenBDName.Location = New System.Drawing.Point(204, 99)
        Me.txtUpdateGenBDName.Name = "txtUpdateGenBDName"
        Me.txtUpdateGenBDName.SelectAllOnFocus = True
        Me.txtUpdateGenBDName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenBDName.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateGenBDName.TabIndex = 3
        Me.txtUpdateGenBDName.TabOnEnter = True
        '
        'DeltekLabel11
        '
        Me.DeltekLabel11.AutoAddMeInTraduction = True
        Me.DeltekLabel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel11.BackColorString = "255,240,240,240"
        Me.DeltekLabel11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel11.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel11.Location = New System.Drawing.Point(6, 99)
        Me.DeltekLabel11.Name = "DeltekLabel11"
        Me.DeltekLabel11.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel11.TabIndex = 6
        Me.DeltekLabel11.Text = "Nom de la BD *"
        '
        'txtUpdateGenUserPass
        '
        Me.txtUpdateGenUserPass.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenUserPass.BackColorString = "255,255,255,255"
        Me.txtUpdateGenUserPass.ChangeBackColorOnFocus = True
        Me.txtUpdateGenUserPass.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateGenUserPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateGenUserPass.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateGenUserPass.Location = New System.Drawing.Point(204, 73)
        Me.txtUpdateGenUserPass.Name = "txtUpdateGenUserPass"
        Me.txtUpdateGenUserPass.SelectAllOnFocus = True
        Me.txtUpdateGenUserPass.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenUserPass.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateGenUserPass.TabIndex = 2
        Me.txtUpdateGenUserPass.TabOnEnter = True
        '
        'DeltekLabel12
        '
        Me.DeltekLabel12.AutoAddMeInTraduction = True
        Me.DeltekLabel12.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel12.BackColorString = "255,240,240,240"
        Me.DeltekLabel12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel12.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel12.Location = New System.Drawing.Point(6, 73)
        Me.DeltekLabel12.Name = "DeltekLabel12"
        Me.DeltekLabel12.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel12.TabIndex = 4
        Me.DeltekLabel12.Text = "Mot de passe de l'utilisateur de la BD *"
        '
        'txtUpdateGenUserName
        '
        Me.txtUpdateGenUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenUserName.BackColorString = "255,255,255,255"
        Me.txtUpdateGenUserName.ChangeBackColorOnFocus = True
        Me.txtUpdateGenUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateGenUserName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateGenUserName.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateGenUserName.Location = New System.Drawing.Point(204, 47)
        Me.txtUpdateGenUserName.Name = "txtUpdateGenUserName"
        Me.txtUpdateGenUserName.SelectAllOnFocus = True
        Me.txtUpdateGenUserName.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenUserName.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateGenUserName.TabIndex = 1
        Me.txtUpdateGenUserName.TabOnEnter = True
        '
        'DeltekLabel13
        '
        Me.DeltekLabel13.AutoAddMeInTraduction = True
        Me.DeltekLabel13.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel13.BackColorString = "255,240,240,240"
        Me.DeltekLabel13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel13.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel13.Location = New System.Drawing.Point(6, 47)
        Me.DeltekLabel13.Name = "DeltekLabel13"
        Me.DeltekLabel13.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel13.TabIndex = 2
        Me.DeltekLabel13.Text = "Nom Utilisateur de la BD *"
        '
        'txtUpdateGenIP
        '
        Me.txtUpdateGenIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenIP.BackColorString = "255,255,255,255"
        Me.txtUpdateGenIP.ChangeBackColorOnFocus = True
        Me.txtUpdateGenIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtUpdateGenIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtUpdateGenIP.ForeColorString = "255,0,0,0,0"
        Me.txtUpdateGenIP.Location = New System.Drawing.Point(204, 21)
        Me.txtUpdateGenIP.Name = "txtUpdateGenIP"
        Me.txtUpdateGenIP.SelectAllOnFocus = True
        Me.txtUpdateGenIP.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtUpdateGenIP.Size = New System.Drawing.Size(347, 20)
        Me.txtUpdateGenIP.TabIndex = 0
        Me.txtUpdateGenIP.TabOnEnter = True
        '
        'DeltekLabel14
        '
        Me.DeltekLabel14.AutoAddMeInTraduction = True
        Me.DeltekLabel14.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.DeltekLabel14.BackColorString = "255,240,240,240"
        Me.DeltekLabel14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DeltekLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DeltekLabel14.ForeColorString = "255,0,0,0,0"
        Me.DeltekLabel14.Location = New System.Drawing.Point(6, 21)
        Me.DeltekLabel14.Name = "DeltekLabel14"
        Me.DeltekLabel14.Size = New System.Drawing.Size(192, 14)
        Me.DeltekLabel14.TabIndex = 0
        Me.DeltekLabel14.Text = "Address IP *"
        '
        'frmConfigCreator
        '
        Me.AcceptButton = Me.btVELVOVOOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 526)
        Me.Controls.Add(Me.dtcConfigs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfigCreator"
        Me.Text = "Config"
        Me.dtcConfigs.ResumeLayout(False)
        Me.tpVELVOVO.ResumeLayout(False)
        Me.tpVELVOVO.PerformLayout()
        Me.gbApplicationCourriel.ResumeLayout(False)
        Me.gbApplicationCourriel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbPW.ResumeLayout(False)
        Me.gbPW.PerformLayout()
        Me.gbCQ.ResumeLayout(False)
        Me.gbCQ.PerformLayout()
        Me.gbInfoBD.ResumeLayout(False)
        Me.gbInfoBD.PerformLayout()
        Me.tpLite.ResumeLayout(False)
        Me.gbInfoLiteBD.ResumeLayout(False)
        Me.gbInfoLiteBD.PerformLayout()
        Me.tpUpdate.ResumeLayout(False)
        Me.gbUpdatePath.ResumeLayout(False)
        Me.gbUpdatePath.PerformLayout()
        Me.gbInfoUpdateBD.ResumeLayout(False)
        Me.gbInfoUpdateBD.PerformLayout()
        Me.tpRepository.ResumeLayout(False)
        Me.gbSSH.ResumeLayout(False)
        Me.gbSSH.PerformLayout()
        Me.gbRepSQL.ResumeLayout(False)
        Me.gbRepSQL.PerformLayout()
        Me.tpUpdaterGen.ResumeLayout(False)
        Me.gbProgLocation.ResumeLayout(False)
        Me.gbProgLocation.PerformLayout()
        Me.gbUpdaterGen.ResumeLayout(False)
        Me.gbUpdaterGen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
