<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEMail
    Inherits EvrorenForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)

        End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnRemove = New BelmeRen.ucImageButton()
        Me.btnAdd = New BelmeRen.ucImageButton()
        Me.btClose = New BelmeRen.ucImageButton()
        Me.pnlEmailDisplay = New System.Windows.Forms.Panel()
        Me.lblType = New BelmeRen.EvrorenLabel()
        Me.lblEMail = New BelmeRen.EvrorenLabel()
        Me.lblMain = New BelmeRen.EvrorenLabel()
        Me.lblC28 = New BelmeRen.EvrorenLabel()
        Me.lblInfoAdd = New BelmeRen.EvrorenLabel()
        Me.SuspendLayout()
        '
        'btnRemove
        '
        Me.btnRemove.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRemove.Image = My.Resources.Resources.Minus
        Me.btnRemove.Location = New System.Drawing.Point(7, 25)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(30, 17)
        Me.btnRemove.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnRemove.TabIndex = 1
        Me.btnRemove.TabStop = False
        Me.btnRemove.TourPadding = 2
        '
        'btnAdd
        '
        Me.btnAdd.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Image = My.Resources.Resources.G_Add
        Me.btnAdd.Location = New System.Drawing.Point(7, 6)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(30, 17)
        Me.btnAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.TourPadding = 2
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btClose.Image = My.Resources.Resources.Close
        Me.btClose.Location = New System.Drawing.Point(545, 1)
        Me.btClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(30, 17)
        Me.btClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btClose.TabIndex = 3
        Me.btClose.TourPadding = 2
        '
        'pnlEmailDisplay
        '
        Me.pnlEmailDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEmailDisplay.AutoScroll = True
        Me.pnlEmailDisplay.Location = New System.Drawing.Point(40, 38)
        Me.pnlEmailDisplay.Name = "pnlEmailDisplay"
        Me.pnlEmailDisplay.Size = New System.Drawing.Size(525, 30)
        Me.pnlEmailDisplay.TabIndex = 2
        '
        'lblType
        '
        Me.lblType.AutoAddMeInTraduction = True
        Me.lblType.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblType.BackColorString = "255,240,240,240"
        Me.lblType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblType.ForeColorString = "255,0,0,0,0"
        Me.lblType.Location = New System.Drawing.Point(40, 20)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(101, 15)
        Me.lblType.TabIndex = 7
        Me.lblType.Text = "Type"
        '
        'lblEMail
        '
        Me.lblEMail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEMail.AutoAddMeInTraduction = True
        Me.lblEMail.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblEMail.BackColorString = "255,240,240,240"
        Me.lblEMail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblEMail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblEMail.ForeColorString = "255,0,0,0,0"
        Me.lblEMail.Location = New System.Drawing.Point(147, 20)
        Me.lblEMail.Name = "lblEMail"
        Me.lblEMail.Size = New System.Drawing.Size(204, 15)
        Me.lblEMail.TabIndex = 8
        Me.lblEMail.Text = "eMail"
        '
        'lblMain
        '
        Me.lblMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMain.AutoAddMeInTraduction = True
        Me.lblMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblMain.BackColorString = "255,240,240,240"
        Me.lblMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblMain.ForeColorString = "255,0,0,0,0"
        Me.lblMain.Location = New System.Drawing.Point(482, 20)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(47, 15)
        Me.lblMain.TabIndex = 9
        Me.lblMain.Text = "Main"
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblC28
        '
        Me.lblC28.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblC28.AutoAddMeInTraduction = True
        Me.lblC28.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblC28.BackColorString = "255,240,240,240"
        Me.lblC28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblC28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblC28.ForeColorString = "255,0,0,0,0"
        Me.lblC28.Location = New System.Drawing.Point(529, 20)
        Me.lblC28.Name = "lblC28"
        Me.lblC28.Size = New System.Drawing.Size(27, 15)
        Me.lblC28.TabIndex = 10
        Me.lblC28.Text = "C28"
        '
        'lblInfoAdd
        '
        Me.lblInfoAdd.AutoAddMeInTraduction = True
        Me.lblInfoAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblInfoAdd.BackColorString = "255,240,240,240"
        Me.lblInfoAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblInfoAdd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblInfoAdd.ForeColorString = "255,0,0,0,0"
        Me.lblInfoAdd.Location = New System.Drawing.Point(353, 20)
        Me.lblInfoAdd.Name = "lblInfoAdd"
        Me.lblInfoAdd.Size = New System.Drawing.Size(119, 15)
        Me.lblInfoAdd.TabIndex = 11
        Me.lblInfoAdd.Text = "Type"
        '
        'frmEMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(577, 80)
        Me.Controls.Add(Me.lblInfoAdd)
        Me.Controls.Add(Me.lblC28)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.lblEMail)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.pnlEmailDisplay)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(577, 80)
        Me.Name = "frmEMail"
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.pnlEmailDisplay, 0)
        Me.Controls.SetChildIndex(Me.lblType, 0)
        Me.Controls.SetChildIndex(Me.lblEMail, 0)
        Me.Controls.SetChildIndex(Me.lblMain, 0)
        Me.Controls.SetChildIndex(Me.lblC28, 0)
        Me.Controls.SetChildIndex(Me.lblInfoAdd, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRemove As BelmeRen.ucImageButton
    Friend WithEvents btnAdd As BelmeRen.ucImageButton
    Friend WithEvents btClose As BelmeRen.ucImageButton
    Friend WithEvents pnlEmailDisplay As System.Windows.Forms.Panel
    Friend WithEvents lblType As BelmeRen.EvrorenLabel
    Friend WithEvents lblEMail As BelmeRen.EvrorenLabel
    Friend WithEvents lblMain As BelmeRen.EvrorenLabel
    Friend WithEvents lblC28 As BelmeRen.EvrorenLabel
    Friend WithEvents lblInfoAdd As BelmeRen.EvrorenLabel
End Class
