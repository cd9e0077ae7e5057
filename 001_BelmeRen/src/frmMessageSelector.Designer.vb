<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMessageSelector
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
        Me.lstMessage = New BelmeRen.EvrorenListbox()
        Me.btnOk = New BelmeRen.EvrorenButton()
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.txtPreview = New BelmeRen.EvrorenTextbox()
        Me.lblMessage = New BelmeRen.EvrorenLabel()
        Me.lblPreview = New BelmeRen.EvrorenLabel()
        Me.txtFilter = New BelmeRen.EvrorenTextbox()
        Me.SuspendLayout()
        '
        'lstMessage
        '
        Me.lstMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstMessage.FormattingEnabled = True
        Me.lstMessage.Location = New System.Drawing.Point(12, 29)
        Me.lstMessage.Name = "lstMessage"
        Me.lstMessage.Size = New System.Drawing.Size(179, 277)
        Me.lstMessage.TabIndex = 6
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(467, 312)
        Me.btnOk.MyDefaultColors = System.Drawing.Color.Transparent
        Me.btnOk.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RelativeControlName = ""
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(548, 312)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtPreview
        '
        Me.txtPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPreview.BackColor = System.Drawing.SystemColors.Window
        Me.txtPreview.BackColorString = "255,255,255,255"
        Me.txtPreview.CapitalizeFistLetter = False
        Me.txtPreview.ChangeBackColorOnFocus = True
        Me.txtPreview.dataColumnName = Nothing
        Me.txtPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPreview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPreview.ForeColorString = "255,0,0,0,0"
        Me.txtPreview.Location = New System.Drawing.Point(197, 30)
        Me.txtPreview.Multiline = True
        Me.txtPreview.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPreview.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtPreview.Name = "txtPreview"
        Me.txtPreview.SelectAllOnFocus = False
        Me.txtPreview.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPreview.Size = New System.Drawing.Size(426, 276)
        Me.txtPreview.TabIndex = 9
        Me.txtPreview.TabOnEnter = True
        '
        'lblMessage
        '
        Me.lblMessage.AutoAddMeInTraduction = True
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblMessage.BackColorString = "0,255,255,255"
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMessage.ForeColorString = "255,0,0,0,0"
        Me.lblMessage.Location = New System.Drawing.Point(12, 13)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(50, 13)
        Me.lblMessage.TabIndex = 10
        Me.lblMessage.Text = "Message"
        '
        'lblPreview
        '
        Me.lblPreview.AutoAddMeInTraduction = True
        Me.lblPreview.AutoSize = True
        Me.lblPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPreview.BackColorString = "0,255,255,255"
        Me.lblPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPreview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPreview.ForeColorString = "255,0,0,0,0"
        Me.lblPreview.Location = New System.Drawing.Point(197, 14)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(45, 13)
        Me.lblPreview.TabIndex = 11
        Me.lblPreview.Text = "Preview"
        '
        'txtFilter
        '
        Me.txtFilter.BackColorString = "255,255,255,255"
        Me.txtFilter.CapitalizeFistLetter = False
        Me.txtFilter.ChangeBackColorOnFocus = True
        Me.txtFilter.dataColumnName = Nothing
        Me.txtFilter.ForeColorString = "255,0,0,0,0"
        Me.txtFilter.Location = New System.Drawing.Point(68, 7)
        Me.txtFilter.MyDefaultColors = System.Drawing.Color.Empty
        Me.txtFilter.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.SelectAllOnFocus = False
        Me.txtFilter.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.Size = New System.Drawing.Size(123, 20)
        Me.txtFilter.TabIndex = 12
        Me.txtFilter.TabOnEnter = True
        '
        'frmMessageSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(635, 361)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.txtPreview)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lstMessage)
        Me.Name = "frmMessageSelector"
        Me.Controls.SetChildIndex(Me.lstMessage, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.txtPreview, 0)
        Me.Controls.SetChildIndex(Me.lblMessage, 0)
        Me.Controls.SetChildIndex(Me.lblPreview, 0)
        Me.Controls.SetChildIndex(Me.txtFilter, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstMessage As BelmeRen.EvrorenListbox
    Friend WithEvents btnOk As BelmeRen.EvrorenButton
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Friend WithEvents txtPreview As BelmeRen.EvrorenTextbox
    Friend WithEvents lblMessage As BelmeRen.EvrorenLabel
    Friend WithEvents lblPreview As BelmeRen.EvrorenLabel
    Friend WithEvents txtFilter As BelmeRen.EvrorenTextbox
End Class
