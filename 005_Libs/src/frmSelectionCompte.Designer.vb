<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectionCompte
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
        Me.cmbSource = New BelmeRen.EvrorenCombobox()
        Me.btnCancel = New BelmeRen.EvrorenButton()
        Me.btnSauvegarde = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'cmbSource
        '
        Me.cmbSource.AutoOrder = False
        Me.cmbSource.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbSource.BackColorString = "255,255,255,255"
        Me.cmbSource.DropDownHeight = 150
        Me.cmbSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSource.DropMeDownOnFocus = False
        Me.cmbSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbSource.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmbSource.ForeColorString = "255,0,0,0,0"
        Me.cmbSource.FormattingEnabled = True
        Me.cmbSource.IntegralHeight = False
        Me.cmbSource.Location = New System.Drawing.Point(12, 12)
        Me.cmbSource.Name = "cmbSource"
        Me.cmbSource.Read_Only = False
        Me.cmbSource.Size = New System.Drawing.Size(465, 21)
        Me.cmbSource.TabIndex = 1
        Me.cmbSource.TabOnEnter = True
        Me.cmbSource.TextColorColumn = ""
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(402, 39)
        Me.btnCancel.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSauvegarde
        '
        Me.btnSauvegarde.Location = New System.Drawing.Point(321, 39)
        Me.btnSauvegarde.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnSauvegarde.Name = "btnSauvegarde"
        Me.btnSauvegarde.RelativeControlName = ""
        Me.btnSauvegarde.Size = New System.Drawing.Size(75, 23)
        Me.btnSauvegarde.TabIndex = 3
        Me.btnSauvegarde.Text = "Sélectionner"
        Me.btnSauvegarde.UseVisualStyleBackColor = True
        '
        'frmSelectionCompte
        '
        Me.ClientSize = New System.Drawing.Size(489, 89)
        Me.Controls.Add(Me.btnSauvegarde)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cmbSource)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectionCompte"
        Me.Controls.SetChildIndex(Me.cmbSource, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnSauvegarde, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSource As BelmeRen.EvrorenCombobox
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Friend WithEvents btnSauvegarde As BelmeRen.EvrorenButton
End Class
