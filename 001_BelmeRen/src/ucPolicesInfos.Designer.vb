<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPolicesInfos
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
        Me.gbMain = New System.Windows.Forms.GroupBox()
        Me.pnlNo = New System.Windows.Forms.Panel()
        Me.pnlAgence = New System.Windows.Forms.Panel()
        Me.pnlCies = New System.Windows.Forms.Panel()
        Me.pnlLigne = New System.Windows.Forms.Panel()
        Me.pnlGenre = New System.Windows.Forms.Panel()
        Me.pnlMedia = New System.Windows.Forms.Panel()
        Me.pnlNoPolice = New System.Windows.Forms.Panel()
        Me.pnlEcheance = New System.Windows.Forms.Panel()
        Me.pnlPrime = New System.Windows.Forms.Panel()
        Me.pnlSolde = New System.Windows.Forms.Panel()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.pnMain = New System.Windows.Forms.Panel()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.lblNoPolice = New BelmeRen.EvrorenLabel()
        Me.lblEcheance = New BelmeRen.EvrorenLabel()
        Me.lblPrime = New BelmeRen.EvrorenLabel()
        Me.lblSolde = New BelmeRen.EvrorenLabel()
        Me.lblStatus = New BelmeRen.EvrorenLabel()
        Me.lblGenre = New BelmeRen.EvrorenLabel()
        Me.lblLignes = New BelmeRen.EvrorenLabel()
        Me.lblCies = New BelmeRen.EvrorenLabel()
        Me.lblAgence = New BelmeRen.EvrorenLabel()
        Me.lblNo = New BelmeRen.EvrorenLabel()
        Me.gbMain.SuspendLayout()
        Me.pnlNo.SuspendLayout()
        Me.pnlAgence.SuspendLayout()
        Me.pnlCies.SuspendLayout()
        Me.pnlLigne.SuspendLayout()
        Me.pnlGenre.SuspendLayout()
        Me.pnlMedia.SuspendLayout()
        Me.pnlNoPolice.SuspendLayout()
        Me.pnlEcheance.SuspendLayout()
        Me.pnlPrime.SuspendLayout()
        Me.pnlSolde.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbMain
        '
        Me.gbMain.BackColor = System.Drawing.SystemColors.Control
        Me.gbMain.Controls.Add(Me.pnMain)
        Me.gbMain.Controls.Add(Me.pnlNo)
        Me.gbMain.Controls.Add(Me.ShapeContainer1)
        Me.gbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMain.Location = New System.Drawing.Point(0, 0)
        Me.gbMain.Name = "gbMain"
        Me.gbMain.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.gbMain.Size = New System.Drawing.Size(1030, 128)
        Me.gbMain.TabIndex = 0
        Me.gbMain.TabStop = False
        Me.gbMain.Text = "Police(s)"
        '
        'pnlNo
        '
        Me.pnlNo.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNo.Controls.Add(Me.pnlAgence)
        Me.pnlNo.Controls.Add(Me.lblNo)
        Me.pnlNo.Location = New System.Drawing.Point(24, 12)
        Me.pnlNo.Name = "pnlNo"
        Me.pnlNo.Size = New System.Drawing.Size(978, 18)
        Me.pnlNo.TabIndex = 0
        '
        'pnlAgence
        '
        Me.pnlAgence.BackColor = System.Drawing.SystemColors.Control
        Me.pnlAgence.Controls.Add(Me.pnlCies)
        Me.pnlAgence.Controls.Add(Me.lblAgence)
        Me.pnlAgence.Location = New System.Drawing.Point(41, 0)
        Me.pnlAgence.Name = "pnlAgence"
        Me.pnlAgence.Size = New System.Drawing.Size(1239, 40)
        Me.pnlAgence.TabIndex = 1
        '
        'pnlCies
        '
        Me.pnlCies.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCies.Controls.Add(Me.pnlLigne)
        Me.pnlCies.Controls.Add(Me.lblCies)
        Me.pnlCies.Location = New System.Drawing.Point(53, 0)
        Me.pnlCies.Name = "pnlCies"
        Me.pnlCies.Size = New System.Drawing.Size(1245, 40)
        Me.pnlCies.TabIndex = 1
        '
        'pnlLigne
        '
        Me.pnlLigne.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLigne.Controls.Add(Me.pnlGenre)
        Me.pnlLigne.Controls.Add(Me.lblLignes)
        Me.pnlLigne.Location = New System.Drawing.Point(157, 0)
        Me.pnlLigne.Name = "pnlLigne"
        Me.pnlLigne.Size = New System.Drawing.Size(1149, 40)
        Me.pnlLigne.TabIndex = 1
        '
        'pnlGenre
        '
        Me.pnlGenre.BackColor = System.Drawing.SystemColors.Control
        Me.pnlGenre.Controls.Add(Me.pnlMedia)
        Me.pnlGenre.Controls.Add(Me.lblGenre)
        Me.pnlGenre.Location = New System.Drawing.Point(75, 0)
        Me.pnlGenre.Name = "pnlGenre"
        Me.pnlGenre.Size = New System.Drawing.Size(1231, 40)
        Me.pnlGenre.TabIndex = 1
        '
        'pnlMedia
        '
        Me.pnlMedia.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMedia.Controls.Add(Me.pnlNoPolice)
        Me.pnlMedia.Location = New System.Drawing.Point(72, 0)
        Me.pnlMedia.Name = "pnlMedia"
        Me.pnlMedia.Size = New System.Drawing.Size(1200, 40)
        Me.pnlMedia.TabIndex = 1
        '
        'pnlNoPolice
        '
        Me.pnlNoPolice.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNoPolice.Controls.Add(Me.lblNoPolice)
        Me.pnlNoPolice.Controls.Add(Me.pnlEcheance)
        Me.pnlNoPolice.Location = New System.Drawing.Point(16, 0)
        Me.pnlNoPolice.Name = "pnlNoPolice"
        Me.pnlNoPolice.Size = New System.Drawing.Size(1277, 40)
        Me.pnlNoPolice.TabIndex = 0
        '
        'pnlEcheance
        '
        Me.pnlEcheance.BackColor = System.Drawing.SystemColors.Control
        Me.pnlEcheance.Controls.Add(Me.lblEcheance)
        Me.pnlEcheance.Controls.Add(Me.pnlPrime)
        Me.pnlEcheance.Location = New System.Drawing.Point(122, 0)
        Me.pnlEcheance.Name = "pnlEcheance"
        Me.pnlEcheance.Size = New System.Drawing.Size(1163, 40)
        Me.pnlEcheance.TabIndex = 1
        '
        'pnlPrime
        '
        Me.pnlPrime.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPrime.Controls.Add(Me.lblPrime)
        Me.pnlPrime.Controls.Add(Me.pnlSolde)
        Me.pnlPrime.Location = New System.Drawing.Point(128, 0)
        Me.pnlPrime.Name = "pnlPrime"
        Me.pnlPrime.Size = New System.Drawing.Size(1186, 40)
        Me.pnlPrime.TabIndex = 1
        '
        'pnlSolde
        '
        Me.pnlSolde.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSolde.Controls.Add(Me.lblSolde)
        Me.pnlSolde.Controls.Add(Me.pnlStatus)
        Me.pnlSolde.Location = New System.Drawing.Point(105, 0)
        Me.pnlSolde.Name = "pnlSolde"
        Me.pnlSolde.Size = New System.Drawing.Size(1223, 40)
        Me.pnlSolde.TabIndex = 1
        '
        'pnlStatus
        '
        Me.pnlStatus.BackColor = System.Drawing.SystemColors.Control
        Me.pnlStatus.Controls.Add(Me.lblStatus)
        Me.pnlStatus.Location = New System.Drawing.Point(98, 0)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(1246, 40)
        Me.pnlStatus.TabIndex = 1
        '
        'pnMain
        '
        Me.pnMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnMain.AutoScroll = True
        Me.pnMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnMain.Location = New System.Drawing.Point(3, 36)
        Me.pnMain.Name = "pnMain"
        Me.pnMain.Size = New System.Drawing.Size(1024, 89)
        Me.pnMain.TabIndex = 1
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 33)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(1024, 92)
        Me.ShapeContainer1.TabIndex = 2
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 20
        Me.LineShape1.X2 = 999
        Me.LineShape1.Y1 = -1
        Me.LineShape1.Y2 = -1
        '
        'lblNoPolice
        '
        Me.lblNoPolice.AutoAddMeInTraduction = True
        Me.lblNoPolice.AutoSize = True
        Me.lblNoPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblNoPolice.BackColorString = "255,212,208,200"
        Me.lblNoPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblNoPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNoPolice.ForeColorString = "255,0,0,0,1"
        Me.lblNoPolice.Location = New System.Drawing.Point(3, 4)
        Me.lblNoPolice.Name = "lblNoPolice"
        Me.lblNoPolice.Size = New System.Drawing.Size(66, 13)
        Me.lblNoPolice.TabIndex = 0
        Me.lblNoPolice.Text = "No. Police"
        '
        'lblEcheance
        '
        Me.lblEcheance.AutoAddMeInTraduction = True
        Me.lblEcheance.AutoSize = True
        Me.lblEcheance.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblEcheance.BackColorString = "255,212,208,200"
        Me.lblEcheance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblEcheance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEcheance.ForeColorString = "255,0,0,0,1"
        Me.lblEcheance.Location = New System.Drawing.Point(3, 4)
        Me.lblEcheance.Name = "lblEcheance"
        Me.lblEcheance.Size = New System.Drawing.Size(64, 13)
        Me.lblEcheance.TabIndex = 0
        Me.lblEcheance.Text = "Échéance"
        '
        'lblPrime
        '
        Me.lblPrime.AutoAddMeInTraduction = True
        Me.lblPrime.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblPrime.BackColorString = "255,212,208,200"
        Me.lblPrime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblPrime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPrime.ForeColorString = "255,0,0,0,1"
        Me.lblPrime.Location = New System.Drawing.Point(3, 4)
        Me.lblPrime.Name = "lblPrime"
        Me.lblPrime.Size = New System.Drawing.Size(73, 13)
        Me.lblPrime.TabIndex = 0
        Me.lblPrime.Text = "Prime"
        Me.lblPrime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSolde
        '
        Me.lblSolde.AutoAddMeInTraduction = True
        Me.lblSolde.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblSolde.BackColorString = "255,212,208,200"
        Me.lblSolde.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSolde.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSolde.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSolde.ForeColorString = "255,0,0,0,1"
        Me.lblSolde.Location = New System.Drawing.Point(-1, 4)
        Me.lblSolde.Name = "lblSolde"
        Me.lblSolde.Size = New System.Drawing.Size(73, 13)
        Me.lblSolde.TabIndex = 0
        Me.lblSolde.Text = "Solde"
        Me.lblSolde.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStatus
        '
        Me.lblStatus.AutoAddMeInTraduction = True
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblStatus.BackColorString = "255,212,208,200"
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStatus.ForeColorString = "255,0,0,0,1"
        Me.lblStatus.Location = New System.Drawing.Point(8, 4)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Status"
        '
        'lblGenre
        '
        Me.lblGenre.AutoAddMeInTraduction = True
        Me.lblGenre.AutoSize = True
        Me.lblGenre.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblGenre.BackColorString = "255,212,208,200"
        Me.lblGenre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblGenre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblGenre.ForeColorString = "255,0,0,0,1"
        Me.lblGenre.Location = New System.Drawing.Point(3, 4)
        Me.lblGenre.Name = "lblGenre"
        Me.lblGenre.Size = New System.Drawing.Size(41, 13)
        Me.lblGenre.TabIndex = 0
        Me.lblGenre.Text = "Genre"
        '
        'lblLignes
        '
        Me.lblLignes.AutoAddMeInTraduction = True
        Me.lblLignes.AutoSize = True
        Me.lblLignes.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblLignes.BackColorString = "255,212,208,200"
        Me.lblLignes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblLignes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLignes.ForeColorString = "255,0,0,0,1"
        Me.lblLignes.Location = New System.Drawing.Point(3, 3)
        Me.lblLignes.Name = "lblLignes"
        Me.lblLignes.Size = New System.Drawing.Size(44, 13)
        Me.lblLignes.TabIndex = 0
        Me.lblLignes.Text = "Lignes"
        '
        'lblCies
        '
        Me.lblCies.AutoAddMeInTraduction = True
        Me.lblCies.AutoSize = True
        Me.lblCies.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblCies.BackColorString = "255,212,208,200"
        Me.lblCies.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblCies.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCies.ForeColorString = "255,0,0,0,1"
        Me.lblCies.Location = New System.Drawing.Point(3, 3)
        Me.lblCies.Name = "lblCies"
        Me.lblCies.Size = New System.Drawing.Size(31, 13)
        Me.lblCies.TabIndex = 0
        Me.lblCies.Text = "Cies"
        '
        'lblAgence
        '
        Me.lblAgence.AutoAddMeInTraduction = True
        Me.lblAgence.AutoSize = True
        Me.lblAgence.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblAgence.BackColorString = "255,212,208,200"
        Me.lblAgence.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblAgence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAgence.ForeColorString = "255,0,0,0,1"
        Me.lblAgence.Location = New System.Drawing.Point(3, 3)
        Me.lblAgence.Name = "lblAgence"
        Me.lblAgence.Size = New System.Drawing.Size(50, 13)
        Me.lblAgence.TabIndex = 0
        Me.lblAgence.Text = "Agence"
        '
        'lblNo
        '
        Me.lblNo.AutoAddMeInTraduction = True
        Me.lblNo.AutoSize = True
        Me.lblNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.lblNo.BackColorString = "255,212,208,200"
        Me.lblNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblNo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNo.ForeColorString = "255,0,0,0,1"
        Me.lblNo.Location = New System.Drawing.Point(3, 3)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(23, 13)
        Me.lblNo.TabIndex = 0
        Me.lblNo.Text = "No"
        '
        'ucPolicesInfos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.gbMain)
        Me.DoubleBuffered = True
        Me.Name = "ucPolicesInfos"
        Me.Size = New System.Drawing.Size(1030, 128)
        Me.gbMain.ResumeLayout(False)
        Me.pnlNo.ResumeLayout(False)
        Me.pnlNo.PerformLayout()
        Me.pnlAgence.ResumeLayout(False)
        Me.pnlAgence.PerformLayout()
        Me.pnlCies.ResumeLayout(False)
        Me.pnlCies.PerformLayout()
        Me.pnlLigne.ResumeLayout(False)
        Me.pnlLigne.PerformLayout()
        Me.pnlGenre.ResumeLayout(False)
        Me.pnlGenre.PerformLayout()
        Me.pnlMedia.ResumeLayout(False)
        Me.pnlNoPolice.ResumeLayout(False)
        Me.pnlNoPolice.PerformLayout()
        Me.pnlEcheance.ResumeLayout(False)
        Me.pnlEcheance.PerformLayout()
        Me.pnlPrime.ResumeLayout(False)
        Me.pnlSolde.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlStatus.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblGenre As BelmeRen.EvrorenLabel
    Friend WithEvents gbMain As System.Windows.Forms.GroupBox
    Friend WithEvents lblNo As BelmeRen.EvrorenLabel
    Friend WithEvents lblCies As BelmeRen.EvrorenLabel
    Friend WithEvents lblLignes As BelmeRen.EvrorenLabel
    Friend WithEvents lblNoPolice As BelmeRen.EvrorenLabel
    Friend WithEvents lblEcheance As BelmeRen.EvrorenLabel
    Friend WithEvents lblPrime As BelmeRen.EvrorenLabel
    Friend WithEvents lblSolde As BelmeRen.EvrorenLabel
    Friend WithEvents lblStatus As BelmeRen.EvrorenLabel
    Friend WithEvents pnMain As Panel
    Friend WithEvents pnlNo As Panel
    Friend WithEvents pnlCies As Panel
    Friend WithEvents pnlLigne As Panel
    Friend WithEvents pnlGenre As Panel
    Friend WithEvents pnlMedia As Panel
    Friend WithEvents pnlNoPolice As Panel
    Friend WithEvents pnlEcheance As Panel
    Friend WithEvents pnlPrime As Panel
    Friend WithEvents pnlSolde As Panel
    Friend WithEvents pnlStatus As Panel
    Friend WithEvents pnlAgence As Panel
    Friend WithEvents lblAgence As EvrorenLabel
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
End Class
