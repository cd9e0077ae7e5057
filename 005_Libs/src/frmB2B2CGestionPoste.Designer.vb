<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmB2B2CGestionPoste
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblPoste = New BelmeRen.EvrorenLabel()
        Me.txtPoste = New BelmeRen.EvrorenTextbox()
        Me.btClose = New BelmeRen.EvrorenButton()
        Me.btAdd = New BelmeRen.EvrorenButton()
        Me.chkShowInnactive = New BelmeRen.EvrorenCheckBox()
        Me.dgvPhonePost = New BelmeRen.EvrorenDataGridView()
        Me.btSave = New BelmeRen.EvrorenButton()
        CType(Me.dgvPhonePost, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPoste
        '
        Me.lblPoste.AutoAddMeInTraduction = True
        Me.lblPoste.AutoSize = True
        Me.lblPoste.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPoste.BackColorString = "0,255,255,255"
        Me.lblPoste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPoste.ForeColorString = "255,0,0,0,0"
        Me.lblPoste.Location = New System.Drawing.Point(9, 9)
        Me.lblPoste.Name = "lblPoste"
        Me.lblPoste.Size = New System.Drawing.Size(70, 13)
        Me.lblPoste.TabIndex = 2
        Me.lblPoste.Text = "EvrorenLabel1"
        '
        'txtPoste
        '
        Me.txtPoste.BackColor = System.Drawing.SystemColors.Window
        Me.txtPoste.BackColorString = "255,255,255,255"
        Me.txtPoste.CapitalizeFistLetter = False
        Me.txtPoste.ChangeBackColorOnFocus = True
        Me.txtPoste.dataColumnName = Nothing
        Me.txtPoste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPoste.ForeColorString = "255,0,0,0,0"
        Me.txtPoste.Location = New System.Drawing.Point(85, 6)
        Me.txtPoste.MaxLength = 11
        Me.txtPoste.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPoste.MyStatus = BelmeRen.e_ControlStatus.Unknown
        Me.txtPoste.Name = "txtPoste"
        Me.txtPoste.SelectAllOnFocus = True
        Me.txtPoste.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPoste.Size = New System.Drawing.Size(110, 20)
        Me.txtPoste.TabIndex = 3
        Me.txtPoste.TabOnEnter = False
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Location = New System.Drawing.Point(369, 226)
        Me.btClose.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClose.MyStatus = BelmeRen.e_ControlStatus.Unknown
        Me.btClose.Name = "btClose"
        Me.btClose.RelativeControlName = ""
        Me.btClose.Size = New System.Drawing.Size(48, 23)
        Me.btClose.TabIndex = 8
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btAdd
        '
        Me.btAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btAdd.Enabled = False
        Me.btAdd.Location = New System.Drawing.Point(201, 3)
        Me.btAdd.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btAdd.MyStatus = BelmeRen.e_ControlStatus.Unknown
        Me.btAdd.Name = "btAdd"
        Me.btAdd.RelativeControlName = ""
        Me.btAdd.Size = New System.Drawing.Size(55, 23)
        Me.btAdd.TabIndex = 10
        Me.btAdd.Text = "Ajouter"
        Me.btAdd.UseVisualStyleBackColor = True
        '
        'chkShowInnactive
        '
        Me.chkShowInnactive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowInnactive.AutoSize = True
        Me.chkShowInnactive.BackColor = System.Drawing.Color.Transparent
        Me.chkShowInnactive.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowInnactive.dataColumnName = Nothing
        Me.chkShowInnactive.Location = New System.Drawing.Point(277, 32)
        Me.chkShowInnactive.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkShowInnactive.MyStatus = BelmeRen.e_ControlStatus.Unknown
        Me.chkShowInnactive.Name = "chkShowInnactive"
        Me.chkShowInnactive.NumValue = 0
        Me.chkShowInnactive.Size = New System.Drawing.Size(140, 17)
        Me.chkShowInnactive.StringValue = "0"
        Me.chkShowInnactive.TabIndex = 12
        Me.chkShowInnactive.Text = "Afficher poste désactivé"
        Me.chkShowInnactive.UseVisualStyleBackColor = False
        '
        'dgvPhonePost
        '
        Me.dgvPhonePost.AllowUserToResizeRows = False
        Me.dgvPhonePost.AllowUserToSortColumns = False
        Me.dgvPhonePost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvPhonePost.BackgroundColor = System.Drawing.SystemColors.AppWorkspace
        Me.dgvPhonePost.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPhonePost.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPhonePost.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPhonePost.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPhonePost.EnableHeadersVisualStyles = False
        Me.dgvPhonePost.HeaderPadding = 20
        Me.dgvPhonePost.HeaderTextDegrees = 0
        Me.dgvPhonePost.HideOtherLanguageColumns = False
        Me.dgvPhonePost.Location = New System.Drawing.Point(13, 55)
        Me.dgvPhonePost.Name = "dgvPhonePost"
        Me.dgvPhonePost.RowHeadersVisible = False
        Me.dgvPhonePost.ShowColumnsSelector = False
        Me.dgvPhonePost.Size = New System.Drawing.Size(404, 165)
        Me.dgvPhonePost.TabIndex = 13
        Me.dgvPhonePost.TabOnEnter = True
        '
        'btSave
        '
        Me.btSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btSave.BackColor = System.Drawing.SystemColors.Control
        Me.btSave.Location = New System.Drawing.Point(295, 226)
        Me.btSave.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSave.MyStatus = BelmeRen.e_ControlStatus.Unknown
        Me.btSave.Name = "btSave"
        Me.btSave.RelativeControlName = ""
        Me.btSave.Size = New System.Drawing.Size(68, 23)
        Me.btSave.TabIndex = 14
        Me.btSave.Text = "Enregistrer"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'frmB2B2CGestionPoste
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(429, 275)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.dgvPhonePost)
        Me.Controls.Add(Me.chkShowInnactive)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.txtPoste)
        Me.Controls.Add(Me.lblPoste)
        Me.MinimumSize = New System.Drawing.Size(217, 314)
        Me.Name = "frmB2B2CGestionPoste"
        Me.Controls.SetChildIndex(Me.lblPoste, 0)
        Me.Controls.SetChildIndex(Me.txtPoste, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.btAdd, 0)
        Me.Controls.SetChildIndex(Me.chkShowInnactive, 0)
        Me.Controls.SetChildIndex(Me.dgvPhonePost, 0)
        Me.Controls.SetChildIndex(Me.btSave, 0)
        CType(Me.dgvPhonePost, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPoste As BelmeRen.EvrorenLabel
    Friend WithEvents txtPoste As BelmeRen.EvrorenTextbox
    Friend WithEvents btClose As BelmeRen.EvrorenButton
    Friend WithEvents btAdd As BelmeRen.EvrorenButton
    Friend WithEvents chkShowInnactive As BelmeRen.EvrorenCheckBox
    Friend WithEvents dgvPhonePost As BelmeRen.EvrorenDataGridView
    Friend WithEvents btSave As BelmeRen.EvrorenButton
End Class
