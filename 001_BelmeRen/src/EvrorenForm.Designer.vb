Partial Public Class EvrorenForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.IsDisposed AndAlso m_remouveFormClosing Then
            Try
                RemoveHandler mEvroren.g_OpenForms(Me.Name).FormClosing, AddressOf mEvroren.frm_FormClosing
            Catch ex As KeyNotFoundException
            End Try
        End If

        If mEvroren.g_ShowMessages.Contains(New KeyValuePair(Of EvrorenForm, mEvroren.g_ShowMessage)(Me, AddressOf ShowMessage)) Then
            mEvroren.g_ShowMessages(Me) = Nothing
            mEvroren.g_ShowMessages.Remove(Me)
        End If

        MyBase.Dispose(disposing)
        DisposeInterne()
    End Sub

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EvrorenForm))
        Me.ssBottomData = New BelmeRen.EvrorenStatusStrip
        Me.tssZoom = New BelmeRen.EvrorenToolStripDropDownButton
        Me.ToolStripMenuItem4 = New BelmeRen.EvrorenToolStripMenuItem
        Me.ToolStripMenuItem3 = New BelmeRen.EvrorenToolStripMenuItem
        Me.ToolStripMenuItem2 = New BelmeRen.EvrorenToolStripMenuItem
        Me.tssWindowsOption = New System.Windows.Forms.ToolStripSplitButton
        Me.TraductionToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem
        Me.CouleurToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem
        Me.AtachtToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem
        Me.DetachToolStripMenuItem = New BelmeRen.EvrorenToolStripMenuItem
        Me.BackGroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsdbLangues = New BelmeRen.EvrorenToolStripComboBox
        Me.tssRecherche = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssSaveFormPreference = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssAide = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssLog = New BelmeRen.EvrorenToolStripDropDownButton
        Me.tsslMessage = New BelmeRen.EvrorenToolStripLabel
        Me.ssBottomData.SuspendLayout()
        Me.SuspendLayout()
        '
        'ssBottomData
        '
        Me.ssBottomData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssZoom, Me.tssWindowsOption, Me.tsdbLangues, Me.tssRecherche, Me.tssSaveFormPreference, Me.tssAide, Me.tssLog, Me.tsslMessage})
        Me.ssBottomData.Location = New System.Drawing.Point(0, 221)
        Me.ssBottomData.Name = "ssBottomData"
        Me.ssBottomData.Padding = New System.Windows.Forms.Padding(1, 0, 9, 0)
        Me.ssBottomData.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ssBottomData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ssBottomData.Size = New System.Drawing.Size(513, 23)
        Me.ssBottomData.TabIndex = 0
        '
        'tssZoom
        '
        Me.tssZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tssZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem3, Me.ToolStripMenuItem2})
        Me.tssZoom.Image = CType(resources.GetObject("tssZoom.Image"), System.Drawing.Image)
        Me.tssZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tssZoom.Name = "tssZoom"
        Me.tssZoom.Size = New System.Drawing.Size(29, 21)
        Me.tssZoom.Text = "ToolStripDropDownButton2"
        Me.tssZoom.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripMenuItem4.Text = "128%"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripMenuItem3.Text = "115%"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(102, 22)
        Me.ToolStripMenuItem2.Text = "100%"
        '
        'tssWindowsOption
        '
        Me.tssWindowsOption.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tssWindowsOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TraductionToolStripMenuItem, Me.CouleurToolStripMenuItem, Me.AtachtToolStripMenuItem, Me.DetachToolStripMenuItem, Me.BackGroundToolStripMenuItem})
        Me.tssWindowsOption.Image = CType(resources.GetObject("tssWindowsOption.Image"), System.Drawing.Image)
        Me.tssWindowsOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tssWindowsOption.Name = "tssWindowsOption"
        Me.tssWindowsOption.Size = New System.Drawing.Size(32, 21)
        Me.tssWindowsOption.Text = "ToolStripSplitButton1"
        Me.tssWindowsOption.Visible = False
        '
        'TraductionToolStripMenuItem
        '
        Me.TraductionToolStripMenuItem.Name = "TraductionToolStripMenuItem"
        Me.TraductionToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.TraductionToolStripMenuItem.Text = "Traduction"
        Me.TraductionToolStripMenuItem.Visible = False
        '
        'CouleurToolStripMenuItem
        '
        Me.CouleurToolStripMenuItem.Name = "CouleurToolStripMenuItem"
        Me.CouleurToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CouleurToolStripMenuItem.Text = "Couleur"
        Me.CouleurToolStripMenuItem.Visible = False
        '
        'AtachtToolStripMenuItem
        '
        Me.AtachtToolStripMenuItem.Name = "AtachtToolStripMenuItem"
        Me.AtachtToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.AtachtToolStripMenuItem.Text = "Attacher"
        '
        'DetachToolStripMenuItem
        '
        Me.DetachToolStripMenuItem.Name = "DetachToolStripMenuItem"
        Me.DetachToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.DetachToolStripMenuItem.Text = "Détacher"
        '
        'BackGroundToolStripMenuItem
        '
        Me.BackGroundToolStripMenuItem.Name = "BackGroundToolStripMenuItem"
        Me.BackGroundToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.BackGroundToolStripMenuItem.Text = "BackGround"
        Me.BackGroundToolStripMenuItem.Visible = False
        '
        'tsdbLangues
        '
        Me.tsdbLangues.Name = "tsdbLangues"
        Me.tsdbLangues.Size = New System.Drawing.Size(75, 23)
        Me.tsdbLangues.Text = "ToolStripDropDownButton1"
        '
        'tssRecherche
        '
        Me.tssRecherche.Image = CType(resources.GetObject("tssRecherche.Image"), System.Drawing.Image)
        Me.tssRecherche.Name = "tssRecherche"
        Me.tssRecherche.Size = New System.Drawing.Size(26, 18)
        Me.tssRecherche.Text = " "
        Me.tssRecherche.Visible = False
        '
        'tssSaveFormPreference
        '
        Me.tssSaveFormPreference.Image = My.Resources.Resources.SquareCorner
        Me.tssSaveFormPreference.Name = "tssSaveFormPreference"
        Me.tssSaveFormPreference.Size = New System.Drawing.Size(16, 18)
        '
        'tssAide
        '
        Me.tssAide.Image = My.Resources.Resources.Aide16
        Me.tssAide.Name = "tssAide"
        Me.tssAide.Size = New System.Drawing.Size(16, 18)
        '
        'tssLog
        '
        Me.tssLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.tssLog.Name = "tssLog"
        Me.tssLog.Size = New System.Drawing.Size(112, 21)
        Me.tssLog.Text = "Créer une archive"
        Me.tssLog.Visible = False
        '
        'tsslMessage
        '
        Me.tsslMessage.Font = New System.Drawing.Font("Segoe UI", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslMessage.ForeColor = System.Drawing.Color.Red
        Me.tsslMessage.Name = "tsslMessage"
        Me.tsslMessage.Size = New System.Drawing.Size(164, 18)
        Me.tsslMessage.Spring = True
        Me.tsslMessage.Text = "Message"
        '
        'EvrorenForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(513, 244)
        Me.Controls.Add(Me.ssBottomData)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "EvrorenForm"
        Me.ssBottomData.ResumeLayout(False)
        Me.ssBottomData.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents ssBottomData As EvrorenStatusStrip
    Public WithEvents tssZoom As EvrorenToolStripDropDownButton
    Public WithEvents ToolStripMenuItem4 As EvrorenToolStripMenuItem
    Public WithEvents ToolStripMenuItem3 As EvrorenToolStripMenuItem
    Public WithEvents tsdbLangues As EvrorenToolStripComboBox
    Public WithEvents ToolStripMenuItem2 As EvrorenToolStripMenuItem
    Public WithEvents tsslMessage As EvrorenToolStripLabel
    Public WithEvents tssWindowsOption As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents TraductionToolStripMenuItem As EvrorenToolStripMenuItem
    Friend WithEvents ColorDialog1 As frmColorPicker
    Friend WithEvents CouleurToolStripMenuItem As EvrorenToolStripMenuItem
    Friend WithEvents AtachtToolStripMenuItem As EvrorenToolStripMenuItem
    Friend WithEvents DetachToolStripMenuItem As EvrorenToolStripMenuItem
    Friend WithEvents BackGroundToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents tssAide As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tssRecherche As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tssLog As EvrorenToolStripDropDownButton
    Public WithEvents tssSaveFormPreference As System.Windows.Forms.ToolStripStatusLabel
End Class
