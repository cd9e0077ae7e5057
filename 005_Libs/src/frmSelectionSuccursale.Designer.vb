<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectionSuccursale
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
        Me.btnSelectionner = New BelmeRen.EvrorenButton()
        Me.cboSuccursale = New BelmeRen.EvrorenCombobox()
        Me.SuspendLayout()
        '
        'btnSelectionner
        '
        Me.btnSelectionner.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSelectionner.Location = New System.Drawing.Point(315, 39)
        Me.btnSelectionner.MyDefaultColors = System.Drawing.Color.Empty
        Me.btnSelectionner.Name = "btnSelectionner"
        Me.btnSelectionner.RelativeControlName = ""
        Me.btnSelectionner.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectionner.TabIndex = 1
        Me.btnSelectionner.Text = "Selectionner"
        Me.btnSelectionner.UseVisualStyleBackColor = True
        '
        'cboSuccursale
        '
        Me.cboSuccursale.AutoOrder = False
        Me.cboSuccursale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cboSuccursale.BackColorString = "255,255,255,255"
        Me.cboSuccursale.DropDownHeight = 150
        Me.cboSuccursale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSuccursale.DropMeDownOnFocus = False
        Me.cboSuccursale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboSuccursale.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cboSuccursale.ForeColorString = "255,0,0,0,0"
        Me.cboSuccursale.FormattingEnabled = True
        Me.cboSuccursale.IntegralHeight = False
        Me.cboSuccursale.Location = New System.Drawing.Point(13, 12)
        Me.cboSuccursale.Name = "cboSuccursale"
        Me.cboSuccursale.Read_Only = False
        Me.cboSuccursale.Size = New System.Drawing.Size(377, 21)
        Me.cboSuccursale.TabIndex = 0
        Me.cboSuccursale.TabOnEnter = True
        Me.cboSuccursale.TextColorColumn = ""
        '
        'frmSelectionSuccursale
        '
        Me.AcceptButton = Me.btnSelectionner
        Me.ClientSize = New System.Drawing.Size(402, 92)
        Me.Controls.Add(Me.cboSuccursale)
        Me.Controls.Add(Me.btnSelectionner)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectionSuccursale"
        Me.Text = "Sélection succursale"
        Me.Controls.SetChildIndex(Me.btnSelectionner, 0)
        Me.Controls.SetChildIndex(Me.cboSuccursale, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectionner As BelmeRen.EvrorenButton
    Friend WithEvents cboSuccursale As BelmeRen.EvrorenCombobox
End Class
