<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmailCB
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
        Me.lblPopupCalendar = New System.Windows.Forms.Label()
        Me.txtbackground = New BelmeRen.EvrorenTextbox()
        Me.cbEmails = New BelmeRen.EvrorenCombobox()
        Me.SuspendLayout()
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(255, 1)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(18, 20)
        Me.lblPopupCalendar.TabIndex = 7
        '
        'txtbackground
        '
        Me.txtbackground.BackColor = System.Drawing.SystemColors.Window
        Me.txtbackground.BackColorString = "255,255,255,255"
        Me.txtbackground.CapitalizeFistLetter = False
        Me.txtbackground.ChangeBackColorOnFocus = True
        Me.txtbackground.dataColumnName = Nothing
        Me.txtbackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtbackground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtbackground.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtbackground.ForeColorString = "255,0,0,0,0"
        Me.txtbackground.Location = New System.Drawing.Point(0, 0)
        Me.txtbackground.Multiline = True
        Me.txtbackground.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtbackground.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtbackground.Name = "txtbackground"
        Me.txtbackground.SelectAllOnFocus = True
        Me.txtbackground.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtbackground.Size = New System.Drawing.Size(273, 21)
        Me.txtbackground.TabIndex = 5
        Me.txtbackground.TabOnEnter = True
        '
        'cbEmails
        '
        Me.cbEmails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbEmails.AutoOrder = False
        Me.cbEmails.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbEmails.BackColorString = "255,255,255,255"
        Me.cbEmails.dataColumnName = Nothing
        Me.cbEmails.DropDownHeight = 150
        Me.cbEmails.DropMeDownOnFocus = False
        Me.cbEmails.FKIDAsso = 0
        Me.cbEmails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbEmails.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbEmails.ForeColorString = "255,0,0,0,0"
        Me.cbEmails.FormattingEnabled = True
        Me.cbEmails.IntegralHeight = False
        Me.cbEmails.Location = New System.Drawing.Point(0, 0)
        Me.cbEmails.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbEmails.Name = "cbEmails"
        Me.cbEmails.Read_Only = False
        Me.cbEmails.Size = New System.Drawing.Size(273, 21)
        Me.cbEmails.TabIndex = 8
        Me.cbEmails.TabOnEnter = True
        Me.cbEmails.TabStop = False
        Me.cbEmails.TextColorColumn = ""
        '
        'ucEmailCB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.txtbackground)
        Me.Controls.Add(Me.cbEmails)
        Me.Name = "ucEmailCB"
        Me.Size = New System.Drawing.Size(273, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtbackground As EvrorenTextbox
    Public WithEvents lblPopupCalendar As Label
    Friend WithEvents cbEmails As EvrorenCombobox
End Class
