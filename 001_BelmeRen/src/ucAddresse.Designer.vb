<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucAddresse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAddresse))
        Me.txtValue = New BelmeRen.EvrorenTextbox()
        Me.lblPopupCalendar = New System.Windows.Forms.Label()
        Me.lblGoogle = New BelmeRen.EvrorenLabel()
        Me.btnPopupCalendar = New BelmeRen.EvrorenButton()
        Me.mTimerCheckMove = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'txtValue
        '
        Me.txtValue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtValue.BackColorString = "255,255,255,255"
        Me.txtValue.ChangeBackColorOnFocus = True
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtValue.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtValue.ForeColorString = "255,0,0,0,0"
        Me.txtValue.Location = New System.Drawing.Point(0, 0)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.ReadOnly = True
        Me.txtValue.SelectAllOnFocus = True
        Me.txtValue.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtValue.Size = New System.Drawing.Size(147, 20)
        Me.txtValue.TabIndex = 0
        Me.txtValue.TabOnEnter = True
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(128, 1)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(18, 18)
        Me.lblPopupCalendar.TabIndex = 5
        '
        'lblGoogle
        '
        Me.lblGoogle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGoogle.AutoAddMeInTraduction = False
        Me.lblGoogle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblGoogle.BackColorString = "255,255,255,255"
        Me.lblGoogle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGoogle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblGoogle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblGoogle.ForeColorString = "255,0,0,0,0"
        Me.lblGoogle.Image = CType(resources.GetObject("lblGoogle.Image"), System.Drawing.Image)
        Me.lblGoogle.Location = New System.Drawing.Point(118, 2)
        Me.lblGoogle.Name = "lblGoogle"
        Me.lblGoogle.Size = New System.Drawing.Size(9, 16)
        Me.lblGoogle.TabIndex = 6
        Me.lblGoogle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPopupCalendar
        '
        Me.btnPopupCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCalendar.BackColor = System.Drawing.SystemColors.Control
        Me.btnPopupCalendar.Image = CType(resources.GetObject("btnPopupCalendar.Image"), System.Drawing.Image)
        Me.btnPopupCalendar.Location = New System.Drawing.Point(109, 1)
        Me.btnPopupCalendar.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnPopupCalendar.Name = "btnPopupCalendar"
        Me.btnPopupCalendar.RelativeControlName = ""
        Me.btnPopupCalendar.Size = New System.Drawing.Size(16, 17)
        Me.btnPopupCalendar.TabIndex = 1
        Me.btnPopupCalendar.TabStop = False
        Me.btnPopupCalendar.UseVisualStyleBackColor = False
        Me.btnPopupCalendar.Visible = False
        '
        'mTimerCheckMove
        '
        Me.mTimerCheckMove.Interval = 1000
        '
        'ucAddresse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblGoogle)
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.btnPopupCalendar)
        Me.Controls.Add(Me.txtValue)
        Me.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Name = "ucAddresse"
        Me.Size = New System.Drawing.Size(147, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPopupCalendar As BelmeRen.EvrorenButton
    Friend WithEvents txtValue As BelmeRen.EvrorenTextbox
    Friend WithEvents lblPopupCalendar As System.Windows.Forms.Label
    Friend WithEvents lblGoogle As BelmeRen.EvrorenLabel
    Friend WithEvents mTimerCheckMove As System.Windows.Forms.Timer
End Class
