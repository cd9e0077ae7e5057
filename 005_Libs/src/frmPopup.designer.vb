<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopup
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopup))
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.pnlLigneAssLabels = New System.Windows.Forms.Panel()
        Me.lblMontant = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblEcheance = New System.Windows.Forms.Label()
        Me.lblEffective = New System.Windows.Forms.Label()
        Me.lblGenre = New System.Windows.Forms.Label()
        Me.lblLigne = New System.Windows.Forms.Label()
        Me.clstData = New System.Windows.Forms.CheckedListBox()
        Me.BtnOK = New BelmeRen.EvrorenButton()
        Me.cbChoice = New BelmeRen.EvrorenCombobox()
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.dlknbFicheClient = New BelmeRen.EvrorenNumbox()
        Me.pnlLigneAssLabels.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(6, 15)
        Me.lblMessage.MinimumSize = New System.Drawing.Size(700, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(700, 13)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "texte"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLigneAssLabels
        '
        Me.pnlLigneAssLabels.Controls.Add(Me.lblMontant)
        Me.pnlLigneAssLabels.Controls.Add(Me.lblMode)
        Me.pnlLigneAssLabels.Controls.Add(Me.lblEcheance)
        Me.pnlLigneAssLabels.Controls.Add(Me.lblEffective)
        Me.pnlLigneAssLabels.Controls.Add(Me.lblGenre)
        Me.pnlLigneAssLabels.Controls.Add(Me.lblLigne)
        Me.pnlLigneAssLabels.Location = New System.Drawing.Point(-10, 1)
        Me.pnlLigneAssLabels.Name = "pnlLigneAssLabels"
        Me.pnlLigneAssLabels.Size = New System.Drawing.Size(854, 13)
        Me.pnlLigneAssLabels.TabIndex = 0
        Me.pnlLigneAssLabels.Visible = False
        '
        'lblMontant
        '
        Me.lblMontant.AutoSize = True
        Me.lblMontant.Location = New System.Drawing.Point(707, 0)
        Me.lblMontant.Name = "lblMontant"
        Me.lblMontant.Size = New System.Drawing.Size(46, 13)
        Me.lblMontant.TabIndex = 5
        Me.lblMontant.Text = "Montant"
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(592, 0)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(34, 13)
        Me.lblMode.TabIndex = 4
        Me.lblMode.Text = "Mode"
        '
        'lblEcheance
        '
        Me.lblEcheance.AutoSize = True
        Me.lblEcheance.Location = New System.Drawing.Point(451, 0)
        Me.lblEcheance.Name = "lblEcheance"
        Me.lblEcheance.Size = New System.Drawing.Size(56, 13)
        Me.lblEcheance.TabIndex = 3
        Me.lblEcheance.Text = "Échéance"
        '
        'lblEffective
        '
        Me.lblEffective.AutoSize = True
        Me.lblEffective.Location = New System.Drawing.Point(323, 0)
        Me.lblEffective.Name = "lblEffective"
        Me.lblEffective.Size = New System.Drawing.Size(49, 13)
        Me.lblEffective.TabIndex = 2
        Me.lblEffective.Text = "Effective"
        '
        'lblGenre
        '
        Me.lblGenre.AutoSize = True
        Me.lblGenre.Location = New System.Drawing.Point(194, 0)
        Me.lblGenre.Name = "lblGenre"
        Me.lblGenre.Size = New System.Drawing.Size(36, 13)
        Me.lblGenre.TabIndex = 1
        Me.lblGenre.Text = "Genre"
        '
        'lblLigne
        '
        Me.lblLigne.AutoSize = True
        Me.lblLigne.Location = New System.Drawing.Point(60, 0)
        Me.lblLigne.Name = "lblLigne"
        Me.lblLigne.Size = New System.Drawing.Size(33, 13)
        Me.lblLigne.TabIndex = 0
        Me.lblLigne.Text = "Ligne"
        '
        'clstData
        '
        Me.clstData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clstData.FormattingEnabled = True
        Me.clstData.Location = New System.Drawing.Point(9, 252)
        Me.clstData.Name = "clstData"
        Me.clstData.Size = New System.Drawing.Size(654, 94)
        Me.clstData.TabIndex = 6
        Me.clstData.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.BackColor = System.Drawing.SystemColors.Control
        Me.BtnOK.Location = New System.Drawing.Point(506, 58)
        Me.BtnOK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.BtnOK.MyStatus = BelmeRen.e_ControlStatus.OK
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.RelativeControlName = ""
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 3
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'cbChoice
        '
        Me.cbChoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbChoice.AutoOrder = False
        Me.cbChoice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbChoice.BackColorString = "255,255,255,255"
        Me.cbChoice.dataColumnName = Nothing
        Me.cbChoice.DropDownHeight = 150
        Me.cbChoice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbChoice.DropMeDownOnFocus = True
        Me.cbChoice.FKIDAsso = 0
        Me.cbChoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbChoice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbChoice.ForeColorString = "255,0,0,0,0"
        Me.cbChoice.FormattingEnabled = True
        Me.cbChoice.IntegralHeight = False
        Me.cbChoice.Location = New System.Drawing.Point(229, 33)
        Me.cbChoice.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbChoice.Name = "cbChoice"
        Me.cbChoice.Read_Only = False
        Me.cbChoice.Size = New System.Drawing.Size(253, 21)
        Me.cbChoice.TabIndex = 2
        Me.cbChoice.TabOnEnter = True
        Me.cbChoice.TextColorColumn = ""
        Me.cbChoice.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(588, 58)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.MyStatus = BelmeRen.e_ControlStatus.OK
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlknbFicheClient
        '
        Me.dlknbFicheClient.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Automatic
        Me.dlknbFicheClient.AllowNegative = False
        Me.dlknbFicheClient.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dlknbFicheClient.BackColorString = "255,255,255,255"
        Me.dlknbFicheClient.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.dlknbFicheClient.ChangeColorOnFocus = True
        Me.dlknbFicheClient.dataColumnName = Nothing
        Me.dlknbFicheClient.DecimalPrecision = 2
        Me.dlknbFicheClient.DisplayFormat = "0"
        Me.dlknbFicheClient.FKGLConfigurationPayeTypeCompte = 0
        Me.dlknbFicheClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.dlknbFicheClient.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.dlknbFicheClient.ForeColorString = "255,0,0,0,0"
        Me.dlknbFicheClient.GLCode = 0
        Me.dlknbFicheClient.Location = New System.Drawing.Point(229, 34)
        Me.dlknbFicheClient.Name = "dlknbFicheClient"
        Me.dlknbFicheClient.SelectAllOnFocus = True
        Me.dlknbFicheClient.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dlknbFicheClient.Size = New System.Drawing.Size(251, 20)
        Me.dlknbFicheClient.SymbolAfter = ""
        Me.dlknbFicheClient.SymbolBefore = ""
        Me.dlknbFicheClient.TabIndex = 2
        Me.dlknbFicheClient.TabOnEnter = True
        Me.dlknbFicheClient.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.dlknbFicheClient.Visible = False
        '
        'frmPopup
        '
        Me.ClientSize = New System.Drawing.Size(675, 107)
        Me.Controls.Add(Me.dlknbFicheClient)
        Me.Controls.Add(Me.pnlLigneAssLabels)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.clstData)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.cbChoice)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopup"
        Me.pnlLigneAssLabels.ResumeLayout(False)
        Me.pnlLigneAssLabels.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents BtnOK As BelmeRen.EvrorenButton
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Public WithEvents cbChoice As BelmeRen.EvrorenCombobox
    Friend WithEvents pnlLigneAssLabels As System.Windows.Forms.Panel
    Friend WithEvents lblMontant As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblEcheance As System.Windows.Forms.Label
    Friend WithEvents lblEffective As System.Windows.Forms.Label
    Friend WithEvents lblGenre As System.Windows.Forms.Label
    Friend WithEvents lblLigne As System.Windows.Forms.Label
    Friend WithEvents clstData As System.Windows.Forms.CheckedListBox
    Friend WithEvents dlknbFicheClient As BelmeRen.EvrorenNumbox
End Class
