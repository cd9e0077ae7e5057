<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFraisDiversCharger
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlInner = New System.Windows.Forms.Panel()
        Me.btnAddPolice = New System.Windows.Forms.PictureBox()
        Me.txtHonPourcent1 = New BelmeRen.EvrorenNumbox()
        Me.txtHon1 = New BelmeRen.EvrorenNumbox()
        Me.cbHonType1 = New BelmeRen.EvrorenCombobox()
        Me.btnBackground = New BelmeRen.EvrorenTextbox()
        Me.Panel1.SuspendLayout()
        Me.pnlInner.SuspendLayout()
        CType(Me.btnAddPolice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.pnlInner)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(348, 30)
        Me.Panel1.TabIndex = 1000001
        '
        'pnlInner
        '
        Me.pnlInner.Controls.Add(Me.btnAddPolice)
        Me.pnlInner.Controls.Add(Me.txtHonPourcent1)
        Me.pnlInner.Controls.Add(Me.txtHon1)
        Me.pnlInner.Controls.Add(Me.cbHonType1)
        Me.pnlInner.Controls.Add(Me.btnBackground)
        Me.pnlInner.Location = New System.Drawing.Point(0, 0)
        Me.pnlInner.Name = "pnlInner"
        Me.pnlInner.Size = New System.Drawing.Size(331, 28)
        Me.pnlInner.TabIndex = 0
        '
        'btnAddPolice
        '
        Me.btnAddPolice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddPolice.Image = My.Resources.Resources.G_Add
        Me.btnAddPolice.Location = New System.Drawing.Point(2, 9)
        Me.btnAddPolice.Name = "btnAddPolice"
        Me.btnAddPolice.Size = New System.Drawing.Size(28, 16)
        Me.btnAddPolice.TabIndex = 1000004
        Me.btnAddPolice.TabStop = False
        '
        'txtHonPourcent1
        '
        Me.txtHonPourcent1.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHonPourcent1.AllowNegative = False
        Me.txtHonPourcent1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHonPourcent1.BackColorString = "255,255,255,255"
        Me.txtHonPourcent1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHonPourcent1.DecimalPrecision = 2
        Me.txtHonPourcent1.DisplayFormat = "0"
        Me.txtHonPourcent1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHonPourcent1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHonPourcent1.ForeColorString = "255,0,0,0,0"
        Me.txtHonPourcent1.Location = New System.Drawing.Point(214, 4)
        Me.txtHonPourcent1.Name = "txtHonPourcent1"
        Me.txtHonPourcent1.SelectAllOnFocus = True
        Me.txtHonPourcent1.Size = New System.Drawing.Size(44, 20)
        Me.txtHonPourcent1.SymbolAfter = " %"
        Me.txtHonPourcent1.SymbolBefore = ""
        Me.txtHonPourcent1.TabIndex = 2
        Me.txtHonPourcent1.TabOnEnter = True
        Me.txtHonPourcent1.Tag = "0"
        Me.txtHonPourcent1.Text = "0 % "
        Me.txtHonPourcent1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtHon1
        '
        Me.txtHon1.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHon1.AllowNegative = True
        Me.txtHon1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtHon1.BackColorString = "255,255,255,255"
        Me.txtHon1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHon1.DecimalPrecision = 2
        Me.txtHon1.DisplayFormat = "0.00"
        Me.txtHon1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHon1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHon1.ForeColorString = "255,0,0,0,0"
        Me.txtHon1.Location = New System.Drawing.Point(254, 4)
        Me.txtHon1.Name = "txtHon1"
        Me.txtHon1.SelectAllOnFocus = True
        Me.txtHon1.Size = New System.Drawing.Size(76, 20)
        Me.txtHon1.SymbolAfter = " $"
        Me.txtHon1.SymbolBefore = ""
        Me.txtHon1.TabIndex = 3
        Me.txtHon1.TabOnEnter = True
        Me.txtHon1.Tag = "0"
        Me.txtHon1.Text = "0.00 $"
        Me.txtHon1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHon1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'cbHonType1
        '
        Me.cbHonType1.AutoOrder = False
        Me.cbHonType1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbHonType1.BackColorString = "255,255,255,255"
        Me.cbHonType1.DropDownHeight = 150
        Me.cbHonType1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHonType1.DropMeDownOnFocus = False
        Me.cbHonType1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbHonType1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbHonType1.ForeColorString = "255,0,0,0,0"
        Me.cbHonType1.FormattingEnabled = True
        Me.cbHonType1.IntegralHeight = False
        Me.cbHonType1.ItemHeight = 13
        Me.cbHonType1.Location = New System.Drawing.Point(33, 4)
        Me.cbHonType1.Name = "cbHonType1"
        Me.cbHonType1.Read_Only = False
        Me.cbHonType1.Size = New System.Drawing.Size(179, 21)
        Me.cbHonType1.TabIndex = 1
        Me.cbHonType1.TabOnEnter = True
        Me.cbHonType1.Tag = "0"
        Me.cbHonType1.TextColorColumn = ""
        '
        'btnBackground
        '
        Me.btnBackground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBackground.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.btnBackground.BackColorString = "255,0,102,204"
        Me.btnBackground.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.btnBackground.ChangeBackColorOnFocus = True
        Me.btnBackground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnBackground.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnBackground.ForeColorString = "255,0,0,0,0"
        Me.btnBackground.Location = New System.Drawing.Point(1, 8)
        Me.btnBackground.Multiline = True
        Me.btnBackground.Name = "btnBackground"
        Me.btnBackground.ReadOnly = True
        Me.btnBackground.SelectAllOnFocus = True
        Me.btnBackground.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.btnBackground.Size = New System.Drawing.Size(30, 18)
        Me.btnBackground.TabIndex = 0
        Me.btnBackground.TabOnEnter = True
        Me.btnBackground.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmFraisDiversCharger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(348, 30)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(365, 200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(354, 36)
        Me.Name = "frmFraisDiversCharger"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Panel1.ResumeLayout(False)
        Me.pnlInner.ResumeLayout(False)
        Me.pnlInner.PerformLayout()
        CType(Me.btnAddPolice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlInner As System.Windows.Forms.Panel
    Friend WithEvents btnAddPolice As System.Windows.Forms.PictureBox
    Friend WithEvents txtHonPourcent1 As BelmeRen.EvrorenNumbox
    Friend WithEvents txtHon1 As BelmeRen.EvrorenNumbox
    Friend WithEvents cbHonType1 As BelmeRen.EvrorenCombobox
    Friend WithEvents btnBackground As BelmeRen.EvrorenTextbox
End Class
