<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm2LayerListSelector
    Inherits BelmeRen.EvrorenForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbFilter = New BelmeRen.EvrorenListbox()
        Me.lbSelector = New BelmeRen.EvrorenListbox()
        Me.lblFilter = New BelmeRen.EvrorenLabel()
        Me.lblSelector = New BelmeRen.EvrorenLabel()
        Me.btOk = New BelmeRen.EvrorenButton()
        Me.btCancel = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'lbFilter
        '
        Me.lbFilter.FormattingEnabled = True
        Me.lbFilter.Location = New System.Drawing.Point(14, 25)
        Me.lbFilter.Name = "lbFilter"
        Me.lbFilter.Size = New System.Drawing.Size(235, 186)
        Me.lbFilter.TabIndex = 1
        '
        'lbSelector
        '
        Me.lbSelector.FormattingEnabled = True
        Me.lbSelector.Location = New System.Drawing.Point(270, 25)
        Me.lbSelector.Name = "lbSelector"
        Me.lbSelector.Size = New System.Drawing.Size(235, 186)
        Me.lbSelector.TabIndex = 2
        '
        'lblFilter
        '
        Me.lblFilter.AutoAddMeInTraduction = True
        Me.lblFilter.AutoSize = True
        Me.lblFilter.BackColor = System.Drawing.Color.Transparent
        Me.lblFilter.BackColorString = "0,255,255,255"
        Me.lblFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFilter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFilter.ForeColorString = "255,0,0,0,0"
        Me.lblFilter.Location = New System.Drawing.Point(11, 9)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(70, 13)
        Me.lblFilter.TabIndex = 3
        Me.lblFilter.Text = "EvrorenLabel1"
        '
        'lblSelector
        '
        Me.lblSelector.AutoAddMeInTraduction = True
        Me.lblSelector.AutoSize = True
        Me.lblSelector.BackColor = System.Drawing.Color.Transparent
        Me.lblSelector.BackColorString = "0,255,255,255"
        Me.lblSelector.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSelector.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSelector.ForeColorString = "255,0,0,0,0"
        Me.lblSelector.Location = New System.Drawing.Point(267, 9)
        Me.lblSelector.Name = "lblSelector"
        Me.lblSelector.Size = New System.Drawing.Size(70, 13)
        Me.lblSelector.TabIndex = 4
        Me.lblSelector.Text = "EvrorenLabel2"
        '
        'btOk
        '
        Me.btOk.BackColor = System.Drawing.SystemColors.Control
        Me.btOk.Location = New System.Drawing.Point(361, 217)
        Me.btOk.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btOk.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btOk.Name = "btOk"
        Me.btOk.RelativeControlName = ""
        Me.btOk.Size = New System.Drawing.Size(72, 23)
        Me.btOk.TabIndex = 5
        Me.btOk.Text = "Ok"
        Me.btOk.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btCancel.Location = New System.Drawing.Point(439, 217)
        Me.btCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCancel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btCancel.Name = "btCancel"
        Me.btCancel.RelativeControlName = ""
        Me.btCancel.Size = New System.Drawing.Size(66, 23)
        Me.btCancel.TabIndex = 6
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'frm2LayerListSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(523, 274)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.lblSelector)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.lbSelector)
        Me.Controls.Add(Me.lbFilter)
        Me.Name = "frm2LayerListSelector"
        Me.Controls.SetChildIndex(Me.lbFilter, 0)
        Me.Controls.SetChildIndex(Me.lbSelector, 0)
        Me.Controls.SetChildIndex(Me.lblFilter, 0)
        Me.Controls.SetChildIndex(Me.lblSelector, 0)
        Me.Controls.SetChildIndex(Me.btOk, 0)
        Me.Controls.SetChildIndex(Me.btCancel, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents lbFilter As EvrorenListbox
    Friend WithEvents lbSelector As EvrorenListbox
    Friend WithEvents lblFilter As EvrorenLabel
    Friend WithEvents lblSelector As EvrorenLabel
    Friend WithEvents btOk As EvrorenButton
    Friend WithEvents btCancel As EvrorenButton
End Class
