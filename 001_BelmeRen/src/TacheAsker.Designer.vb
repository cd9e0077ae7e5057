<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TacheAsker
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
        Me.scTacheShower = New System.Windows.Forms.SplitContainer()
        CType(Me.scTacheShower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scTacheShower.SuspendLayout()
        Me.SuspendLayout()
        '
        'scTacheShower
        '
        Me.scTacheShower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scTacheShower.Location = New System.Drawing.Point(0, 0)
        Me.scTacheShower.Name = "scTacheShower"
        Me.scTacheShower.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.scTacheShower.Size = New System.Drawing.Size(150, 278)
        Me.scTacheShower.SplitterDistance = 79
        Me.scTacheShower.TabIndex = 0
        '
        'TacheAsker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scTacheShower)
        Me.Name = "TacheAsker"
        Me.Size = New System.Drawing.Size(150, 278)
        CType(Me.scTacheShower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scTacheShower.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scTacheShower As System.Windows.Forms.SplitContainer
End Class
