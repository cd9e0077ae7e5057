<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFilterCombobox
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFilterCombobox))
        Me.txtSearch = New System.Windows.Forms.MaskedTextBox()
        Me.btnPopupCalendar = New BelmeRen.EvrorenButton()
        Me.SuspendLayout()
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(0, 0)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(147, 20)
        Me.txtSearch.TabIndex = 0
        '
        'btnPopupCalendar
        '
        Me.btnPopupCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCalendar.BackColor = System.Drawing.Color.Transparent
        Me.btnPopupCalendar.Image = CType(resources.GetObject("btnPopupCalendar.Image"), System.Drawing.Image)
        Me.btnPopupCalendar.Location = New System.Drawing.Point(131, 1)
        Me.btnPopupCalendar.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnPopupCalendar.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnPopupCalendar.Name = "btnPopupCalendar"
        Me.btnPopupCalendar.RelativeControlName = ""
        Me.btnPopupCalendar.Size = New System.Drawing.Size(16, 17)
        Me.btnPopupCalendar.TabIndex = 1
        Me.btnPopupCalendar.UseVisualStyleBackColor = False
        '
        'ucFilterCombobox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnPopupCalendar)
        Me.Controls.Add(Me.txtSearch)
        Me.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Name = "ucFilterCombobox"
        Me.Size = New System.Drawing.Size(147, 20)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtSearch As System.Windows.Forms.MaskedTextBox
    Private WithEvents btnPopupCalendar As BelmeRen.EvrorenButton

End Class
