<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColorPicker
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.tbR = New System.Windows.Forms.TrackBar()
        Me.Panel1 = New BelmeRen.frmColorPicker.panelR()
        Me.Panel2 = New BelmeRen.frmColorPicker.panelG()
        Me.tbG = New System.Windows.Forms.TrackBar()
        Me.Panel3 = New BelmeRen.frmColorPicker.panelB()
        Me.tbB = New System.Windows.Forms.TrackBar()
        Me.EvrorenButton1 = New BelmeRen.EvrorenButton()
        Me.EvrorenButton2 = New BelmeRen.EvrorenButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.EvrorenButton3 = New BelmeRen.EvrorenButton()
        Me.EvrorenNumbox1 = New BelmeRen.EvrorenNumbox()
        Me.EvrorenNumbox2 = New BelmeRen.EvrorenNumbox()
        Me.EvrorenNumbox3 = New BelmeRen.EvrorenNumbox()
        CType(Me.tbR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbR
        '
        Me.tbR.Location = New System.Drawing.Point(12, 12)
        Me.tbR.Maximum = 255
        Me.tbR.Name = "tbR"
        Me.tbR.Size = New System.Drawing.Size(260, 45)
        Me.tbR.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(25, 31)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(234, 10)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(25, 82)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(234, 10)
        Me.Panel2.TabIndex = 3
        '
        'tbG
        '
        Me.tbG.Location = New System.Drawing.Point(12, 63)
        Me.tbG.Maximum = 255
        Me.tbG.Name = "tbG"
        Me.tbG.Size = New System.Drawing.Size(260, 45)
        Me.tbG.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(25, 133)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(234, 10)
        Me.Panel3.TabIndex = 5
        '
        'tbB
        '
        Me.tbB.Location = New System.Drawing.Point(12, 114)
        Me.tbB.Maximum = 255
        Me.tbB.Name = "tbB"
        Me.tbB.Size = New System.Drawing.Size(260, 45)
        Me.tbB.TabIndex = 4
        '
        'EvrorenButton1
        '
        Me.EvrorenButton1.BackColor = System.Drawing.SystemColors.Control
        Me.EvrorenButton1.Location = New System.Drawing.Point(248, 158)
        Me.EvrorenButton1.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.EvrorenButton1.Name = "EvrorenButton1"
        Me.EvrorenButton1.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton1.TabIndex = 9
        Me.EvrorenButton1.Text = "Annuler"
        Me.EvrorenButton1.UseVisualStyleBackColor = False
        '
        'EvrorenButton2
        '
        Me.EvrorenButton2.BackColor = System.Drawing.SystemColors.Control
        Me.EvrorenButton2.Location = New System.Drawing.Point(167, 158)
        Me.EvrorenButton2.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.EvrorenButton2.Name = "EvrorenButton2"
        Me.EvrorenButton2.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton2.TabIndex = 10
        Me.EvrorenButton2.Text = "OK"
        Me.EvrorenButton2.UseVisualStyleBackColor = False
        '
        'EvrorenButton3
        '
        Me.EvrorenButton3.BackColor = System.Drawing.SystemColors.Control
        Me.EvrorenButton3.Location = New System.Drawing.Point(86, 158)
        Me.EvrorenButton3.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.EvrorenButton3.Name = "EvrorenButton3"
        Me.EvrorenButton3.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton3.TabIndex = 11
        Me.EvrorenButton3.Text = "Color Dialog"
        Me.EvrorenButton3.UseVisualStyleBackColor = False
        '
        'EvrorenNumbox1
        '
        Me.EvrorenNumbox1.AllowNegative = False
        Me.EvrorenNumbox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox1.BackColorString = "255,255,255,255"
        Me.EvrorenNumbox1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EvrorenNumbox1.DecimalPrecision = 0
        Me.EvrorenNumbox1.DisplayFormat = "0"
        Me.EvrorenNumbox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenNumbox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenNumbox1.ForeColorString = "255,0,0,0,0"
        Me.EvrorenNumbox1.Location = New System.Drawing.Point(271, 17)
        Me.EvrorenNumbox1.Name = "EvrorenNumbox1"
        Me.EvrorenNumbox1.SelectAllOnFocus = True
        Me.EvrorenNumbox1.Size = New System.Drawing.Size(55, 20)
        Me.EvrorenNumbox1.SymbolAfter = ""
        Me.EvrorenNumbox1.SymbolBefore = ""
        Me.EvrorenNumbox1.TabIndex = 12
        Me.EvrorenNumbox1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'EvrorenNumbox2
        '
        Me.EvrorenNumbox2.AllowNegative = False
        Me.EvrorenNumbox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox2.BackColorString = "255,255,255,255"
        Me.EvrorenNumbox2.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EvrorenNumbox2.DecimalPrecision = 0
        Me.EvrorenNumbox2.DisplayFormat = "0"
        Me.EvrorenNumbox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenNumbox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenNumbox2.ForeColorString = "255,0,0,0,0"
        Me.EvrorenNumbox2.Location = New System.Drawing.Point(271, 63)
        Me.EvrorenNumbox2.Name = "EvrorenNumbox2"
        Me.EvrorenNumbox2.SelectAllOnFocus = True
        Me.EvrorenNumbox2.Size = New System.Drawing.Size(55, 20)
        Me.EvrorenNumbox2.SymbolAfter = ""
        Me.EvrorenNumbox2.SymbolBefore = ""
        Me.EvrorenNumbox2.TabIndex = 13
        Me.EvrorenNumbox2.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'EvrorenNumbox3
        '
        Me.EvrorenNumbox3.AllowNegative = False
        Me.EvrorenNumbox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox3.BackColorString = "255,255,255,255"
        Me.EvrorenNumbox3.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EvrorenNumbox3.DecimalPrecision = 0
        Me.EvrorenNumbox3.DisplayFormat = "0"
        Me.EvrorenNumbox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenNumbox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenNumbox3.ForeColorString = "255,0,0,0,0"
        Me.EvrorenNumbox3.Location = New System.Drawing.Point(271, 114)
        Me.EvrorenNumbox3.Name = "EvrorenNumbox3"
        Me.EvrorenNumbox3.SelectAllOnFocus = True
        Me.EvrorenNumbox3.Size = New System.Drawing.Size(55, 20)
        Me.EvrorenNumbox3.SymbolAfter = ""
        Me.EvrorenNumbox3.SymbolBefore = ""
        Me.EvrorenNumbox3.TabIndex = 14
        Me.EvrorenNumbox3.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'frmColorPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(329, 190)
        Me.Controls.Add(Me.EvrorenNumbox3)
        Me.Controls.Add(Me.EvrorenNumbox2)
        Me.Controls.Add(Me.EvrorenNumbox1)
        Me.Controls.Add(Me.EvrorenButton3)
        Me.Controls.Add(Me.EvrorenButton2)
        Me.Controls.Add(Me.EvrorenButton1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.tbB)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tbG)
        Me.Controls.Add(Me.tbR)
        Me.Name = "frmColorPicker"
        Me.Text = "Form2"
        CType(Me.tbR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbR As System.Windows.Forms.TrackBar
    Friend WithEvents Panel1 As BelmeRen.frmColorPicker.panelR
    Friend WithEvents Panel2 As BelmeRen.frmColorPicker.panelG
    Friend WithEvents tbG As System.Windows.Forms.TrackBar
    Friend WithEvents Panel3 As BelmeRen.frmColorPicker.panelB
    Friend WithEvents tbB As System.Windows.Forms.TrackBar
    Friend WithEvents EvrorenButton1 As EvrorenButton
    Friend WithEvents EvrorenButton2 As EvrorenButton
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents EvrorenButton3 As EvrorenButton
    Friend WithEvents EvrorenNumbox1 As BelmeRen.EvrorenNumbox
    Friend WithEvents EvrorenNumbox2 As BelmeRen.EvrorenNumbox
    Friend WithEvents EvrorenNumbox3 As BelmeRen.EvrorenNumbox

End Class
