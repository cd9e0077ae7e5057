<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmails
    Inherits BelmeRen.EvrorenForm

    'Form overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvEmails = New BelmeRen.EvrorenDataGridView()
        Me.btnAdd = New BelmeRen.ucImageButton()
        Me.btnRemove = New BelmeRen.ucImageButton()
        Me.btClose = New BelmeRen.ucImageButton()
        Me.btnUp = New BelmeRen.ucImageButton()
        Me.btnDown = New BelmeRen.ucImageButton()
        CType(Me.dgvEmails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEmails
        '
        Me.dgvEmails.AllowUserToAddRows = False
        Me.dgvEmails.AllowUserToDeleteRows = False
        Me.dgvEmails.AllowUserToResizeColumns = False
        Me.dgvEmails.AllowUserToResizeRows = False
        Me.dgvEmails.AllowUserToSortColumns = False
        Me.dgvEmails.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.dgvEmails.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(212, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEmails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvEmails.EnableHeadersVisualStyles = False
        Me.dgvEmails.HeaderPadding = 20
        Me.dgvEmails.HeaderTextDegrees = 0
        Me.dgvEmails.HideOtherLanguageColumns = False
        Me.dgvEmails.Location = New System.Drawing.Point(42, 21)
        Me.dgvEmails.Name = "dgvEmails"
        Me.dgvEmails.RowHeadersVisible = False
        Me.dgvEmails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvEmails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvEmails.Size = New System.Drawing.Size(344, 57)
        Me.dgvEmails.TabIndex = 1
        Me.dgvEmails.TabOnEnter = True
        '
        'btnAdd
        '
        Me.btnAdd.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.Image = Global.BelmeRen.My.Resources.Resources.G_Add
        Me.btnAdd.Location = New System.Drawing.Point(6, 2)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(30, 17)
        Me.btnAdd.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.TabStop = False
        Me.btnAdd.TourPadding = 2
        '
        'btnRemove
        '
        Me.btnRemove.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRemove.Image = Global.BelmeRen.My.Resources.Resources.Minus
        Me.btnRemove.Location = New System.Drawing.Point(6, 21)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(30, 17)
        Me.btnRemove.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.TabStop = False
        Me.btnRemove.TourPadding = 2
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btClose.Image = Global.BelmeRen.My.Resources.Resources.Close
        Me.btClose.Location = New System.Drawing.Point(432, 2)
        Me.btClose.Margin = New System.Windows.Forms.Padding(0)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(30, 17)
        Me.btClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btClose.TabIndex = 3
        Me.btClose.TourPadding = 2
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUp.Image = Global.BelmeRen.My.Resources.Resources.Up
        Me.btnUp.Location = New System.Drawing.Point(399, 2)
        Me.btnUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(30, 17)
        Me.btnUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnUp.TabIndex = 4
        Me.btnUp.TourPadding = 2
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.Backcolor_Selected = System.Drawing.Color.Blue
        Me.btnDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDown.Image = Global.BelmeRen.My.Resources.Resources.Down
        Me.btnDown.Location = New System.Drawing.Point(399, 21)
        Me.btnDown.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(30, 17)
        Me.btnDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.btnDown.TabIndex = 5
        Me.btnDown.TourPadding = 2
        '
        'frmEmails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(470, 85)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.dgvEmails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(392, 85)
        Me.Name = "frmEmails"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ssBotomVisible = False
        Me.Controls.SetChildIndex(Me.dgvEmails, 0)
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.btnUp, 0)
        Me.Controls.SetChildIndex(Me.btnDown, 0)
        CType(Me.dgvEmails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvEmails As EvrorenDataGridView
    Friend WithEvents btnAdd As ucImageButton
    Friend WithEvents btnRemove As ucImageButton
    Friend WithEvents btClose As ucImageButton
    Friend WithEvents btnUp As ucImageButton
    Friend WithEvents btnDown As ucImageButton
End Class
