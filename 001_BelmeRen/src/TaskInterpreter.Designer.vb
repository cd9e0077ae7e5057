<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskInterpreter
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.txtTache = New BelmeRen.EvrorenTextbox()
        Me.SuspendLayout()
        '
        'txtTache
        '
        Me.txtTache.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTache.BackColor = System.Drawing.SystemColors.Control
        Me.txtTache.BackColorString = "255,240,240,240"
        Me.txtTache.CapitalizeFistLetter = False
        Me.txtTache.ChangeBackColorOnFocus = True
        Me.txtTache.dataColumnName = Nothing
        Me.txtTache.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTache.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtTache.ForeColorString = "255,0,0,0,0"
        Me.txtTache.Location = New System.Drawing.Point(3, 3)
        Me.txtTache.Multiline = True
        Me.txtTache.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.txtTache.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtTache.Name = "txtTache"
        Me.txtTache.ReadOnly = True
        Me.txtTache.SelectAllOnFocus = True
        Me.txtTache.SetBackColor = System.Drawing.SystemColors.Control
        Me.txtTache.Size = New System.Drawing.Size(239, 150)
        Me.txtTache.TabIndex = 2
        Me.txtTache.TabOnEnter = True
        '
        'TaskInterpreter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtTache)
        Me.Name = "TaskInterpreter"
        Me.Size = New System.Drawing.Size(245, 156)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTache As BelmeRen.EvrorenTextbox

End Class
