<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFraisDiversCharger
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFraisDiversCharger))
        Me.btnPopupCharger = New BelmeRen.EvrorenButton()
        Me.txtHonMontant = New BelmeRen.EvrorenNumbox()
        Me.lblPopupCalendar = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnPopupCharger
        '
        Me.btnPopupCharger.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCharger.BackColor = System.Drawing.SystemColors.Control
        Me.btnPopupCharger.Image = CType(resources.GetObject("btnPopupCharger.Image"), System.Drawing.Image)
        Me.btnPopupCharger.Location = New System.Drawing.Point(12, 3)
        Me.btnPopupCharger.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnPopupCharger.Name = "btnPopupCharger"
        Me.btnPopupCharger.Size = New System.Drawing.Size(16, 17)
        Me.btnPopupCharger.TabIndex = 3
        Me.btnPopupCharger.UseVisualStyleBackColor = False
        Me.btnPopupCharger.Visible = False
        '
        'txtHonMontant
        '
        Me.txtHonMontant.AfficherSigne = BelmeRen.EvrorenNumbox.eAfficherSigne.Aucun
        Me.txtHonMontant.AllowNegative = False
        Me.txtHonMontant.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHonMontant.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.txtHonMontant.BackColorString = "255,240,240,240"
        Me.txtHonMontant.BindableValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHonMontant.DecimalPrecision = 2
        Me.txtHonMontant.DisplayFormat = "0.00"
        Me.txtHonMontant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtHonMontant.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtHonMontant.ForeColorString = "255,0,0,0,0"
        Me.txtHonMontant.Location = New System.Drawing.Point(3, 2)
        Me.txtHonMontant.Name = "txtHonMontant"
        Me.txtHonMontant.ReadOnly = True
        Me.txtHonMontant.SelectAllOnFocus = True
        Me.txtHonMontant.Size = New System.Drawing.Size(94, 20)
        Me.txtHonMontant.SymbolAfter = " $"
        Me.txtHonMontant.SymbolBefore = ""
        Me.txtHonMontant.TabIndex = 5
        Me.txtHonMontant.TabOnEnter = True
        Me.txtHonMontant.Text = "0.00 $"
        Me.txtHonMontant.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtHonMontant.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(95, 3)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(15, 16)
        Me.lblPopupCalendar.TabIndex = 8
        '
        'ucFraisDiversCharger
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.btnPopupCharger)
        Me.Controls.Add(Me.txtHonMontant)
        Me.Name = "ucFraisDiversCharger"
        Me.Size = New System.Drawing.Size(111, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPopupCharger As EvrorenButton
    Friend WithEvents txtHonMontant As EvrorenNumbox
    Friend WithEvents lblPopupCalendar As System.Windows.Forms.Label

End Class
