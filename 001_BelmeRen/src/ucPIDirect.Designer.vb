Partial Class ucPIDirect
    Inherits BelmeRen.ucPILigne

    Private Sub InitializeComponent()
        Me.lsSlave = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.SuspendLayout()
        '
        'lsSlave
        '
        Me.lsSlave.Name = "lsSlave"
        Me.lsSlave.Visible = False
        Me.lsSlave.X1 = 11
        Me.lsSlave.X2 = 21
        Me.lsSlave.Y1 = 12
        Me.lsSlave.Y2 = 12
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.lsSlave})
        Me.ShapeContainer1.Size = New System.Drawing.Size(24, 24)
        Me.ShapeContainer1.TabStop = False
        '
        'dlklblFinance
        '
        Me.dlklblFinance.AutoAddMeInTraduction = True
        Me.dlklblFinance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dlklblFinance.BackColorString = "0,255,255,255"
        Me.dlklblFinance.Cursor = System.Windows.Forms.Cursors.Default
        Me.dlklblFinance.Name = "dlklblFinance"
        Me.dlklblFinance.Size = New System.Drawing.Size(52, 15)
        Me.dlklblFinance.TabIndex = 24
        '
        'ucPIDirect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoSize = True
        Me.Name = "ucPIDirect"
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Controls.SetChildIndex(Me.lblNo, 0)
        Me.Controls.SetChildIndex(Me.lblAgence, 0)
        Me.Controls.SetChildIndex(Me.lblCies, 0)
        Me.Controls.SetChildIndex(Me.lblLignes, 0)
        Me.Controls.SetChildIndex(Me.lblGenre, 0)
        Me.Controls.SetChildIndex(Me.lblNoPolice, 0)
        Me.Controls.SetChildIndex(Me.lblEcheance, 0)
        Me.Controls.SetChildIndex(Me.lblPrime, 0)
        Me.Controls.SetChildIndex(Me.lblSolde, 0)
        Me.Controls.SetChildIndex(Me.lblStatus, 0)
        Me.Controls.SetChildIndex(Me.lblImages, 0)
        Me.Controls.SetChildIndex(Me.lblTache, 0)
        Me.Controls.SetChildIndex(Me.dlklblFinance, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents lsSlave As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer

End Class
