<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectQuickMessage
    Inherits EvrorenForm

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
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.lblMessage = New BelmeRen.EvrorenLabel()
        Me.btnOk = New BelmeRen.EvrorenButton()
        Me.lstMessage = New BelmeRen.EvrorenListbox()
        Me.lblType = New BelmeRen.EvrorenLabel()
        Me.cmbType = New BelmeRen.EvrorenCombobox()
        Me.cbFiltre = New BelmeRen.EvrorenCombobox()
        Me.lblFiltre = New BelmeRen.EvrorenLabel()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(295, 531)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoAddMeInTraduction = True
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblMessage.BackColorString = "255,240,240,240"
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMessage.ForeColorString = "255,0,0,0,0"
        Me.lblMessage.Location = New System.Drawing.Point(12, 53)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(50, 13)
        Me.lblMessage.TabIndex = 3
        Me.lblMessage.Text = "Message"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Location = New System.Drawing.Point(214, 531)
        Me.btnOk.MyDefaultColors = System.Drawing.Color.Transparent
        Me.btnOk.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RelativeControlName = ""
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'lstMessage
        '
        Me.lstMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstMessage.FormattingEnabled = True
        Me.lstMessage.Location = New System.Drawing.Point(12, 70)
        Me.lstMessage.Name = "lstMessage"
        Me.lstMessage.Size = New System.Drawing.Size(358, 446)
        Me.lstMessage.TabIndex = 5
        '
        'lblType
        '
        Me.lblType.AutoAddMeInTraduction = True
        Me.lblType.AutoSize = True
        Me.lblType.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblType.BackColorString = "0,255,255,255"
        Me.lblType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblType.ForeColorString = "255,0,0,0,0"
        Me.lblType.Location = New System.Drawing.Point(12, 8)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 6
        Me.lblType.Text = "Type"
        '
        'cmbType
        '
        Me.cmbType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbType.AutoOrder = False
        Me.cmbType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbType.BackColorString = "255,255,255,255"
        Me.cmbType.dataColumnName = Nothing
        Me.cmbType.DropDownHeight = 150
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.DropMeDownOnFocus = False
        Me.cmbType.FKIDAsso = 0
        Me.cmbType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmbType.ForeColorString = "255,0,0,0,0"
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.IntegralHeight = False
        Me.cmbType.Location = New System.Drawing.Point(49, 5)
        Me.cmbType.MyDefaultColors = System.Drawing.Color.Empty
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Read_Only = False
        Me.cmbType.Size = New System.Drawing.Size(321, 21)
        Me.cmbType.TabIndex = 7
        Me.cmbType.TabOnEnter = True
        Me.cmbType.TextColorColumn = ""
        '
        'cbFiltre
        '
        Me.cbFiltre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFiltre.AutoOrder = False
        Me.cbFiltre.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbFiltre.BackColorString = "255,255,255,255"
        Me.cbFiltre.dataColumnName = Nothing
        Me.cbFiltre.DropDownHeight = 150
        Me.cbFiltre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFiltre.DropMeDownOnFocus = False
        Me.cbFiltre.FKIDAsso = 0
        Me.cbFiltre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFiltre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbFiltre.ForeColorString = "255,0,0,0,0"
        Me.cbFiltre.FormattingEnabled = True
        Me.cbFiltre.IntegralHeight = False
        Me.cbFiltre.Location = New System.Drawing.Point(49, 31)
        Me.cbFiltre.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbFiltre.Name = "cbFiltre"
        Me.cbFiltre.Read_Only = False
        Me.cbFiltre.Size = New System.Drawing.Size(321, 21)
        Me.cbFiltre.TabIndex = 9
        Me.cbFiltre.TabOnEnter = True
        Me.cbFiltre.TextColorColumn = ""
        '
        'lblFiltre
        '
        Me.lblFiltre.AutoAddMeInTraduction = True
        Me.lblFiltre.AutoSize = True
        Me.lblFiltre.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFiltre.BackColorString = "0,255,255,255"
        Me.lblFiltre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFiltre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFiltre.ForeColorString = "255,0,0,0,0"
        Me.lblFiltre.Location = New System.Drawing.Point(12, 34)
        Me.lblFiltre.Name = "lblFiltre"
        Me.lblFiltre.Size = New System.Drawing.Size(29, 13)
        Me.lblFiltre.TabIndex = 8
        Me.lblFiltre.Text = "Filtre"
        '
        'frmSelectQuickMessage
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(382, 580)
        Me.Controls.Add(Me.cbFiltre)
        Me.Controls.Add(Me.lblFiltre)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.lstMessage)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectQuickMessage"
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblMessage, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.lstMessage, 0)
        Me.Controls.SetChildIndex(Me.lblType, 0)
        Me.Controls.SetChildIndex(Me.cmbType, 0)
        Me.Controls.SetChildIndex(Me.lblFiltre, 0)
        Me.Controls.SetChildIndex(Me.cbFiltre, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Friend WithEvents lblMessage As BelmeRen.EvrorenLabel
    Friend WithEvents btnOk As BelmeRen.EvrorenButton
    Friend WithEvents lstMessage As BelmeRen.EvrorenListbox
    Friend WithEvents lblType As BelmeRen.EvrorenLabel
    Friend WithEvents cmbType As BelmeRen.EvrorenCombobox
    Friend WithEvents cbFiltre As BelmeRen.EvrorenCombobox
    Friend WithEvents lblFiltre As BelmeRen.EvrorenLabel

End Class
