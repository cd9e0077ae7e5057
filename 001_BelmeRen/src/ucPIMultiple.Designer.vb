Partial Public Class ucPIMultiple

    Private Sub InitializeComponent()
        Me.AutoSize = True
        Me.btnShowMore = New BelmeRen.EvrorenButton()
        Me.scMaster = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.lsMaster = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.SuspendLayout()
        '
        'btnShowMore
        '
        Me.btnShowMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowMore.Location = New System.Drawing.Point(3, 4)
        Me.btnShowMore.Margin = New System.Windows.Forms.Padding(0)
        Me.btnShowMore.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnShowMore.Name = "btnShowMore"
        Me.btnShowMore.Size = New System.Drawing.Size(15, 15)
        Me.btnShowMore.TabIndex = 9
        Me.btnShowMore.Text = "+"
        Me.btnShowMore.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnShowMore.UseVisualStyleBackColor = True
        '
        'scMaster
        '
        Me.scMaster.Location = New System.Drawing.Point(0, 0)
        Me.scMaster.Margin = New System.Windows.Forms.Padding(0)
        Me.scMaster.Name = "scMaster"
        Me.scMaster.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.lsMaster})
        Me.scMaster.Size = New System.Drawing.Size(1000, 24)
        Me.scMaster.TabIndex = 12
        Me.scMaster.TabStop = False
        '
        'lsMaster
        '
        Me.lsMaster.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lsMaster.Name = "lsMaster"
        Me.lsMaster.X1 = 11
        Me.lsMaster.X2 = 11
        Me.lsMaster.Y1 = 12
        Me.lsMaster.Y2 = 12
        '
        'ucPIMultiple
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.Controls.Add(Me.btnShowMore)
        Me.Controls.Add(Me.scMaster)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ucPIMultiple"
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
        Me.Controls.SetChildIndex(Me.scMaster, 0)
        Me.Controls.SetChildIndex(Me.btnShowMore, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnShowMore As BelmeRen.EvrorenButton
    Friend scMaster As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend lsMaster As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Panel1 As Panel

End Class
