Partial Class ucPoliceAddEdit
  Inherits System.Windows.Forms.UserControl

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut à nouveau être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPoliceAddEdit))
    Me.txtNoPol = New System.Windows.Forms.TextBox()
    Me.btnClose = New System.Windows.Forms.PictureBox()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.txtNoFinancement = New System.Windows.Forms.TextBox()
    Me.chkPrimeMultiAnnee = New BelmeRen.EvrorenCheckBox()
    Me.chkProrata = New BelmeRen.EvrorenCheckBox()
    Me.btGenAutomatique = New BelmeRen.EvrorenButton()
    Me.dlkcbFinancier = New BelmeRen.EvrorenCombobox()
    Me.cbRaisonAnnulation = New BelmeRen.EvrorenCombobox()
    Me.lblSoldeResult = New BelmeRen.EvrorenLabel()
    Me.lblSoldeCumuleResult = New BelmeRen.EvrorenLabel()
    Me.lblCreditResult = New BelmeRen.EvrorenLabel()
    Me.lblDebitResult = New BelmeRen.EvrorenLabel()
    Me.lblResultTaxTPA = New BelmeRen.EvrorenLabel()
    Me.txtTaxTPA = New BelmeRen.EvrorenNumbox()
    Me.cbProducteur = New BelmeRen.EvrorenCombobox()
    Me.txtPrimAnuel = New BelmeRen.EvrorenNumbox()
    Me.ucddcDateFin = New BelmeRen.ucDropDownCalandar()
    Me.ucddcDateDebut = New BelmeRen.ucDropDownCalandar()
    Me.txtNonTax = New BelmeRen.EvrorenNumbox()
    Me.txtPrimeTerme = New BelmeRen.EvrorenNumbox()
    Me.cbAssureur = New BelmeRen.EvrorenCombobox()
    Me.cbGEnre = New BelmeRen.EvrorenCombobox()
    Me.cbLigne = New BelmeRen.EvrorenCombobox()
    Me.cbMode = New BelmeRen.EvrorenCombobox()
    Me.txtPolNum = New BelmeRen.EvrorenLabel()
    Me.UcFraisDiversCharger1 = New BelmeRen.ucFraisDiversCharger()
    Me.lblFDTotal = New BelmeRen.EvrorenLabel()
    Me.ucHonoraireCharger1 = New BelmeRen.ucHonoraireCharger()
    Me.lblHonTotal = New BelmeRen.EvrorenLabel()
    Me.uchcCommission = New BelmeRen.ucHonoraireCharger()
    Me.lblCommissionResult = New BelmeRen.EvrorenLabel()
    Me.txtCommission = New BelmeRen.EvrorenNumbox()
    Me.nbMontantNonCommision = New BelmeRen.EvrorenNumbox()
    Me.txtCommissionProd = New BelmeRen.EvrorenNumbox()
    CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'txtNoPol
    '
    Me.txtNoPol.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txtNoPol.Location = New System.Drawing.Point(3, 117)
    Me.txtNoPol.Name = "txtNoPol"
    Me.txtNoPol.Size = New System.Drawing.Size(200, 20)
    Me.txtNoPol.TabIndex = 5
    '
    'btnClose
    '
    Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
    Me.btnClose.Location = New System.Drawing.Point(175, 2)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(28, 16)
    Me.btnClose.TabIndex = 104
    Me.btnClose.TabStop = False
    '
    'PictureBox1
    '
    Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(175, 2)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(28, 16)
    Me.PictureBox1.TabIndex = 106
    Me.PictureBox1.TabStop = False
    '
    'txtNoFinancement
    '
    Me.txtNoFinancement.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.txtNoFinancement.Location = New System.Drawing.Point(104, 460)
    Me.txtNoFinancement.MaxLength = 20
    Me.txtNoFinancement.Name = "txtNoFinancement"
    Me.txtNoFinancement.Size = New System.Drawing.Size(99, 20)
    Me.txtNoFinancement.TabIndex = 24
    '
    'chkPrimeMultiAnnee
    '
    Me.chkPrimeMultiAnnee.AutoSize = True
    Me.chkPrimeMultiAnnee.BackColor = System.Drawing.Color.Transparent
    Me.chkPrimeMultiAnnee.dataColumnName = Nothing
    Me.chkPrimeMultiAnnee.Enabled = False
    Me.chkPrimeMultiAnnee.Location = New System.Drawing.Point(6, 190)
    Me.chkPrimeMultiAnnee.MyDefaultColors = System.Drawing.SystemColors.ControlText
    Me.chkPrimeMultiAnnee.MyStatus = BelmeRen.e_ControlStatus.Normal
    Me.chkPrimeMultiAnnee.Name = "chkPrimeMultiAnnee"
    Me.chkPrimeMultiAnnee.NumValue = 0
    Me.chkPrimeMultiAnnee.Size = New System.Drawing.Size(15, 14)
    Me.chkPrimeMultiAnnee.StringValue = "0"
    Me.chkPrimeMultiAnnee.TabIndex = 113
    Me.chkPrimeMultiAnnee.UseVisualStyleBackColor = False
    Me.chkPrimeMultiAnnee.Visible = False
    '
    'chkProrata
    '
    Me.chkProrata.AutoSize = True
    Me.chkProrata.BackColor = System.Drawing.Color.Transparent
    Me.chkProrata.dataColumnName = Nothing
    Me.chkProrata.Enabled = False
    Me.chkProrata.Location = New System.Drawing.Point(5, 236)
    Me.chkProrata.MyDefaultColors = System.Drawing.SystemColors.ControlText
    Me.chkProrata.MyStatus = BelmeRen.e_ControlStatus.Normal
    Me.chkProrata.Name = "chkProrata"
    Me.chkProrata.NumValue = 0
    Me.chkProrata.Size = New System.Drawing.Size(15, 14)
    Me.chkProrata.StringValue = "0"
    Me.chkProrata.TabIndex = 112
    Me.chkProrata.UseVisualStyleBackColor = False
    Me.chkProrata.Visible = False
    '
    'btGenAutomatique
    '
    Me.btGenAutomatique.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btGenAutomatique.BackColor = System.Drawing.SystemColors.Control
    Me.btGenAutomatique.Enabled = False
    Me.btGenAutomatique.Location = New System.Drawing.Point(174, 117)
    Me.btGenAutomatique.MyDefaultColors = System.Drawing.Color.Empty
    Me.btGenAutomatique.MyStatus = BelmeRen.e_ControlStatus.Normal
    Me.btGenAutomatique.Name = "btGenAutomatique"
    Me.btGenAutomatique.RelativeControlName = ""
    Me.btGenAutomatique.Size = New System.Drawing.Size(29, 20)
    Me.btGenAutomatique.TabIndex = 111
    Me.btGenAutomatique.Text = "auto"
    Me.btGenAutomatique.UseVisualStyleBackColor = True
    Me.btGenAutomatique.Visible = False
    '
    'dlkcbFinancier
    '
    Me.dlkcbFinancier.AutoOrder = False
    Me.dlkcbFinancier.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.dlkcbFinancier.BackColorString = "255,255,255,255"
    Me.dlkcbFinancier.dataColumnName = Nothing
    Me.dlkcbFinancier.DropDownHeight = 150
    Me.dlkcbFinancier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.dlkcbFinancier.DropMeDownOnFocus = False
    Me.dlkcbFinancier.FKIDAsso = 0
    Me.dlkcbFinancier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.dlkcbFinancier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.dlkcbFinancier.ForeColorString = "255,0,0,0,0"
    Me.dlkcbFinancier.FormattingEnabled = True
    Me.dlkcbFinancier.IntegralHeight = False
    Me.dlkcbFinancier.Location = New System.Drawing.Point(3, 460)
    Me.dlkcbFinancier.MyDefaultColors = System.Drawing.Color.Empty
    Me.dlkcbFinancier.Name = "dlkcbFinancier"
    Me.dlkcbFinancier.Read_Only = False
    Me.dlkcbFinancier.Size = New System.Drawing.Size(99, 21)
    Me.dlkcbFinancier.TabIndex = 23
    Me.dlkcbFinancier.TabOnEnter = True
    Me.dlkcbFinancier.TextColorColumn = ""
    '
    'cbRaisonAnnulation
    '
    Me.cbRaisonAnnulation.AutoOrder = False
    Me.cbRaisonAnnulation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbRaisonAnnulation.BackColorString = "255,255,255,255"
    Me.cbRaisonAnnulation.dataColumnName = Nothing
    Me.cbRaisonAnnulation.DropDownHeight = 150
    Me.cbRaisonAnnulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbRaisonAnnulation.DropMeDownOnFocus = False
    Me.cbRaisonAnnulation.FKIDAsso = 0
    Me.cbRaisonAnnulation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbRaisonAnnulation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbRaisonAnnulation.ForeColorString = "255,0,0,0,0"
    Me.cbRaisonAnnulation.FormattingEnabled = True
    Me.cbRaisonAnnulation.IntegralHeight = False
    Me.cbRaisonAnnulation.Location = New System.Drawing.Point(3, 437)
    Me.cbRaisonAnnulation.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbRaisonAnnulation.Name = "cbRaisonAnnulation"
    Me.cbRaisonAnnulation.Read_Only = False
    Me.cbRaisonAnnulation.Size = New System.Drawing.Size(200, 21)
    Me.cbRaisonAnnulation.TabIndex = 22
    Me.cbRaisonAnnulation.TabOnEnter = True
    Me.cbRaisonAnnulation.TextColorColumn = ""
    Me.cbRaisonAnnulation.Visible = False
    '
    'lblSoldeResult
    '
    Me.lblSoldeResult.AutoAddMeInTraduction = False
    Me.lblSoldeResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblSoldeResult.BackColorString = "255,255,245,238"
    Me.lblSoldeResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblSoldeResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblSoldeResult.ForeColorString = "255,0,0,0,0"
    Me.lblSoldeResult.Location = New System.Drawing.Point(3, 418)
    Me.lblSoldeResult.Name = "lblSoldeResult"
    Me.lblSoldeResult.Size = New System.Drawing.Size(200, 16)
    Me.lblSoldeResult.TabIndex = 21
    Me.lblSoldeResult.Text = "0.00 $"
    Me.lblSoldeResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblSoldeCumuleResult
    '
    Me.lblSoldeCumuleResult.AutoAddMeInTraduction = False
    Me.lblSoldeCumuleResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblSoldeCumuleResult.BackColorString = "255,255,245,238"
    Me.lblSoldeCumuleResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblSoldeCumuleResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblSoldeCumuleResult.ForeColorString = "255,0,0,0,0"
    Me.lblSoldeCumuleResult.Location = New System.Drawing.Point(3, 400)
    Me.lblSoldeCumuleResult.Name = "lblSoldeCumuleResult"
    Me.lblSoldeCumuleResult.Size = New System.Drawing.Size(200, 16)
    Me.lblSoldeCumuleResult.TabIndex = 20
    Me.lblSoldeCumuleResult.Text = "0.00 $"
    Me.lblSoldeCumuleResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblCreditResult
    '
    Me.lblCreditResult.AutoAddMeInTraduction = False
    Me.lblCreditResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblCreditResult.BackColorString = "255,255,245,238"
    Me.lblCreditResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblCreditResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblCreditResult.ForeColorString = "255,0,0,0,0"
    Me.lblCreditResult.Location = New System.Drawing.Point(3, 381)
    Me.lblCreditResult.Name = "lblCreditResult"
    Me.lblCreditResult.Size = New System.Drawing.Size(200, 16)
    Me.lblCreditResult.TabIndex = 19
    Me.lblCreditResult.Text = "0.00 $"
    Me.lblCreditResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblDebitResult
    '
    Me.lblDebitResult.AutoAddMeInTraduction = False
    Me.lblDebitResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblDebitResult.BackColorString = "255,255,245,238"
    Me.lblDebitResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblDebitResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblDebitResult.ForeColorString = "255,0,0,0,0"
    Me.lblDebitResult.Location = New System.Drawing.Point(3, 362)
    Me.lblDebitResult.Name = "lblDebitResult"
    Me.lblDebitResult.Size = New System.Drawing.Size(200, 16)
    Me.lblDebitResult.TabIndex = 18
    Me.lblDebitResult.Text = "0.00 $"
    Me.lblDebitResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lblResultTaxTPA
    '
    Me.lblResultTaxTPA.AutoAddMeInTraduction = False
    Me.lblResultTaxTPA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblResultTaxTPA.BackColorString = "255,255,245,238"
    Me.lblResultTaxTPA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblResultTaxTPA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblResultTaxTPA.ForeColorString = "255,0,0,0,0"
    Me.lblResultTaxTPA.Location = New System.Drawing.Point(47, 298)
    Me.lblResultTaxTPA.Name = "lblResultTaxTPA"
    Me.lblResultTaxTPA.Size = New System.Drawing.Size(156, 16)
    Me.lblResultTaxTPA.TabIndex = 15
    Me.lblResultTaxTPA.Text = "0.00 $"
    Me.lblResultTaxTPA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'txtTaxTPA
    '
    Me.txtTaxTPA.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtTaxTPA.AllowNegative = True
    Me.txtTaxTPA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtTaxTPA.BackColorString = "255,255,255,255"
    Me.txtTaxTPA.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtTaxTPA.ChangeColorOnFocus = True
    Me.txtTaxTPA.dataColumnName = Nothing
    Me.txtTaxTPA.DecimalPrecision = 2
    Me.txtTaxTPA.DisplayFormat = "0.00"
    Me.txtTaxTPA.Enabled = False
    Me.txtTaxTPA.FKGLConfigurationPayeTypeCompte = 0
    Me.txtTaxTPA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtTaxTPA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtTaxTPA.ForeColorString = "255,0,0,0,0"
    Me.txtTaxTPA.GLCode = 0
    Me.txtTaxTPA.Location = New System.Drawing.Point(3, 296)
    Me.txtTaxTPA.Name = "txtTaxTPA"
    Me.txtTaxTPA.SelectAllOnFocus = True
    Me.txtTaxTPA.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtTaxTPA.Size = New System.Drawing.Size(44, 20)
    Me.txtTaxTPA.SymbolAfter = " %"
    Me.txtTaxTPA.SymbolBefore = ""
    Me.txtTaxTPA.TabIndex = 15
    Me.txtTaxTPA.TabOnEnter = True
    Me.txtTaxTPA.Text = "0% "
    Me.txtTaxTPA.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'cbProducteur
    '
    Me.cbProducteur.AutoOrder = False
    Me.cbProducteur.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbProducteur.BackColorString = "255,255,255,255"
    Me.cbProducteur.dataColumnName = Nothing
    Me.cbProducteur.DropDownHeight = 150
    Me.cbProducteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbProducteur.DropMeDownOnFocus = False
    Me.cbProducteur.FKIDAsso = 0
    Me.cbProducteur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbProducteur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbProducteur.ForeColorString = "255,0,0,0,0"
    Me.cbProducteur.FormattingEnabled = True
    Me.cbProducteur.IntegralHeight = False
    Me.cbProducteur.Location = New System.Drawing.Point(3, 253)
    Me.cbProducteur.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbProducteur.Name = "cbProducteur"
    Me.cbProducteur.Read_Only = False
    Me.cbProducteur.Size = New System.Drawing.Size(200, 21)
    Me.cbProducteur.TabIndex = 11
    Me.cbProducteur.TabOnEnter = True
    Me.cbProducteur.TextColorColumn = ""
    '
    'txtPrimAnuel
    '
    Me.txtPrimAnuel.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtPrimAnuel.AllowNegative = True
    Me.txtPrimAnuel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtPrimAnuel.BackColorString = "255,255,255,255"
    Me.txtPrimAnuel.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtPrimAnuel.ChangeColorOnFocus = True
    Me.txtPrimAnuel.dataColumnName = Nothing
    Me.txtPrimAnuel.DecimalPrecision = 2
    Me.txtPrimAnuel.DisplayFormat = "0.00"
    Me.txtPrimAnuel.FKGLConfigurationPayeTypeCompte = 0
    Me.txtPrimAnuel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtPrimAnuel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtPrimAnuel.ForeColorString = "255,0,0,0,0"
    Me.txtPrimAnuel.GLCode = 0
    Me.txtPrimAnuel.Location = New System.Drawing.Point(3, 233)
    Me.txtPrimAnuel.Name = "txtPrimAnuel"
    Me.txtPrimAnuel.SelectAllOnFocus = True
    Me.txtPrimAnuel.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtPrimAnuel.Size = New System.Drawing.Size(200, 20)
    Me.txtPrimAnuel.SymbolAfter = " $"
    Me.txtPrimAnuel.SymbolBefore = ""
    Me.txtPrimAnuel.TabIndex = 10
    Me.txtPrimAnuel.TabOnEnter = True
    Me.txtPrimAnuel.Text = "0.00 $"
    Me.txtPrimAnuel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtPrimAnuel.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'ucddcDateFin
    '
    Me.ucddcDateFin.BackColor = System.Drawing.Color.Transparent
    Me.ucddcDateFin.ChangedValue = False
    Me.ucddcDateFin.CurrentLangCode = "FR"
    Me.ucddcDateFin.dataColumnName = Nothing
    Me.ucddcDateFin.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
    Me.ucddcDateFin.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
    Me.ucddcDateFin.KeepHours = True
    Me.ucddcDateFin.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.ucddcDateFin.Location = New System.Drawing.Point(3, 164)
    Me.ucddcDateFin.MaximumSize = New System.Drawing.Size(10000, 20)
    Me.ucddcDateFin.MinimumSize = New System.Drawing.Size(0, 20)
    Me.ucddcDateFin.MskBackColor = System.Drawing.SystemColors.Window
    Me.ucddcDateFin.mskText = "  -   -"
    Me.ucddcDateFin.MyDefaultColors = System.Drawing.Color.Transparent
    Me.ucddcDateFin.MyStatus = BelmeRen.e_ControlStatus.Normal
    Me.ucddcDateFin.Name = "ucddcDateFin"
    Me.ucddcDateFin.Read_Only = False
    Me.ucddcDateFin.SaveDate = True
    Me.ucddcDateFin.ScanMyChildrenForTraduction = False
    Me.ucddcDateFin.Separator = "-"
    Me.ucddcDateFin.ShowCalandarOver = False
    Me.ucddcDateFin.ShowCalandarRightAlinged = False
    Me.ucddcDateFin.Size = New System.Drawing.Size(200, 20)
    Me.ucddcDateFin.TabIndex = 7
    Me.ucddcDateFin.UiColors = Nothing
    Me.ucddcDateFin.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
    '
    'ucddcDateDebut
    '
    Me.ucddcDateDebut.BackColor = System.Drawing.Color.Transparent
    Me.ucddcDateDebut.ChangedValue = False
    Me.ucddcDateDebut.CurrentLangCode = "FR"
    Me.ucddcDateDebut.dataColumnName = Nothing
    Me.ucddcDateDebut.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
    Me.ucddcDateDebut.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
    Me.ucddcDateDebut.KeepHours = True
    Me.ucddcDateDebut.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
    Me.ucddcDateDebut.Location = New System.Drawing.Point(3, 141)
    Me.ucddcDateDebut.MaximumSize = New System.Drawing.Size(10000, 20)
    Me.ucddcDateDebut.MinimumSize = New System.Drawing.Size(0, 20)
    Me.ucddcDateDebut.MskBackColor = System.Drawing.SystemColors.Window
    Me.ucddcDateDebut.mskText = "  -   -"
    Me.ucddcDateDebut.MyDefaultColors = System.Drawing.Color.Transparent
    Me.ucddcDateDebut.MyStatus = BelmeRen.e_ControlStatus.Normal
    Me.ucddcDateDebut.Name = "ucddcDateDebut"
    Me.ucddcDateDebut.Read_Only = False
    Me.ucddcDateDebut.SaveDate = True
    Me.ucddcDateDebut.ScanMyChildrenForTraduction = False
    Me.ucddcDateDebut.Separator = "-"
    Me.ucddcDateDebut.ShowCalandarOver = False
    Me.ucddcDateDebut.ShowCalandarRightAlinged = False
    Me.ucddcDateDebut.Size = New System.Drawing.Size(200, 20)
    Me.ucddcDateDebut.TabIndex = 6
    Me.ucddcDateDebut.UiColors = Nothing
    Me.ucddcDateDebut.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
    '
    'txtNonTax
    '
    Me.txtNonTax.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtNonTax.AllowNegative = True
    Me.txtNonTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtNonTax.BackColorString = "255,255,255,255"
    Me.txtNonTax.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtNonTax.ChangeColorOnFocus = True
    Me.txtNonTax.dataColumnName = Nothing
    Me.txtNonTax.DecimalPrecision = 2
    Me.txtNonTax.DisplayFormat = "0.00"
    Me.txtNonTax.FKGLConfigurationPayeTypeCompte = 0
    Me.txtNonTax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtNonTax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtNonTax.ForeColorString = "255,0,0,0,0"
    Me.txtNonTax.GLCode = 0
    Me.txtNonTax.Location = New System.Drawing.Point(3, 210)
    Me.txtNonTax.Name = "txtNonTax"
    Me.txtNonTax.SelectAllOnFocus = True
    Me.txtNonTax.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtNonTax.Size = New System.Drawing.Size(200, 20)
    Me.txtNonTax.SymbolAfter = " $"
    Me.txtNonTax.SymbolBefore = ""
    Me.txtNonTax.TabIndex = 9
    Me.txtNonTax.TabOnEnter = True
    Me.txtNonTax.Text = "0.00 $"
    Me.txtNonTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtNonTax.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'txtPrimeTerme
    '
    Me.txtPrimeTerme.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtPrimeTerme.AllowNegative = True
    Me.txtPrimeTerme.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtPrimeTerme.BackColorString = "255,255,255,255"
    Me.txtPrimeTerme.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtPrimeTerme.ChangeColorOnFocus = True
    Me.txtPrimeTerme.dataColumnName = Nothing
    Me.txtPrimeTerme.DecimalPrecision = 2
    Me.txtPrimeTerme.DisplayFormat = "0.00"
    Me.txtPrimeTerme.FKGLConfigurationPayeTypeCompte = 0
    Me.txtPrimeTerme.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtPrimeTerme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtPrimeTerme.ForeColorString = "255,0,0,0,0"
    Me.txtPrimeTerme.GLCode = 0
    Me.txtPrimeTerme.Location = New System.Drawing.Point(3, 187)
    Me.txtPrimeTerme.Name = "txtPrimeTerme"
    Me.txtPrimeTerme.SelectAllOnFocus = True
    Me.txtPrimeTerme.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtPrimeTerme.Size = New System.Drawing.Size(200, 20)
    Me.txtPrimeTerme.SymbolAfter = " $"
    Me.txtPrimeTerme.SymbolBefore = ""
    Me.txtPrimeTerme.TabIndex = 8
    Me.txtPrimeTerme.TabOnEnter = True
    Me.txtPrimeTerme.Text = "0.00 $"
    Me.txtPrimeTerme.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.txtPrimeTerme.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'cbAssureur
    '
    Me.cbAssureur.AutoOrder = False
    Me.cbAssureur.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbAssureur.BackColorString = "255,255,255,255"
    Me.cbAssureur.dataColumnName = Nothing
    Me.cbAssureur.DropDownHeight = 150
    Me.cbAssureur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbAssureur.DropMeDownOnFocus = False
    Me.cbAssureur.FKIDAsso = 0
    Me.cbAssureur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbAssureur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbAssureur.ForeColorString = "255,0,0,0,0"
    Me.cbAssureur.FormattingEnabled = True
    Me.cbAssureur.IntegralHeight = False
    Me.cbAssureur.Location = New System.Drawing.Point(3, 92)
    Me.cbAssureur.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbAssureur.Name = "cbAssureur"
    Me.cbAssureur.Read_Only = False
    Me.cbAssureur.Size = New System.Drawing.Size(200, 21)
    Me.cbAssureur.TabIndex = 4
    Me.cbAssureur.TabOnEnter = True
    Me.cbAssureur.TextColorColumn = ""
    '
    'cbGEnre
    '
    Me.cbGEnre.AutoOrder = False
    Me.cbGEnre.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbGEnre.BackColorString = "255,255,255,255"
    Me.cbGEnre.dataColumnName = Nothing
    Me.cbGEnre.DropDownHeight = 150
    Me.cbGEnre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbGEnre.DropDownWidth = 350
    Me.cbGEnre.DropMeDownOnFocus = False
    Me.cbGEnre.FKIDAsso = 0
    Me.cbGEnre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbGEnre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbGEnre.ForeColorString = "255,0,0,0,0"
    Me.cbGEnre.FormattingEnabled = True
    Me.cbGEnre.IntegralHeight = False
    Me.cbGEnre.Location = New System.Drawing.Point(3, 69)
    Me.cbGEnre.MaxDropDownItems = 12
    Me.cbGEnre.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbGEnre.Name = "cbGEnre"
    Me.cbGEnre.Read_Only = False
    Me.cbGEnre.Size = New System.Drawing.Size(200, 21)
    Me.cbGEnre.TabIndex = 3
    Me.cbGEnre.TabOnEnter = True
    Me.cbGEnre.TextColorColumn = ""
    '
    'cbLigne
    '
    Me.cbLigne.AutoOrder = False
    Me.cbLigne.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbLigne.BackColorString = "255,255,255,255"
    Me.cbLigne.dataColumnName = Nothing
    Me.cbLigne.DropDownHeight = 150
    Me.cbLigne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbLigne.DropMeDownOnFocus = False
    Me.cbLigne.FKIDAsso = 0
    Me.cbLigne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbLigne.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbLigne.ForeColorString = "255,0,0,0,0"
    Me.cbLigne.FormattingEnabled = True
    Me.cbLigne.IntegralHeight = False
    Me.cbLigne.Location = New System.Drawing.Point(3, 45)
    Me.cbLigne.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbLigne.Name = "cbLigne"
    Me.cbLigne.Read_Only = False
    Me.cbLigne.Size = New System.Drawing.Size(200, 21)
    Me.cbLigne.TabIndex = 2
    Me.cbLigne.TabOnEnter = True
    Me.cbLigne.TextColorColumn = ""
    '
    'cbMode
    '
    Me.cbMode.AutoOrder = False
    Me.cbMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cbMode.BackColorString = "255,255,255,255"
    Me.cbMode.dataColumnName = Nothing
    Me.cbMode.DropDownHeight = 150
    Me.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbMode.DropMeDownOnFocus = False
    Me.cbMode.FKIDAsso = 0
    Me.cbMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.cbMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.cbMode.ForeColorString = "255,0,0,0,0"
    Me.cbMode.FormattingEnabled = True
    Me.cbMode.IntegralHeight = False
    Me.cbMode.Location = New System.Drawing.Point(3, 22)
    Me.cbMode.MyDefaultColors = System.Drawing.Color.Empty
    Me.cbMode.Name = "cbMode"
    Me.cbMode.Read_Only = False
    Me.cbMode.Size = New System.Drawing.Size(200, 21)
    Me.cbMode.TabIndex = 1
    Me.cbMode.TabOnEnter = True
    Me.cbMode.TextColorColumn = ""
    '
    'txtPolNum
    '
    Me.txtPolNum.AutoAddMeInTraduction = True
    Me.txtPolNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtPolNum.BackColorString = "255,255,255,255"
    Me.txtPolNum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.txtPolNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtPolNum.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtPolNum.ForeColorString = "255,0,0,0,0"
    Me.txtPolNum.Location = New System.Drawing.Point(3, 0)
    Me.txtPolNum.Name = "txtPolNum"
    Me.txtPolNum.Size = New System.Drawing.Size(166, 19)
    Me.txtPolNum.TabIndex = 0
    Me.txtPolNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'UcFraisDiversCharger1
    '
    Me.UcFraisDiversCharger1.AutoSize = True
    Me.UcFraisDiversCharger1.Location = New System.Drawing.Point(0, 337)
    Me.UcFraisDiversCharger1.Name = "UcFraisDiversCharger1"
    Me.UcFraisDiversCharger1.PoliceStatus = 0
    Me.UcFraisDiversCharger1.Read_Only = False
    Me.UcFraisDiversCharger1.Size = New System.Drawing.Size(200, 25)
    Me.UcFraisDiversCharger1.TabIndex = 17
    '
    'lblFDTotal
    '
    Me.lblFDTotal.AutoAddMeInTraduction = False
    Me.lblFDTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblFDTotal.BackColorString = "255,255,245,238"
    Me.lblFDTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblFDTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblFDTotal.ForeColorString = "255,0,0,0,0"
    Me.lblFDTotal.Location = New System.Drawing.Point(3, 342)
    Me.lblFDTotal.Name = "lblFDTotal"
    Me.lblFDTotal.Size = New System.Drawing.Size(200, 16)
    Me.lblFDTotal.TabIndex = 110
    Me.lblFDTotal.Text = "0.00 $"
    Me.lblFDTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblFDTotal.Visible = False
    '
    'ucHonoraireCharger1
    '
    Me.ucHonoraireCharger1.Automatique = False
    Me.ucHonoraireCharger1.HonnoraireProf = False
    Me.ucHonoraireCharger1.Location = New System.Drawing.Point(0, 314)
    Me.ucHonoraireCharger1.MaximumSize = New System.Drawing.Size(200, 23)
    Me.ucHonoraireCharger1.MinimumSize = New System.Drawing.Size(200, 23)
    Me.ucHonoraireCharger1.Name = "ucHonoraireCharger1"
    Me.ucHonoraireCharger1.PoliceStatus = 0
    Me.ucHonoraireCharger1.Read_Only = False
    Me.ucHonoraireCharger1.Size = New System.Drawing.Size(200, 23)
    Me.ucHonoraireCharger1.TabIndex = 16
    '
    'lblHonTotal
    '
    Me.lblHonTotal.AutoAddMeInTraduction = False
    Me.lblHonTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblHonTotal.BackColorString = "255,255,245,238"
    Me.lblHonTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblHonTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblHonTotal.ForeColorString = "255,0,0,0,0"
    Me.lblHonTotal.Location = New System.Drawing.Point(3, 319)
    Me.lblHonTotal.Name = "lblHonTotal"
    Me.lblHonTotal.Size = New System.Drawing.Size(200, 16)
    Me.lblHonTotal.TabIndex = 109
    Me.lblHonTotal.Text = "0.00 $"
    Me.lblHonTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblHonTotal.Visible = False
    '
    'uchcCommission
    '
    Me.uchcCommission.Automatique = False
    Me.uchcCommission.Enabled = False
    Me.uchcCommission.HonnoraireProf = False
    Me.uchcCommission.Location = New System.Drawing.Point(3, 272)
    Me.uchcCommission.MaximumSize = New System.Drawing.Size(200, 23)
    Me.uchcCommission.MinimumSize = New System.Drawing.Size(200, 23)
    Me.uchcCommission.Name = "uchcCommission"
    Me.uchcCommission.PoliceStatus = 0
    Me.uchcCommission.Read_Only = False
    Me.uchcCommission.Size = New System.Drawing.Size(200, 23)
    Me.uchcCommission.TabIndex = 13
    Me.uchcCommission.Visible = False
    '
    'lblCommissionResult
    '
    Me.lblCommissionResult.AutoAddMeInTraduction = False
    Me.lblCommissionResult.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(238, Byte), Integer))
    Me.lblCommissionResult.BackColorString = "255,255,245,238"
    Me.lblCommissionResult.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblCommissionResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.lblCommissionResult.ForeColorString = "255,0,0,0,0"
    Me.lblCommissionResult.Location = New System.Drawing.Point(47, 277)
    Me.lblCommissionResult.Name = "lblCommissionResult"
    Me.lblCommissionResult.Size = New System.Drawing.Size(156, 16)
    Me.lblCommissionResult.TabIndex = 13
    Me.lblCommissionResult.Text = "0.00 $"
    Me.lblCommissionResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'txtCommission
    '
    Me.txtCommission.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtCommission.AllowNegative = True
    Me.txtCommission.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtCommission.BackColorString = "255,255,255,255"
    Me.txtCommission.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtCommission.ChangeColorOnFocus = True
    Me.txtCommission.dataColumnName = Nothing
    Me.txtCommission.DecimalPrecision = 3
    Me.txtCommission.DisplayFormat = "0.000"
    Me.txtCommission.FKGLConfigurationPayeTypeCompte = 0
    Me.txtCommission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtCommission.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtCommission.ForeColorString = "255,0,0,0,0"
    Me.txtCommission.GLCode = 0
    Me.txtCommission.Location = New System.Drawing.Point(3, 274)
    Me.txtCommission.Name = "txtCommission"
    Me.txtCommission.SelectAllOnFocus = True
    Me.txtCommission.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtCommission.Size = New System.Drawing.Size(44, 20)
    Me.txtCommission.SymbolAfter = " %"
    Me.txtCommission.SymbolBefore = ""
    Me.txtCommission.TabIndex = 12
    Me.txtCommission.TabOnEnter = True
    Me.txtCommission.Text = "0%"
    Me.txtCommission.Value = New Decimal(New Integer() {0, 0, 0, 0})
    '
    'nbMontantNonCommision
    '
    Me.nbMontantNonCommision.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.nbMontantNonCommision.AllowNegative = True
    Me.nbMontantNonCommision.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.nbMontantNonCommision.BackColorString = "255,255,255,255"
    Me.nbMontantNonCommision.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.nbMontantNonCommision.ChangeColorOnFocus = True
    Me.nbMontantNonCommision.dataColumnName = Nothing
    Me.nbMontantNonCommision.DecimalPrecision = 2
    Me.nbMontantNonCommision.DisplayFormat = "0.00"
    Me.nbMontantNonCommision.FKGLConfigurationPayeTypeCompte = 0
    Me.nbMontantNonCommision.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.nbMontantNonCommision.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.nbMontantNonCommision.ForeColorString = "255,0,0,0,0"
    Me.nbMontantNonCommision.GLCode = 0
    Me.nbMontantNonCommision.Location = New System.Drawing.Point(104, 187)
    Me.nbMontantNonCommision.Name = "nbMontantNonCommision"
    Me.nbMontantNonCommision.SelectAllOnFocus = True
    Me.nbMontantNonCommision.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.nbMontantNonCommision.Size = New System.Drawing.Size(99, 20)
    Me.nbMontantNonCommision.SymbolAfter = " $"
    Me.nbMontantNonCommision.SymbolBefore = ""
    Me.nbMontantNonCommision.TabIndex = 115
    Me.nbMontantNonCommision.TabOnEnter = True
    Me.nbMontantNonCommision.Text = "0.00 $"
    Me.nbMontantNonCommision.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.nbMontantNonCommision.Value = New Decimal(New Integer() {0, 0, 0, 0})
    Me.nbMontantNonCommision.Visible = False
    '
    'txtCommissionProd
    '
    Me.txtCommissionProd.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
    Me.txtCommissionProd.AllowNegative = True
    Me.txtCommissionProd.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtCommissionProd.BackColorString = "255,255,255,255"
    Me.txtCommissionProd.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtCommissionProd.ChangeColorOnFocus = True
    Me.txtCommissionProd.dataColumnName = Nothing
    Me.txtCommissionProd.DecimalPrecision = 3
    Me.txtCommissionProd.DisplayFormat = "0.000"
    Me.txtCommissionProd.FKGLConfigurationPayeTypeCompte = 0
    Me.txtCommissionProd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.txtCommissionProd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    Me.txtCommissionProd.ForeColorString = "255,0,0,0,0"
    Me.txtCommissionProd.GLCode = 0
    Me.txtCommissionProd.Location = New System.Drawing.Point(53, 274)
    Me.txtCommissionProd.Name = "txtCommissionProd"
    Me.txtCommissionProd.SelectAllOnFocus = True
    Me.txtCommissionProd.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.txtCommissionProd.Size = New System.Drawing.Size(44, 20)
    Me.txtCommissionProd.SymbolAfter = " %"
    Me.txtCommissionProd.SymbolBefore = ""
    Me.txtCommissionProd.TabIndex = 116
    Me.txtCommissionProd.TabOnEnter = True
    Me.txtCommissionProd.Text = "0%"
    Me.txtCommissionProd.Value = New Decimal(New Integer() {0, 0, 0, 0})
    Me.txtCommissionProd.Visible = False
    '
    'ucPoliceAddEdit
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.txtCommissionProd)
    Me.Controls.Add(Me.chkPrimeMultiAnnee)
    Me.Controls.Add(Me.chkProrata)
    Me.Controls.Add(Me.btGenAutomatique)
    Me.Controls.Add(Me.txtNoFinancement)
    Me.Controls.Add(Me.dlkcbFinancier)
    Me.Controls.Add(Me.cbRaisonAnnulation)
    Me.Controls.Add(Me.lblSoldeResult)
    Me.Controls.Add(Me.lblSoldeCumuleResult)
    Me.Controls.Add(Me.lblCreditResult)
    Me.Controls.Add(Me.lblDebitResult)
    Me.Controls.Add(Me.lblResultTaxTPA)
    Me.Controls.Add(Me.txtTaxTPA)
    Me.Controls.Add(Me.cbProducteur)
    Me.Controls.Add(Me.txtPrimAnuel)
    Me.Controls.Add(Me.ucddcDateFin)
    Me.Controls.Add(Me.ucddcDateDebut)
    Me.Controls.Add(Me.txtNonTax)
    Me.Controls.Add(Me.txtPrimeTerme)
    Me.Controls.Add(Me.txtNoPol)
    Me.Controls.Add(Me.cbAssureur)
    Me.Controls.Add(Me.cbGEnre)
    Me.Controls.Add(Me.cbLigne)
    Me.Controls.Add(Me.cbMode)
    Me.Controls.Add(Me.txtPolNum)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.UcFraisDiversCharger1)
    Me.Controls.Add(Me.lblFDTotal)
    Me.Controls.Add(Me.ucHonoraireCharger1)
    Me.Controls.Add(Me.lblHonTotal)
    Me.Controls.Add(Me.uchcCommission)
    Me.Controls.Add(Me.lblCommissionResult)
    Me.Controls.Add(Me.txtCommission)
    Me.Controls.Add(Me.nbMontantNonCommision)
    Me.Name = "ucPoliceAddEdit"
    Me.Size = New System.Drawing.Size(210, 485)
    CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
