<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmailDisplay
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
        Me.txtInfoAdd = New BelmeRen.EvrorenTextbox()
        Me.chkC28 = New BelmeRen.EvrorenCheckBox()
        Me.rbMain = New BelmeRen.EvrorenRadioButton()
        Me.txtEMail = New BelmeRen.EvrorenTextbox()
        Me.cbTypeEmail = New BelmeRen.EvrorenCombobox()
        Me.SuspendLayout()
        '
        'txtInfoAdd
        '
        Me.txtInfoAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfoAdd.BackColor = System.Drawing.SystemColors.Window
        Me.txtInfoAdd.BackColorString = "255,255,255,255"
        Me.txtInfoAdd.ChangeBackColorOnFocus = True
        Me.txtInfoAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtInfoAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtInfoAdd.ForeColorString = "255,0,0,0,0"
        Me.txtInfoAdd.Location = New System.Drawing.Point(320, 4)
        Me.txtInfoAdd.Name = "txtInfoAdd"
        Me.txtInfoAdd.SelectAllOnFocus = True
        Me.txtInfoAdd.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtInfoAdd.Size = New System.Drawing.Size(138, 20)
        Me.txtInfoAdd.TabIndex = 2
        Me.txtInfoAdd.TabOnEnter = True
        '
        'chkC28
        '
        Me.chkC28.AutoSize = True
        Me.chkC28.Location = New System.Drawing.Point(491, 6)
        Me.chkC28.Name = "chkC28"
        Me.chkC28.NumValue = 0
        Me.chkC28.Size = New System.Drawing.Size(29, 17)
        Me.chkC28.StringValue = "0"
        Me.chkC28.TabIndex = 4
        Me.chkC28.Text = " "
        Me.chkC28.UseVisualStyleBackColor = True
        '
        'rbMain
        '
        Me.rbMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbMain.AutoSize = True
        Me.rbMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbMain.BackColorString = "0,255,255,255"
        Me.rbMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbMain.ForeColorString = "255,0,0,0,0"
        Me.rbMain.Location = New System.Drawing.Point(471, 6)
        Me.rbMain.Name = "rbMain"
        Me.rbMain.NumValue = 0
        Me.rbMain.Size = New System.Drawing.Size(14, 13)
        Me.rbMain.StringValue = "0"
        Me.rbMain.TabIndex = 3
        Me.rbMain.TabStop = True
        Me.rbMain.UseVisualStyleBackColor = False
        '
        'txtEMail
        '
        Me.txtEMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEMail.BackColor = System.Drawing.SystemColors.Window
        Me.txtEMail.BackColorString = "255,255,255,255"
        Me.txtEMail.ChangeBackColorOnFocus = True
        Me.txtEMail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtEMail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtEMail.ForeColorString = "255,0,0,0,0"
        Me.txtEMail.Location = New System.Drawing.Point(110, 4)
        Me.txtEMail.Name = "txtEMail"
        Me.txtEMail.SelectAllOnFocus = True
        Me.txtEMail.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtEMail.Size = New System.Drawing.Size(204, 20)
        Me.txtEMail.TabIndex = 1
        Me.txtEMail.TabOnEnter = True
        '
        'cbTypeEmail
        '
        Me.cbTypeEmail.AutoOrder = False
        Me.cbTypeEmail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbTypeEmail.BackColorString = "255,255,255,255"
        Me.cbTypeEmail.DropDownHeight = 150
        Me.cbTypeEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTypeEmail.DropMeDownOnFocus = False
        Me.cbTypeEmail.FKIDAsso = 0
        Me.cbTypeEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTypeEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbTypeEmail.ForeColorString = "255,0,0,0,0"
        Me.cbTypeEmail.FormattingEnabled = True
        Me.cbTypeEmail.IntegralHeight = False
        Me.cbTypeEmail.Location = New System.Drawing.Point(3, 4)
        Me.cbTypeEmail.Name = "cbTypeEmail"
        Me.cbTypeEmail.Read_Only = False
        Me.cbTypeEmail.Size = New System.Drawing.Size(101, 21)
        Me.cbTypeEmail.TabIndex = 0
        Me.cbTypeEmail.TabOnEnter = True
        Me.cbTypeEmail.TextColorColumn = ""
        '
        'ucEmailDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.txtInfoAdd)
        Me.Controls.Add(Me.chkC28)
        Me.Controls.Add(Me.rbMain)
        Me.Controls.Add(Me.txtEMail)
        Me.Controls.Add(Me.cbTypeEmail)
        Me.Name = "ucEmailDisplay"
        Me.Size = New System.Drawing.Size(519, 30)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbTypeEmail As BelmeRen.EvrorenCombobox
    Friend WithEvents txtEMail As BelmeRen.EvrorenTextbox
    Friend WithEvents rbMain As BelmeRen.EvrorenRadioButton
    Friend WithEvents chkC28 As BelmeRen.EvrorenCheckBox
    Friend WithEvents txtInfoAdd As BelmeRen.EvrorenTextbox

End Class
