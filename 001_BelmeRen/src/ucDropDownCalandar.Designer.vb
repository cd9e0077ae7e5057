<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDropDownCalandar
    Inherits System.Windows.Forms.UserControl

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucDropDownCalandar))
        Me.mskCalandarText = New System.Windows.Forms.MaskedTextBox()
        Me.btnPopupCalendar = New BelmeRen.EvrorenButton()
        Me.lblPopupCalendar = New System.Windows.Forms.Label()
        Me.mTimerCheckMove = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'mskCalandarText
        '
        Me.mskCalandarText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mskCalandarText.Location = New System.Drawing.Point(0, 0)
        Me.mskCalandarText.Name = "mskCalandarText"
        Me.mskCalandarText.Size = New System.Drawing.Size(147, 20)
        Me.mskCalandarText.TabIndex = 0
        '
        'btnPopupCalendar
        '
        Me.btnPopupCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.btnPopupCalendar.Image = CType(resources.GetObject("btnPopupCalendar.Image"), System.Drawing.Image)
        Me.btnPopupCalendar.Location = New System.Drawing.Point(100, 1)
        Me.btnPopupCalendar.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnPopupCalendar.Name = "btnPopupCalendar"
        Me.btnPopupCalendar.RelativeControlName = ""
        Me.btnPopupCalendar.Size = New System.Drawing.Size(16, 17)
        Me.btnPopupCalendar.TabIndex = 1
        Me.btnPopupCalendar.TabStop = False
        Me.btnPopupCalendar.UseVisualStyleBackColor = False
        Me.btnPopupCalendar.Visible = False
        '
        'lblPopupCalendar
        '
        Me.lblPopupCalendar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.lblPopupCalendar.Location = New System.Drawing.Point(128, 1)
        Me.lblPopupCalendar.Name = "lblPopupCalendar"
        Me.lblPopupCalendar.Size = New System.Drawing.Size(18, 18)
        Me.lblPopupCalendar.TabIndex = 2
        '
        'mTimerCheckMove
        '
        Me.mTimerCheckMove.Interval = 1000
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 10000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 100
        '
        'ucDropDownCalandar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblPopupCalendar)
        Me.Controls.Add(Me.btnPopupCalendar)
        Me.Controls.Add(Me.mskCalandarText)
        Me.Name = "ucDropDownCalandar"
        Me.Size = New System.Drawing.Size(147, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents btnPopupCalendar As BelmeRen.EvrorenButton
    Public WithEvents mskCalandarText As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblPopupCalendar As System.Windows.Forms.Label
    Friend WithEvents mTimerCheckMove As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
