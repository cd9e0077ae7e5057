<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmB2B2CGetMissingCall
    Inherits BelmeRen.EvrorenForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ddStartTime = New BelmeRen.ucDropDownCalandar
        Me.ddEndTime = New BelmeRen.ucDropDownCalandar
        Me.lblFrom = New BelmeRen.EvrorenLabel
        Me.lblTo = New BelmeRen.EvrorenLabel
        Me.btOK = New BelmeRen.EvrorenButton
        Me.btClose = New BelmeRen.EvrorenButton
        Me.SuspendLayout()
        '
        'ddStartTime
        '
        Me.ddStartTime.BackColor = System.Drawing.Color.Transparent
        Me.ddStartTime.ChangedValue = False
        Me.ddStartTime.CurrentLangCode = "FR"
        Me.ddStartTime.dataColumnName = Nothing
        Me.ddStartTime.DisplayFormat = BelmeRen.EvrorenDateFormat.dmy
        Me.ddStartTime.EditFormat = BelmeRen.EvrorenDateFormat.dmy
        Me.ddStartTime.KeepHours = True
        Me.ddStartTime.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ddStartTime.Location = New System.Drawing.Point(12, 25)
        Me.ddStartTime.MskBackColor = System.Drawing.SystemColors.Window
        Me.ddStartTime.mskText = "  -   -"
        Me.ddStartTime.MyDefaultColors = System.Drawing.Color.Transparent
        Me.ddStartTime.MyStatus = BelmeRen.e_ControlStatus.Edit
        Me.ddStartTime.Name = "ddStartTime"
        Me.ddStartTime.Read_Only = False
        Me.ddStartTime.SaveDate = True
        Me.ddStartTime.ScanMyChildrenForTraduction = False
        Me.ddStartTime.Separator = "-"
        Me.ddStartTime.ShowCalandarOver = False
        Me.ddStartTime.ShowCalandarRightAlinged = False
        Me.ddStartTime.Size = New System.Drawing.Size(94, 21)
        Me.ddStartTime.TabIndex = 1
        Me.ddStartTime.UiColors = Nothing
        Me.ddStartTime.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'ddEndTime
        '
        Me.ddEndTime.BackColor = System.Drawing.Color.Transparent
        Me.ddEndTime.ChangedValue = False
        Me.ddEndTime.CurrentLangCode = "FR"
        Me.ddEndTime.dataColumnName = Nothing
        Me.ddEndTime.DisplayFormat = BelmeRen.EvrorenDateFormat.dmy
        Me.ddEndTime.EditFormat = BelmeRen.EvrorenDateFormat.dmy
        Me.ddEndTime.KeepHours = True
        Me.ddEndTime.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ddEndTime.Location = New System.Drawing.Point(131, 25)
        Me.ddEndTime.MskBackColor = System.Drawing.SystemColors.Window
        Me.ddEndTime.mskText = "  -   -"
        Me.ddEndTime.MyDefaultColors = System.Drawing.Color.Transparent
        Me.ddEndTime.MyStatus = BelmeRen.e_ControlStatus.Edit
        Me.ddEndTime.Name = "ddEndTime"
        Me.ddEndTime.Read_Only = False
        Me.ddEndTime.SaveDate = True
        Me.ddEndTime.ScanMyChildrenForTraduction = False
        Me.ddEndTime.Separator = "-"
        Me.ddEndTime.ShowCalandarOver = False
        Me.ddEndTime.ShowCalandarRightAlinged = False
        Me.ddEndTime.Size = New System.Drawing.Size(94, 21)
        Me.ddEndTime.TabIndex = 2
        Me.ddEndTime.UiColors = Nothing
        Me.ddEndTime.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'lblFrom
        '
        Me.lblFrom.AutoAddMeInTraduction = True
        Me.lblFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFrom.BackColorString = "0,255,255,255"
        Me.lblFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblFrom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblFrom.ForeColorString = "255,0,0,0,0"
        Me.lblFrom.Location = New System.Drawing.Point(9, 9)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(97, 13)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "Date de"
        '
        'lblTo
        '
        Me.lblTo.AutoAddMeInTraduction = True
        Me.lblTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTo.BackColorString = "0,255,255,255"
        Me.lblTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblTo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTo.ForeColorString = "255,0,0,0,0"
        Me.lblTo.Location = New System.Drawing.Point(129, 9)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(97, 13)
        Me.lblTo.TabIndex = 4
        Me.lblTo.Text = "Date a"
        '
        'btOK
        '
        Me.btOK.BackColor = System.Drawing.SystemColors.Control
        Me.btOK.Enabled = False
        Me.btOK.Location = New System.Drawing.Point(96, 52)
        Me.btOK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btOK.MyStatus = BelmeRen.e_ControlStatus.Edit
        Me.btOK.Name = "btOK"
        Me.btOK.RelativeControlName = ""
        Me.btOK.Size = New System.Drawing.Size(62, 22)
        Me.btOK.TabIndex = 5
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Location = New System.Drawing.Point(164, 52)
        Me.btClose.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClose.MyStatus = BelmeRen.e_ControlStatus.Edit
        Me.btClose.Name = "btClose"
        Me.btClose.RelativeControlName = ""
        Me.btClose.Size = New System.Drawing.Size(62, 22)
        Me.btClose.TabIndex = 6
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'frmB2B2CGetMissingCall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(239, 107)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.ddEndTime)
        Me.Controls.Add(Me.ddStartTime)
        Me.Name = "frmB2B2CGetMissingCall"
        Me.Controls.SetChildIndex(Me.ddStartTime, 0)
        Me.Controls.SetChildIndex(Me.ddEndTime, 0)
        Me.Controls.SetChildIndex(Me.lblFrom, 0)
        Me.Controls.SetChildIndex(Me.lblTo, 0)
        Me.Controls.SetChildIndex(Me.btOK, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ddStartTime As BelmeRen.ucDropDownCalandar
    Friend WithEvents ddEndTime As BelmeRen.ucDropDownCalandar
    Friend WithEvents lblFrom As BelmeRen.EvrorenLabel
    Friend WithEvents lblTo As BelmeRen.EvrorenLabel
    Friend WithEvents btOK As BelmeRen.EvrorenButton
    Friend WithEvents btClose As BelmeRen.EvrorenButton
End Class
