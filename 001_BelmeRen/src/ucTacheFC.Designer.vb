<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTacheFC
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
        Me.scTacheFC = New System.Windows.Forms.SplitContainer()
        Me.TacheAsker1 = New BelmeRen.TacheAsker()
        Me.UcCallCenterPolice1 = New BelmeRen.ucCallCenterPolice()
        CType(Me.scTacheFC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scTacheFC.Panel1.SuspendLayout()
        Me.scTacheFC.Panel2.SuspendLayout()
        Me.scTacheFC.SuspendLayout()
        Me.SuspendLayout()
        '
        'scTacheFC
        '
        Me.scTacheFC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scTacheFC.Location = New System.Drawing.Point(0, 0)
        Me.scTacheFC.Name = "scTacheFC"
        '
        'scTacheFC.Panel1
        '
        Me.scTacheFC.Panel1.Controls.Add(Me.TacheAsker1)
        '
        'scTacheFC.Panel2
        '
        Me.scTacheFC.Panel2.Controls.Add(Me.UcCallCenterPolice1)
        Me.scTacheFC.Panel2MinSize = 200
        Me.scTacheFC.Size = New System.Drawing.Size(461, 340)
        Me.scTacheFC.SplitterDistance = 227
        Me.scTacheFC.TabIndex = 0
        '
        'TacheAsker1
        '
        Me.TacheAsker1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TacheAsker1.Location = New System.Drawing.Point(0, 0)
        Me.TacheAsker1.Name = "TacheAsker1"
        Me.TacheAsker1.Size = New System.Drawing.Size(227, 340)
        Me.TacheAsker1.TabIndex = 0
        '
        'UcCallCenterPolice1
        '
        Me.UcCallCenterPolice1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcCallCenterPolice1.Location = New System.Drawing.Point(0, 0)
        Me.UcCallCenterPolice1.Name = "UcCallCenterPolice1"
        Me.UcCallCenterPolice1.Size = New System.Drawing.Size(230, 340)
        Me.UcCallCenterPolice1.TabIndex = 0
        '
        'ucTacheFC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scTacheFC)
        Me.Name = "ucTacheFC"
        Me.Size = New System.Drawing.Size(461, 340)
        Me.scTacheFC.Panel1.ResumeLayout(False)
        Me.scTacheFC.Panel2.ResumeLayout(False)
        CType(Me.scTacheFC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scTacheFC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scTacheFC As System.Windows.Forms.SplitContainer
    Friend WithEvents TacheAsker1 As BelmeRen.TacheAsker
    Friend WithEvents UcCallCenterPolice1 As BelmeRen.ucCallCenterPolice

End Class
