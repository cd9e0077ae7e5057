<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucHonoraireCharger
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
        Me.lblPopupCalendar = New System.Windows.Forms.Label
        Me.txtHonMontant = New EvrorenNumbox
        Me.EvrorenNumbox1 = New EvrorenNumbox
        Me.chkAssPaid = New EvrorenCheckBox
        Me.SuspendLayout()
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(95, 3)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(15, 18)
        Me.lblPopupCalendar.TabIndex = 7
        '
        'txtHonMontant
        '
        Me.txtHonMontant.AfficherSigne = EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHonMontant.AllowNegative = True
        Me.txtHonMontant.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHonMontant.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.txtHonMontant.BackColorString = "255,240,240,240"
        Me.txtHonMontant.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHonMontant.ChangeColorOnFocus = True
        Me.txtHonMontant.dataColumnName = Nothing
        Me.txtHonMontant.DecimalPrecision = 2
        Me.txtHonMontant.DisplayFormat = "0.00"
        Me.txtHonMontant.FKGLConfigurationPayeTypeCompte = 0
        Me.txtHonMontant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHonMontant.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHonMontant.ForeColorString = "255,0,0,0,0"
        Me.txtHonMontant.GLCode = 0
        Me.txtHonMontant.Location = New System.Drawing.Point(3, 2)
        Me.txtHonMontant.Name = "txtHonMontant"
        Me.txtHonMontant.ReadOnly = True
        Me.txtHonMontant.SelectAllOnFocus = True
        Me.txtHonMontant.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.txtHonMontant.Size = New System.Drawing.Size(94, 20)
        Me.txtHonMontant.SymbolAfter = " $"
        Me.txtHonMontant.SymbolBefore = ""
        Me.txtHonMontant.TabIndex = 5
        Me.txtHonMontant.TabOnEnter = True
        Me.txtHonMontant.Text = "0"
        Me.txtHonMontant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHonMontant.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'EvrorenNumbox1
        '
        Me.EvrorenNumbox1.AfficherSigne = EvrorenNumbox.eAfficherSigne.Aucun
        Me.EvrorenNumbox1.AllowNegative = False
        Me.EvrorenNumbox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox1.BackColorString = "255,255,255,255"
        Me.EvrorenNumbox1.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EvrorenNumbox1.ChangeColorOnFocus = True
        Me.EvrorenNumbox1.dataColumnName = Nothing
        Me.EvrorenNumbox1.DecimalPrecision = 2
        Me.EvrorenNumbox1.DisplayFormat = "0.00"
        Me.EvrorenNumbox1.FKGLConfigurationPayeTypeCompte = 0
        Me.EvrorenNumbox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.EvrorenNumbox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.EvrorenNumbox1.ForeColorString = "255,0,0,0,0"
        Me.EvrorenNumbox1.GLCode = 0
        Me.EvrorenNumbox1.Location = New System.Drawing.Point(1, 2)
        Me.EvrorenNumbox1.Name = "EvrorenNumbox1"
        Me.EvrorenNumbox1.SelectAllOnFocus = True
        Me.EvrorenNumbox1.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EvrorenNumbox1.Size = New System.Drawing.Size(49, 20)
        Me.EvrorenNumbox1.SymbolAfter = ""
        Me.EvrorenNumbox1.SymbolBefore = ""
        Me.EvrorenNumbox1.TabIndex = 4
        Me.EvrorenNumbox1.TabOnEnter = True
        Me.EvrorenNumbox1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkAssPaid
        '
        Me.chkAssPaid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAssPaid.AutoSize = True
        Me.chkAssPaid.dataColumnName = Nothing
        Me.chkAssPaid.Location = New System.Drawing.Point(97, 5)
        Me.chkAssPaid.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkAssPaid.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chkAssPaid.Name = "chkAssPaid"
        Me.chkAssPaid.NumValue = 0
        Me.chkAssPaid.Size = New System.Drawing.Size(15, 14)
        Me.chkAssPaid.StringValue = "0"
        Me.chkAssPaid.TabIndex = 8
        Me.chkAssPaid.UseVisualStyleBackColor = True
        Me.chkAssPaid.Visible = False
        '
        'ucHonoraireCharger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkAssPaid)
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.txtHonMontant)
        Me.Name = "ucHonoraireCharger"
        Me.Size = New System.Drawing.Size(111, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtHonMontant As BelmeRen.EvrorenNumbox
    Friend WithEvents EvrorenNumbox1 As BelmeRen.EvrorenNumbox
    Friend WithEvents lblPopupCalendar As System.Windows.Forms.Label
    Friend WithEvents chkAssPaid As BelmeRen.EvrorenCheckBox

End Class
