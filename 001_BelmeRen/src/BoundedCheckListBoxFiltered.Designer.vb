<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BoundedCheckListBoxFiltered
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
        Me.txtFilter = New BelmeRen.EvrorenTextbox()
        Me.cblList = New BelmeRen.BoundCheckedListBox()
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCheckAll = New BelmeRen.EvrorenButton()
        Me.btnUncheckAll = New BelmeRen.EvrorenButton()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFilter
        '
        Me.txtFilter.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.BackColorString = "255,255,255,255"
        Me.txtFilter.CapitalizeFistLetter = False
        Me.txtFilter.ChangeBackColorOnFocus = True
        Me.txtFilter.dataColumnName = Nothing
        Me.txtFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFilter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtFilter.ForeColorString = "255,0,0,0,0"
        Me.txtFilter.Location = New System.Drawing.Point(0, 0)
        Me.txtFilter.MyDefaultColors = System.Drawing.SystemColors.Window
        Me.txtFilter.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.SelectAllOnFocus = True
        Me.txtFilter.SetBackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.Size = New System.Drawing.Size(159, 20)
        Me.txtFilter.TabIndex = 0
        Me.txtFilter.TabOnEnter = True
        '
        'cblList
        '
        Me.cblList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cblList.CheckOnClick = True
        Me.cblList.ChildDataSource = Nothing
        Me.cblList.ChildDisplayMember = Nothing
        Me.cblList.ChildIDMember = Nothing
        Me.cblList.ChildValueMember = Nothing
        Me.cblList.dataColumnName = Nothing
        Me.cblList.FormattingEnabled = True
        Me.cblList.Location = New System.Drawing.Point(0, 28)
        Me.cblList.Name = "cblList"
        Me.cblList.ParentDataSource = Nothing
        Me.cblList.ParentIDMember = Nothing
        Me.cblList.ParentValueMember = Nothing
        Me.cblList.RelationDataSource = Nothing
        Me.cblList.Size = New System.Drawing.Size(159, 109)
        Me.cblList.TabIndex = 1
        '
        'tlpButtons
        '
        Me.tlpButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpButtons.ColumnCount = 2
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.Controls.Add(Me.btnCheckAll, 0, 0)
        Me.tlpButtons.Controls.Add(Me.btnUncheckAll, 1, 0)
        Me.tlpButtons.Location = New System.Drawing.Point(3, 142)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 1
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(155, 29)
        Me.tlpButtons.TabIndex = 2
        '
        'btnCheckAll
        '
        Me.btnCheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnCheckAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCheckAll.Location = New System.Drawing.Point(3, 3)
        Me.btnCheckAll.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCheckAll.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnCheckAll.Name = "btnCheckAll"
        Me.btnCheckAll.RelativeControlName = ""
        Me.btnCheckAll.Size = New System.Drawing.Size(71, 23)
        Me.btnCheckAll.TabIndex = 0
        Me.btnCheckAll.Text = "Tout selectionner"
        Me.btnCheckAll.UseVisualStyleBackColor = True
        '
        'btnUncheckAll
        '
        Me.btnUncheckAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnUncheckAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnUncheckAll.Location = New System.Drawing.Point(80, 3)
        Me.btnUncheckAll.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnUncheckAll.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnUncheckAll.Name = "btnUncheckAll"
        Me.btnUncheckAll.RelativeControlName = ""
        Me.btnUncheckAll.Size = New System.Drawing.Size(72, 23)
        Me.btnUncheckAll.TabIndex = 1
        Me.btnUncheckAll.Text = "Tout desselectionner"
        Me.btnUncheckAll.UseVisualStyleBackColor = True
        '
        'BoundedCheckListBoxFiltered
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.cblList)
        Me.Name = "BoundedCheckListBoxFiltered"
        Me.Size = New System.Drawing.Size(159, 172)
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cblList As BelmeRen.BoundCheckedListBox
    Friend WithEvents txtFilter As BelmeRen.EvrorenTextbox
    Friend WithEvents tlpButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCheckAll As BelmeRen.EvrorenButton
    Friend WithEvents btnUncheckAll As BelmeRen.EvrorenButton
End Class
