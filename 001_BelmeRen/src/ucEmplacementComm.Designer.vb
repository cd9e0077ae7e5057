<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmplacementComm
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEmplacementComm))
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.nbBrisMachineFranchise = New BelmeRen.EvrorenNumbox()
        Me.nbBrisMachineMontGar = New BelmeRen.EvrorenNumbox()
        Me.chkBrisMachine = New BelmeRen.EvrorenCheckBox()
        Me.nbPerteLoyerFranchise = New BelmeRen.EvrorenNumbox()
        Me.nbPerteLoyerMontGar = New BelmeRen.EvrorenNumbox()
        Me.chkPerteLoyer = New BelmeRen.EvrorenCheckBox()
        Me.nbRefoullementFranchise = New BelmeRen.EvrorenNumbox()
        Me.nbRefoullementMontGar = New BelmeRen.EvrorenNumbox()
        Me.lblucMontGar = New BelmeRen.EvrorenLabel()
        Me.lblucFranchise = New BelmeRen.EvrorenLabel()
        Me.chkRefoullement = New BelmeRen.EvrorenCheckBox()
        Me.lblMarchandise = New BelmeRen.EvrorenLabel()
        Me.chkPerteReel = New BelmeRen.EvrorenCheckBox()
        Me.ibtnDelItem = New BelmeRen.ucImageButton()
        Me.ibtnAddItem = New BelmeRen.ucImageButton()
        Me.dgvMarchandiseEtendue = New BelmeRen.EvrorenDataGridView()
        Me.lblAdress = New BelmeRen.EvrorenLabel()
        Me.nbEmpFranchise = New BelmeRen.EvrorenNumbox()
        Me.nbEmpRegProp = New BelmeRen.EvrorenNumbox()
        Me.lblEmpRegProp = New BelmeRen.EvrorenLabel()
        Me.lblEmpFranchise = New BelmeRen.EvrorenLabel()
        Me.nbEmpMonGar = New BelmeRen.EvrorenNumbox()
        Me.lblEmpMonGar = New BelmeRen.EvrorenLabel()
        CType(Me.dgvMarchandiseEtendue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nbBrisMachineFranchise
        '
        Me.nbBrisMachineFranchise.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbBrisMachineFranchise.AllowNegative = False
        Me.nbBrisMachineFranchise.BackColor = System.Drawing.SystemColors.Window
        Me.nbBrisMachineFranchise.BackColorString = "255,255,255,255"
        Me.nbBrisMachineFranchise.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbBrisMachineFranchise.ChangeColorOnFocus = True
        Me.nbBrisMachineFranchise.dataColumnName = "BrisMachineFranchise"
        Me.nbBrisMachineFranchise.DecimalPrecision = 0
        Me.nbBrisMachineFranchise.DisplayFormat = ""
        Me.nbBrisMachineFranchise.FKGLConfigurationPayeTypeCompte = 0
        Me.nbBrisMachineFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbBrisMachineFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbBrisMachineFranchise.ForeColorString = "255,0,0,0,0"
        Me.nbBrisMachineFranchise.GLCode = 0
        Me.nbBrisMachineFranchise.Location = New System.Drawing.Point(169, 247)
        Me.nbBrisMachineFranchise.Name = "nbBrisMachineFranchise"
        Me.nbBrisMachineFranchise.SelectAllOnFocus = True
        Me.nbBrisMachineFranchise.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbBrisMachineFranchise.Size = New System.Drawing.Size(84, 20)
        Me.nbBrisMachineFranchise.SymbolAfter = ""
        Me.nbBrisMachineFranchise.SymbolBefore = ""
        Me.nbBrisMachineFranchise.TabIndex = 11
        Me.nbBrisMachineFranchise.TabOnEnter = True
        Me.nbBrisMachineFranchise.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'nbBrisMachineMontGar
        '
        Me.nbBrisMachineMontGar.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbBrisMachineMontGar.AllowNegative = False
        Me.nbBrisMachineMontGar.BackColor = System.Drawing.SystemColors.Window
        Me.nbBrisMachineMontGar.BackColorString = "255,255,255,255"
        Me.nbBrisMachineMontGar.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbBrisMachineMontGar.ChangeColorOnFocus = True
        Me.nbBrisMachineMontGar.dataColumnName = "BrisMachineMontGar"
        Me.nbBrisMachineMontGar.DecimalPrecision = 0
        Me.nbBrisMachineMontGar.DisplayFormat = ""
        Me.nbBrisMachineMontGar.FKGLConfigurationPayeTypeCompte = 0
        Me.nbBrisMachineMontGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbBrisMachineMontGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbBrisMachineMontGar.ForeColorString = "255,0,0,0,0"
        Me.nbBrisMachineMontGar.GLCode = 0
        Me.nbBrisMachineMontGar.Location = New System.Drawing.Point(261, 247)
        Me.nbBrisMachineMontGar.Name = "nbBrisMachineMontGar"
        Me.nbBrisMachineMontGar.SelectAllOnFocus = True
        Me.nbBrisMachineMontGar.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbBrisMachineMontGar.Size = New System.Drawing.Size(84, 20)
        Me.nbBrisMachineMontGar.SymbolAfter = ""
        Me.nbBrisMachineMontGar.SymbolBefore = ""
        Me.nbBrisMachineMontGar.TabIndex = 12
        Me.nbBrisMachineMontGar.TabOnEnter = True
        Me.nbBrisMachineMontGar.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkBrisMachine
        '
        Me.chkBrisMachine.AutoSize = True
        Me.chkBrisMachine.BackColor = System.Drawing.Color.Transparent
        Me.chkBrisMachine.dataColumnName = "BrisMachine"
        Me.chkBrisMachine.Location = New System.Drawing.Point(32, 250)
        Me.chkBrisMachine.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkBrisMachine.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkBrisMachine.Name = "chkBrisMachine"
        Me.chkBrisMachine.NumValue = 0
        Me.chkBrisMachine.Size = New System.Drawing.Size(101, 17)
        Me.chkBrisMachine.StringValue = "0"
        Me.chkBrisMachine.TabIndex = 10
        Me.chkBrisMachine.Text = "Bris de machine"
        Me.chkBrisMachine.UseVisualStyleBackColor = False
        '
        'nbPerteLoyerFranchise
        '
        Me.nbPerteLoyerFranchise.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbPerteLoyerFranchise.AllowNegative = False
        Me.nbPerteLoyerFranchise.BackColor = System.Drawing.SystemColors.Window
        Me.nbPerteLoyerFranchise.BackColorString = "255,255,255,255"
        Me.nbPerteLoyerFranchise.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbPerteLoyerFranchise.ChangeColorOnFocus = True
        Me.nbPerteLoyerFranchise.dataColumnName = "PerteLoyerFranchise"
        Me.nbPerteLoyerFranchise.DecimalPrecision = 0
        Me.nbPerteLoyerFranchise.DisplayFormat = ""
        Me.nbPerteLoyerFranchise.FKGLConfigurationPayeTypeCompte = 0
        Me.nbPerteLoyerFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbPerteLoyerFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbPerteLoyerFranchise.ForeColorString = "255,0,0,0,0"
        Me.nbPerteLoyerFranchise.GLCode = 0
        Me.nbPerteLoyerFranchise.Location = New System.Drawing.Point(169, 226)
        Me.nbPerteLoyerFranchise.Name = "nbPerteLoyerFranchise"
        Me.nbPerteLoyerFranchise.SelectAllOnFocus = True
        Me.nbPerteLoyerFranchise.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbPerteLoyerFranchise.Size = New System.Drawing.Size(84, 20)
        Me.nbPerteLoyerFranchise.SymbolAfter = ""
        Me.nbPerteLoyerFranchise.SymbolBefore = ""
        Me.nbPerteLoyerFranchise.TabIndex = 8
        Me.nbPerteLoyerFranchise.TabOnEnter = True
        Me.nbPerteLoyerFranchise.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'nbPerteLoyerMontGar
        '
        Me.nbPerteLoyerMontGar.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbPerteLoyerMontGar.AllowNegative = False
        Me.nbPerteLoyerMontGar.BackColor = System.Drawing.SystemColors.Window
        Me.nbPerteLoyerMontGar.BackColorString = "255,255,255,255"
        Me.nbPerteLoyerMontGar.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbPerteLoyerMontGar.ChangeColorOnFocus = True
        Me.nbPerteLoyerMontGar.dataColumnName = "PerteLoyerMontGar"
        Me.nbPerteLoyerMontGar.DecimalPrecision = 0
        Me.nbPerteLoyerMontGar.DisplayFormat = ""
        Me.nbPerteLoyerMontGar.FKGLConfigurationPayeTypeCompte = 0
        Me.nbPerteLoyerMontGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbPerteLoyerMontGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbPerteLoyerMontGar.ForeColorString = "255,0,0,0,0"
        Me.nbPerteLoyerMontGar.GLCode = 0
        Me.nbPerteLoyerMontGar.Location = New System.Drawing.Point(261, 226)
        Me.nbPerteLoyerMontGar.Name = "nbPerteLoyerMontGar"
        Me.nbPerteLoyerMontGar.SelectAllOnFocus = True
        Me.nbPerteLoyerMontGar.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbPerteLoyerMontGar.Size = New System.Drawing.Size(84, 20)
        Me.nbPerteLoyerMontGar.SymbolAfter = ""
        Me.nbPerteLoyerMontGar.SymbolBefore = ""
        Me.nbPerteLoyerMontGar.TabIndex = 9
        Me.nbPerteLoyerMontGar.TabOnEnter = True
        Me.nbPerteLoyerMontGar.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkPerteLoyer
        '
        Me.chkPerteLoyer.AutoSize = True
        Me.chkPerteLoyer.BackColor = System.Drawing.Color.Transparent
        Me.chkPerteLoyer.dataColumnName = "PerteLoyer"
        Me.chkPerteLoyer.Location = New System.Drawing.Point(32, 229)
        Me.chkPerteLoyer.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkPerteLoyer.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkPerteLoyer.Name = "chkPerteLoyer"
        Me.chkPerteLoyer.NumValue = 0
        Me.chkPerteLoyer.Size = New System.Drawing.Size(91, 17)
        Me.chkPerteLoyer.StringValue = "0"
        Me.chkPerteLoyer.TabIndex = 7
        Me.chkPerteLoyer.Text = "Perte de loyer"
        Me.chkPerteLoyer.UseVisualStyleBackColor = False
        '
        'nbRefoullementFranchise
        '
        Me.nbRefoullementFranchise.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbRefoullementFranchise.AllowNegative = False
        Me.nbRefoullementFranchise.BackColor = System.Drawing.SystemColors.Window
        Me.nbRefoullementFranchise.BackColorString = "255,255,255,255"
        Me.nbRefoullementFranchise.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbRefoullementFranchise.ChangeColorOnFocus = True
        Me.nbRefoullementFranchise.dataColumnName = "RefoulementEgoutFranchise"
        Me.nbRefoullementFranchise.DecimalPrecision = 0
        Me.nbRefoullementFranchise.DisplayFormat = ""
        Me.nbRefoullementFranchise.FKGLConfigurationPayeTypeCompte = 0
        Me.nbRefoullementFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbRefoullementFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbRefoullementFranchise.ForeColorString = "255,0,0,0,0"
        Me.nbRefoullementFranchise.GLCode = 0
        Me.nbRefoullementFranchise.Location = New System.Drawing.Point(169, 205)
        Me.nbRefoullementFranchise.Name = "nbRefoullementFranchise"
        Me.nbRefoullementFranchise.SelectAllOnFocus = True
        Me.nbRefoullementFranchise.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbRefoullementFranchise.Size = New System.Drawing.Size(84, 20)
        Me.nbRefoullementFranchise.SymbolAfter = ""
        Me.nbRefoullementFranchise.SymbolBefore = ""
        Me.nbRefoullementFranchise.TabIndex = 5
        Me.nbRefoullementFranchise.TabOnEnter = True
        Me.nbRefoullementFranchise.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'nbRefoullementMontGar
        '
        Me.nbRefoullementMontGar.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbRefoullementMontGar.AllowNegative = False
        Me.nbRefoullementMontGar.BackColor = System.Drawing.SystemColors.Window
        Me.nbRefoullementMontGar.BackColorString = "255,255,255,255"
        Me.nbRefoullementMontGar.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbRefoullementMontGar.ChangeColorOnFocus = True
        Me.nbRefoullementMontGar.dataColumnName = "RefoulementEgoutMontGar"
        Me.nbRefoullementMontGar.DecimalPrecision = 0
        Me.nbRefoullementMontGar.DisplayFormat = ""
        Me.nbRefoullementMontGar.FKGLConfigurationPayeTypeCompte = 0
        Me.nbRefoullementMontGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbRefoullementMontGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbRefoullementMontGar.ForeColorString = "255,0,0,0,0"
        Me.nbRefoullementMontGar.GLCode = 0
        Me.nbRefoullementMontGar.Location = New System.Drawing.Point(261, 205)
        Me.nbRefoullementMontGar.Name = "nbRefoullementMontGar"
        Me.nbRefoullementMontGar.SelectAllOnFocus = True
        Me.nbRefoullementMontGar.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbRefoullementMontGar.Size = New System.Drawing.Size(84, 20)
        Me.nbRefoullementMontGar.SymbolAfter = ""
        Me.nbRefoullementMontGar.SymbolBefore = ""
        Me.nbRefoullementMontGar.TabIndex = 6
        Me.nbRefoullementMontGar.TabOnEnter = True
        Me.nbRefoullementMontGar.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblucMontGar
        '
        Me.lblucMontGar.AutoAddMeInTraduction = True
        Me.lblucMontGar.AutoSize = True
        Me.lblucMontGar.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblucMontGar.BackColorString = "0,255,255,255"
        Me.lblucMontGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblucMontGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblucMontGar.ForeColorString = "255,0,0,0,0"
        Me.lblucMontGar.Location = New System.Drawing.Point(258, 189)
        Me.lblucMontGar.Name = "lblucMontGar"
        Me.lblucMontGar.Size = New System.Drawing.Size(87, 13)
        Me.lblucMontGar.TabIndex = 13
        Me.lblucMontGar.Text = "Montant garantie"
        '
        'lblucFranchise
        '
        Me.lblucFranchise.AutoAddMeInTraduction = True
        Me.lblucFranchise.AutoSize = True
        Me.lblucFranchise.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblucFranchise.BackColorString = "0,255,255,255"
        Me.lblucFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblucFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblucFranchise.ForeColorString = "255,0,0,0,0"
        Me.lblucFranchise.Location = New System.Drawing.Point(183, 189)
        Me.lblucFranchise.Name = "lblucFranchise"
        Me.lblucFranchise.Size = New System.Drawing.Size(53, 13)
        Me.lblucFranchise.TabIndex = 12
        Me.lblucFranchise.Text = "Franchise"
        '
        'chkRefoullement
        '
        Me.chkRefoullement.AutoSize = True
        Me.chkRefoullement.BackColor = System.Drawing.Color.Transparent
        Me.chkRefoullement.dataColumnName = "RefoulementEgout"
        Me.chkRefoullement.Location = New System.Drawing.Point(32, 208)
        Me.chkRefoullement.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkRefoullement.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkRefoullement.Name = "chkRefoullement"
        Me.chkRefoullement.NumValue = 0
        Me.chkRefoullement.Size = New System.Drawing.Size(129, 17)
        Me.chkRefoullement.StringValue = "0"
        Me.chkRefoullement.TabIndex = 4
        Me.chkRefoullement.Text = "Refoulement d'égouts"
        Me.chkRefoullement.UseVisualStyleBackColor = False
        '
        'lblMarchandise
        '
        Me.lblMarchandise.AutoAddMeInTraduction = True
        Me.lblMarchandise.AutoSize = True
        Me.lblMarchandise.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblMarchandise.BackColorString = "0,255,255,255"
        Me.lblMarchandise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMarchandise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMarchandise.ForeColorString = "255,0,0,0,1"
        Me.lblMarchandise.Location = New System.Drawing.Point(29, 30)
        Me.lblMarchandise.Name = "lblMarchandise"
        Me.lblMarchandise.Size = New System.Drawing.Size(204, 13)
        Me.lblMarchandise.TabIndex = 10
        Me.lblMarchandise.Text = "Bâtiments, matériel et marchandise"
        '
        'chkPerteReel
        '
        Me.chkPerteReel.AutoSize = True
        Me.chkPerteReel.BackColor = System.Drawing.Color.Transparent
        Me.chkPerteReel.dataColumnName = "PerteReel"
        Me.chkPerteReel.Location = New System.Drawing.Point(32, 190)
        Me.chkPerteReel.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkPerteReel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkPerteReel.Name = "chkPerteReel"
        Me.chkPerteReel.NumValue = 0
        Me.chkPerteReel.Size = New System.Drawing.Size(107, 17)
        Me.chkPerteReel.StringValue = "0"
        Me.chkPerteReel.TabIndex = 3
        Me.chkPerteReel.Text = "Perte réelle subie"
        Me.chkPerteReel.UseVisualStyleBackColor = False
        '
        'ibtnDelItem
        '
        Me.ibtnDelItem.Backcolor_Selected = System.Drawing.Color.Blue
        Me.ibtnDelItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ibtnDelItem.Image = CType(resources.GetObject("ibtnDelItem.Image"), System.Drawing.Image)
        Me.ibtnDelItem.Location = New System.Drawing.Point(0, 110)
        Me.ibtnDelItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ibtnDelItem.Name = "ibtnDelItem"
        Me.ibtnDelItem.ScanMyChildrenForSetEvent = False
        Me.ibtnDelItem.ScanMyChildrenForTraduction = False
        Me.ibtnDelItem.Size = New System.Drawing.Size(30, 17)
        Me.ibtnDelItem.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.ibtnDelItem.TabIndex = 1
        Me.ibtnDelItem.TourPadding = 2
        '
        'ibtnAddItem
        '
        Me.ibtnAddItem.Backcolor_Selected = System.Drawing.Color.Blue
        Me.ibtnAddItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ibtnAddItem.Image = CType(resources.GetObject("ibtnAddItem.Image"), System.Drawing.Image)
        Me.ibtnAddItem.Location = New System.Drawing.Point(0, 88)
        Me.ibtnAddItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ibtnAddItem.Name = "ibtnAddItem"
        Me.ibtnAddItem.ScanMyChildrenForSetEvent = False
        Me.ibtnAddItem.ScanMyChildrenForTraduction = False
        Me.ibtnAddItem.Size = New System.Drawing.Size(30, 17)
        Me.ibtnAddItem.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.ibtnAddItem.TabIndex = 0
        Me.ibtnAddItem.TourPadding = 2
        '
        'dgvMarchandiseEtendue
        '
        Me.dgvMarchandiseEtendue.AllowUserToResizeRows = False
        Me.dgvMarchandiseEtendue.AllowUserToSortColumns = False
        Me.dgvMarchandiseEtendue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMarchandiseEtendue.BackgroundColor = System.Drawing.SystemColors.AppWorkspace
        Me.dgvMarchandiseEtendue.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.AppWorkspace
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMarchandiseEtendue.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvMarchandiseEtendue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMarchandiseEtendue.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvMarchandiseEtendue.EnableHeadersVisualStyles = False
        Me.dgvMarchandiseEtendue.HeaderPadding = 20
        Me.dgvMarchandiseEtendue.HeaderTextDegrees = 0
        Me.dgvMarchandiseEtendue.HideOtherLanguageColumns = False
        Me.dgvMarchandiseEtendue.Location = New System.Drawing.Point(32, 88)
        Me.dgvMarchandiseEtendue.Name = "dgvMarchandiseEtendue"
        Me.dgvMarchandiseEtendue.RowHeadersVisible = False
        Me.dgvMarchandiseEtendue.ShowColumnsSelector = False
        Me.dgvMarchandiseEtendue.Size = New System.Drawing.Size(328, 96)
        Me.dgvMarchandiseEtendue.TabIndex = 2
        Me.dgvMarchandiseEtendue.TabOnEnter = True
        '
        'lblAdress
        '
        Me.lblAdress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdress.AutoAddMeInTraduction = True
        Me.lblAdress.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblAdress.BackColorString = "0,255,255,255"
        Me.lblAdress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblAdress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAdress.ForeColorString = "255,0,0,0,0"
        Me.lblAdress.Location = New System.Drawing.Point(5, 3)
        Me.lblAdress.Name = "lblAdress"
        Me.lblAdress.Size = New System.Drawing.Size(357, 27)
        Me.lblAdress.TabIndex = 0
        Me.lblAdress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nbEmpFranchise
        '
        Me.nbEmpFranchise.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbEmpFranchise.AllowNegative = False
        Me.nbEmpFranchise.BackColor = System.Drawing.SystemColors.Window
        Me.nbEmpFranchise.BackColorString = "255,255,255,255"
        Me.nbEmpFranchise.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbEmpFranchise.ChangeColorOnFocus = True
        Me.nbEmpFranchise.dataColumnName = "Franchise"
        Me.nbEmpFranchise.DecimalPrecision = 0
        Me.nbEmpFranchise.DisplayFormat = ""
        Me.nbEmpFranchise.FKGLConfigurationPayeTypeCompte = 0
        Me.nbEmpFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbEmpFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbEmpFranchise.ForeColorString = "255,0,0,0,0"
        Me.nbEmpFranchise.GLCode = 0
        Me.nbEmpFranchise.Location = New System.Drawing.Point(46, 62)
        Me.nbEmpFranchise.Name = "nbEmpFranchise"
        Me.nbEmpFranchise.SelectAllOnFocus = True
        Me.nbEmpFranchise.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbEmpFranchise.Size = New System.Drawing.Size(84, 20)
        Me.nbEmpFranchise.SymbolAfter = ""
        Me.nbEmpFranchise.SymbolBefore = ""
        Me.nbEmpFranchise.TabIndex = 14
        Me.nbEmpFranchise.TabOnEnter = True
        Me.nbEmpFranchise.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'nbEmpRegProp
        '
        Me.nbEmpRegProp.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbEmpRegProp.AllowNegative = False
        Me.nbEmpRegProp.BackColor = System.Drawing.SystemColors.Window
        Me.nbEmpRegProp.BackColorString = "255,255,255,255"
        Me.nbEmpRegProp.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbEmpRegProp.ChangeColorOnFocus = True
        Me.nbEmpRegProp.dataColumnName = "RegProp"
        Me.nbEmpRegProp.DecimalPrecision = 0
        Me.nbEmpRegProp.DisplayFormat = ""
        Me.nbEmpRegProp.FKGLConfigurationPayeTypeCompte = 0
        Me.nbEmpRegProp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbEmpRegProp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbEmpRegProp.ForeColorString = "255,0,0,0,0"
        Me.nbEmpRegProp.GLCode = 0
        Me.nbEmpRegProp.Location = New System.Drawing.Point(155, 62)
        Me.nbEmpRegProp.Name = "nbEmpRegProp"
        Me.nbEmpRegProp.SelectAllOnFocus = True
        Me.nbEmpRegProp.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbEmpRegProp.Size = New System.Drawing.Size(84, 20)
        Me.nbEmpRegProp.SymbolAfter = ""
        Me.nbEmpRegProp.SymbolBefore = ""
        Me.nbEmpRegProp.TabIndex = 15
        Me.nbEmpRegProp.TabOnEnter = True
        Me.nbEmpRegProp.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblEmpRegProp
        '
        Me.lblEmpRegProp.AutoAddMeInTraduction = True
        Me.lblEmpRegProp.AutoSize = True
        Me.lblEmpRegProp.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEmpRegProp.BackColorString = "0,255,255,255"
        Me.lblEmpRegProp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblEmpRegProp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEmpRegProp.ForeColorString = "255,0,0,0,0"
        Me.lblEmpRegProp.Location = New System.Drawing.Point(152, 46)
        Me.lblEmpRegProp.Name = "lblEmpRegProp"
        Me.lblEmpRegProp.Size = New System.Drawing.Size(62, 13)
        Me.lblEmpRegProp.TabIndex = 17
        Me.lblEmpRegProp.Text = "Regle prop."
        '
        'lblEmpFranchise
        '
        Me.lblEmpFranchise.AutoAddMeInTraduction = True
        Me.lblEmpFranchise.AutoSize = True
        Me.lblEmpFranchise.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEmpFranchise.BackColorString = "0,255,255,255"
        Me.lblEmpFranchise.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblEmpFranchise.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEmpFranchise.ForeColorString = "255,0,0,0,0"
        Me.lblEmpFranchise.Location = New System.Drawing.Point(60, 46)
        Me.lblEmpFranchise.Name = "lblEmpFranchise"
        Me.lblEmpFranchise.Size = New System.Drawing.Size(53, 13)
        Me.lblEmpFranchise.TabIndex = 16
        Me.lblEmpFranchise.Text = "Franchise"
        '
        'nbEmpMonGar
        '
        Me.nbEmpMonGar.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbEmpMonGar.AllowNegative = False
        Me.nbEmpMonGar.BackColor = System.Drawing.SystemColors.Window
        Me.nbEmpMonGar.BackColorString = "255,255,255,255"
        Me.nbEmpMonGar.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbEmpMonGar.ChangeColorOnFocus = True
        Me.nbEmpMonGar.dataColumnName = "MontantGar"
        Me.nbEmpMonGar.DecimalPrecision = 0
        Me.nbEmpMonGar.DisplayFormat = ""
        Me.nbEmpMonGar.FKGLConfigurationPayeTypeCompte = 0
        Me.nbEmpMonGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbEmpMonGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbEmpMonGar.ForeColorString = "255,0,0,0,0"
        Me.nbEmpMonGar.GLCode = 0
        Me.nbEmpMonGar.Location = New System.Drawing.Point(262, 62)
        Me.nbEmpMonGar.Name = "nbEmpMonGar"
        Me.nbEmpMonGar.SelectAllOnFocus = True
        Me.nbEmpMonGar.SetBackColor = System.Drawing.SystemColors.Window
        Me.nbEmpMonGar.Size = New System.Drawing.Size(84, 20)
        Me.nbEmpMonGar.SymbolAfter = ""
        Me.nbEmpMonGar.SymbolBefore = ""
        Me.nbEmpMonGar.TabIndex = 18
        Me.nbEmpMonGar.TabOnEnter = True
        Me.nbEmpMonGar.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblEmpMonGar
        '
        Me.lblEmpMonGar.AutoAddMeInTraduction = True
        Me.lblEmpMonGar.AutoSize = True
        Me.lblEmpMonGar.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEmpMonGar.BackColorString = "0,255,255,255"
        Me.lblEmpMonGar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblEmpMonGar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEmpMonGar.ForeColorString = "255,0,0,0,0"
        Me.lblEmpMonGar.Location = New System.Drawing.Point(259, 46)
        Me.lblEmpMonGar.Name = "lblEmpMonGar"
        Me.lblEmpMonGar.Size = New System.Drawing.Size(87, 13)
        Me.lblEmpMonGar.TabIndex = 19
        Me.lblEmpMonGar.Text = "Montant garantie"
        '
        'ucEmplacementComm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.nbEmpMonGar)
        Me.Controls.Add(Me.lblEmpMonGar)
        Me.Controls.Add(Me.nbEmpFranchise)
        Me.Controls.Add(Me.nbEmpRegProp)
        Me.Controls.Add(Me.lblEmpRegProp)
        Me.Controls.Add(Me.lblEmpFranchise)
        Me.Controls.Add(Me.nbBrisMachineFranchise)
        Me.Controls.Add(Me.nbBrisMachineMontGar)
        Me.Controls.Add(Me.chkBrisMachine)
        Me.Controls.Add(Me.nbPerteLoyerFranchise)
        Me.Controls.Add(Me.nbPerteLoyerMontGar)
        Me.Controls.Add(Me.chkPerteLoyer)
        Me.Controls.Add(Me.nbRefoullementFranchise)
        Me.Controls.Add(Me.nbRefoullementMontGar)
        Me.Controls.Add(Me.lblucMontGar)
        Me.Controls.Add(Me.lblucFranchise)
        Me.Controls.Add(Me.chkRefoullement)
        Me.Controls.Add(Me.lblMarchandise)
        Me.Controls.Add(Me.chkPerteReel)
        Me.Controls.Add(Me.ibtnDelItem)
        Me.Controls.Add(Me.ibtnAddItem)
        Me.Controls.Add(Me.dgvMarchandiseEtendue)
        Me.Controls.Add(Me.lblAdress)
        Me.MinimumSize = New System.Drawing.Size(349, 180)
        Me.Name = "ucEmplacementComm"
        Me.Size = New System.Drawing.Size(363, 279)
        CType(Me.dgvMarchandiseEtendue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAdress As BelmeRen.EvrorenLabel
    Friend WithEvents dgvMarchandiseEtendue As BelmeRen.EvrorenDataGridView
    Friend WithEvents ibtnDelItem As BelmeRen.ucImageButton
    Friend WithEvents ibtnAddItem As BelmeRen.ucImageButton
    Friend WithEvents chkPerteReel As BelmeRen.EvrorenCheckBox
    Friend WithEvents lblMarchandise As BelmeRen.EvrorenLabel
    Friend WithEvents chkRefoullement As BelmeRen.EvrorenCheckBox
    Friend WithEvents lblucFranchise As BelmeRen.EvrorenLabel
    Friend WithEvents lblucMontGar As BelmeRen.EvrorenLabel
    Friend WithEvents nbRefoullementMontGar As BelmeRen.EvrorenNumbox
    Friend WithEvents nbRefoullementFranchise As BelmeRen.EvrorenNumbox
    Friend WithEvents nbPerteLoyerFranchise As BelmeRen.EvrorenNumbox
    Friend WithEvents nbPerteLoyerMontGar As BelmeRen.EvrorenNumbox
    Friend WithEvents chkPerteLoyer As BelmeRen.EvrorenCheckBox
    Friend WithEvents nbBrisMachineFranchise As BelmeRen.EvrorenNumbox
    Friend WithEvents nbBrisMachineMontGar As BelmeRen.EvrorenNumbox
    Friend WithEvents chkBrisMachine As BelmeRen.EvrorenCheckBox
    Friend WithEvents nbEmpFranchise As BelmeRen.EvrorenNumbox
    Friend WithEvents nbEmpRegProp As BelmeRen.EvrorenNumbox
    Friend WithEvents lblEmpRegProp As BelmeRen.EvrorenLabel
    Friend WithEvents lblEmpFranchise As BelmeRen.EvrorenLabel
    Friend WithEvents nbEmpMonGar As BelmeRen.EvrorenNumbox
    Friend WithEvents lblEmpMonGar As BelmeRen.EvrorenLabel

End Class
