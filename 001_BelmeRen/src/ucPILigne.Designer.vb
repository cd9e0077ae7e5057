<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPILigne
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
        Me.picLignes = New System.Windows.Forms.PictureBox()
        Me.ttLignePolice = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblImages = New BelmeRen.EvrorenLabel()
        Me.lblTerme = New BelmeRen.EvrorenLabel()
        Me.dlklblFinance = New BelmeRen.EvrorenLabel()
        Me.lblNoPolice = New BelmeRen.EvrorenLabel()
        Me.txtNoPolice = New BelmeRen.EvrorenTextbox()
        Me.lblTache = New BelmeRen.EvrorenLabel()
        Me.lblStatus = New BelmeRen.EvrorenLabel()
        Me.lblSolde = New BelmeRen.EvrorenLabel()
        Me.lblPrime = New BelmeRen.EvrorenLabel()
        Me.lblEcheance = New BelmeRen.EvrorenLabel()
        Me.lblGenre = New BelmeRen.EvrorenLabel()
        Me.lblLignes = New BelmeRen.EvrorenLabel()
        Me.lblCies = New BelmeRen.EvrorenLabel()
        Me.lblAgence = New BelmeRen.EvrorenLabel()
        Me.lblNo = New BelmeRen.EvrorenLabel()
        CType(Me.picLignes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picLignes
        '
        Me.picLignes.BackColor = System.Drawing.Color.Transparent
        Me.picLignes.Location = New System.Drawing.Point(249, 3)
        Me.picLignes.Margin = New System.Windows.Forms.Padding(0)
        Me.picLignes.Name = "picLignes"
        Me.picLignes.Size = New System.Drawing.Size(16, 16)
        Me.picLignes.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLignes.TabIndex = 20
        Me.picLignes.TabStop = False
        '
        'lblImages
        '
        Me.lblImages.AutoAddMeInTraduction = True
        Me.lblImages.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblImages.BackColorString = "0,255,255,255"
        Me.lblImages.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblImages.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblImages.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblImages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblImages.ForeColorString = "255,0,0,0,0"
        Me.lblImages.Location = New System.Drawing.Point(421, 6)
        Me.lblImages.Margin = New System.Windows.Forms.Padding(0)
        Me.lblImages.Name = "lblImages"
        Me.lblImages.Size = New System.Drawing.Size(13, 13)
        Me.lblImages.TabIndex = 22
        Me.lblImages.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTerme
        '
        Me.lblTerme.AutoAddMeInTraduction = False
        Me.lblTerme.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTerme.BackColorString = "0,255,255,255"
        Me.lblTerme.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.lblTerme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTerme.ForeColorString = "255,0,0,0,0"
        Me.lblTerme.Location = New System.Drawing.Point(640, 1)
        Me.lblTerme.Name = "lblTerme"
        Me.lblTerme.Size = New System.Drawing.Size(25, 16)
        Me.lblTerme.TabIndex = 23
        Me.lblTerme.Text = "12"
        Me.lblTerme.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dlklblFinance
        '
        Me.dlklblFinance.AutoAddMeInTraduction = False
        Me.dlklblFinance.AutoSize = True
        Me.dlklblFinance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.dlklblFinance.BackColorString = "0,255,255,255"
        Me.dlklblFinance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.dlklblFinance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.dlklblFinance.ForeColorString = "255,0,100,0,0"
        Me.dlklblFinance.Location = New System.Drawing.Point(662, 5)
        Me.dlklblFinance.Name = "dlklblFinance"
        Me.dlklblFinance.Size = New System.Drawing.Size(0, 16)
        Me.dlklblFinance.TabIndex = 22
        Me.dlklblFinance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.dlklblFinance.Visible = False
        '
        'lblNoPolice
        '
        Me.lblNoPolice.AutoAddMeInTraduction = True
        Me.lblNoPolice.AutoSize = True
        Me.lblNoPolice.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblNoPolice.BackColorString = "0,255,255,255"
        Me.lblNoPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblNoPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNoPolice.ForeColorString = "255,0,0,0,0"
        Me.lblNoPolice.Location = New System.Drawing.Point(437, 6)
        Me.lblNoPolice.Name = "lblNoPolice"
        Me.lblNoPolice.Size = New System.Drawing.Size(70, 16)
        Me.lblNoPolice.TabIndex = 6
        Me.lblNoPolice.Text = "No. Police"
        '
        'txtNoPolice
        '
        Me.txtNoPolice.BackColor = System.Drawing.SystemColors.Window
        Me.txtNoPolice.BackColorString = "255,255,255,255"
        Me.txtNoPolice.CapitalizeFistLetter = False
        Me.txtNoPolice.ChangeBackColorOnFocus = True
        Me.txtNoPolice.dataColumnName = Nothing
        Me.txtNoPolice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoPolice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoPolice.ForeColorString = "255,0,0,0,0"
        Me.txtNoPolice.Location = New System.Drawing.Point(435, 1)
        Me.txtNoPolice.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtNoPolice.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtNoPolice.Name = "txtNoPolice"
        Me.txtNoPolice.SelectAllOnFocus = True
        Me.txtNoPolice.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtNoPolice.Size = New System.Drawing.Size(68, 20)
        Me.txtNoPolice.TabIndex = 21
        Me.txtNoPolice.TabOnEnter = True
        Me.txtNoPolice.Visible = False
        '
        'lblTache
        '
        Me.lblTache.AutoAddMeInTraduction = True
        Me.lblTache.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTache.BackColorString = "0,255,255,255"
        Me.lblTache.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTache.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTache.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTache.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTache.ForeColorString = "255,0,0,0,0"
        Me.lblTache.Location = New System.Drawing.Point(5, 5)
        Me.lblTache.Name = "lblTache"
        Me.lblTache.Size = New System.Drawing.Size(13, 13)
        Me.lblTache.TabIndex = 23
        '
        'lblStatus
        '
        Me.lblStatus.AutoAddMeInTraduction = True
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblStatus.BackColorString = "0,255,255,255"
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblStatus.ForeColorString = "255,0,0,0,0"
        Me.lblStatus.Location = New System.Drawing.Point(890, 6)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(45, 16)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSolde
        '
        Me.lblSolde.AutoAddMeInTraduction = True
        Me.lblSolde.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSolde.BackColorString = "0,255,255,255"
        Me.lblSolde.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblSolde.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSolde.ForeColorString = "255,0,0,0,0"
        Me.lblSolde.Location = New System.Drawing.Point(787, 6)
        Me.lblSolde.Name = "lblSolde"
        Me.lblSolde.Size = New System.Drawing.Size(97, 16)
        Me.lblSolde.TabIndex = 2
        Me.lblSolde.Text = "Solde"
        Me.lblSolde.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPrime
        '
        Me.lblPrime.AutoAddMeInTraduction = True
        Me.lblPrime.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblPrime.BackColorString = "0,255,255,255"
        Me.lblPrime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblPrime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPrime.ForeColorString = "255,0,0,0,0"
        Me.lblPrime.Location = New System.Drawing.Point(689, 6)
        Me.lblPrime.Name = "lblPrime"
        Me.lblPrime.Size = New System.Drawing.Size(97, 16)
        Me.lblPrime.TabIndex = 8
        Me.lblPrime.Text = "Prime"
        Me.lblPrime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEcheance
        '
        Me.lblEcheance.AutoAddMeInTraduction = True
        Me.lblEcheance.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblEcheance.BackColorString = "0,255,255,255"
        Me.lblEcheance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblEcheance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEcheance.ForeColorString = "255,0,0,0,0"
        Me.lblEcheance.Location = New System.Drawing.Point(539, 6)
        Me.lblEcheance.Name = "lblEcheance"
        Me.lblEcheance.Size = New System.Drawing.Size(117, 16)
        Me.lblEcheance.TabIndex = 7
        Me.lblEcheance.Text = "Échéance"
        Me.lblEcheance.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblGenre
        '
        Me.lblGenre.AutoAddMeInTraduction = True
        Me.lblGenre.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblGenre.BackColorString = "0,255,255,255"
        Me.lblGenre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGenre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblGenre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblGenre.ForeColorString = "255,0,0,0,0"
        Me.lblGenre.Location = New System.Drawing.Point(350, 6)
        Me.lblGenre.Name = "lblGenre"
        Me.lblGenre.Size = New System.Drawing.Size(67, 16)
        Me.lblGenre.TabIndex = 4
        Me.lblGenre.Text = "Genre"
        Me.lblGenre.UseMnemonic = False
        '
        'lblLignes
        '
        Me.lblLignes.AutoAddMeInTraduction = True
        Me.lblLignes.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblLignes.BackColorString = "0,255,255,255"
        Me.lblLignes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLignes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblLignes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLignes.ForeColorString = "255,0,0,0,0"
        Me.lblLignes.Location = New System.Drawing.Point(267, 6)
        Me.lblLignes.Name = "lblLignes"
        Me.lblLignes.Size = New System.Drawing.Size(77, 16)
        Me.lblLignes.TabIndex = 3
        Me.lblLignes.Text = "Lignes"
        '
        'lblCies
        '
        Me.lblCies.AutoAddMeInTraduction = True
        Me.lblCies.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblCies.BackColorString = "0,255,255,255"
        Me.lblCies.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblCies.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblCies.ForeColorString = "255,0,0,0,0"
        Me.lblCies.Location = New System.Drawing.Point(118, 6)
        Me.lblCies.Name = "lblCies"
        Me.lblCies.Size = New System.Drawing.Size(128, 16)
        Me.lblCies.TabIndex = 2
        Me.lblCies.Text = "Cies"
        '
        'lblAgence
        '
        Me.lblAgence.AutoAddMeInTraduction = True
        Me.lblAgence.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblAgence.BackColorString = "0,255,255,255"
        Me.lblAgence.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblAgence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAgence.ForeColorString = "255,0,0,0,0"
        Me.lblAgence.Location = New System.Drawing.Point(57, 6)
        Me.lblAgence.Name = "lblAgence"
        Me.lblAgence.Size = New System.Drawing.Size(55, 16)
        Me.lblAgence.TabIndex = 2
        Me.lblAgence.Text = "Agence"
        '
        'lblNo
        '
        Me.lblNo.AutoAddMeInTraduction = True
        Me.lblNo.AutoSize = True
        Me.lblNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblNo.BackColorString = "0,255,255,255"
        Me.lblNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblNo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNo.ForeColorString = "255,0,0,0,0"
        Me.lblNo.Location = New System.Drawing.Point(24, 6)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(26, 16)
        Me.lblNo.TabIndex = 1
        Me.lblNo.Text = "No"
        '
        'ucPILigne
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.Controls.Add(Me.picLignes)
        Me.Controls.Add(Me.lblImages)
        Me.Controls.Add(Me.lblTerme)
        Me.Controls.Add(Me.dlklblFinance)
        Me.Controls.Add(Me.lblNoPolice)
        Me.Controls.Add(Me.txtNoPolice)
        Me.Controls.Add(Me.lblTache)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblSolde)
        Me.Controls.Add(Me.lblPrime)
        Me.Controls.Add(Me.lblEcheance)
        Me.Controls.Add(Me.lblGenre)
        Me.Controls.Add(Me.lblLignes)
        Me.Controls.Add(Me.lblAgence)
        Me.Controls.Add(Me.lblNo)
        Me.Controls.Add(Me.lblCies)
        Me.Name = "ucPILigne"
        Me.Size = New System.Drawing.Size(938, 24)
        CType(Me.picLignes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents lblNo As EvrorenLabel
    Public WithEvents lblAgence As EvrorenLabel
    Public WithEvents lblCies As EvrorenLabel
    Public WithEvents lblLignes As EvrorenLabel
    Public WithEvents lblGenre As EvrorenLabel
    Public WithEvents lblNoPolice As EvrorenLabel
    Public WithEvents lblEcheance As EvrorenLabel
    Public WithEvents lblPrime As EvrorenLabel
    Public WithEvents lblSolde As EvrorenLabel
    Public WithEvents lblStatus As EvrorenLabel
    Public WithEvents lblImages As EvrorenLabel
    Public WithEvents lblTache As EvrorenLabel
    Friend WithEvents picLignes As System.Windows.Forms.PictureBox
    Friend WithEvents txtNoPolice As BelmeRen.EvrorenTextbox
    Friend WithEvents ttLignePolice As System.Windows.Forms.ToolTip
    Friend WithEvents dlklblFinance As EvrorenLabel
    Public WithEvents lblTerme As EvrorenLabel

End Class
