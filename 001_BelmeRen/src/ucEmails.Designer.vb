<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucEmails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucEmails))
        Me.btnPopupCharger = New BelmeRen.EvrorenButton()
        Me.txtbackground = New BelmeRen.EvrorenTextbox()
        Me.lblPopupCalendar = New System.Windows.Forms.Label()
        Me.mTimerCheckMove = New System.Windows.Forms.Timer(Me.components)
        Me.ttEmail = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnPopupCharger
        '
        Me.btnPopupCharger.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCharger.BackColor = System.Drawing.SystemColors.Control
        Me.btnPopupCharger.Image = CType(resources.GetObject("btnPopupCharger.Image"), System.Drawing.Image)
        Me.btnPopupCharger.Location = New System.Drawing.Point(438, 3)
        Me.btnPopupCharger.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnPopupCharger.Name = "btnPopupCharger"
        Me.btnPopupCharger.RelativeControlName = ""
        Me.btnPopupCharger.Size = New System.Drawing.Size(16, 17)
        Me.btnPopupCharger.TabIndex = 3
        Me.btnPopupCharger.TabStop = False
        Me.btnPopupCharger.UseVisualStyleBackColor = False
        Me.btnPopupCharger.Visible = False
        '
        'txtbackground
        '
        Me.txtbackground.BackColor = System.Drawing.SystemColors.Window
        Me.txtbackground.BackColorString = "255,255,255,255"
        Me.txtbackground.ChangeBackColorOnFocus = True
        Me.txtbackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtbackground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtbackground.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtbackground.ForeColorString = "255,0,0,0,0"
        Me.txtbackground.Location = New System.Drawing.Point(0, 0)
        Me.txtbackground.Multiline = True
        Me.txtbackground.Name = "txtbackground"
        Me.txtbackground.SelectAllOnFocus = True
        Me.txtbackground.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtbackground.Size = New System.Drawing.Size(477, 21)
        Me.txtbackground.TabIndex = 0
        Me.txtbackground.TabOnEnter = True
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(458, 1)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(18, 19)
        Me.lblPopupCalendar.TabIndex = 4
        '
        'mTimerCheckMove
        '
        Me.mTimerCheckMove.Interval = 1000
        '
        'ucEmails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.btnPopupCharger)
        Me.Controls.Add(Me.txtbackground)
        Me.Name = "ucEmails"
        Me.Size = New System.Drawing.Size(477, 21)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPopupCharger As BelmeRen.EvrorenButton
    Friend WithEvents txtbackground As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPopupCalendar As System.Windows.Forms.Label
    Friend WithEvents mTimerCheckMove As System.Windows.Forms.Timer
    Friend WithEvents ttEmail As System.Windows.Forms.ToolTip

End Class
