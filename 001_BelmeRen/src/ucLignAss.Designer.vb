<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucLignAss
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucLignAss))
        Me.cbLigne = New EvrorenCombobox()
        Me.cbGEnre = New EvrorenCombobox()
        Me.cbMode = New EvrorenCombobox()
        Me.btnClose = New System.Windows.Forms.PictureBox()
        Me.uddcDebut = New ucDropDownCalandar
        Me.uddcFin = New ucDropDownCalandar
        Me.txtMontant = New EvrorenNumbox()
        Me.cbRaison = New EvrorenCombobox()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbLigne
        '
        Me.cbLigne.AutoOrder = False
        Me.cbLigne.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbLigne.BackColorString = "255,255,255,255"
        Me.cbLigne.DropDownHeight = 150
        Me.cbLigne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLigne.DropMeDownOnFocus = False
        Me.cbLigne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbLigne.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbLigne.ForeColorString = "255,0,0,0,0"
        Me.cbLigne.FormattingEnabled = True
        Me.cbLigne.IntegralHeight = False
        Me.cbLigne.Location = New System.Drawing.Point(4, 4)
        Me.cbLigne.Name = "cbLigne"
        Me.cbLigne.Read_Only = False
        Me.cbLigne.Size = New System.Drawing.Size(121, 21)
        Me.cbLigne.TabIndex = 1
        Me.cbLigne.TabOnEnter = True
        Me.cbLigne.TextColorColumn = ""
        '
        'cbGEnre
        '
        Me.cbGEnre.AutoOrder = False
        Me.cbGEnre.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbGEnre.BackColorString = "255,255,255,255"
        Me.cbGEnre.DropDownHeight = 150
        Me.cbGEnre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGEnre.DropMeDownOnFocus = False
        Me.cbGEnre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbGEnre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbGEnre.ForeColorString = "255,0,0,0,0"
        Me.cbGEnre.FormattingEnabled = True
        Me.cbGEnre.IntegralHeight = False
        Me.cbGEnre.Location = New System.Drawing.Point(129, 4)
        Me.cbGEnre.Name = "cbGEnre"
        Me.cbGEnre.Read_Only = False
        Me.cbGEnre.Size = New System.Drawing.Size(167, 21)
        Me.cbGEnre.TabIndex = 2
        Me.cbGEnre.TabOnEnter = True
        Me.cbGEnre.TextColorColumn = ""
        '
        'cbMode
        '
        Me.cbMode.AutoOrder = False
        Me.cbMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbMode.BackColorString = "255,255,255,255"
        Me.cbMode.DropDownHeight = 150
        Me.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMode.DropMeDownOnFocus = False
        Me.cbMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbMode.ForeColorString = "255,0,0,0,0"
        Me.cbMode.FormattingEnabled = True
        Me.cbMode.IntegralHeight = False
        Me.cbMode.Location = New System.Drawing.Point(492, 4)
        Me.cbMode.Name = "cbMode"
        Me.cbMode.Read_Only = False
        Me.cbMode.Size = New System.Drawing.Size(164, 21)
        Me.cbMode.TabIndex = 5
        Me.cbMode.TabOnEnter = True
        Me.cbMode.TextColorColumn = ""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(940, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(28, 16)
        Me.btnClose.TabIndex = 43
        Me.btnClose.TabStop = False
        '
        'uddcDebut
        '
        Me.uddcDebut.BackColor = System.Drawing.Color.Transparent
        Me.uddcDebut.ChangedValue = False
        Me.uddcDebut.CurrentLangCode = "FR"
        Me.uddcDebut.DisplayFormat = EvrorenDateFormat.JJ_MMM_AAAA
        Me.uddcDebut.EditFormat = EvrorenDateFormat.JJ_mm_AAAA
        Me.uddcDebut.KeepHours = True
        Me.uddcDebut.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.uddcDebut.Location = New System.Drawing.Point(300, 5)
        Me.uddcDebut.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.uddcDebut.MinimumSize = New System.Drawing.Size(0, 20)
        Me.uddcDebut.MskBackColor = System.Drawing.SystemColors.Window
        Me.uddcDebut.mskText = "  -   -"
        Me.uddcDebut.MyStatus = e_ControlStatus.Normal
        Me.uddcDebut.Name = "uddcDebut"
        Me.uddcDebut.Read_Only = False
        Me.uddcDebut.Separator = "-"
        Me.uddcDebut.ShowCalandarOver = False
        Me.uddcDebut.ShowCalandarRightAlinged = False
        Me.uddcDebut.Size = New System.Drawing.Size(94, 20)
        Me.uddcDebut.TabIndex = 3
        Me.uddcDebut.UiColors = Nothing
        Me.uddcDebut.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'uddcFin
        '
        Me.uddcFin.BackColor = System.Drawing.Color.Transparent
        Me.uddcFin.ChangedValue = False
        Me.uddcFin.CurrentLangCode = "FR"
        Me.uddcFin.DisplayFormat = EvrorenDateFormat.JJ_MMM_AAAA
        Me.uddcFin.EditFormat = EvrorenDateFormat.JJ_MMM_AAAA
        Me.uddcFin.KeepHours = True
        Me.uddcFin.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.uddcFin.Location = New System.Drawing.Point(397, 5)
        Me.uddcFin.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.uddcFin.MinimumSize = New System.Drawing.Size(0, 20)
        Me.uddcFin.MskBackColor = System.Drawing.SystemColors.Window
        Me.uddcFin.mskText = "  -   -"
        Me.uddcFin.MyStatus = e_ControlStatus.Normal
        Me.uddcFin.Name = "uddcFin"
        Me.uddcFin.Read_Only = False
        Me.uddcFin.Separator = "-"
        Me.uddcFin.ShowCalandarOver = False
        Me.uddcFin.ShowCalandarRightAlinged = False
        Me.uddcFin.Size = New System.Drawing.Size(89, 20)
        Me.uddcFin.TabIndex = 4
        Me.uddcFin.UiColors = Nothing
        Me.uddcFin.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'txtMontant
        '
        Me.txtMontant.AfficherSigne = EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtMontant.AllowNegative = False
        Me.txtMontant.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMontant.BackColorString = "255,255,255,255"
        Me.txtMontant.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtMontant.DecimalPrecision = 2
        Me.txtMontant.DisplayFormat = "0.00"
        Me.txtMontant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtMontant.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtMontant.ForeColorString = "255,0,0,0,0"
        Me.txtMontant.Location = New System.Drawing.Point(659, 5)
        Me.txtMontant.Name = "txtMontant"
        Me.txtMontant.SelectAllOnFocus = True
        Me.txtMontant.Size = New System.Drawing.Size(100, 20)
        Me.txtMontant.SymbolAfter = " $"
        Me.txtMontant.SymbolBefore = ""
        Me.txtMontant.TabIndex = 44
        Me.txtMontant.TabOnEnter = True
        Me.txtMontant.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'cbRaison
        '
        Me.cbRaison.AutoOrder = False
        Me.cbRaison.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbRaison.BackColorString = "255,255,255,255"
        Me.cbRaison.DropDownHeight = 150
        Me.cbRaison.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRaison.DropMeDownOnFocus = False
        Me.cbRaison.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbRaison.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbRaison.ForeColorString = "255,0,0,0,0"
        Me.cbRaison.FormattingEnabled = True
        Me.cbRaison.IntegralHeight = False
        Me.cbRaison.Location = New System.Drawing.Point(765, 4)
        Me.cbRaison.Name = "cbRaison"
        Me.cbRaison.Read_Only = False
        Me.cbRaison.Size = New System.Drawing.Size(164, 21)
        Me.cbRaison.TabIndex = 45
        Me.cbRaison.TabOnEnter = True
        Me.cbRaison.TextColorColumn = ""
        '
        'ucLignAss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbRaison)
        Me.Controls.Add(Me.txtMontant)
        Me.Controls.Add(Me.uddcFin)
        Me.Controls.Add(Me.uddcDebut)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cbMode)
        Me.Controls.Add(Me.cbGEnre)
        Me.Controls.Add(Me.cbLigne)
        Me.Name = "ucLignAss"
        Me.Size = New System.Drawing.Size(971, 28)
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbLigne As EvrorenCombobox
    Friend WithEvents cbGEnre As EvrorenCombobox
    Friend WithEvents cbMode As EvrorenCombobox
    Friend WithEvents btnClose As System.Windows.Forms.PictureBox
    Friend WithEvents uddcDebut As ucDropDownCalandar
    Friend WithEvents uddcFin As ucDropDownCalandar
    Friend WithEvents txtMontant As EvrorenNumbox
    Friend WithEvents cbRaison As EvrorenCombobox

End Class
