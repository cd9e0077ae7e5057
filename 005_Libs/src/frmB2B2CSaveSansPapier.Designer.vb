<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmB2B2CSaveSansPapier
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
        Me.cbFiche = New BelmeRen.EvrorenCombobox()
        Me.lblFiche = New BelmeRen.EvrorenLabel()
        Me.btSearch = New BelmeRen.EvrorenButton()
        Me.chkPoliceAnnul = New BelmeRen.EvrorenCheckBox()
        Me.btCancel = New BelmeRen.EvrorenButton()
        Me.btOK = New BelmeRen.EvrorenButton()
        Me.txtDesc = New BelmeRen.EvrorenTextbox()
        Me.lblDescription = New BelmeRen.EvrorenLabel()
        Me.txtNomDocument = New BelmeRen.EvrorenTextbox()
        Me.lblNomDocument = New BelmeRen.EvrorenLabel()
        Me.lblPolice = New BelmeRen.EvrorenLabel()
        Me.lblSousDossier = New BelmeRen.EvrorenLabel()
        Me.cbSousDossier = New BelmeRen.EvrorenCombobox()
        Me.gbEmplacement = New System.Windows.Forms.GroupBox()
        Me.bclbPolice = New BelmeRen.BoundCheckedListBox()
        Me.btMsgAuto = New BelmeRen.EvrorenButton()
        Me.gbEmplacement.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbFiche
        '
        Me.cbFiche.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFiche.AutoOrder = False
        Me.cbFiche.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbFiche.BackColorString = "255,255,255,255"
        Me.cbFiche.dataColumnName = Nothing
        Me.cbFiche.DropDownHeight = 150
        Me.cbFiche.DropMeDownOnFocus = False
        Me.cbFiche.FKIDAsso = 0
        Me.cbFiche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFiche.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbFiche.ForeColorString = "255,0,0,0,0"
        Me.cbFiche.FormattingEnabled = True
        Me.cbFiche.IntegralHeight = False
        Me.cbFiche.Location = New System.Drawing.Point(6, 31)
        Me.cbFiche.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbFiche.Name = "cbFiche"
        Me.cbFiche.Read_Only = False
        Me.cbFiche.Size = New System.Drawing.Size(326, 21)
        Me.cbFiche.TabIndex = 0
        Me.cbFiche.TabOnEnter = True
        Me.cbFiche.TextColorColumn = ""
        '
        'lblFiche
        '
        Me.lblFiche.AutoAddMeInTraduction = True
        Me.lblFiche.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFiche.BackColorString = "0,255,255,255"
        Me.lblFiche.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFiche.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFiche.ForeColorString = "255,0,0,0,0"
        Me.lblFiche.Location = New System.Drawing.Point(6, 16)
        Me.lblFiche.Name = "lblFiche"
        Me.lblFiche.Size = New System.Drawing.Size(146, 12)
        Me.lblFiche.TabIndex = 11
        Me.lblFiche.Text = "Fiche Client"
        '
        'btSearch
        '
        Me.btSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btSearch.Location = New System.Drawing.Point(5, 55)
        Me.btSearch.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSearch.MyStatus = BelmeRen.e_ControlStatus.none
        Me.btSearch.Name = "btSearch"
        Me.btSearch.RelativeControlName = Nothing
        Me.btSearch.Size = New System.Drawing.Size(69, 21)
        Me.btSearch.TabIndex = 1
        Me.btSearch.Text = "Recherche"
        Me.btSearch.UseVisualStyleBackColor = False
        '
        'chkPoliceAnnul
        '
        Me.chkPoliceAnnul.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkPoliceAnnul.AutoSize = True
        Me.chkPoliceAnnul.BackColor = System.Drawing.Color.Transparent
        Me.chkPoliceAnnul.dataColumnName = Nothing
        Me.chkPoliceAnnul.Location = New System.Drawing.Point(6, 178)
        Me.chkPoliceAnnul.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkPoliceAnnul.MyStatus = BelmeRen.e_ControlStatus.none
        Me.chkPoliceAnnul.Name = "chkPoliceAnnul"
        Me.chkPoliceAnnul.NumValue = 0
        Me.chkPoliceAnnul.Size = New System.Drawing.Size(160, 17)
        Me.chkPoliceAnnul.StringValue = "0"
        Me.chkPoliceAnnul.TabIndex = 3
        Me.chkPoliceAnnul.Text = "Afficher les polices annulées"
        Me.chkPoliceAnnul.UseVisualStyleBackColor = False
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Location = New System.Drawing.Point(279, 404)
        Me.btCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCancel.MyStatus = BelmeRen.e_ControlStatus.none
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RelativeControlName = Nothing
        Me.btCancel.Size = New System.Drawing.Size(70, 21)
        Me.btCancel.TabIndex = 4
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = False
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.BackColor = System.Drawing.SystemColors.Control
        Me.btOK.Enabled = False
        Me.btOK.Location = New System.Drawing.Point(203, 404)
        Me.btOK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btOK.MyStatus = BelmeRen.e_ControlStatus.none
        Me.btOK.Name = "btOK"
        Me.btOK.RelativeControlName = Nothing
        Me.btOK.Size = New System.Drawing.Size(70, 21)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = False
        '
        'txtDesc
        '
        Me.txtDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtDesc.BackColorString = "255,255,255,255"
        Me.txtDesc.CapitalizeFistLetter = False
        Me.txtDesc.ChangeBackColorOnFocus = True
        Me.txtDesc.dataColumnName = Nothing
        Me.txtDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtDesc.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtDesc.ForeColorString = "255,0,0,0,0"
        Me.txtDesc.Location = New System.Drawing.Point(6, 302)
        Me.txtDesc.Multiline = True
        Me.txtDesc.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtDesc.MyStatus = BelmeRen.e_ControlStatus.none
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.SelectAllOnFocus = True
        Me.txtDesc.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtDesc.Size = New System.Drawing.Size(343, 96)
        Me.txtDesc.TabIndex = 2
        Me.txtDesc.TabOnEnter = True
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.AutoAddMeInTraduction = True
        Me.lblDescription.AutoSize = True
        Me.lblDescription.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDescription.BackColorString = "0,255,255,255"
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDescription.ForeColorString = "255,0,0,0,0"
        Me.lblDescription.Location = New System.Drawing.Point(6, 286)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 25
        Me.lblDescription.Text = "Description"
        '
        'txtNomDocument
        '
        Me.txtNomDocument.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomDocument.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomDocument.BackColorString = "255,255,255,255"
        Me.txtNomDocument.CapitalizeFistLetter = False
        Me.txtNomDocument.ChangeBackColorOnFocus = True
        Me.txtNomDocument.dataColumnName = Nothing
        Me.txtNomDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNomDocument.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNomDocument.ForeColorString = "255,0,0,0,0"
        Me.txtNomDocument.Location = New System.Drawing.Point(6, 263)
        Me.txtNomDocument.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtNomDocument.MyStatus = BelmeRen.e_ControlStatus.none
        Me.txtNomDocument.Name = "txtNomDocument"
        Me.txtNomDocument.SelectAllOnFocus = True
        Me.txtNomDocument.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtNomDocument.Size = New System.Drawing.Size(343, 20)
        Me.txtNomDocument.TabIndex = 1
        Me.txtNomDocument.TabOnEnter = True
        '
        'lblNomDocument
        '
        Me.lblNomDocument.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNomDocument.AutoAddMeInTraduction = True
        Me.lblNomDocument.AutoSize = True
        Me.lblNomDocument.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblNomDocument.BackColorString = "0,255,255,255"
        Me.lblNomDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblNomDocument.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNomDocument.ForeColorString = "255,0,0,0,0"
        Me.lblNomDocument.Location = New System.Drawing.Point(6, 247)
        Me.lblNomDocument.Name = "lblNomDocument"
        Me.lblNomDocument.Size = New System.Drawing.Size(94, 13)
        Me.lblNomDocument.TabIndex = 23
        Me.lblNomDocument.Text = "Nom du document"
        '
        'lblPolice
        '
        Me.lblPolice.AutoAddMeInTraduction = True
        Me.lblPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPolice.BackColorString = "0,255,255,255"
        Me.lblPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPolice.ForeColorString = "255,0,0,0,0"
        Me.lblPolice.Location = New System.Drawing.Point(6, 77)
        Me.lblPolice.Name = "lblPolice"
        Me.lblPolice.Size = New System.Drawing.Size(149, 12)
        Me.lblPolice.TabIndex = 22
        Me.lblPolice.Text = "Police"
        '
        'lblSousDossier
        '
        Me.lblSousDossier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSousDossier.AutoAddMeInTraduction = True
        Me.lblSousDossier.AutoSize = True
        Me.lblSousDossier.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSousDossier.BackColorString = "0,255,255,255"
        Me.lblSousDossier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSousDossier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSousDossier.ForeColorString = "255,0,0,0,0"
        Me.lblSousDossier.Location = New System.Drawing.Point(6, 196)
        Me.lblSousDossier.Name = "lblSousDossier"
        Me.lblSousDossier.Size = New System.Drawing.Size(67, 13)
        Me.lblSousDossier.TabIndex = 30
        Me.lblSousDossier.Text = "Sous-dossier"
        '
        'cbSousDossier
        '
        Me.cbSousDossier.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSousDossier.AutoOrder = False
        Me.cbSousDossier.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbSousDossier.BackColorString = "255,255,255,255"
        Me.cbSousDossier.dataColumnName = Nothing
        Me.cbSousDossier.DropDownHeight = 150
        Me.cbSousDossier.DropMeDownOnFocus = False
        Me.cbSousDossier.FKIDAsso = 0
        Me.cbSousDossier.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSousDossier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbSousDossier.ForeColorString = "255,0,0,0,0"
        Me.cbSousDossier.FormattingEnabled = True
        Me.cbSousDossier.IntegralHeight = False
        Me.cbSousDossier.Location = New System.Drawing.Point(6, 211)
        Me.cbSousDossier.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbSousDossier.Name = "cbSousDossier"
        Me.cbSousDossier.Read_Only = False
        Me.cbSousDossier.Size = New System.Drawing.Size(326, 21)
        Me.cbSousDossier.TabIndex = 4
        Me.cbSousDossier.TabOnEnter = True
        Me.cbSousDossier.TextColorColumn = ""
        '
        'gbEmplacement
        '
        Me.gbEmplacement.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbEmplacement.Controls.Add(Me.bclbPolice)
        Me.gbEmplacement.Controls.Add(Me.cbSousDossier)
        Me.gbEmplacement.Controls.Add(Me.lblSousDossier)
        Me.gbEmplacement.Controls.Add(Me.chkPoliceAnnul)
        Me.gbEmplacement.Controls.Add(Me.lblPolice)
        Me.gbEmplacement.Controls.Add(Me.btSearch)
        Me.gbEmplacement.Controls.Add(Me.cbFiche)
        Me.gbEmplacement.Controls.Add(Me.lblFiche)
        Me.gbEmplacement.Location = New System.Drawing.Point(9, 6)
        Me.gbEmplacement.Name = "gbEmplacement"
        Me.gbEmplacement.Size = New System.Drawing.Size(338, 237)
        Me.gbEmplacement.TabIndex = 0
        Me.gbEmplacement.TabStop = False
        Me.gbEmplacement.Text = "Emplacement"
        '
        'bclbPolice
        '
        Me.bclbPolice.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bclbPolice.CheckOnClick = True
        Me.bclbPolice.CheckValues = Nothing
        Me.bclbPolice.ChildDataSource = Nothing
        Me.bclbPolice.ChildDisplayMember = Nothing
        Me.bclbPolice.ChildIDMember = Nothing
        Me.bclbPolice.ChildValueMember = Nothing
        Me.bclbPolice.dataColumnName = Nothing
        Me.bclbPolice.FormattingEnabled = True
        Me.bclbPolice.Location = New System.Drawing.Point(6, 94)
        Me.bclbPolice.Name = "bclbPolice"
        Me.bclbPolice.ParentDataSource = Nothing
        Me.bclbPolice.ParentIDMember = Nothing
        Me.bclbPolice.ParentValueMember = Nothing
        Me.bclbPolice.RelationDataSource = Nothing
        Me.bclbPolice.Size = New System.Drawing.Size(325, 79)
        Me.bclbPolice.TabIndex = 31
        '
        'btMsgAuto
        '
        Me.btMsgAuto.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btMsgAuto.BackColor = System.Drawing.SystemColors.Control
        Me.btMsgAuto.Location = New System.Drawing.Point(6, 404)
        Me.btMsgAuto.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btMsgAuto.MyStatus = BelmeRen.e_ControlStatus.none
        Me.btMsgAuto.Name = "btMsgAuto"
        Me.btMsgAuto.RelativeControlName = Nothing
        Me.btMsgAuto.Size = New System.Drawing.Size(70, 21)
        Me.btMsgAuto.TabIndex = 26
        Me.btMsgAuto.Text = "Message"
        Me.btMsgAuto.UseVisualStyleBackColor = False
        '
        'frmB2B2CSaveSansPapier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(363, 455)
        Me.Controls.Add(Me.btMsgAuto)
        Me.Controls.Add(Me.gbEmplacement)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtNomDocument)
        Me.Controls.Add(Me.lblNomDocument)
        Me.Name = "frmB2B2CSaveSansPapier"
        Me.Controls.SetChildIndex(Me.lblNomDocument, 0)
        Me.Controls.SetChildIndex(Me.txtNomDocument, 0)
        Me.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.Controls.SetChildIndex(Me.txtDesc, 0)
        Me.Controls.SetChildIndex(Me.btOK, 0)
        Me.Controls.SetChildIndex(Me.btCancel, 0)
        Me.Controls.SetChildIndex(Me.gbEmplacement, 0)
        Me.Controls.SetChildIndex(Me.btMsgAuto, 0)
        Me.gbEmplacement.ResumeLayout(False)
        Me.gbEmplacement.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFiche As BelmeRen.EvrorenLabel
    Friend WithEvents btSearch As BelmeRen.EvrorenButton
    Friend WithEvents chkPoliceAnnul As BelmeRen.EvrorenCheckBox
    Friend WithEvents btCancel As BelmeRen.EvrorenButton
    Friend WithEvents btOK As BelmeRen.EvrorenButton
    Friend WithEvents lblDescription As BelmeRen.EvrorenLabel
    Friend WithEvents lblNomDocument As BelmeRen.EvrorenLabel
    Friend WithEvents lblPolice As BelmeRen.EvrorenLabel
    Public WithEvents cbFiche As BelmeRen.EvrorenCombobox
    Public WithEvents txtNomDocument As BelmeRen.EvrorenTextbox
    Public WithEvents txtDesc As BelmeRen.EvrorenTextbox
    Friend WithEvents lblSousDossier As BelmeRen.EvrorenLabel
    Public WithEvents cbSousDossier As BelmeRen.EvrorenCombobox
    Friend WithEvents gbEmplacement As System.Windows.Forms.GroupBox
    Friend WithEvents bclbPolice As BelmeRen.BoundCheckedListBox
    Friend WithEvents btMsgAuto As BelmeRen.EvrorenButton
End Class
