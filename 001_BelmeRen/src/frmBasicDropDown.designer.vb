<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBasicDropDown
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBasicDropDown))
        Me.btnOK = New BelmeRen.EvrorenButton
        Me.btnCancel = New BelmeRen.EvrorenButton
        Me.cboList = New BelmeRen.EvrorenCombobox
        Me.lblQuestion = New BelmeRen.EvrorenLabel
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(199, 110)
        Me.btnOK.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnOK.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RelativeControlName = Nothing
        Me.btnOK.Size = New System.Drawing.Size(93, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(303, 110)
        Me.btnCancel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnCancel.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RelativeControlName = Nothing
        Me.btnCancel.Size = New System.Drawing.Size(93, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboList
        '
        Me.cboList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboList.AutoOrder = False
        Me.cboList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cboList.BackColorString = "255,255,255,255"
        Me.cboList.dataColumnName = Nothing
        Me.cboList.DropDownHeight = 150
        Me.cboList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboList.DropMeDownOnFocus = False
        Me.cboList.FKIDAsso = 0
        Me.cboList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cboList.ForeColorString = "255,0,0,0,0"
        Me.cboList.FormattingEnabled = True
        Me.cboList.IntegralHeight = False
        Me.cboList.Location = New System.Drawing.Point(86, 66)
        Me.cboList.MyDefaultColors = System.Drawing.Color.Empty
        Me.cboList.Name = "cboList"
        Me.cboList.Read_Only = False
        Me.cboList.Size = New System.Drawing.Size(231, 21)
        Me.cboList.TabIndex = 6
        Me.cboList.TabOnEnter = True
        Me.cboList.TextColorColumn = ""
        '
        'lblQuestion
        '
        Me.lblQuestion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuestion.AutoAddMeInTraduction = False
        Me.lblQuestion.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblQuestion.BackColorString = "0,255,255,255"
        Me.lblQuestion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblQuestion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblQuestion.ForeColorString = "255,0,0,0,0"
        Me.lblQuestion.Location = New System.Drawing.Point(7, 8)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(389, 46)
        Me.lblQuestion.TabIndex = 5
        Me.lblQuestion.Text = "EvrorenLabel1"
        Me.lblQuestion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBasicDropDown
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(403, 145)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cboList)
        Me.Controls.Add(Me.lblQuestion)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBasicDropDown"
        Me.Text = "Selection de BD/connection"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As BelmeRen.EvrorenButton
    Friend WithEvents btnCancel As BelmeRen.EvrorenButton
    Public WithEvents cboList As BelmeRen.EvrorenCombobox
    Friend WithEvents lblQuestion As BelmeRen.EvrorenLabel
End Class
