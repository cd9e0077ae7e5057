<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucChoixCombobox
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
        Me.lblTo = New BelmeRen.EvrorenLabel()
        Me.lblFrom = New BelmeRen.EvrorenLabel()
        Me.cbTo = New BelmeRen.EvrorenCombobox()
        Me.cbFrom = New BelmeRen.EvrorenCombobox()
        Me.SuspendLayout()
        '
        'lblTo
        '
        Me.lblTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTo.AutoAddMeInTraduction = True
        Me.lblTo.BackColor = System.Drawing.Color.Transparent
        Me.lblTo.BackColorString = "0,255,255,255"
        Me.lblTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTo.ForeColorString = "255,0,0,0,0"
        Me.lblTo.Location = New System.Drawing.Point(211, 6)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(194, 15)
        Me.lblTo.TabIndex = 3
        Me.lblTo.Text = "To"
        '
        'lblFrom
        '
        Me.lblFrom.AutoAddMeInTraduction = True
        Me.lblFrom.BackColor = System.Drawing.Color.Transparent
        Me.lblFrom.BackColorString = "0,255,255,255"
        Me.lblFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFrom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFrom.ForeColorString = "255,0,0,0,0"
        Me.lblFrom.Location = New System.Drawing.Point(6, 6)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(194, 15)
        Me.lblFrom.TabIndex = 2
        Me.lblFrom.Text = "From"
        '
        'cbTo
        '
        Me.cbTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbTo.AutoOrder = False
        Me.cbTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbTo.BackColorString = "255,255,255,255"
        Me.cbTo.DropDownHeight = 150
        Me.cbTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTo.DropMeDownOnFocus = False
        Me.cbTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbTo.ForeColorString = "255,0,0,0,0"
        Me.cbTo.FormattingEnabled = True
        Me.cbTo.IntegralHeight = False
        Me.cbTo.Location = New System.Drawing.Point(209, 24)
        Me.cbTo.Name = "cbTo"
        Me.cbTo.Read_Only = False
        Me.cbTo.Size = New System.Drawing.Size(197, 21)
        Me.cbTo.TabIndex = 1
        Me.cbTo.TabOnEnter = True
        Me.cbTo.TextColorColumn = ""
        '
        'cbFrom
        '
        Me.cbFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbFrom.AutoOrder = False
        Me.cbFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbFrom.BackColorString = "255,255,255,255"
        Me.cbFrom.DropDownHeight = 150
        Me.cbFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFrom.DropMeDownOnFocus = False
        Me.cbFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFrom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbFrom.ForeColorString = "255,0,0,0,0"
        Me.cbFrom.FormattingEnabled = True
        Me.cbFrom.IntegralHeight = False
        Me.cbFrom.Location = New System.Drawing.Point(3, 24)
        Me.cbFrom.Name = "cbFrom"
        Me.cbFrom.Read_Only = False
        Me.cbFrom.Size = New System.Drawing.Size(197, 21)
        Me.cbFrom.TabIndex = 0
        Me.cbFrom.TabOnEnter = True
        Me.cbFrom.TextColorColumn = ""
        '
        'ucChoixCombobox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.cbTo)
        Me.Controls.Add(Me.cbFrom)
        Me.Name = "ucChoixCombobox"
        Me.Size = New System.Drawing.Size(409, 50)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbFrom As BelmeRen.EvrorenCombobox
    Friend WithEvents cbTo As BelmeRen.EvrorenCombobox
    Friend WithEvents lblFrom As BelmeRen.EvrorenLabel
    Friend WithEvents lblTo As BelmeRen.EvrorenLabel

End Class
