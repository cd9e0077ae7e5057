<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPhoneClient
    Inherits BelmeRen.EvrorenForm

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
        Me.lblPoste = New BelmeRen.EvrorenLabel()
        Me.lblMain = New BelmeRen.EvrorenLabel()
        Me.lblType = New BelmeRen.EvrorenLabel()
        Me.pnlPhoneDisplay = New System.Windows.Forms.Panel()
        Me.btClose = New BelmeRen.ucImageButton()
        Me.btnRemove = New BelmeRen.ucImageButton()
        Me.btnAdd = New BelmeRen.ucImageButton()
        Me.lblNumero = New BelmeRen.EvrorenLabel()
        Me.SuspendLayout()
        '
        'lblPoste
        '
        Me.lblPoste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPoste.AutoAddMeInTraduction = True
        Me.lblPoste.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblPoste.BackColorString = "255,240,240,240"
        Me.lblPoste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblPoste.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblPoste.ForeColorString = "255,0,0,0,0"
        Me.lblPoste.Location = New System.Drawing.Point(396, 15)
        Me.lblPoste.Name = "lblPoste"
        Me.lblPoste.Size = New System.Drawing.Size(119, 15)
        Me.lblPoste.TabIndex = 20
        Me.lblPoste.Text = "Poste"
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
        Me.lblMain.Location = New System.Drawing.Point(518, 15)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(47, 15)
        Me.lblMain.TabIndex = 18
        Me.lblMain.Text = "Main"
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblType
        '
        Me.lblType.AutoAddMeInTraduction = True
        Me.lblType.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblType.BackColorString = "255,240,240,240"
        Me.lblType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblType.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblType.ForeColorString = "255,0,0,0,0"
        Me.lblType.Location = New System.Drawing.Point(42, 15)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(101, 15)
        Me.lblType.TabIndex = 16
        Me.lblType.Text = "Type"
        '
        'pnlPhoneDisplay
        '
        Me.pnlPhoneDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPhoneDisplay.AutoScroll = True
        Me.pnlPhoneDisplay.Location = New System.Drawing.Point(42, 31)
        Me.pnlPhoneDisplay.Name = "pnlPhoneDisplay"
        Me.pnlPhoneDisplay.Size = New System.Drawing.Size(609, 40)
        Me.pnlPhoneDisplay.TabIndex = 14
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btClose.Image = Global.BelmeRen.My.Resources.Resources.Close
        Me.btClose.Location = New System.Drawing.Point(624, 9)
        Me.btClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btClose.Name = "btClose"
        Me.btClose.ScanMyChildrenForSetEvent = False
        Me.btClose.ScanMyChildrenForTraduction = False
        Me.btClose.Size = New System.Drawing.Size(30, 17)
        Me.btClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btClose.TabIndex = 15
        Me.btClose.TourPadding = 2
        '
        'btnRemove
        '
        Me.btnRemove.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRemove.Image = Global.BelmeRen.My.Resources.Resources.Minus
        Me.btnRemove.Location = New System.Drawing.Point(9, 28)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.ScanMyChildrenForSetEvent = False
        Me.btnRemove.ScanMyChildrenForTraduction = False
        Me.btnRemove.Size = New System.Drawing.Size(30, 17)
        Me.btnRemove.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnRemove.TabIndex = 13
        Me.btnRemove.TabStop = False
        Me.btnRemove.TourPadding = 2
        Me.btnRemove.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Image = Global.BelmeRen.My.Resources.Resources.G_Add
        Me.btnAdd.Location = New System.Drawing.Point(9, 9)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.ScanMyChildrenForSetEvent = False
        Me.btnAdd.ScanMyChildrenForTraduction = False
        Me.btnAdd.Size = New System.Drawing.Size(30, 17)
        Me.btnAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnAdd.TabIndex = 12
        Me.btnAdd.TourPadding = 2
        Me.btnAdd.Visible = False
        '
        'lblNumero
        '
        Me.lblNumero.AutoAddMeInTraduction = True
        Me.lblNumero.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblNumero.BackColorString = "255,240,240,240"
        Me.lblNumero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblNumero.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNumero.ForeColorString = "255,0,0,0,0"
        Me.lblNumero.Location = New System.Drawing.Point(152, 15)
        Me.lblNumero.Name = "lblNumero"
        Me.lblNumero.Size = New System.Drawing.Size(101, 15)
        Me.lblNumero.TabIndex = 21
        Me.lblNumero.Text = "Numéro"
        '
        'frmPhoneClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(663, 80)
        Me.Controls.Add(Me.lblNumero)
        Me.Controls.Add(Me.lblPoste)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.pnlPhoneDisplay)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmPhoneClient"
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.pnlPhoneDisplay, 0)
        Me.Controls.SetChildIndex(Me.lblType, 0)
        Me.Controls.SetChildIndex(Me.lblMain, 0)
        Me.Controls.SetChildIndex(Me.lblPoste, 0)
        Me.Controls.SetChildIndex(Me.lblNumero, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPoste As BelmeRen.EvrorenLabel
    Friend WithEvents lblMain As BelmeRen.EvrorenLabel
    Friend WithEvents lblType As BelmeRen.EvrorenLabel
    Friend WithEvents pnlPhoneDisplay As System.Windows.Forms.Panel
    Friend WithEvents btClose As BelmeRen.ucImageButton
    Friend WithEvents btnRemove As BelmeRen.ucImageButton
    Friend WithEvents btnAdd As BelmeRen.ucImageButton
    Friend WithEvents lblNumero As BelmeRen.EvrorenLabel

End Class
