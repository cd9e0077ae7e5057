<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucMyActivity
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

    'Requise par le Concepteur de composants Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows Form
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlpChoices = New System.Windows.Forms.TableLayoutPanel()
        Me.btCompleter = New BelmeRen.EvrorenButton()
        Me.btRepousser = New BelmeRen.EvrorenButton()
        Me.btIgnore = New BelmeRen.EvrorenButton()
        Me.tlpChoices.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpChoices
        '
        Me.tlpChoices.ColumnCount = 3
        Me.tlpChoices.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpChoices.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpChoices.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpChoices.Controls.Add(Me.btCompleter, 2, 0)
        Me.tlpChoices.Controls.Add(Me.btRepousser, 1, 0)
        Me.tlpChoices.Controls.Add(Me.btIgnore, 0, 0)
        Me.tlpChoices.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpChoices.Location = New System.Drawing.Point(0, 143)
        Me.tlpChoices.Name = "tlpChoices"
        Me.tlpChoices.RowCount = 1
        Me.tlpChoices.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpChoices.Size = New System.Drawing.Size(205, 27)
        Me.tlpChoices.TabIndex = 0
        '
        'btCompleter
        '
        Me.btCompleter.BackColor = System.Drawing.SystemColors.Control
        Me.btCompleter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btCompleter.Location = New System.Drawing.Point(139, 3)
        Me.btCompleter.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btCompleter.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btCompleter.Name = "btCompleter"
        Me.btCompleter.RelativeControlName = ""
        Me.btCompleter.Size = New System.Drawing.Size(63, 21)
        Me.btCompleter.TabIndex = 2
        Me.btCompleter.Text = "Prendre"
        Me.btCompleter.UseVisualStyleBackColor = True
        '
        'btRepousser
        '
        Me.btRepousser.BackColor = System.Drawing.SystemColors.Control
        Me.btRepousser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btRepousser.Location = New System.Drawing.Point(71, 3)
        Me.btRepousser.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btRepousser.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btRepousser.Name = "btRepousser"
        Me.btRepousser.RelativeControlName = ""
        Me.btRepousser.Size = New System.Drawing.Size(62, 21)
        Me.btRepousser.TabIndex = 1
        Me.btRepousser.Text = "Remettre"
        Me.btRepousser.UseVisualStyleBackColor = True
        '
        'btIgnore
        '
        Me.btIgnore.BackColor = System.Drawing.SystemColors.Control
        Me.btIgnore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btIgnore.Location = New System.Drawing.Point(3, 3)
        Me.btIgnore.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btIgnore.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btIgnore.Name = "btIgnore"
        Me.btIgnore.RelativeControlName = ""
        Me.btIgnore.Size = New System.Drawing.Size(62, 21)
        Me.btIgnore.TabIndex = 0
        Me.btIgnore.Text = "Discarté"
        Me.btIgnore.UseVisualStyleBackColor = True
        '
        'ucMyActivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpChoices)
        Me.Name = "ucMyActivity"
        Me.Size = New System.Drawing.Size(205, 170)
        Me.tlpChoices.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpChoices As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btCompleter As EvrorenButton
    Friend WithEvents btRepousser As EvrorenButton
    Friend WithEvents btIgnore As EvrorenButton

End Class
