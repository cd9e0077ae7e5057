<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputMultiLangue
    Inherits EvrorenForm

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
        Me.txtFrancais = New BelmeRen.EvrorenTextbox()
        Me.txtAnglais = New BelmeRen.EvrorenTextbox()
        Me.lblFrancais = New System.Windows.Forms.Label()
        Me.lblAnglais = New System.Windows.Forms.Label()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.btnOk = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'txtFrancais
        '
        Me.txtFrancais.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFrancais.BackColor = System.Drawing.SystemColors.Window
        Me.txtFrancais.BackColorString = "255,255,255,255"
        Me.txtFrancais.ChangeBackColorOnFocus = True
        Me.txtFrancais.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFrancais.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtFrancais.ForeColorString = "255,0,0,0,0"
        Me.txtFrancais.Location = New System.Drawing.Point(101, 35)
        Me.txtFrancais.Name = "txtFrancais"
        Me.txtFrancais.SelectAllOnFocus = True
        Me.txtFrancais.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtFrancais.Size = New System.Drawing.Size(331, 20)
        Me.txtFrancais.TabIndex = 1
        Me.txtFrancais.TabOnEnter = True
        '
        'txtAnglais
        '
        Me.txtAnglais.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAnglais.BackColor = System.Drawing.SystemColors.Window
        Me.txtAnglais.BackColorString = "255,255,255,255"
        Me.txtAnglais.ChangeBackColorOnFocus = True
        Me.txtAnglais.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtAnglais.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtAnglais.ForeColorString = "255,0,0,0,0"
        Me.txtAnglais.Location = New System.Drawing.Point(101, 71)
        Me.txtAnglais.Name = "txtAnglais"
        Me.txtAnglais.SelectAllOnFocus = True
        Me.txtAnglais.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtAnglais.Size = New System.Drawing.Size(331, 20)
        Me.txtAnglais.TabIndex = 2
        Me.txtAnglais.TabOnEnter = True
        '
        'lblFrancais
        '
        Me.lblFrancais.Location = New System.Drawing.Point(12, 35)
        Me.lblFrancais.Name = "lblFrancais"
        Me.lblFrancais.Size = New System.Drawing.Size(83, 20)
        Me.lblFrancais.TabIndex = 3
        Me.lblFrancais.Text = "Français"
        Me.lblFrancais.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAnglais
        '
        Me.lblAnglais.Location = New System.Drawing.Point(12, 70)
        Me.lblAnglais.Name = "lblAnglais"
        Me.lblAnglais.Size = New System.Drawing.Size(83, 20)
        Me.lblAnglais.TabIndex = 4
        Me.lblAnglais.Text = "Anglais"
        Me.lblAnglais.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(12, 9)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(420, 23)
        Me.lblQuestion.TabIndex = 5
        Me.lblQuestion.Text = "Saisir la nouvelle profession"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(357, 97)
        Me.btnCancel.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(276, 97)
        Me.btnOk.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RelativeControlName = ""
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmInputMultiLangue
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(444, 154)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lblAnglais)
        Me.Controls.Add(Me.txtAnglais)
        Me.Controls.Add(Me.lblFrancais)
        Me.Controls.Add(Me.txtFrancais)
        Me.Name = "frmInputMultiLangue"
        Me.Text = "Nouvelle profession"
        Me.TextOnglet = "Nouvelle profession"
        Me.Controls.SetChildIndex(Me.txtFrancais, 0)
        Me.Controls.SetChildIndex(Me.lblFrancais, 0)
        Me.Controls.SetChildIndex(Me.txtAnglais, 0)
        Me.Controls.SetChildIndex(Me.lblAnglais, 0)
        Me.Controls.SetChildIndex(Me.lblQuestion, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFrancais As System.Windows.Forms.Label
    Friend WithEvents lblAnglais As System.Windows.Forms.Label
    Private WithEvents txtFrancais As BelmeRen.EvrorenTextbox
    Private WithEvents txtAnglais As BelmeRen.EvrorenTextbox
    Private WithEvents lblQuestion As System.Windows.Forms.Label
    Private WithEvents btnCancel As BelmeRen.EvrorenButton
    Private WithEvents btnOk As BelmeRen.EvrorenButton
End Class
