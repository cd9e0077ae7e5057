<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEvrorenWebViewer
    Inherits System.Windows.Forms.Form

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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmEvrorenWebViewer))
        Me.selberixAideWeb = New System.Windows.Forms.WebBrowser()
        Me.selberixPrevious = New BelmeRen.EvrorenButton()
        Me.selberixFroward = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'selberixAideWeb
        '
        Me.selberixAideWeb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selberixAideWeb.Location = New System.Drawing.Point(0, 36)
        Me.selberixAideWeb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.selberixAideWeb.Name = "selberixAideWeb"
        Me.selberixAideWeb.Size = New System.Drawing.Size(994, 537)
        Me.selberixAideWeb.TabIndex = 0
        '
        'selberixPrevious
        '
        Me.selberixPrevious.BackColor = System.Drawing.SystemColors.Control
        Me.selberixPrevious.Location = New System.Drawing.Point(12, 9)
        Me.selberixPrevious.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.selberixPrevious.Name = "selberixPrevious"
        Me.selberixPrevious.Size = New System.Drawing.Size(102, 21)
        Me.selberixPrevious.TabIndex = 2
        Me.selberixPrevious.Text = "Back"
        Me.selberixPrevious.UseVisualStyleBackColor = False
        '
        'selberixFroward
        '
        Me.selberixFroward.BackColor = System.Drawing.SystemColors.Control
        Me.selberixFroward.Location = New System.Drawing.Point(120, 9)
        Me.selberixFroward.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.selberixFroward.Name = "selberixFroward"
        Me.selberixFroward.Size = New System.Drawing.Size(102, 21)
        Me.selberixFroward.TabIndex = 3
        Me.selberixFroward.Text = "Forward"
        Me.selberixFroward.UseVisualStyleBackColor = False
        '
        'frmEvrorenWebViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(994, 573)
        Me.Controls.Add(Me.selberixFroward)
        Me.Controls.Add(Me.selberixPrevious)
        Me.Controls.Add(Me.selberixAideWeb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmEvrorenWebViewer"
        Me.Text = "Evroren Aide"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents selberixAideWeb As System.Windows.Forms.WebBrowser
    Friend WithEvents selberixPrevious As EvrorenButton
    Friend WithEvents selberixFroward As EvrorenButton
End Class
