<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPoliceAddEditMaster
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblSoldeResult = New System.Windows.Forms.Label()
        Me.lblSoldeCumuleResult = New System.Windows.Forms.Label()
        Me.lblCreditResult = New System.Windows.Forms.Label()
        Me.lblDebitResult = New System.Windows.Forms.Label()
        Me.lblCommissionResult = New System.Windows.Forms.Label()
        Me.lblResultTaxTPA = New System.Windows.Forms.Label()
        Me.txtNoPol = New System.Windows.Forms.TextBox()
        Me.txtPolNum = New System.Windows.Forms.Label()
        Me.txtMode = New System.Windows.Forms.TextBox()
        Me.txtLigne = New System.Windows.Forms.TextBox()
        Me.txtGEnre = New System.Windows.Forms.TextBox()
        Me.txtAssureur = New System.Windows.Forms.TextBox()
        Me.lblHon = New System.Windows.Forms.Label()
        Me.lblPrimAnuel = New System.Windows.Forms.Label()
        Me.lblNonTax = New System.Windows.Forms.Label()
        Me.lblPrimeTerme = New System.Windows.Forms.Label()
        Me.lblFD = New System.Windows.Forms.Label()
        Me.txtNoFinancement = New System.Windows.Forms.TextBox()
        Me.ddlFinancier = New BelmeRen.EvrorenCombobox()
        Me.cbRaisonAnnulation = New BelmeRen.EvrorenCombobox()
        Me.cbProducteur = New BelmeRen.EvrorenCombobox()
        Me.ucddcDateFin = New BelmeRen.ucDropDownCalandar()
        Me.ucddcDateDebut = New BelmeRen.ucDropDownCalandar()
        Me.SuspendLayout()
        '
        'lblSoldeResult
        '
        Me.lblSoldeResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblSoldeResult.CausesValidation = False
        Me.lblSoldeResult.Location = New System.Drawing.Point(3, 418)
        Me.lblSoldeResult.Name = "lblSoldeResult"
        Me.lblSoldeResult.Size = New System.Drawing.Size(112, 16)
        Me.lblSoldeResult.TabIndex = 19
        Me.lblSoldeResult.Text = "0.00 $"
        Me.lblSoldeResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSoldeCumuleResult
        '
        Me.lblSoldeCumuleResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblSoldeCumuleResult.Location = New System.Drawing.Point(3, 400)
        Me.lblSoldeCumuleResult.Name = "lblSoldeCumuleResult"
        Me.lblSoldeCumuleResult.Size = New System.Drawing.Size(112, 16)
        Me.lblSoldeCumuleResult.TabIndex = 18
        Me.lblSoldeCumuleResult.Text = "0.00 $"
        Me.lblSoldeCumuleResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCreditResult
        '
        Me.lblCreditResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblCreditResult.Location = New System.Drawing.Point(3, 381)
        Me.lblCreditResult.Name = "lblCreditResult"
        Me.lblCreditResult.Size = New System.Drawing.Size(112, 16)
        Me.lblCreditResult.TabIndex = 17
        Me.lblCreditResult.Text = "0.00 $"
        Me.lblCreditResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDebitResult
        '
        Me.lblDebitResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblDebitResult.Location = New System.Drawing.Point(3, 362)
        Me.lblDebitResult.Name = "lblDebitResult"
        Me.lblDebitResult.Size = New System.Drawing.Size(112, 16)
        Me.lblDebitResult.TabIndex = 16
        Me.lblDebitResult.Text = "0.00 $"
        Me.lblDebitResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCommissionResult
        '
        Me.lblCommissionResult.BackColor = System.Drawing.Color.SeaShell
        Me.lblCommissionResult.Location = New System.Drawing.Point(3, 277)
        Me.lblCommissionResult.Name = "lblCommissionResult"
        Me.lblCommissionResult.Size = New System.Drawing.Size(112, 16)
        Me.lblCommissionResult.TabIndex = 12
        Me.lblCommissionResult.Text = "0.00 $"
        Me.lblCommissionResult.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblResultTaxTPA
        '
        Me.lblResultTaxTPA.BackColor = System.Drawing.Color.SeaShell
        Me.lblResultTaxTPA.Location = New System.Drawing.Point(3, 298)
        Me.lblResultTaxTPA.Name = "lblResultTaxTPA"
        Me.lblResultTaxTPA.Size = New System.Drawing.Size(112, 16)
        Me.lblResultTaxTPA.TabIndex = 13
        Me.lblResultTaxTPA.Text = "0.00 $"
        Me.lblResultTaxTPA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNoPol
        '
        Me.txtNoPol.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNoPol.Location = New System.Drawing.Point(3, 117)
        Me.txtNoPol.Name = "txtNoPol"
        Me.txtNoPol.Size = New System.Drawing.Size(112, 20)
        Me.txtNoPol.TabIndex = 5
        '
        'txtPolNum
        '
        Me.txtPolNum.BackColor = System.Drawing.SystemColors.Window
        Me.txtPolNum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPolNum.Location = New System.Drawing.Point(3, 0)
        Me.txtPolNum.Name = "txtPolNum"
        Me.txtPolNum.Size = New System.Drawing.Size(112, 19)
        Me.txtPolNum.TabIndex = 0
        Me.txtPolNum.Text = "Nouvelle Souscription"
        Me.txtPolNum.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMode
        '
        Me.txtMode.Enabled = False
        Me.txtMode.Location = New System.Drawing.Point(3, 22)
        Me.txtMode.Name = "txtMode"
        Me.txtMode.Size = New System.Drawing.Size(112, 20)
        Me.txtMode.TabIndex = 1
        '
        'txtLigne
        '
        Me.txtLigne.Enabled = False
        Me.txtLigne.Location = New System.Drawing.Point(3, 45)
        Me.txtLigne.Name = "txtLigne"
        Me.txtLigne.Size = New System.Drawing.Size(112, 20)
        Me.txtLigne.TabIndex = 2
        '
        'txtGEnre
        '
        Me.txtGEnre.Enabled = False
        Me.txtGEnre.Location = New System.Drawing.Point(3, 69)
        Me.txtGEnre.Name = "txtGEnre"
        Me.txtGEnre.Size = New System.Drawing.Size(112, 20)
        Me.txtGEnre.TabIndex = 3
        '
        'txtAssureur
        '
        Me.txtAssureur.Enabled = False
        Me.txtAssureur.Location = New System.Drawing.Point(3, 92)
        Me.txtAssureur.Name = "txtAssureur"
        Me.txtAssureur.Size = New System.Drawing.Size(112, 20)
        Me.txtAssureur.TabIndex = 4
        '
        'lblHon
        '
        Me.lblHon.BackColor = System.Drawing.Color.SeaShell
        Me.lblHon.Location = New System.Drawing.Point(3, 319)
        Me.lblHon.Name = "lblHon"
        Me.lblHon.Size = New System.Drawing.Size(112, 16)
        Me.lblHon.TabIndex = 14
        Me.lblHon.Text = "0.00 $"
        Me.lblHon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrimAnuel
        '
        Me.lblPrimAnuel.BackColor = System.Drawing.Color.SeaShell
        Me.lblPrimAnuel.Location = New System.Drawing.Point(0, 233)
        Me.lblPrimAnuel.Name = "lblPrimAnuel"
        Me.lblPrimAnuel.Size = New System.Drawing.Size(112, 16)
        Me.lblPrimAnuel.TabIndex = 10
        Me.lblPrimAnuel.Text = "0.00 $"
        Me.lblPrimAnuel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNonTax
        '
        Me.lblNonTax.BackColor = System.Drawing.Color.SeaShell
        Me.lblNonTax.Location = New System.Drawing.Point(3, 210)
        Me.lblNonTax.Name = "lblNonTax"
        Me.lblNonTax.Size = New System.Drawing.Size(112, 16)
        Me.lblNonTax.TabIndex = 9
        Me.lblNonTax.Text = "0.00 $"
        Me.lblNonTax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrimeTerme
        '
        Me.lblPrimeTerme.BackColor = System.Drawing.Color.SeaShell
        Me.lblPrimeTerme.Location = New System.Drawing.Point(3, 187)
        Me.lblPrimeTerme.Name = "lblPrimeTerme"
        Me.lblPrimeTerme.Size = New System.Drawing.Size(112, 16)
        Me.lblPrimeTerme.TabIndex = 8
        Me.lblPrimeTerme.Text = "0.00 $"
        Me.lblPrimeTerme.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblFD
        '
        Me.lblFD.BackColor = System.Drawing.Color.SeaShell
        Me.lblFD.Location = New System.Drawing.Point(3, 342)
        Me.lblFD.Name = "lblFD"
        Me.lblFD.Size = New System.Drawing.Size(112, 16)
        Me.lblFD.TabIndex = 15
        Me.lblFD.Text = "0.00 $"
        Me.lblFD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNoFinancement
        '
        Me.txtNoFinancement.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNoFinancement.Location = New System.Drawing.Point(59, 460)
        Me.txtNoFinancement.MaxLength = 20
        Me.txtNoFinancement.Name = "txtNoFinancement"
        Me.txtNoFinancement.Size = New System.Drawing.Size(56, 20)
        Me.txtNoFinancement.TabIndex = 26
        '
        'ddlFinancier
        '
        Me.ddlFinancier.AutoOrder = False
        Me.ddlFinancier.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ddlFinancier.BackColorString = "255,255,255,255"
        Me.ddlFinancier.DropDownHeight = 150
        Me.ddlFinancier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ddlFinancier.DropDownWidth = 80
        Me.ddlFinancier.DropMeDownOnFocus = False
        Me.ddlFinancier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ddlFinancier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ddlFinancier.ForeColorString = "255,0,0,0,0"
        Me.ddlFinancier.FormattingEnabled = True
        Me.ddlFinancier.IntegralHeight = False
        Me.ddlFinancier.Location = New System.Drawing.Point(3, 460)
        Me.ddlFinancier.Name = "ddlFinancier"
        Me.ddlFinancier.Read_Only = False
        Me.ddlFinancier.Size = New System.Drawing.Size(50, 21)
        Me.ddlFinancier.TabIndex = 25
        Me.ddlFinancier.TabOnEnter = True
        Me.ddlFinancier.TextColorColumn = ""
        '
        'cbRaisonAnnulation
        '
        Me.cbRaisonAnnulation.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cbRaisonAnnulation.AutoOrder = False
        Me.cbRaisonAnnulation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbRaisonAnnulation.BackColorString = "255,255,255,255"
        Me.cbRaisonAnnulation.DropDownHeight = 150
        Me.cbRaisonAnnulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRaisonAnnulation.DropMeDownOnFocus = False
        Me.cbRaisonAnnulation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbRaisonAnnulation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbRaisonAnnulation.ForeColorString = "255,0,0,0,0"
        Me.cbRaisonAnnulation.FormattingEnabled = True
        Me.cbRaisonAnnulation.IntegralHeight = False
        Me.cbRaisonAnnulation.Location = New System.Drawing.Point(0, 437)
        Me.cbRaisonAnnulation.Name = "cbRaisonAnnulation"
        Me.cbRaisonAnnulation.Read_Only = False
        Me.cbRaisonAnnulation.Size = New System.Drawing.Size(112, 21)
        Me.cbRaisonAnnulation.TabIndex = 20
        Me.cbRaisonAnnulation.TabOnEnter = True
        Me.cbRaisonAnnulation.TextColorColumn = ""
        Me.cbRaisonAnnulation.Visible = False
        '
        'cbProducteur
        '
        Me.cbProducteur.AutoOrder = False
        Me.cbProducteur.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbProducteur.BackColorString = "255,255,255,255"
        Me.cbProducteur.DropDownHeight = 150
        Me.cbProducteur.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProducteur.DropMeDownOnFocus = False
        Me.cbProducteur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbProducteur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbProducteur.ForeColorString = "255,0,0,0,0"
        Me.cbProducteur.FormattingEnabled = True
        Me.cbProducteur.IntegralHeight = False
        Me.cbProducteur.Location = New System.Drawing.Point(0, 253)
        Me.cbProducteur.Name = "cbProducteur"
        Me.cbProducteur.Read_Only = False
        Me.cbProducteur.Size = New System.Drawing.Size(112, 21)
        Me.cbProducteur.TabIndex = 11
        Me.cbProducteur.TabOnEnter = True
        Me.cbProducteur.TextColorColumn = ""
        '
        'ucddcDateFin
        '
        Me.ucddcDateFin.BackColor = System.Drawing.Color.Transparent
        Me.ucddcDateFin.ChangedValue = False
        Me.ucddcDateFin.CurrentLangCode = "FR"
        Me.ucddcDateFin.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.ucddcDateFin.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.ucddcDateFin.KeepHours = True
        Me.ucddcDateFin.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ucddcDateFin.Location = New System.Drawing.Point(3, 164)
        Me.ucddcDateFin.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.ucddcDateFin.MinimumSize = New System.Drawing.Size(0, 20)
        Me.ucddcDateFin.MskBackColor = System.Drawing.SystemColors.Window
        Me.ucddcDateFin.mskText = "  -   -"
        Me.ucddcDateFin.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.ucddcDateFin.Name = "ucddcDateFin"
        Me.ucddcDateFin.Read_Only = False
        Me.ucddcDateFin.Separator = "-"
        Me.ucddcDateFin.ShowCalandarOver = False
        Me.ucddcDateFin.ShowCalandarRightAlinged = False
        Me.ucddcDateFin.Size = New System.Drawing.Size(112, 20)
        Me.ucddcDateFin.TabIndex = 7
        Me.ucddcDateFin.UiColors = Nothing
        Me.ucddcDateFin.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'ucddcDateDebut
        '
        Me.ucddcDateDebut.BackColor = System.Drawing.Color.Transparent
        Me.ucddcDateDebut.ChangedValue = False
        Me.ucddcDateDebut.CurrentLangCode = "FR"
        Me.ucddcDateDebut.DisplayFormat = BelmeRen.EvrorenDateFormat.JJ_MMM_AAAA
        Me.ucddcDateDebut.EditFormat = BelmeRen.EvrorenDateFormat.JJ_mm_AAAA
        Me.ucddcDateDebut.KeepHours = True
        Me.ucddcDateDebut.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ucddcDateDebut.Location = New System.Drawing.Point(3, 141)
        Me.ucddcDateDebut.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.ucddcDateDebut.MinimumSize = New System.Drawing.Size(0, 20)
        Me.ucddcDateDebut.MskBackColor = System.Drawing.SystemColors.Window
        Me.ucddcDateDebut.mskText = "  -   -"
        Me.ucddcDateDebut.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.ucddcDateDebut.Name = "ucddcDateDebut"
        Me.ucddcDateDebut.Read_Only = False
        Me.ucddcDateDebut.Separator = "-"
        Me.ucddcDateDebut.ShowCalandarOver = False
        Me.ucddcDateDebut.ShowCalandarRightAlinged = False
        Me.ucddcDateDebut.Size = New System.Drawing.Size(112, 20)
        Me.ucddcDateDebut.TabIndex = 6
        Me.ucddcDateDebut.UiColors = Nothing
        Me.ucddcDateDebut.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'ucPoliceAddEditMaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtNoFinancement)
        Me.Controls.Add(Me.ddlFinancier)
        Me.Controls.Add(Me.lblFD)
        Me.Controls.Add(Me.cbRaisonAnnulation)
        Me.Controls.Add(Me.lblPrimeTerme)
        Me.Controls.Add(Me.lblNonTax)
        Me.Controls.Add(Me.lblPrimAnuel)
        Me.Controls.Add(Me.lblHon)
        Me.Controls.Add(Me.txtAssureur)
        Me.Controls.Add(Me.txtGEnre)
        Me.Controls.Add(Me.txtLigne)
        Me.Controls.Add(Me.txtMode)
        Me.Controls.Add(Me.lblSoldeResult)
        Me.Controls.Add(Me.lblSoldeCumuleResult)
        Me.Controls.Add(Me.lblCreditResult)
        Me.Controls.Add(Me.lblDebitResult)
        Me.Controls.Add(Me.lblCommissionResult)
        Me.Controls.Add(Me.lblResultTaxTPA)
        Me.Controls.Add(Me.cbProducteur)
        Me.Controls.Add(Me.ucddcDateFin)
        Me.Controls.Add(Me.ucddcDateDebut)
        Me.Controls.Add(Me.txtNoPol)
        Me.Controls.Add(Me.txtPolNum)
        Me.Name = "ucPoliceAddEditMaster"
        Me.Size = New System.Drawing.Size(118, 485)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblSoldeResult As System.Windows.Forms.Label
    Public WithEvents lblSoldeCumuleResult As System.Windows.Forms.Label
    Public WithEvents lblCreditResult As System.Windows.Forms.Label
    Public WithEvents lblDebitResult As System.Windows.Forms.Label
    Public WithEvents lblCommissionResult As System.Windows.Forms.Label
    Public WithEvents lblResultTaxTPA As System.Windows.Forms.Label
    Public WithEvents cbProducteur As EvrorenCombobox
    Public WithEvents ucddcDateFin As ucDropDownCalandar
    Public WithEvents ucddcDateDebut As ucDropDownCalandar
    Public WithEvents txtNoPol As System.Windows.Forms.TextBox
    Public WithEvents txtPolNum As System.Windows.Forms.Label
    Public WithEvents txtMode As System.Windows.Forms.TextBox
    Public WithEvents txtLigne As System.Windows.Forms.TextBox
    Public WithEvents txtGEnre As System.Windows.Forms.TextBox
    Public WithEvents txtAssureur As System.Windows.Forms.TextBox
    Public WithEvents lblHon As System.Windows.Forms.Label
    Public WithEvents lblPrimAnuel As System.Windows.Forms.Label
    Public WithEvents lblNonTax As System.Windows.Forms.Label
    Public WithEvents lblPrimeTerme As System.Windows.Forms.Label
    Friend WithEvents cbRaisonAnnulation As EvrorenCombobox
    Public WithEvents lblFD As System.Windows.Forms.Label
    Public WithEvents txtNoFinancement As System.Windows.Forms.TextBox
    Friend WithEvents ddlFinancier As BelmeRen.EvrorenCombobox
End Class
