<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupDropDown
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
        Me.lblQuestion = New BelmeRen.EvrorenLabel()
        Me.cboList = New BelmeRen.EvrorenCombobox()
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.btnOK = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'lblQuestion
        '
        Me.lblQuestion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblQuestion.AutoAddMeInTraduction = False
        Me.lblQuestion.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblQuestion.BackColorString = "0,255,255,255"
        Me.lblQuestion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblQuestion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblQuestion.ForeColorString = "255,0,0,0,0"
        Me.lblQuestion.Location = New System.Drawing.Point(12, 9)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(389, 36)
        Me.lblQuestion.TabIndex = 1
        Me.lblQuestion.Text = "EvrorenLabel1"
        Me.lblQuestion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboList
        '
        Me.cboList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboList.AutoOrder = False
        Me.cboList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cboList.BackColorString = "255,255,255,255"
        Me.cboList.dataColumnName = Nothing
        Me.cboList.DropDownHeight = 150
        Me.cboList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboList.DropMeDownOnFocus = False
        Me.cboList.FKIDAsso = 0
        Me.cboList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cboList.ForeColorString = "255,0,0,0,0"
        Me.cboList.FormattingEnabled = True
        Me.cboList.IntegralHeight = False
        Me.cboList.Location = New System.Drawing.Point(91, 75)
        Me.cboList.MyDefaultColors = System.Drawing.Color.Empty
        Me.cboList.Name = "cboList"
        Me.cboList.Read_Only = False
        Me.cboList.Size = New System.Drawing.Size(231, 21)
        Me.cboList.TabIndex = 2
        Me.cboList.TabOnEnter = True
        Me.cboList.TextColorColumn = ""
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(308, 120)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.MyStatus = e_ControlStatus.Normal
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(93, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(204, 120)
        Me.btnOK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnOK.MyStatus = e_ControlStatus.Normal
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RelativeControlName = Nothing
        Me.btnOK.Size = New System.Drawing.Size(93, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmPopupDropDown
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(413, 169)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cboList)
        Me.Controls.Add(Me.lblQuestion)
        Me.Name = "frmPopupDropDown"
        Me.Controls.SetChildIndex(Me.lblQuestion, 0)
        Me.Controls.SetChildIndex(Me.cboList, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblQuestion As BelmeRen.EvrorenLabel
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Friend WithEvents btnOK As BelmeRen.EvrorenButton
    Public WithEvents cboList As BelmeRen.EvrorenCombobox
End Class
