<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecherche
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.lblStatut = New System.Windows.Forms.Label
        Me.clstStatus = New System.Windows.Forms.CheckedListBox
        Me.btnQuitter = New BelmeRen.EvrorenButton
        Me.btnOuvrirSelection = New BelmeRen.EvrorenButton
        Me.txtAddress = New BelmeRen.EvrorenTextbox
        Me.txtEmail = New BelmeRen.EvrorenTextbox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.txtNoPol = New BelmeRen.EvrorenTextbox
        Me.dgvResult = New BelmeRen.EvrorenDataGridView
        Me.lblNoPol = New System.Windows.Forms.Label
        Me.cbTypeSearch = New BelmeRen.EvrorenCombobox
        Me.btnSearch = New BelmeRen.EvrorenButton
        Me.lblProd = New System.Windows.Forms.Label
        Me.txtNom = New BelmeRen.EvrorenTextbox
        Me.clstProd = New System.Windows.Forms.CheckedListBox
        Me.lblModule = New System.Windows.Forms.Label
        Me.clstModule = New System.Windows.Forms.CheckedListBox
        Me.lblSucc = New System.Windows.Forms.Label
        Me.clstSucc = New System.Windows.Forms.CheckedListBox
        Me.lblNom = New System.Windows.Forms.Label
        Me.lblNoTel = New System.Windows.Forms.Label
        Me.txtNoTel = New BelmeRen.EvrorenTextbox
        Me.numFicheClient = New BelmeRen.EvrorenNumbox
        Me.lblFicheClient = New System.Windows.Forms.Label
        Me.txtReference = New BelmeRen.EvrorenTextbox
        Me.lblReference = New System.Windows.Forms.Label
        Me.lblNoFinancier = New System.Windows.Forms.Label
        Me.txtNoContraFinancement = New BelmeRen.EvrorenTextbox
        Me.btnClearSavedLayout = New BelmeRen.EvrorenButton
        Me.btnSaveLayout = New BelmeRen.EvrorenButton
        Me.chkShowCancelPolicies = New BelmeRen.EvrorenCheckBox
        Me.lblNoFact = New System.Windows.Forms.Label
        Me.txtNoFact = New BelmeRen.EvrorenTextbox
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStatut
        '
        Me.lblStatut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatut.BackColor = System.Drawing.Color.Transparent
        Me.lblStatut.Location = New System.Drawing.Point(5, 487)
        Me.lblStatut.Name = "lblStatut"
        Me.lblStatut.Size = New System.Drawing.Size(72, 16)
        Me.lblStatut.TabIndex = 22
        Me.lblStatut.Text = "Statut"
        '
        'clstStatus
        '
        Me.clstStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clstStatus.CheckOnClick = True
        Me.clstStatus.FormattingEnabled = True
        Me.clstStatus.Location = New System.Drawing.Point(77, 487)
        Me.clstStatus.Name = "clstStatus"
        Me.clstStatus.Size = New System.Drawing.Size(120, 79)
        Me.clstStatus.TabIndex = 23
        '
        'btnQuitter
        '
        Me.btnQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuitter.BackColor = System.Drawing.SystemColors.Control
        Me.btnQuitter.Location = New System.Drawing.Point(641, 629)
        Me.btnQuitter.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnQuitter.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.RelativeControlName = ""
        Me.btnQuitter.Size = New System.Drawing.Size(75, 23)
        Me.btnQuitter.TabIndex = 29
        Me.btnQuitter.Text = "Quitter"
        Me.btnQuitter.UseVisualStyleBackColor = True
        '
        'btnOuvrirSelection
        '
        Me.btnOuvrirSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOuvrirSelection.BackColor = System.Drawing.SystemColors.Control
        Me.btnOuvrirSelection.Location = New System.Drawing.Point(428, 627)
        Me.btnOuvrirSelection.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnOuvrirSelection.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnOuvrirSelection.Name = "btnOuvrirSelection"
        Me.btnOuvrirSelection.RelativeControlName = ""
        Me.btnOuvrirSelection.Size = New System.Drawing.Size(105, 23)
        Me.btnOuvrirSelection.TabIndex = 28
        Me.btnOuvrirSelection.Text = "Ouvrir sélection"
        Me.btnOuvrirSelection.UseVisualStyleBackColor = True
        '
        'txtAddress
        '
        Me.txtAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAddress.BackColorString = "255,255,255,255"
        Me.txtAddress.CapitalizeFistLetter = False
        Me.txtAddress.ChangeBackColorOnFocus = True
        Me.txtAddress.dataColumnName = Nothing
        Me.txtAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtAddress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtAddress.ForeColorString = "255,0,0,0,0"
        Me.txtAddress.Location = New System.Drawing.Point(78, 103)
        Me.txtAddress.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAddress.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.SelectAllOnFocus = True
        Me.txtAddress.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAddress.Size = New System.Drawing.Size(120, 20)
        Me.txtAddress.TabIndex = 9
        Me.txtAddress.TabOnEnter = False
        '
        'txtEmail
        '
        Me.txtEmail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEmail.BackColorString = "255,255,255,255"
        Me.txtEmail.CapitalizeFistLetter = False
        Me.txtEmail.ChangeBackColorOnFocus = True
        Me.txtEmail.dataColumnName = Nothing
        Me.txtEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtEmail.ForeColorString = "255,0,0,0,0"
        Me.txtEmail.Location = New System.Drawing.Point(78, 78)
        Me.txtEmail.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEmail.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.SelectAllOnFocus = True
        Me.txtEmail.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEmail.Size = New System.Drawing.Size(120, 20)
        Me.txtEmail.TabIndex = 7
        Me.txtEmail.TabOnEnter = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(4, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Courriel"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(4, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Addresse"
        '
        'lblType
        '
        Me.lblType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblType.BackColor = System.Drawing.Color.Transparent
        Me.lblType.Location = New System.Drawing.Point(4, 598)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(72, 16)
        Me.lblType.TabIndex = 24
        Me.lblType.Text = "Type"
        '
        'txtNoPol
        '
        Me.txtNoPol.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoPol.BackColorString = "255,255,255,255"
        Me.txtNoPol.CapitalizeFistLetter = False
        Me.txtNoPol.ChangeBackColorOnFocus = True
        Me.txtNoPol.dataColumnName = Nothing
        Me.txtNoPol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoPol.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoPol.ForeColorString = "255,0,0,0,0"
        Me.txtNoPol.Location = New System.Drawing.Point(78, 30)
        Me.txtNoPol.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoPol.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNoPol.Name = "txtNoPol"
        Me.txtNoPol.SelectAllOnFocus = True
        Me.txtNoPol.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoPol.Size = New System.Drawing.Size(120, 20)
        Me.txtNoPol.TabIndex = 3
        Me.txtNoPol.TabOnEnter = False
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToSortColumns = False
        Me.dgvResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvResult.BackgroundColor = System.Drawing.SystemColors.AppWorkspace
        Me.dgvResult.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvResult.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvResult.EnableHeadersVisualStyles = False
        Me.dgvResult.HeaderPadding = 20
        Me.dgvResult.HeaderTextDegrees = 0
        Me.dgvResult.HideOtherLanguageColumns = False
        Me.dgvResult.Location = New System.Drawing.Point(214, 6)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.RowHeadersVisible = False
        Me.dgvResult.ShowColumnsSelector = False
        Me.dgvResult.Size = New System.Drawing.Size(503, 615)
        Me.dgvResult.TabIndex = 27
        Me.dgvResult.TabOnEnter = False
        '
        'lblNoPol
        '
        Me.lblNoPol.BackColor = System.Drawing.Color.Transparent
        Me.lblNoPol.Location = New System.Drawing.Point(4, 33)
        Me.lblNoPol.Name = "lblNoPol"
        Me.lblNoPol.Size = New System.Drawing.Size(72, 16)
        Me.lblNoPol.TabIndex = 2
        Me.lblNoPol.Text = "No. Police"
        '
        'cbTypeSearch
        '
        Me.cbTypeSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbTypeSearch.AutoOrder = False
        Me.cbTypeSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbTypeSearch.BackColorString = "255,255,255,255"
        Me.cbTypeSearch.dataColumnName = Nothing
        Me.cbTypeSearch.DropDownHeight = 150
        Me.cbTypeSearch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTypeSearch.DropMeDownOnFocus = False
        Me.cbTypeSearch.FKIDAsso = 0
        Me.cbTypeSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTypeSearch.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbTypeSearch.ForeColorString = "255,0,0,0,0"
        Me.cbTypeSearch.FormattingEnabled = True
        Me.cbTypeSearch.IntegralHeight = False
        Me.cbTypeSearch.Items.AddRange(New Object() {"Et", "Ou"})
        Me.cbTypeSearch.Location = New System.Drawing.Point(76, 595)
        Me.cbTypeSearch.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbTypeSearch.Name = "cbTypeSearch"
        Me.cbTypeSearch.Read_Only = False
        Me.cbTypeSearch.Size = New System.Drawing.Size(121, 21)
        Me.cbTypeSearch.TabIndex = 25
        Me.cbTypeSearch.TabOnEnter = True
        Me.cbTypeSearch.TextColorColumn = ""
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.Location = New System.Drawing.Point(7, 622)
        Me.btnSearch.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSearch.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.RelativeControlName = ""
        Me.btnSearch.Size = New System.Drawing.Size(119, 23)
        Me.btnSearch.TabIndex = 26
        Me.btnSearch.Text = "Rechercher"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lblProd
        '
        Me.lblProd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProd.BackColor = System.Drawing.Color.Transparent
        Me.lblProd.Location = New System.Drawing.Point(5, 402)
        Me.lblProd.Name = "lblProd"
        Me.lblProd.Size = New System.Drawing.Size(72, 16)
        Me.lblProd.TabIndex = 20
        Me.lblProd.Text = "Producteur"
        '
        'txtNom
        '
        Me.txtNom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.BackColorString = "255,255,255,255"
        Me.txtNom.CapitalizeFistLetter = False
        Me.txtNom.ChangeBackColorOnFocus = True
        Me.txtNom.dataColumnName = Nothing
        Me.txtNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNom.ForeColorString = "255,0,0,0,0"
        Me.txtNom.Location = New System.Drawing.Point(78, 6)
        Me.txtNom.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNom.Name = "txtNom"
        Me.txtNom.SelectAllOnFocus = True
        Me.txtNom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.Size = New System.Drawing.Size(120, 20)
        Me.txtNom.TabIndex = 1
        Me.txtNom.TabOnEnter = False
        '
        'clstProd
        '
        Me.clstProd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clstProd.CheckOnClick = True
        Me.clstProd.FormattingEnabled = True
        Me.clstProd.Location = New System.Drawing.Point(77, 402)
        Me.clstProd.Name = "clstProd"
        Me.clstProd.Size = New System.Drawing.Size(120, 79)
        Me.clstProd.TabIndex = 21
        '
        'lblModule
        '
        Me.lblModule.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblModule.BackColor = System.Drawing.Color.Transparent
        Me.lblModule.Location = New System.Drawing.Point(5, 317)
        Me.lblModule.Name = "lblModule"
        Me.lblModule.Size = New System.Drawing.Size(72, 16)
        Me.lblModule.TabIndex = 18
        Me.lblModule.Text = "Module"
        '
        'clstModule
        '
        Me.clstModule.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clstModule.CheckOnClick = True
        Me.clstModule.FormattingEnabled = True
        Me.clstModule.Location = New System.Drawing.Point(77, 317)
        Me.clstModule.Name = "clstModule"
        Me.clstModule.Size = New System.Drawing.Size(120, 79)
        Me.clstModule.TabIndex = 19
        '
        'lblSucc
        '
        Me.lblSucc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSucc.BackColor = System.Drawing.Color.Transparent
        Me.lblSucc.Location = New System.Drawing.Point(5, 241)
        Me.lblSucc.Name = "lblSucc"
        Me.lblSucc.Size = New System.Drawing.Size(72, 16)
        Me.lblSucc.TabIndex = 16
        Me.lblSucc.Text = "Succ."
        '
        'clstSucc
        '
        Me.clstSucc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.clstSucc.CheckOnClick = True
        Me.clstSucc.FormattingEnabled = True
        Me.clstSucc.Location = New System.Drawing.Point(78, 232)
        Me.clstSucc.Name = "clstSucc"
        Me.clstSucc.Size = New System.Drawing.Size(120, 79)
        Me.clstSucc.TabIndex = 17
        '
        'lblNom
        '
        Me.lblNom.BackColor = System.Drawing.Color.Transparent
        Me.lblNom.Location = New System.Drawing.Point(4, 9)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Size = New System.Drawing.Size(72, 16)
        Me.lblNom.TabIndex = 0
        Me.lblNom.Text = "Nom"
        '
        'lblNoTel
        '
        Me.lblNoTel.BackColor = System.Drawing.Color.Transparent
        Me.lblNoTel.Location = New System.Drawing.Point(4, 57)
        Me.lblNoTel.Name = "lblNoTel"
        Me.lblNoTel.Size = New System.Drawing.Size(72, 16)
        Me.lblNoTel.TabIndex = 4
        Me.lblNoTel.Text = "No. Tel."
        '
        'txtNoTel
        '
        Me.txtNoTel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoTel.BackColorString = "255,255,255,255"
        Me.txtNoTel.CapitalizeFistLetter = False
        Me.txtNoTel.ChangeBackColorOnFocus = True
        Me.txtNoTel.dataColumnName = Nothing
        Me.txtNoTel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoTel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoTel.ForeColorString = "255,0,0,0,0"
        Me.txtNoTel.Location = New System.Drawing.Point(78, 54)
        Me.txtNoTel.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoTel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNoTel.Name = "txtNoTel"
        Me.txtNoTel.SelectAllOnFocus = True
        Me.txtNoTel.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoTel.Size = New System.Drawing.Size(119, 20)
        Me.txtNoTel.TabIndex = 5
        Me.txtNoTel.TabOnEnter = False
        '
        'numFicheClient
        '
        Me.numFicheClient.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.numFicheClient.AllowNegative = False
        Me.numFicheClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.numFicheClient.BackColorString = "255,255,255,255"
        Me.numFicheClient.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numFicheClient.ChangeColorOnFocus = True
        Me.numFicheClient.dataColumnName = Nothing
        Me.numFicheClient.DecimalPrecision = 2
        Me.numFicheClient.DisplayFormat = ""
        Me.numFicheClient.FKGLConfigurationPayeTypeCompte = 0
        Me.numFicheClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.numFicheClient.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.numFicheClient.ForeColorString = "255,0,0,0,0"
        Me.numFicheClient.GLCode = 0
        Me.numFicheClient.Location = New System.Drawing.Point(77, 153)
        Me.numFicheClient.Name = "numFicheClient"
        Me.numFicheClient.SelectAllOnFocus = True
        Me.numFicheClient.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.numFicheClient.Size = New System.Drawing.Size(120, 20)
        Me.numFicheClient.SymbolAfter = ""
        Me.numFicheClient.SymbolBefore = ""
        Me.numFicheClient.TabIndex = 13
        Me.numFicheClient.TabOnEnter = False
        Me.numFicheClient.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblFicheClient
        '
        Me.lblFicheClient.BackColor = System.Drawing.Color.Transparent
        Me.lblFicheClient.Location = New System.Drawing.Point(4, 156)
        Me.lblFicheClient.Name = "lblFicheClient"
        Me.lblFicheClient.Size = New System.Drawing.Size(72, 16)
        Me.lblFicheClient.TabIndex = 12
        Me.lblFicheClient.Text = "Fiche client"
        '
        'txtReference
        '
        Me.txtReference.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtReference.BackColorString = "255,255,255,255"
        Me.txtReference.CapitalizeFistLetter = False
        Me.txtReference.ChangeBackColorOnFocus = True
        Me.txtReference.dataColumnName = Nothing
        Me.txtReference.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtReference.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtReference.ForeColorString = "255,0,0,0,0"
        Me.txtReference.Location = New System.Drawing.Point(78, 127)
        Me.txtReference.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtReference.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtReference.Name = "txtReference"
        Me.txtReference.SelectAllOnFocus = True
        Me.txtReference.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtReference.Size = New System.Drawing.Size(120, 20)
        Me.txtReference.TabIndex = 11
        Me.txtReference.TabOnEnter = False
        '
        'lblReference
        '
        Me.lblReference.BackColor = System.Drawing.Color.Transparent
        Me.lblReference.Location = New System.Drawing.Point(4, 130)
        Me.lblReference.Name = "lblReference"
        Me.lblReference.Size = New System.Drawing.Size(72, 16)
        Me.lblReference.TabIndex = 10
        Me.lblReference.Text = "Référence"
        '
        'lblNoFinancier
        '
        Me.lblNoFinancier.BackColor = System.Drawing.Color.Transparent
        Me.lblNoFinancier.Location = New System.Drawing.Point(5, 177)
        Me.lblNoFinancier.Name = "lblNoFinancier"
        Me.lblNoFinancier.Size = New System.Drawing.Size(68, 26)
        Me.lblNoFinancier.TabIndex = 14
        Me.lblNoFinancier.Text = "No. Contrat financier"
        '
        'txtNoContraFinancement
        '
        Me.txtNoContraFinancement.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoContraFinancement.BackColorString = "255,255,255,255"
        Me.txtNoContraFinancement.CapitalizeFistLetter = False
        Me.txtNoContraFinancement.ChangeBackColorOnFocus = True
        Me.txtNoContraFinancement.dataColumnName = Nothing
        Me.txtNoContraFinancement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoContraFinancement.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoContraFinancement.ForeColorString = "255,0,0,0,0"
        Me.txtNoContraFinancement.Location = New System.Drawing.Point(77, 179)
        Me.txtNoContraFinancement.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoContraFinancement.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNoContraFinancement.Name = "txtNoContraFinancement"
        Me.txtNoContraFinancement.SelectAllOnFocus = True
        Me.txtNoContraFinancement.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoContraFinancement.Size = New System.Drawing.Size(120, 20)
        Me.txtNoContraFinancement.TabIndex = 15
        Me.txtNoContraFinancement.TabOnEnter = False
        '
        'btnClearSavedLayout
        '
        Me.btnClearSavedLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearSavedLayout.BackColor = System.Drawing.SystemColors.Control
        Me.btnClearSavedLayout.Location = New System.Drawing.Point(295, 627)
        Me.btnClearSavedLayout.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnClearSavedLayout.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnClearSavedLayout.Name = "btnClearSavedLayout"
        Me.btnClearSavedLayout.RelativeControlName = Nothing
        Me.btnClearSavedLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnClearSavedLayout.TabIndex = 31
        Me.btnClearSavedLayout.Text = "Clear Layout"
        Me.btnClearSavedLayout.UseVisualStyleBackColor = True
        '
        'btnSaveLayout
        '
        Me.btnSaveLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveLayout.BackColor = System.Drawing.SystemColors.Control
        Me.btnSaveLayout.Location = New System.Drawing.Point(214, 627)
        Me.btnSaveLayout.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSaveLayout.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnSaveLayout.Name = "btnSaveLayout"
        Me.btnSaveLayout.RelativeControlName = Nothing
        Me.btnSaveLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveLayout.TabIndex = 30
        Me.btnSaveLayout.Text = "Save Layout"
        Me.btnSaveLayout.UseVisualStyleBackColor = True
        '
        'chkShowCancelPolicies
        '
        Me.chkShowCancelPolicies.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowCancelPolicies.AutoSize = True
        Me.chkShowCancelPolicies.Checked = True
        Me.chkShowCancelPolicies.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowCancelPolicies.dataColumnName = Nothing
        Me.chkShowCancelPolicies.Location = New System.Drawing.Point(7, 572)
        Me.chkShowCancelPolicies.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkShowCancelPolicies.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkShowCancelPolicies.Name = "chkShowCancelPolicies"
        Me.chkShowCancelPolicies.NumValue = 1
        Me.chkShowCancelPolicies.Size = New System.Drawing.Size(155, 17)
        Me.chkShowCancelPolicies.StringValue = "1"
        Me.chkShowCancelPolicies.TabIndex = 32
        Me.chkShowCancelPolicies.Text = "Afficher les polices annulée"
        Me.chkShowCancelPolicies.UseVisualStyleBackColor = True
        '
        'lblNoFact
        '
        Me.lblNoFact.BackColor = System.Drawing.Color.Transparent
        Me.lblNoFact.Location = New System.Drawing.Point(4, 208)
        Me.lblNoFact.Name = "lblNoFact"
        Me.lblNoFact.Size = New System.Drawing.Size(72, 16)
        Me.lblNoFact.TabIndex = 33
        Me.lblNoFact.Text = "No. Facture"
        '
        'txtNoFact
        '
        Me.txtNoFact.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoFact.BackColorString = "255,255,255,255"
        Me.txtNoFact.CapitalizeFistLetter = False
        Me.txtNoFact.ChangeBackColorOnFocus = True
        Me.txtNoFact.dataColumnName = Nothing
        Me.txtNoFact.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoFact.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoFact.ForeColorString = "255,0,0,0,0"
        Me.txtNoFact.Location = New System.Drawing.Point(77, 206)
        Me.txtNoFact.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoFact.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNoFact.Name = "txtNoFact"
        Me.txtNoFact.SelectAllOnFocus = True
        Me.txtNoFact.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoFact.Size = New System.Drawing.Size(120, 20)
        Me.txtNoFact.TabIndex = 34
        Me.txtNoFact.TabOnEnter = False
        '
        'frmRecherche
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(722, 679)
        Me.Controls.Add(Me.txtNoFact)
        Me.Controls.Add(Me.lblNoFact)
        Me.Controls.Add(Me.chkShowCancelPolicies)
        Me.Controls.Add(Me.btnClearSavedLayout)
        Me.Controls.Add(Me.btnSaveLayout)
        Me.Controls.Add(Me.txtNoContraFinancement)
        Me.Controls.Add(Me.lblSucc)
        Me.Controls.Add(Me.lblNoFinancier)
        Me.Controls.Add(Me.clstSucc)
        Me.Controls.Add(Me.clstModule)
        Me.Controls.Add(Me.lblModule)
        Me.Controls.Add(Me.clstProd)
        Me.Controls.Add(Me.lblReference)
        Me.Controls.Add(Me.lblStatut)
        Me.Controls.Add(Me.txtReference)
        Me.Controls.Add(Me.lblProd)
        Me.Controls.Add(Me.lblFicheClient)
        Me.Controls.Add(Me.clstStatus)
        Me.Controls.Add(Me.numFicheClient)
        Me.Controls.Add(Me.cbTypeSearch)
        Me.Controls.Add(Me.btnQuitter)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.btnOuvrirSelection)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNoPol)
        Me.Controls.Add(Me.dgvResult)
        Me.Controls.Add(Me.lblNoPol)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtNom)
        Me.Controls.Add(Me.lblNom)
        Me.Controls.Add(Me.lblNoTel)
        Me.Controls.Add(Me.txtNoTel)
        Me.Name = "frmRecherche"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Controls.SetChildIndex(Me.txtNoTel, 0)
        Me.Controls.SetChildIndex(Me.lblNoTel, 0)
        Me.Controls.SetChildIndex(Me.lblNom, 0)
        Me.Controls.SetChildIndex(Me.txtNom, 0)
        Me.Controls.SetChildIndex(Me.btnSearch, 0)
        Me.Controls.SetChildIndex(Me.lblNoPol, 0)
        Me.Controls.SetChildIndex(Me.dgvResult, 0)
        Me.Controls.SetChildIndex(Me.txtNoPol, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtEmail, 0)
        Me.Controls.SetChildIndex(Me.txtAddress, 0)
        Me.Controls.SetChildIndex(Me.btnOuvrirSelection, 0)
        Me.Controls.SetChildIndex(Me.lblType, 0)
        Me.Controls.SetChildIndex(Me.btnQuitter, 0)
        Me.Controls.SetChildIndex(Me.cbTypeSearch, 0)
        Me.Controls.SetChildIndex(Me.numFicheClient, 0)
        Me.Controls.SetChildIndex(Me.clstStatus, 0)
        Me.Controls.SetChildIndex(Me.lblFicheClient, 0)
        Me.Controls.SetChildIndex(Me.lblProd, 0)
        Me.Controls.SetChildIndex(Me.txtReference, 0)
        Me.Controls.SetChildIndex(Me.lblStatut, 0)
        Me.Controls.SetChildIndex(Me.lblReference, 0)
        Me.Controls.SetChildIndex(Me.clstProd, 0)
        Me.Controls.SetChildIndex(Me.lblModule, 0)
        Me.Controls.SetChildIndex(Me.clstModule, 0)
        Me.Controls.SetChildIndex(Me.clstSucc, 0)
        Me.Controls.SetChildIndex(Me.lblNoFinancier, 0)
        Me.Controls.SetChildIndex(Me.lblSucc, 0)
        Me.Controls.SetChildIndex(Me.txtNoContraFinancement, 0)
        Me.Controls.SetChildIndex(Me.btnSaveLayout, 0)
        Me.Controls.SetChildIndex(Me.btnClearSavedLayout, 0)
        Me.Controls.SetChildIndex(Me.chkShowCancelPolicies, 0)
        Me.Controls.SetChildIndex(Me.lblNoFact, 0)
        Me.Controls.SetChildIndex(Me.txtNoFact, 0)
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatut As System.Windows.Forms.Label
    Friend WithEvents clstStatus As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnQuitter As BelmeRen.EvrorenButton
    Friend WithEvents btnOuvrirSelection As BelmeRen.EvrorenButton
    Friend WithEvents txtAddress As BelmeRen.EvrorenTextbox
    Friend WithEvents txtEmail As BelmeRen.EvrorenTextbox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtNoPol As BelmeRen.EvrorenTextbox
    Friend WithEvents dgvResult As BelmeRen.EvrorenDataGridView
    Friend WithEvents lblNoPol As System.Windows.Forms.Label
    Friend WithEvents cbTypeSearch As BelmeRen.EvrorenCombobox
    Friend WithEvents btnSearch As BelmeRen.EvrorenButton
    Friend WithEvents lblProd As System.Windows.Forms.Label
    Friend WithEvents txtNom As BelmeRen.EvrorenTextbox
    Friend WithEvents clstProd As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblModule As System.Windows.Forms.Label
    Friend WithEvents clstModule As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSucc As System.Windows.Forms.Label
    Friend WithEvents clstSucc As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents lblNoTel As System.Windows.Forms.Label
    Friend WithEvents txtNoTel As BelmeRen.EvrorenTextbox
    Friend WithEvents numFicheClient As BelmeRen.EvrorenNumbox
    Friend WithEvents lblFicheClient As System.Windows.Forms.Label
    Friend WithEvents txtReference As BelmeRen.EvrorenTextbox
    Friend WithEvents lblReference As System.Windows.Forms.Label
    Friend WithEvents lblNoFinancier As System.Windows.Forms.Label
    Friend WithEvents txtNoContraFinancement As BelmeRen.EvrorenTextbox
    Friend WithEvents btnClearSavedLayout As EvrorenButton
    Friend WithEvents btnSaveLayout As EvrorenButton
    Friend WithEvents chkShowCancelPolicies As EvrorenCheckBox
    Friend WithEvents lblNoFact As System.Windows.Forms.Label
    Friend WithEvents txtNoFact As EvrorenTextbox
End Class
