<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportExcel
    Inherits BelmeRen.EvrorenForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtNomDocument = New BelmeRen.EvrorenTextbox()
        Me.lblNomDocument = New BelmeRen.EvrorenLabel()
        Me.btImport = New BelmeRen.EvrorenButton()
        Me.btCancel = New BelmeRen.EvrorenButton()
        Me.btBrowse = New BelmeRen.EvrorenButton()
        Me.txtPath = New BelmeRen.EvrorenTextbox()
        Me.lblEmplacement = New BelmeRen.EvrorenLabel()
        Me.lbl = New BelmeRen.EvrorenLabel()
        Me.cbAssureur = New BelmeRen.EvrorenCombobox()
        Me.ofdExcel = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'txtNomDocument
        '
        Me.txtNomDocument.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomDocument.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomDocument.BackColorString = "255,255,255,255"
        Me.txtNomDocument.CapitalizeFistLetter = False
        Me.txtNomDocument.ChangeBackColorOnFocus = True
        Me.txtNomDocument.dataColumnName = Nothing
        Me.txtNomDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNomDocument.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNomDocument.ForeColorString = "255,0,0,0,0"
        Me.txtNomDocument.Location = New System.Drawing.Point(11, 116)
        Me.txtNomDocument.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtNomDocument.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtNomDocument.Name = "txtNomDocument"
        Me.txtNomDocument.SelectAllOnFocus = False
        Me.txtNomDocument.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtNomDocument.Size = New System.Drawing.Size(265, 20)
        Me.txtNomDocument.TabIndex = 23
        Me.txtNomDocument.TabOnEnter = True
        '
        'lblNomDocument
        '
        Me.lblNomDocument.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNomDocument.AutoAddMeInTraduction = True
        Me.lblNomDocument.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblNomDocument.BackColorString = "0,255,255,255"
        Me.lblNomDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblNomDocument.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNomDocument.ForeColorString = "255,0,0,0,0"
        Me.lblNomDocument.Location = New System.Drawing.Point(12, 99)
        Me.lblNomDocument.Name = "lblNomDocument"
        Me.lblNomDocument.Size = New System.Drawing.Size(218, 14)
        Me.lblNomDocument.TabIndex = 22
        Me.lblNomDocument.Text = "Document"
        '
        'btImport
        '
        Me.btImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btImport.BackColor = System.Drawing.SystemColors.Control
        Me.btImport.Location = New System.Drawing.Point(124, 144)
        Me.btImport.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btImport.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btImport.Name = "btImport"
        Me.btImport.RelativeControlName = ""
        Me.btImport.Size = New System.Drawing.Size(73, 22)
        Me.btImport.TabIndex = 21
        Me.btImport.Text = "Importer"
        Me.btImport.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Location = New System.Drawing.Point(203, 144)
        Me.btCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCancel.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RelativeControlName = ""
        Me.btCancel.Size = New System.Drawing.Size(73, 22)
        Me.btCancel.TabIndex = 20
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btBrowse
        '
        Me.btBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btBrowse.Location = New System.Drawing.Point(251, 76)
        Me.btBrowse.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btBrowse.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.btBrowse.Name = "btBrowse"
        Me.btBrowse.RelativeControlName = ""
        Me.btBrowse.Size = New System.Drawing.Size(25, 19)
        Me.btBrowse.TabIndex = 19
        Me.btBrowse.Text = "..."
        Me.btBrowse.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.BackColor = System.Drawing.SystemColors.Window
        Me.txtPath.BackColorString = "255,255,255,255"
        Me.txtPath.CapitalizeFistLetter = False
        Me.txtPath.ChangeBackColorOnFocus = True
        Me.txtPath.dataColumnName = Nothing
        Me.txtPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPath.ForeColorString = "255,0,0,0,0"
        Me.txtPath.Location = New System.Drawing.Point(11, 76)
        Me.txtPath.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPath.MyStatus = BelmeRen.e_ControlStatus.NORMAL
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.SelectAllOnFocus = False
        Me.txtPath.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPath.Size = New System.Drawing.Size(237, 20)
        Me.txtPath.TabIndex = 18
        Me.txtPath.TabOnEnter = True
        '
        'lblEmplacement
        '
        Me.lblEmplacement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEmplacement.AutoAddMeInTraduction = True
        Me.lblEmplacement.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEmplacement.BackColorString = "0,255,255,255"
        Me.lblEmplacement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblEmplacement.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEmplacement.ForeColorString = "255,0,0,0,0"
        Me.lblEmplacement.Location = New System.Drawing.Point(12, 59)
        Me.lblEmplacement.Name = "lblEmplacement"
        Me.lblEmplacement.Size = New System.Drawing.Size(218, 14)
        Me.lblEmplacement.TabIndex = 17
        Me.lblEmplacement.Text = "Emplacement"
        '
        'lbl
        '
        Me.lbl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl.AutoAddMeInTraduction = True
        Me.lbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl.BackColorString = "0,255,255,255"
        Me.lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lbl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl.ForeColorString = "255,0,0,0,0"
        Me.lbl.Location = New System.Drawing.Point(12, 18)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(240, 14)
        Me.lbl.TabIndex = 16
        Me.lbl.Text = "Assureur"
        '
        'cbAssureur
        '
        Me.cbAssureur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.cbAssureur.Location = New System.Drawing.Point(11, 35)
        Me.cbAssureur.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbAssureur.Name = "cbAssureur"
        Me.cbAssureur.Read_Only = False
        Me.cbAssureur.Size = New System.Drawing.Size(265, 21)
        Me.cbAssureur.TabIndex = 15
        Me.cbAssureur.TabOnEnter = True
        Me.cbAssureur.TextColorColumn = ""
        '
        'ofdExcel
        '
        Me.ofdExcel.FileName = "OpenFileDialog1"
        '
        'frmImportExcel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(288, 196)
        Me.Controls.Add(Me.txtNomDocument)
        Me.Controls.Add(Me.lblNomDocument)
        Me.Controls.Add(Me.btImport)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btBrowse)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.lblEmplacement)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.cbAssureur)
        Me.Name = "frmImportExcel"
        Me.Controls.SetChildIndex(Me.cbAssureur, 0)
        Me.Controls.SetChildIndex(Me.lbl, 0)
        Me.Controls.SetChildIndex(Me.lblEmplacement, 0)
        Me.Controls.SetChildIndex(Me.txtPath, 0)
        Me.Controls.SetChildIndex(Me.btBrowse, 0)
        Me.Controls.SetChildIndex(Me.btCancel, 0)
        Me.Controls.SetChildIndex(Me.btImport, 0)
        Me.Controls.SetChildIndex(Me.lblNomDocument, 0)
        Me.Controls.SetChildIndex(Me.txtNomDocument, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNomDocument As BelmeRen.EvrorenTextbox
    Friend WithEvents lblNomDocument As BelmeRen.EvrorenLabel
    Friend WithEvents btImport As BelmeRen.EvrorenButton
    Friend WithEvents btCancel As BelmeRen.EvrorenButton
    Friend WithEvents btBrowse As BelmeRen.EvrorenButton
    Friend WithEvents txtPath As BelmeRen.EvrorenTextbox
    Friend WithEvents lblEmplacement As BelmeRen.EvrorenLabel
    Friend WithEvents lbl As BelmeRen.EvrorenLabel
    Friend WithEvents cbAssureur As BelmeRen.EvrorenCombobox
    Friend WithEvents ofdExcel As System.Windows.Forms.OpenFileDialog
End Class
