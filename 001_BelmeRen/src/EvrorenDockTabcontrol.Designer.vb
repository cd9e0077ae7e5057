<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvrorenDockTabcontrol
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
        Me.TabControl1 = New BelmeRen.EvrorenTabControl()
        Me.ContextMenuStrip1 = New BelmeRen.EvrorenContextMenuStrip(Me.components)
        Me.UndockToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem()
        Me.CloseToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem()
        Me.ContextMenuStrip2 = New BelmeRen.EvrorenContextMenuStrip(Me.components)
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ItemSize = New System.Drawing.Size(0, 15)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(9, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(150, 150)
        Me.TabControl1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndockToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(116, 48)
        '
        'UndockToolStripMenuItem
        '
        Me.UndockToolStripMenuItem.Name = "UndockToolStripMenuItem"
        Me.UndockToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.UndockToolStripMenuItem.Text = "Undock"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(61, 4)
        '
        'EvrorenDockTabcontrol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "EvrorenDockTabcontrol"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenuStrip1 As BelmeRen.EvrorenContextMenuStrip
    Friend WithEvents UndockToolStripMenuItem As BelmeRen.EvrorenToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As BelmeRen.EvrorenToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As BelmeRen.EvrorenContextMenuStrip
    Public WithEvents TabControl1 As BelmeRen.EvrorenTabControl

End Class
