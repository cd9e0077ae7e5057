<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPoliceMultiAnnee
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
        Me.lblCommissionResult = New System.Windows.Forms.Label()
        Me.lblResultTaxTPA = New System.Windows.Forms.Label()
        Me.lblSoldeResult = New System.Windows.Forms.Label()
        Me.lblSoldeCumuleResult = New System.Windows.Forms.Label()
        Me.lblCreditResult = New System.Windows.Forms.Label()
        Me.lblDebitResult = New System.Windows.Forms.Label()
        Me.UcHonoraireCharger1 = New BelmeRen.ucHonoraireCharger()
        Me.UcFraisDiversCharger1 = New BelmeRen.ucFraisDiversCharger()
        Me.txtNonTaxable = New BelmeRen.EvrorenNumbox()
        Me.txtPrimeTerme = New BelmeRen.EvrorenNumbox()
        Me.txtTaxTPA = New BelmeRen.EvrorenNumbox()
        Me.txtCommission = New BelmeRen.EvrorenNumbox()
        Me.dateFin = New BelmeRen.ucDropDownCalandar()
        Me.dateDebut = New BelmeRen.ucDropDownCalandar()
        Me.txtTitle = New BelmeRen.EvrorenTextbox()
        Me.EvrorenNumbox1 = New BelmeRen.EvrorenNumbox()
        Me.UcDropDownCalandar1 = New BelmeRen.ucDropDownCalandar()
        Me.UcDropDownCalandar2 = New BelmeRen.ucDropDownCalandar()
        Me.EvrorenTextbox1 = New BelmeRen.EvrorenTextbox()
        Me.txtPourCom = New BelmeRen.EvrorenNumbox()
        Me.txtPourTax = New BelmeRen.EvrorenNumbox()
        Me.nbPrimeNonCommis = New BelmeRen.EvrorenNumbox()
        Me.SuspendLayout()
        '
        'lblCommissionResult
        '
        Me.lblCommissionResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCommissionResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblCommissionResult.Location = New System.Drawing.Point(0, 275)
        Me.lblCommissionResult.Name = "lblCommissionResult"
        Me.lblCommissionResult.Size = New System.Drawing.Size(69, 16)
        Me.lblCommissionResult.TabIndex = 7
        Me.lblCommissionResult.Text = "0.00 $"
        Me.lblCommissionResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblResultTaxTPA
        '
        Me.lblResultTaxTPA.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResultTaxTPA.BackColor = System.Drawing.Color.SeaShell
        Me.lblResultTaxTPA.Location = New System.Drawing.Point(0, 296)
        Me.lblResultTaxTPA.Name = "lblResultTaxTPA"
        Me.lblResultTaxTPA.Size = New System.Drawing.Size(69, 16)
        Me.lblResultTaxTPA.TabIndex = 8
        Me.lblResultTaxTPA.Text = "0.00 $"
        Me.lblResultTaxTPA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSoldeResult
        '
        Me.lblSoldeResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSoldeResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblSoldeResult.Location = New System.Drawing.Point(0, 419)
        Me.lblSoldeResult.Name = "lblSoldeResult"
        Me.lblSoldeResult.Size = New System.Drawing.Size(69, 16)
        Me.lblSoldeResult.TabIndex = 14
        Me.lblSoldeResult.Text = "0.00 $"
        Me.lblSoldeResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSoldeCumuleResult
        '
        Me.lblSoldeCumuleResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSoldeCumuleResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblSoldeCumuleResult.Location = New System.Drawing.Point(0, 400)
        Me.lblSoldeCumuleResult.Name = "lblSoldeCumuleResult"
        Me.lblSoldeCumuleResult.Size = New System.Drawing.Size(69, 16)
        Me.lblSoldeCumuleResult.TabIndex = 13
        Me.lblSoldeCumuleResult.Text = "0.00 $"
        Me.lblSoldeCumuleResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCreditResult
        '
        Me.lblCreditResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCreditResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblCreditResult.Location = New System.Drawing.Point(0, 380)
        Me.lblCreditResult.Name = "lblCreditResult"
        Me.lblCreditResult.Size = New System.Drawing.Size(69, 16)
        Me.lblCreditResult.TabIndex = 12
        Me.lblCreditResult.Text = "0.00 $"
        Me.lblCreditResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDebitResult
        '
        Me.lblDebitResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDebitResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblDebitResult.Location = New System.Drawing.Point(0, 361)
        Me.lblDebitResult.Name = "lblDebitResult"
        Me.lblDebitResult.Size = New System.Drawing.Size(69, 16)
        Me.lblDebitResult.TabIndex = 11
        Me.lblDebitResult.Text = "0.00 $"
        Me.lblDebitResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UcHonoraireCharger1
        '
        Me.UcHonoraireCharger1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcHonoraireCharger1.Automatique = False
        Me.UcHonoraireCharger1.HonnoraireProf = False
        Me.UcHonoraireCharger1.Location = New System.Drawing.Point(0, 317)
        Me.UcHonoraireCharger1.Name = "UcHonoraireCharger1"
        Me.UcHonoraireCharger1.PoliceStatus = 0
        Me.UcHonoraireCharger1.Read_Only = False
        Me.UcHonoraireCharger1.Size = New System.Drawing.Size(69, 23)
        Me.UcHonoraireCharger1.TabIndex = 0
        '
        'UcFraisDiversCharger1
        '
        Me.UcFraisDiversCharger1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcFraisDiversCharger1.Location = New System.Drawing.Point(0, 340)
        Me.UcFraisDiversCharger1.Name = "UcFraisDiversCharger1"
        Me.UcFraisDiversCharger1.PoliceStatus = 0
        Me.UcFraisDiversCharger1.Read_Only = False
        Me.UcFraisDiversCharger1.Size = New System.Drawing.Size(69, 23)
        Me.UcFraisDiversCharger1.TabIndex = 10
        '
        'txtNonTaxable
        '
        Me.txtNonTaxable.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtNonTaxable.AllowNegative = True
        Me.txtNonTaxable.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNonTaxable.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNonTaxable.BackColorString = "255,255,255,255"
        Me.txtNonTaxable.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNonTaxable.ChangeColorOnFocus = True
        Me.txtNonTaxable.dataColumnName = Nothing
        Me.txtNonTaxable.DecimalPrecision = 2
        Me.txtNonTaxable.DisplayFormat = "0.00"
        Me.txtNonTaxable.Enabled = False
        Me.txtNonTaxable.FKGLConfigurationPayeTypeCompte = 0
        Me.txtNonTaxable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNonTaxable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNonTaxable.ForeColorString = "255,0,0,0,0"
        Me.txtNonTaxable.GLCode = 0
        Me.txtNonTaxable.Location = New System.Drawing.Point(0, 210)
        Me.txtNonTaxable.Name = "txtNonTaxable"
        Me.txtNonTaxable.SelectAllOnFocus = True
        Me.txtNonTaxable.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNonTaxable.Size = New System.Drawing.Size(69, 20)
        Me.txtNonTaxable.SymbolAfter = " $"
        Me.txtNonTaxable.SymbolBefore = ""
        Me.txtNonTaxable.TabIndex = 5
        Me.txtNonTaxable.TabOnEnter = True
        Me.txtNonTaxable.Text = "0,00 $"
        Me.txtNonTaxable.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtNonTaxable.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtPrimeTerme
        '
        Me.txtPrimeTerme.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtPrimeTerme.AllowNegative = True
        Me.txtPrimeTerme.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrimeTerme.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrimeTerme.BackColorString = "255,255,255,255"
        Me.txtPrimeTerme.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPrimeTerme.ChangeColorOnFocus = True
        Me.txtPrimeTerme.dataColumnName = Nothing
        Me.txtPrimeTerme.DecimalPrecision = 2
        Me.txtPrimeTerme.DisplayFormat = "0.00"
        Me.txtPrimeTerme.Enabled = False
        Me.txtPrimeTerme.FKGLConfigurationPayeTypeCompte = 0
        Me.txtPrimeTerme.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPrimeTerme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPrimeTerme.ForeColorString = "255,0,0,0,0"
        Me.txtPrimeTerme.GLCode = 0
        Me.txtPrimeTerme.Location = New System.Drawing.Point(0, 187)
        Me.txtPrimeTerme.Name = "txtPrimeTerme"
        Me.txtPrimeTerme.SelectAllOnFocus = True
        Me.txtPrimeTerme.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrimeTerme.Size = New System.Drawing.Size(69, 20)
        Me.txtPrimeTerme.SymbolAfter = " $"
        Me.txtPrimeTerme.SymbolBefore = ""
        Me.txtPrimeTerme.TabIndex = 4
        Me.txtPrimeTerme.TabOnEnter = True
        Me.txtPrimeTerme.Text = "0.00 $"
        Me.txtPrimeTerme.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPrimeTerme.Value = New Decimal(New Integer() {0, 0, 0, 0})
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
        Me.txtTaxTPA.FKGLConfigurationPayeTypeCompte = 0
        Me.txtTaxTPA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTaxTPA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTaxTPA.ForeColorString = "255,0,0,0,0"
        Me.txtTaxTPA.GLCode = 0
        Me.txtTaxTPA.Location = New System.Drawing.Point(0, 340)
        Me.txtTaxTPA.Name = "txtTaxTPA"
        Me.txtTaxTPA.SelectAllOnFocus = True
        Me.txtTaxTPA.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtTaxTPA.Size = New System.Drawing.Size(26, 20)
        Me.txtTaxTPA.SymbolAfter = " %"
        Me.txtTaxTPA.SymbolBefore = ""
        Me.txtTaxTPA.TabIndex = 18
        Me.txtTaxTPA.TabOnEnter = True
        Me.txtTaxTPA.Text = "0% "
        Me.txtTaxTPA.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTaxTPA.Visible = False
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
        Me.txtCommission.DecimalPrecision = 2
        Me.txtCommission.DisplayFormat = "0.00"
        Me.txtCommission.Enabled = False
        Me.txtCommission.FKGLConfigurationPayeTypeCompte = 0
        Me.txtCommission.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtCommission.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCommission.ForeColorString = "255,0,0,0,0"
        Me.txtCommission.GLCode = 0
        Me.txtCommission.Location = New System.Drawing.Point(0, 319)
        Me.txtCommission.Name = "txtCommission"
        Me.txtCommission.SelectAllOnFocus = True
        Me.txtCommission.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCommission.Size = New System.Drawing.Size(26, 20)
        Me.txtCommission.SymbolAfter = " %"
        Me.txtCommission.SymbolBefore = ""
        Me.txtCommission.TabIndex = 16
        Me.txtCommission.TabOnEnter = True
        Me.txtCommission.Text = "0%"
        Me.txtCommission.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtCommission.Visible = False
        '
        'dateFin
        '
        Me.dateFin.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dateFin.BackColor = System.Drawing.Color.Transparent
        Me.dateFin.ChangedValue = False
        Me.dateFin.CurrentLangCode = "FR"
        Me.dateFin.dataColumnName = Nothing
        Me.dateFin.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.dateFin.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.dateFin.Enabled = False
        Me.dateFin.KeepHours = True
        Me.dateFin.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.dateFin.Location = New System.Drawing.Point(0, 161)
        Me.dateFin.MskBackColor = System.Drawing.SystemColors.Window
        Me.dateFin.mskText = "  -   -"
        Me.dateFin.MyDefaultColors = System.Drawing.Color.Transparent
        Me.dateFin.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.dateFin.Name = "dateFin"
        Me.dateFin.Read_Only = True
        Me.dateFin.SaveDate = True
        Me.dateFin.ScanMyChildrenForTraduction = False
        Me.dateFin.Separator = "-"
        Me.dateFin.ShowCalandarOver = False
        Me.dateFin.ShowCalandarRightAlinged = False
        Me.dateFin.Size = New System.Drawing.Size(69, 20)
        Me.dateFin.TabIndex = 3
        Me.dateFin.TabStop = False
        Me.dateFin.UiColors = Nothing
        Me.dateFin.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'dateDebut
        '
        Me.dateDebut.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dateDebut.BackColor = System.Drawing.Color.Transparent
        Me.dateDebut.ChangedValue = False
        Me.dateDebut.CurrentLangCode = "FR"
        Me.dateDebut.dataColumnName = Nothing
        Me.dateDebut.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.dateDebut.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.dateDebut.Enabled = False
        Me.dateDebut.KeepHours = True
        Me.dateDebut.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.dateDebut.Location = New System.Drawing.Point(0, 138)
        Me.dateDebut.MskBackColor = System.Drawing.SystemColors.Window
        Me.dateDebut.mskText = "  -   -"
        Me.dateDebut.MyDefaultColors = System.Drawing.Color.Transparent
        Me.dateDebut.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.dateDebut.Name = "dateDebut"
        Me.dateDebut.Read_Only = True
        Me.dateDebut.SaveDate = True
        Me.dateDebut.ScanMyChildrenForTraduction = False
        Me.dateDebut.Separator = "-"
        Me.dateDebut.ShowCalandarOver = False
        Me.dateDebut.ShowCalandarRightAlinged = False
        Me.dateDebut.Size = New System.Drawing.Size(69, 20)
        Me.dateDebut.TabIndex = 2
        Me.dateDebut.TabStop = False
        Me.dateDebut.UiColors = Nothing
        Me.dateDebut.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtTitle.BackColorString = "255,255,255,255"
        Me.txtTitle.CapitalizeFistLetter = False
        Me.txtTitle.ChangeBackColorOnFocus = True
        Me.txtTitle.dataColumnName = Nothing
        Me.txtTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTitle.ForeColorString = "255,0,0,0,0"
        Me.txtTitle.Location = New System.Drawing.Point(0, -46)
        Me.txtTitle.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtTitle.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.SelectAllOnFocus = True
        Me.txtTitle.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtTitle.Size = New System.Drawing.Size(69, 20)
        Me.txtTitle.TabIndex = 0
        Me.txtTitle.TabOnEnter = True
        Me.txtTitle.TabStop = False
        Me.txtTitle.Visible = False
        '
        'EvrorenNumbox1
        '
        Me.EvrorenNumbox1.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.EvrorenNumbox1.AllowNegative = True
        Me.EvrorenNumbox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox1.BackColorString = "255,255,255,255"
        Me.EvrorenNumbox1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EvrorenNumbox1.ChangeColorOnFocus = True
        Me.EvrorenNumbox1.dataColumnName = Nothing
        Me.EvrorenNumbox1.DecimalPrecision = 2
        Me.EvrorenNumbox1.DisplayFormat = "0.00"
        Me.EvrorenNumbox1.FKGLConfigurationPayeTypeCompte = 0
        Me.EvrorenNumbox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenNumbox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenNumbox1.ForeColorString = "255,0,0,0,0"
        Me.EvrorenNumbox1.GLCode = 0
        Me.EvrorenNumbox1.Location = New System.Drawing.Point(6, 78)
        Me.EvrorenNumbox1.Name = "EvrorenNumbox1"
        Me.EvrorenNumbox1.SelectAllOnFocus = True
        Me.EvrorenNumbox1.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox1.Size = New System.Drawing.Size(102, 20)
        Me.EvrorenNumbox1.SymbolAfter = " $"
        Me.EvrorenNumbox1.SymbolBefore = ""
        Me.EvrorenNumbox1.TabIndex = 21
        Me.EvrorenNumbox1.TabOnEnter = True
        Me.EvrorenNumbox1.Text = "0.00 $"
        Me.EvrorenNumbox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.EvrorenNumbox1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'UcDropDownCalandar1
        '
        Me.UcDropDownCalandar1.BackColor = System.Drawing.Color.Transparent
        Me.UcDropDownCalandar1.ChangedValue = False
        Me.UcDropDownCalandar1.CurrentLangCode = "FR"
        Me.UcDropDownCalandar1.dataColumnName = Nothing
        Me.UcDropDownCalandar1.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.UcDropDownCalandar1.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.UcDropDownCalandar1.KeepHours = True
        Me.UcDropDownCalandar1.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.UcDropDownCalandar1.Location = New System.Drawing.Point(6, 134)
        Me.UcDropDownCalandar1.MskBackColor = System.Drawing.SystemColors.Window
        Me.UcDropDownCalandar1.mskText = "  -   -"
        Me.UcDropDownCalandar1.MyDefaultColors = System.Drawing.Color.Transparent
        Me.UcDropDownCalandar1.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.UcDropDownCalandar1.Name = "UcDropDownCalandar1"
        Me.UcDropDownCalandar1.Read_Only = False
        Me.UcDropDownCalandar1.SaveDate = True
        Me.UcDropDownCalandar1.ScanMyChildrenForTraduction = False
        Me.UcDropDownCalandar1.Separator = "-"
        Me.UcDropDownCalandar1.ShowCalandarOver = False
        Me.UcDropDownCalandar1.ShowCalandarRightAlinged = False
        Me.UcDropDownCalandar1.Size = New System.Drawing.Size(102, 20)
        Me.UcDropDownCalandar1.TabIndex = 3
        Me.UcDropDownCalandar1.UiColors = Nothing
        Me.UcDropDownCalandar1.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'UcDropDownCalandar2
        '
        Me.UcDropDownCalandar2.BackColor = System.Drawing.Color.Transparent
        Me.UcDropDownCalandar2.ChangedValue = False
        Me.UcDropDownCalandar2.CurrentLangCode = "FR"
        Me.UcDropDownCalandar2.dataColumnName = Nothing
        Me.UcDropDownCalandar2.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.UcDropDownCalandar2.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.UcDropDownCalandar2.KeepHours = True
        Me.UcDropDownCalandar2.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.UcDropDownCalandar2.Location = New System.Drawing.Point(6, 160)
        Me.UcDropDownCalandar2.MskBackColor = System.Drawing.SystemColors.Window
        Me.UcDropDownCalandar2.mskText = "  -   -"
        Me.UcDropDownCalandar2.MyDefaultColors = System.Drawing.Color.Transparent
        Me.UcDropDownCalandar2.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.UcDropDownCalandar2.Name = "UcDropDownCalandar2"
        Me.UcDropDownCalandar2.Read_Only = False
        Me.UcDropDownCalandar2.SaveDate = True
        Me.UcDropDownCalandar2.ScanMyChildrenForTraduction = False
        Me.UcDropDownCalandar2.Separator = "-"
        Me.UcDropDownCalandar2.ShowCalandarOver = False
        Me.UcDropDownCalandar2.ShowCalandarRightAlinged = False
        Me.UcDropDownCalandar2.Size = New System.Drawing.Size(102, 20)
        Me.UcDropDownCalandar2.TabIndex = 4
        Me.UcDropDownCalandar2.UiColors = Nothing
        Me.UcDropDownCalandar2.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'EvrorenTextbox1
        '
        Me.EvrorenTextbox1.BackColor = System.Drawing.SystemColors.Window
        Me.EvrorenTextbox1.BackColorString = "255,255,255,255"
        Me.EvrorenTextbox1.CapitalizeFistLetter = False
        Me.EvrorenTextbox1.ChangeBackColorOnFocus = True
        Me.EvrorenTextbox1.dataColumnName = Nothing
        Me.EvrorenTextbox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenTextbox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenTextbox1.ForeColorString = "255,0,0,0,0"
        Me.EvrorenTextbox1.Location = New System.Drawing.Point(0, 57)
        Me.EvrorenTextbox1.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.EvrorenTextbox1.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.EvrorenTextbox1.Name = "EvrorenTextbox1"
        Me.EvrorenTextbox1.SelectAllOnFocus = True
        Me.EvrorenTextbox1.SetBackColor = System.Drawing.SystemColors.Window
        Me.EvrorenTextbox1.Size = New System.Drawing.Size(84, 20)
        Me.EvrorenTextbox1.TabIndex = 0
        Me.EvrorenTextbox1.TabOnEnter = True
        '
        'txtPourCom
        '
        Me.txtPourCom.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtPourCom.AllowNegative = False
        Me.txtPourCom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPourCom.BackColorString = "255,255,255,255"
        Me.txtPourCom.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPourCom.ChangeColorOnFocus = True
        Me.txtPourCom.dataColumnName = Nothing
        Me.txtPourCom.DecimalPrecision = 2
        Me.txtPourCom.DisplayFormat = ""
        Me.txtPourCom.Enabled = False
        Me.txtPourCom.FKGLConfigurationPayeTypeCompte = 0
        Me.txtPourCom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPourCom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPourCom.ForeColorString = "255,0,0,0,0"
        Me.txtPourCom.GLCode = 0
        Me.txtPourCom.Location = New System.Drawing.Point(0, 3)
        Me.txtPourCom.Name = "txtPourCom"
        Me.txtPourCom.SelectAllOnFocus = True
        Me.txtPourCom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPourCom.Size = New System.Drawing.Size(69, 20)
        Me.txtPourCom.SymbolAfter = ""
        Me.txtPourCom.SymbolBefore = ""
        Me.txtPourCom.TabIndex = 0
        Me.txtPourCom.TabOnEnter = True
        Me.txtPourCom.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPourCom.Visible = False
        '
        'txtPourTax
        '
        Me.txtPourTax.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtPourTax.AllowNegative = False
        Me.txtPourTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPourTax.BackColorString = "255,255,255,255"
        Me.txtPourTax.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPourTax.ChangeColorOnFocus = True
        Me.txtPourTax.dataColumnName = Nothing
        Me.txtPourTax.DecimalPrecision = 2
        Me.txtPourTax.DisplayFormat = ""
        Me.txtPourTax.Enabled = False
        Me.txtPourTax.FKGLConfigurationPayeTypeCompte = 0
        Me.txtPourTax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPourTax.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPourTax.ForeColorString = "255,0,0,0,0"
        Me.txtPourTax.GLCode = 0
        Me.txtPourTax.Location = New System.Drawing.Point(0, 29)
        Me.txtPourTax.Name = "txtPourTax"
        Me.txtPourTax.SelectAllOnFocus = True
        Me.txtPourTax.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPourTax.Size = New System.Drawing.Size(69, 20)
        Me.txtPourTax.SymbolAfter = ""
        Me.txtPourTax.SymbolBefore = ""
        Me.txtPourTax.TabIndex = 1
        Me.txtPourTax.TabOnEnter = True
        Me.txtPourTax.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtPourTax.Visible = False
        '
        'nbPrimeNonCommis
        '
        Me.nbPrimeNonCommis.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.nbPrimeNonCommis.AllowNegative = True
        Me.nbPrimeNonCommis.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbPrimeNonCommis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.nbPrimeNonCommis.BackColorString = "255,255,255,255"
        Me.nbPrimeNonCommis.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbPrimeNonCommis.ChangeColorOnFocus = True
        Me.nbPrimeNonCommis.dataColumnName = Nothing
        Me.nbPrimeNonCommis.DecimalPrecision = 2
        Me.nbPrimeNonCommis.DisplayFormat = "0.00"
        Me.nbPrimeNonCommis.Enabled = False
        Me.nbPrimeNonCommis.FKGLConfigurationPayeTypeCompte = 0
        Me.nbPrimeNonCommis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nbPrimeNonCommis.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.nbPrimeNonCommis.ForeColorString = "255,0,0,0,0"
        Me.nbPrimeNonCommis.GLCode = 0
        Me.nbPrimeNonCommis.Location = New System.Drawing.Point(0, 204)
        Me.nbPrimeNonCommis.Name = "nbPrimeNonCommis"
        Me.nbPrimeNonCommis.SelectAllOnFocus = True
        Me.nbPrimeNonCommis.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.nbPrimeNonCommis.Size = New System.Drawing.Size(69, 20)
        Me.nbPrimeNonCommis.SymbolAfter = " $"
        Me.nbPrimeNonCommis.SymbolBefore = ""
        Me.nbPrimeNonCommis.TabIndex = 6
        Me.nbPrimeNonCommis.TabOnEnter = True
        Me.nbPrimeNonCommis.Text = "0.00 $"
        Me.nbPrimeNonCommis.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nbPrimeNonCommis.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nbPrimeNonCommis.Visible = False
        '
        'ucPoliceMultiAnnee
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtNonTaxable)
        Me.Controls.Add(Me.txtPourTax)
        Me.Controls.Add(Me.txtPourCom)
        Me.Controls.Add(Me.UcFraisDiversCharger1)
        Me.Controls.Add(Me.UcHonoraireCharger1)
        Me.Controls.Add(Me.lblSoldeResult)
        Me.Controls.Add(Me.lblSoldeCumuleResult)
        Me.Controls.Add(Me.lblCreditResult)
        Me.Controls.Add(Me.lblDebitResult)
        Me.Controls.Add(Me.nbPrimeNonCommis)
        Me.Controls.Add(Me.txtPrimeTerme)
        Me.Controls.Add(Me.lblCommissionResult)
        Me.Controls.Add(Me.lblResultTaxTPA)
        Me.Controls.Add(Me.txtTaxTPA)
        Me.Controls.Add(Me.txtCommission)
        Me.Controls.Add(Me.dateFin)
        Me.Controls.Add(Me.dateDebut)
        Me.Controls.Add(Me.txtTitle)
        Me.Name = "ucPoliceMultiAnnee"
        Me.Size = New System.Drawing.Size(69, 463)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtTitle As BelmeRen.EvrorenTextbox
    Friend WithEvents lblCommissionResult As System.Windows.Forms.Label
    Friend WithEvents lblResultTaxTPA As System.Windows.Forms.Label
    Friend WithEvents txtTaxTPA As BelmeRen.EvrorenNumbox
    Friend WithEvents txtCommission As BelmeRen.EvrorenNumbox
    Friend WithEvents txtPrimeTerme As BelmeRen.EvrorenNumbox
    Friend WithEvents txtNonTaxable As BelmeRen.EvrorenNumbox
    Friend WithEvents lblSoldeResult As System.Windows.Forms.Label
    Friend WithEvents lblSoldeCumuleResult As System.Windows.Forms.Label
    Friend WithEvents lblCreditResult As System.Windows.Forms.Label
    Friend WithEvents lblDebitResult As System.Windows.Forms.Label
    Friend WithEvents EvrorenNumbox1 As BelmeRen.EvrorenNumbox
    Friend WithEvents UcDropDownCalandar1 As BelmeRen.ucDropDownCalandar
    Friend WithEvents UcDropDownCalandar2 As BelmeRen.ucDropDownCalandar
    Friend WithEvents UcFraisDiversCharger1 As BelmeRen.ucFraisDiversCharger
    Friend WithEvents UcHonoraireCharger1 As BelmeRen.ucHonoraireCharger
    Friend WithEvents EvrorenTextbox1 As BelmeRen.EvrorenTextbox
    Friend WithEvents txtPourCom As BelmeRen.EvrorenNumbox
    Friend WithEvents txtPourTax As BelmeRen.EvrorenNumbox
    Public WithEvents dateDebut As BelmeRen.ucDropDownCalandar
    Public WithEvents dateFin As BelmeRen.ucDropDownCalandar
    Friend WithEvents nbPrimeNonCommis As BelmeRen.EvrorenNumbox
End Class
