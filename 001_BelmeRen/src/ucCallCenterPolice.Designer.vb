<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ucCallCenterPolice
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlPolices = New System.Windows.Forms.Panel()
        Me.lblTitle = New BelmeRen.EvrorenLabel()
        Me.btCom = New BelmeRen.EvrorenButton()
        Me.btHabi = New BelmeRen.EvrorenButton()
        Me.btAuto = New BelmeRen.EvrorenButton()
        Me.tlpButton = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPolices
        '
        Me.pnlPolices.AutoScroll = True
        Me.pnlPolices.BackColor = System.Drawing.Color.White
        Me.pnlPolices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPolices.Location = New System.Drawing.Point(0, 0)
        Me.pnlPolices.Name = "pnlPolices"
        Me.pnlPolices.Size = New System.Drawing.Size(198, 244)
        Me.pnlPolices.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoAddMeInTraduction = True
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTitle.BackColorString = "0,255,255,255"
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTitle.ForeColorString = "255,0,0,0,0"
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(198, 16)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btCom
        '
        Me.btCom.BackColor = System.Drawing.SystemColors.Control
        Me.btCom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btCom.Location = New System.Drawing.Point(135, 3)
        Me.btCom.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCom.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btCom.Name = "btCom"
        Me.btCom.RelativeControlName = ""
        Me.btCom.Size = New System.Drawing.Size(60, 25)
        Me.btCom.TabIndex = 3
        Me.btCom.Text = "Com"
        Me.btCom.UseVisualStyleBackColor = True
        '
        'btHabi
        '
        Me.btHabi.BackColor = System.Drawing.SystemColors.Control
        Me.btHabi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btHabi.Location = New System.Drawing.Point(69, 3)
        Me.btHabi.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btHabi.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btHabi.Name = "btHabi"
        Me.btHabi.RelativeControlName = ""
        Me.btHabi.Size = New System.Drawing.Size(60, 25)
        Me.btHabi.TabIndex = 2
        Me.btHabi.Text = "Habi"
        Me.btHabi.UseVisualStyleBackColor = True
        '
        'btAuto
        '
        Me.btAuto.BackColor = System.Drawing.SystemColors.Control
        Me.btAuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btAuto.Location = New System.Drawing.Point(3, 3)
        Me.btAuto.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btAuto.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btAuto.Name = "btAuto"
        Me.btAuto.RelativeControlName = ""
        Me.btAuto.Size = New System.Drawing.Size(60, 25)
        Me.btAuto.TabIndex = 1
        Me.btAuto.Text = "Auto"
        Me.btAuto.UseVisualStyleBackColor = True
        '
        'tlpButton
        '
        Me.tlpButton.ColumnCount = 3
        Me.tlpButton.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButton.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButton.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButton.Controls.Add(Me.btCom, 2, 0)
        Me.tlpButton.Controls.Add(Me.btAuto, 0, 0)
        Me.tlpButton.Controls.Add(Me.btHabi, 1, 0)
        Me.tlpButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpButton.Location = New System.Drawing.Point(0, 213)
        Me.tlpButton.Name = "tlpButton"
        Me.tlpButton.RowCount = 1
        Me.tlpButton.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpButton.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpButton.Size = New System.Drawing.Size(198, 31)
        Me.tlpButton.TabIndex = 4
        '
        'ucCallCenterPolice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.tlpButton)
        Me.Controls.Add(Me.pnlPolices)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "ucCallCenterPolice"
        Me.Size = New System.Drawing.Size(198, 244)
        Me.tlpButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlPolices As Panel
    Friend WithEvents btAuto As EvrorenButton
    Friend WithEvents btHabi As EvrorenButton
    Friend WithEvents btCom As EvrorenButton
    Friend WithEvents tlpButton As TableLayoutPanel
    Friend WithEvents lblTitle As EvrorenLabel
End Class
