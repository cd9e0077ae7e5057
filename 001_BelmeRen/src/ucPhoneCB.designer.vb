<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPhoneCB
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
        Me.tlPhone = New System.Windows.Forms.TableLayoutPanel()
        Me.btEdit = New BelmeRen.EvrorenButton()
        Me.btClick2CallTel = New BelmeRen.EvrorenButton()
        Me.btSMSTel = New BelmeRen.EvrorenButton()
        Me.txtPhoneNumber = New BelmeRen.EvrorenTextbox()
        Me.tlPhone.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlPhone
        '
        Me.tlPhone.ColumnCount = 4
        Me.tlPhone.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlPhone.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.tlPhone.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tlPhone.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.tlPhone.Controls.Add(Me.btEdit, 1, 0)
        Me.tlPhone.Controls.Add(Me.btClick2CallTel, 3, 0)
        Me.tlPhone.Controls.Add(Me.btSMSTel, 2, 0)
        Me.tlPhone.Controls.Add(Me.txtPhoneNumber, 0, 0)
        Me.tlPhone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlPhone.Location = New System.Drawing.Point(0, 0)
        Me.tlPhone.Name = "tlPhone"
        Me.tlPhone.RowCount = 1
        Me.tlPhone.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlPhone.Size = New System.Drawing.Size(308, 28)
        Me.tlPhone.TabIndex = 0
        '
        'btEdit
        '
        Me.btEdit.BackColor = System.Drawing.SystemColors.Control
        Me.btEdit.Image = My.Resources.Resources.Edit_16
        Me.btEdit.Location = New System.Drawing.Point(208, 3)
        Me.btEdit.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btEdit.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btEdit.Name = "btEdit"
        Me.btEdit.RelativeControlName = ""
        Me.btEdit.Size = New System.Drawing.Size(25, 22)
        Me.btEdit.TabIndex = 26
        Me.btEdit.UseVisualStyleBackColor = True
        '
        'btClick2CallTel
        '
        Me.btClick2CallTel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClick2CallTel.BackColor = System.Drawing.SystemColors.Control
        Me.btClick2CallTel.Enabled = False
        Me.btClick2CallTel.Image = My.Resources.Resources.telephoneRouge
        Me.btClick2CallTel.Location = New System.Drawing.Point(276, 3)
        Me.btClick2CallTel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClick2CallTel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btClick2CallTel.Name = "btClick2CallTel"
        Me.btClick2CallTel.RelativeControlName = ""
        Me.btClick2CallTel.Size = New System.Drawing.Size(29, 22)
        Me.btClick2CallTel.TabIndex = 25
        Me.btClick2CallTel.UseVisualStyleBackColor = True
        '
        'btSMSTel
        '
        Me.btSMSTel.BackColor = System.Drawing.SystemColors.Control
        Me.btSMSTel.Enabled = False
        Me.btSMSTel.Image = My.Resources.Resources.sms
        Me.btSMSTel.Location = New System.Drawing.Point(239, 3)
        Me.btSMSTel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSMSTel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btSMSTel.Name = "btSMSTel"
        Me.btSMSTel.RelativeControlName = ""
        Me.btSMSTel.Size = New System.Drawing.Size(30, 22)
        Me.btSMSTel.TabIndex = 24
        Me.btSMSTel.UseVisualStyleBackColor = True
        '
        'txtPhoneNumber
        '
        Me.txtPhoneNumber.BackColor = System.Drawing.SystemColors.Control
        Me.txtPhoneNumber.BackColorString = "255,240,240,240"
        Me.txtPhoneNumber.CapitalizeFistLetter = False
        Me.txtPhoneNumber.ChangeBackColorOnFocus = True
        Me.txtPhoneNumber.dataColumnName = Nothing
        Me.txtPhoneNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPhoneNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPhoneNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPhoneNumber.ForeColorString = "255,0,0,0,0"
        Me.txtPhoneNumber.Location = New System.Drawing.Point(3, 3)
        Me.txtPhoneNumber.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.txtPhoneNumber.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtPhoneNumber.Name = "txtPhoneNumber"
        Me.txtPhoneNumber.ReadOnly = True
        Me.txtPhoneNumber.SelectAllOnFocus = False
        Me.txtPhoneNumber.SetBackColor = System.Drawing.SystemColors.Control
        Me.txtPhoneNumber.Size = New System.Drawing.Size(199, 20)
        Me.txtPhoneNumber.TabIndex = 27
        Me.txtPhoneNumber.TabOnEnter = True
        '
        'ucPhoneCB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlPhone)
        Me.Name = "ucPhoneCB"
        Me.Size = New System.Drawing.Size(308, 28)
        Me.tlPhone.ResumeLayout(False)
        Me.tlPhone.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlPhone As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btSMSTel As BelmeRen.EvrorenButton
    Friend WithEvents btClick2CallTel As BelmeRen.EvrorenButton
    Friend WithEvents btEdit As BelmeRen.EvrorenButton
    Friend WithEvents txtPhoneNumber As BelmeRen.EvrorenTextbox

End Class
