<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraduction
    Inherits EvrorenForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.EvrorenButton1 = New BelmeRen.EvrorenButton()
        Me.EvrorenButton2 = New BelmeRen.EvrorenButton()
        Me.EvrorenButton3 = New BelmeRen.EvrorenButton()
        Me.dgvData = New BelmeRen.EvrorenDataGridView()
        Me.dgvColumDisplay = New BelmeRen.EvrorenDataGridView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cbFiltre = New BelmeRen.EvrorenCombobox()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvColumDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'EvrorenButton1
        '
        Me.EvrorenButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EvrorenButton1.Location = New System.Drawing.Point(739, 465)
        Me.EvrorenButton1.MyDefaultColors = System.Drawing.Color.Empty
        Me.EvrorenButton1.Name = "EvrorenButton1"
        Me.EvrorenButton1.RelativeControlName = ""
        Me.EvrorenButton1.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton1.TabIndex = 3
        Me.EvrorenButton1.Text = "Annuler"
        Me.EvrorenButton1.UseVisualStyleBackColor = True
        '
        'EvrorenButton2
        '
        Me.EvrorenButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EvrorenButton2.Location = New System.Drawing.Point(658, 465)
        Me.EvrorenButton2.MyDefaultColors = System.Drawing.Color.Empty
        Me.EvrorenButton2.Name = "EvrorenButton2"
        Me.EvrorenButton2.RelativeControlName = ""
        Me.EvrorenButton2.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton2.TabIndex = 2
        Me.EvrorenButton2.Text = "Enregistrer"
        Me.EvrorenButton2.UseVisualStyleBackColor = True
        '
        'EvrorenButton3
        '
        Me.EvrorenButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EvrorenButton3.Location = New System.Drawing.Point(577, 465)
        Me.EvrorenButton3.MyDefaultColors = System.Drawing.Color.Empty
        Me.EvrorenButton3.Name = "EvrorenButton3"
        Me.EvrorenButton3.RelativeControlName = ""
        Me.EvrorenButton3.Size = New System.Drawing.Size(75, 23)
        Me.EvrorenButton3.TabIndex = 1
        Me.EvrorenButton3.Text = "Ping"
        Me.EvrorenButton3.UseVisualStyleBackColor = True
        '
        'dgvData
        '
        Me.dgvData.AllowUserToSortColumns = False
        Me.dgvData.BackgroundColor = System.Drawing.SystemColors.AppWorkspace
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.AppWorkspace
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvData.EnableHeadersVisualStyles = False
        Me.dgvData.HeaderPadding = 20
        Me.dgvData.HeaderTextDegrees = 0
        Me.dgvData.HideOtherLanguageColumns = False
        Me.dgvData.Location = New System.Drawing.Point(0, 0)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.Size = New System.Drawing.Size(814, 229)
        Me.dgvData.TabIndex = 0
        Me.dgvData.TabOnEnter = True
        '
        'dgvColumDisplay
        '
        Me.dgvColumDisplay.AllowUserToSortColumns = False
        Me.dgvColumDisplay.BackgroundColor = System.Drawing.SystemColors.AppWorkspace
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.AppWorkspace
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvColumDisplay.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvColumDisplay.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvColumDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvColumDisplay.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvColumDisplay.EnableHeadersVisualStyles = False
        Me.dgvColumDisplay.HeaderPadding = 20
        Me.dgvColumDisplay.HeaderTextDegrees = 0
        Me.dgvColumDisplay.HideOtherLanguageColumns = False
        Me.dgvColumDisplay.Location = New System.Drawing.Point(0, 0)
        Me.dgvColumDisplay.Name = "dgvColumDisplay"
        Me.dgvColumDisplay.RowHeadersVisible = False
        Me.dgvColumDisplay.Size = New System.Drawing.Size(814, 225)
        Me.dgvColumDisplay.TabIndex = 1
        Me.dgvColumDisplay.TabOnEnter = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 1)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvData)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvColumDisplay)
        Me.SplitContainer1.Size = New System.Drawing.Size(814, 458)
        Me.SplitContainer1.SplitterDistance = 229
        Me.SplitContainer1.TabIndex = 4
        '
        'cbFiltre
        '
        Me.cbFiltre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFiltre.AutoOrder = False
        Me.cbFiltre.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbFiltre.BackColorString = "255,255,255,255"
        Me.cbFiltre.DropDownHeight = 150
        Me.cbFiltre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFiltre.DropMeDownOnFocus = False
        Me.cbFiltre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFiltre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbFiltre.ForeColorString = "255,0,0,0,0"
        Me.cbFiltre.FormattingEnabled = True
        Me.cbFiltre.IntegralHeight = False
        Me.cbFiltre.Location = New System.Drawing.Point(12, 465)
        Me.cbFiltre.Name = "cbFiltre"
        Me.cbFiltre.Read_Only = False
        Me.cbFiltre.Size = New System.Drawing.Size(559, 21)
        Me.cbFiltre.TabIndex = 5
        Me.cbFiltre.TabOnEnter = True
        Me.cbFiltre.TextColorColumn = ""
        '
        'frmTraduction
        '
        Me.ClientSize = New System.Drawing.Size(814, 514)
        Me.Controls.Add(Me.cbFiltre)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.EvrorenButton3)
        Me.Controls.Add(Me.EvrorenButton1)
        Me.Controls.Add(Me.EvrorenButton2)
        Me.Name = "frmTraduction"
        Me.Controls.SetChildIndex(Me.EvrorenButton2, 0)
        Me.Controls.SetChildIndex(Me.EvrorenButton1, 0)
        Me.Controls.SetChildIndex(Me.EvrorenButton3, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.cbFiltre, 0)
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvColumDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EvrorenButton1 As EvrorenButton
    Friend WithEvents EvrorenButton2 As EvrorenButton
    Friend WithEvents EvrorenButton3 As EvrorenButton
    Friend WithEvents dgvData As EvrorenDataGridView
    Friend WithEvents dgvColumDisplay As EvrorenDataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cbFiltre As EvrorenCombobox
End Class
