<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucLigneTache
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucLigneTache))
        Me.lblContenue = New System.Windows.Forms.Label
        Me.lblEdit = New System.Windows.Forms.Label
        Me.lblDelete = New System.Windows.Forms.Label
        Me.lblCouleur = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblContenue
        '
        Me.lblContenue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblContenue.Location = New System.Drawing.Point(5, 0)
        Me.lblContenue.Name = "lblContenue"
        Me.lblContenue.Size = New System.Drawing.Size(507, 16)
        Me.lblContenue.TabIndex = 0
        Me.lblContenue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEdit
        '
        Me.lblEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEdit.Image = CType(resources.GetObject("lblEdit.Image"), System.Drawing.Image)
        Me.lblEdit.Location = New System.Drawing.Point(518, 0)
        Me.lblEdit.Name = "lblEdit"
        Me.lblEdit.Size = New System.Drawing.Size(16, 16)
        Me.lblEdit.TabIndex = 1
        '
        'lblDelete
        '
        Me.lblDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDelete.Image = CType(resources.GetObject("lblDelete.Image"), System.Drawing.Image)
        Me.lblDelete.Location = New System.Drawing.Point(540, 0)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(16, 16)
        Me.lblDelete.TabIndex = 2
        '
        'lblCouleur
        '
        Me.lblCouleur.Location = New System.Drawing.Point(0, 0)
        Me.lblCouleur.Name = "lblCouleur"
        Me.lblCouleur.Size = New System.Drawing.Size(5, 16)
        Me.lblCouleur.TabIndex = 3
        Me.lblCouleur.Text = " "
        '
        'ucLigneTache
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblContenue)
        Me.Controls.Add(Me.lblCouleur)
        Me.Controls.Add(Me.lblDelete)
        Me.Controls.Add(Me.lblEdit)
        Me.Name = "ucLigneTache"
        Me.Size = New System.Drawing.Size(556, 16)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblContenue As System.Windows.Forms.Label
    Friend WithEvents lblEdit As System.Windows.Forms.Label
    Friend WithEvents lblDelete As System.Windows.Forms.Label
    Friend WithEvents lblCouleur As System.Windows.Forms.Label

End Class
