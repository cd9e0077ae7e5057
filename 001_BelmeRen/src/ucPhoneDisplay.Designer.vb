<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPhoneDisplay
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
        Me.components = New System.ComponentModel.Container()
        Me.btClick2CallTel = New BelmeRen.EvrorenButton()
        Me.btSMSTel = New BelmeRen.EvrorenButton()
        Me.txtPoste = New BelmeRen.EvrorenTextbox()
        Me.rbMain = New BelmeRen.EvrorenRadioButton()
        Me.txtPhone = New BelmeRen.EvrorenTextbox()
        Me.cbTypePhone = New BelmeRen.EvrorenCombobox()
        Me.ttOriginal = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btClick2CallTel
        '
        Me.btClick2CallTel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClick2CallTel.BackColor = System.Drawing.SystemColors.Control
        Me.btClick2CallTel.Enabled = False
        Me.btClick2CallTel.Image = My.Resources.Resources.telephoneRouge
        Me.btClick2CallTel.Location = New System.Drawing.Point(504, 4)
        Me.btClick2CallTel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClick2CallTel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btClick2CallTel.Name = "btClick2CallTel"
        Me.btClick2CallTel.RelativeControlName = ""
        Me.btClick2CallTel.Size = New System.Drawing.Size(29, 22)
        Me.btClick2CallTel.TabIndex = 27
        Me.btClick2CallTel.UseVisualStyleBackColor = True
        '
        'btSMSTel
        '
        Me.btSMSTel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btSMSTel.BackColor = System.Drawing.SystemColors.Control
        Me.btSMSTel.Enabled = False
        Me.btSMSTel.Image = My.Resources.Resources.sms
        Me.btSMSTel.Location = New System.Drawing.Point(467, 4)
        Me.btSMSTel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSMSTel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btSMSTel.Name = "btSMSTel"
        Me.btSMSTel.RelativeControlName = ""
        Me.btSMSTel.Size = New System.Drawing.Size(30, 22)
        Me.btSMSTel.TabIndex = 26
        Me.btSMSTel.UseVisualStyleBackColor = True
        '
        'txtPoste
        '
        Me.txtPoste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPoste.BackColor = System.Drawing.SystemColors.Window
        Me.txtPoste.BackColorString = "255,255,255,255"
        Me.txtPoste.CapitalizeFistLetter = False
        Me.txtPoste.ChangeBackColorOnFocus = True
        Me.txtPoste.dataColumnName = Nothing
        Me.txtPoste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPoste.ForeColorString = "255,0,0,0,0"
        Me.txtPoste.Location = New System.Drawing.Point(303, 4)
        Me.txtPoste.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPoste.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtPoste.Name = "txtPoste"
        Me.txtPoste.SelectAllOnFocus = True
        Me.txtPoste.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPoste.Size = New System.Drawing.Size(138, 20)
        Me.txtPoste.TabIndex = 6
        Me.txtPoste.TabOnEnter = True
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
        Me.rbMain.Location = New System.Drawing.Point(447, 7)
        Me.rbMain.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbMain.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.rbMain.Name = "rbMain"
        Me.rbMain.NumValue = 0
        Me.rbMain.Size = New System.Drawing.Size(14, 13)
        Me.rbMain.StringValue = "0"
        Me.rbMain.TabIndex = 7
        Me.rbMain.TabStop = True
        Me.rbMain.UseVisualStyleBackColor = False
        '
        'txtPhone
        '
        Me.txtPhone.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPhone.BackColor = System.Drawing.SystemColors.Window
        Me.txtPhone.BackColorString = "255,255,255,255"
        Me.txtPhone.CapitalizeFistLetter = False
        Me.txtPhone.ChangeBackColorOnFocus = True
        Me.txtPhone.dataColumnName = Nothing
        Me.txtPhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPhone.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPhone.ForeColorString = "255,0,0,0,0"
        Me.txtPhone.Location = New System.Drawing.Point(110, 4)
        Me.txtPhone.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtPhone.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.SelectAllOnFocus = True
        Me.txtPhone.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtPhone.Size = New System.Drawing.Size(187, 20)
        Me.txtPhone.TabIndex = 5
        Me.txtPhone.TabOnEnter = True
        '
        'cbTypePhone
        '
        Me.cbTypePhone.AutoOrder = False
        Me.cbTypePhone.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbTypePhone.BackColorString = "255,255,255,255"
        Me.cbTypePhone.dataColumnName = Nothing
        Me.cbTypePhone.DropDownHeight = 150
        Me.cbTypePhone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTypePhone.DropMeDownOnFocus = False
        Me.cbTypePhone.FKIDAsso = 0
        Me.cbTypePhone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTypePhone.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbTypePhone.ForeColorString = "255,0,0,0,0"
        Me.cbTypePhone.FormattingEnabled = True
        Me.cbTypePhone.IntegralHeight = False
        Me.cbTypePhone.Location = New System.Drawing.Point(3, 4)
        Me.cbTypePhone.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbTypePhone.Name = "cbTypePhone"
        Me.cbTypePhone.Read_Only = False
        Me.cbTypePhone.Size = New System.Drawing.Size(101, 21)
        Me.cbTypePhone.TabIndex = 4
        Me.cbTypePhone.TabOnEnter = True
        Me.cbTypePhone.TextColorColumn = ""
        '
        'ucPhoneDisplay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btClick2CallTel)
        Me.Controls.Add(Me.btSMSTel)
        Me.Controls.Add(Me.txtPoste)
        Me.Controls.Add(Me.rbMain)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.cbTypePhone)
        Me.Name = "ucPhoneDisplay"
        Me.Size = New System.Drawing.Size(543, 30)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPoste As BelmeRen.EvrorenTextbox
    Friend WithEvents rbMain As BelmeRen.EvrorenRadioButton
    Friend WithEvents txtPhone As BelmeRen.EvrorenTextbox
    Friend WithEvents cbTypePhone As BelmeRen.EvrorenCombobox
    Friend WithEvents btClick2CallTel As BelmeRen.EvrorenButton
    Friend WithEvents btSMSTel As BelmeRen.EvrorenButton
    Friend WithEvents ttOriginal As System.Windows.Forms.ToolTip

End Class
