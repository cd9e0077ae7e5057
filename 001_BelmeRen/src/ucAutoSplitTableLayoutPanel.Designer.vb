<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucAutoSplitTableLayoutPanel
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAutoSplitTableLayoutPanel))
        Me.pbCopierClipboard = New System.Windows.Forms.PictureBox()
        CType(Me.pbCopierClipboard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbCopierClipboard
        '
        Me.pbCopierClipboard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbCopierClipboard.Image = CType(resources.GetObject("pbCopierClipboard.Image"), System.Drawing.Image)
        Me.pbCopierClipboard.InitialImage = CType(resources.GetObject("pbCopierClipboard.InitialImage"), System.Drawing.Image)
        Me.pbCopierClipboard.Location = New System.Drawing.Point(3, 14)
        Me.pbCopierClipboard.Name = "pbCopierClipboard"
        Me.pbCopierClipboard.Size = New System.Drawing.Size(16, 16)
        Me.pbCopierClipboard.TabIndex = 0
        Me.pbCopierClipboard.TabStop = False
        '
        'ucAutoSplitTableLayoutPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pbCopierClipboard)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ucAutoSplitTableLayoutPanel"
        Me.Size = New System.Drawing.Size(148, 148)
        CType(Me.pbCopierClipboard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pbCopierClipboard As System.Windows.Forms.PictureBox

End Class
