<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGestionAddresse
    Inherits BelmeRen.EvrorenForm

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
        Me.recuSecondaire = New BelmeRen.EvrorenRadioButton()
        Me.recuPrimaire = New BelmeRen.EvrorenRadioButton()
        Me.factureSecondaire = New BelmeRen.EvrorenRadioButton()
        Me.facturePrimaire = New BelmeRen.EvrorenRadioButton()
        Me.btSave = New BelmeRen.EvrorenButton()
        Me.btClose = New BelmeRen.EvrorenButton()
        Me.chequeSecondaire = New BelmeRen.EvrorenRadioButton()
        Me.chequePrimaire = New BelmeRen.EvrorenRadioButton()
        Me.gbRecu = New System.Windows.Forms.GroupBox()
        Me.gbFacture = New System.Windows.Forms.GroupBox()
        Me.gbCommunication = New System.Windows.Forms.GroupBox()
        Me.communicationSecondaire = New BelmeRen.EvrorenRadioButton()
        Me.communicationPrimaire = New BelmeRen.EvrorenRadioButton()
        Me.gbCheque = New System.Windows.Forms.GroupBox()
        Me.gbRecu.SuspendLayout()
        Me.gbFacture.SuspendLayout()
        Me.gbCommunication.SuspendLayout()
        Me.gbCheque.SuspendLayout()
        Me.SuspendLayout()
        '
        'recuSecondaire
        '
        Me.recuSecondaire.AutoSize = True
        Me.recuSecondaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.recuSecondaire.BackColorString = "0,255,255,255"
        Me.recuSecondaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.recuSecondaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.recuSecondaire.ForeColorString = "255,0,0,0,0"
        Me.recuSecondaire.Location = New System.Drawing.Point(6, 42)
        Me.recuSecondaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.recuSecondaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.recuSecondaire.Name = "recuSecondaire"
        Me.recuSecondaire.NumValue = CType(1, Long)
        Me.recuSecondaire.Size = New System.Drawing.Size(121, 17)
        Me.recuSecondaire.StringValue = "0"
        Me.recuSecondaire.TabIndex = 1
        Me.recuSecondaire.Text = "EvrorenRadioButton2"
        Me.recuSecondaire.UseVisualStyleBackColor = False
        '
        'recuPrimaire
        '
        Me.recuPrimaire.AutoSize = True
        Me.recuPrimaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.recuPrimaire.BackColorString = "0,255,255,255"
        Me.recuPrimaire.Checked = True
        Me.recuPrimaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.recuPrimaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.recuPrimaire.ForeColorString = "255,0,0,0,0"
        Me.recuPrimaire.Location = New System.Drawing.Point(6, 19)
        Me.recuPrimaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.recuPrimaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.recuPrimaire.Name = "recuPrimaire"
        Me.recuPrimaire.NumValue = CType(0, Long)
        Me.recuPrimaire.Size = New System.Drawing.Size(121, 17)
        Me.recuPrimaire.StringValue = "0"
        Me.recuPrimaire.TabIndex = 0
        Me.recuPrimaire.TabStop = True
        Me.recuPrimaire.Text = "EvrorenRadioButton1"
        Me.recuPrimaire.UseVisualStyleBackColor = False
        '
        'factureSecondaire
        '
        Me.factureSecondaire.AutoSize = True
        Me.factureSecondaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.factureSecondaire.BackColorString = "0,255,255,255"
        Me.factureSecondaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.factureSecondaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.factureSecondaire.ForeColorString = "255,0,0,0,0"
        Me.factureSecondaire.Location = New System.Drawing.Point(6, 42)
        Me.factureSecondaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.factureSecondaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.factureSecondaire.Name = "factureSecondaire"
        Me.factureSecondaire.NumValue = CType(1, Long)
        Me.factureSecondaire.Size = New System.Drawing.Size(121, 17)
        Me.factureSecondaire.StringValue = "0"
        Me.factureSecondaire.TabIndex = 1
        Me.factureSecondaire.Text = "EvrorenRadioButton3"
        Me.factureSecondaire.UseVisualStyleBackColor = False
        '
        'facturePrimaire
        '
        Me.facturePrimaire.AutoSize = True
        Me.facturePrimaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.facturePrimaire.BackColorString = "0,255,255,255"
        Me.facturePrimaire.Checked = True
        Me.facturePrimaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.facturePrimaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.facturePrimaire.ForeColorString = "255,0,0,0,0"
        Me.facturePrimaire.Location = New System.Drawing.Point(6, 19)
        Me.facturePrimaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.facturePrimaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.facturePrimaire.Name = "facturePrimaire"
        Me.facturePrimaire.NumValue = CType(0, Long)
        Me.facturePrimaire.Size = New System.Drawing.Size(121, 17)
        Me.facturePrimaire.StringValue = "0"
        Me.facturePrimaire.TabIndex = 0
        Me.facturePrimaire.TabStop = True
        Me.facturePrimaire.Text = "EvrorenRadioButton4"
        Me.facturePrimaire.UseVisualStyleBackColor = False
        '
        'btSave
        '
        Me.btSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btSave.BackColor = System.Drawing.SystemColors.Control
        Me.btSave.Location = New System.Drawing.Point(281, 306)
        Me.btSave.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btSave.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btSave.Name = "btSave"
        Me.btSave.RelativeControlName = ""
        Me.btSave.Size = New System.Drawing.Size(74, 21)
        Me.btSave.TabIndex = 4
        Me.btSave.Text = "Sauvegarder"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.BackColor = System.Drawing.SystemColors.Control
        Me.btClose.Location = New System.Drawing.Point(361, 306)
        Me.btClose.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btClose.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.btClose.Name = "btClose"
        Me.btClose.RelativeControlName = ""
        Me.btClose.Size = New System.Drawing.Size(74, 21)
        Me.btClose.TabIndex = 5
        Me.btClose.Text = "Fermer"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'chequeSecondaire
        '
        Me.chequeSecondaire.AutoSize = True
        Me.chequeSecondaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.chequeSecondaire.BackColorString = "0,255,255,255"
        Me.chequeSecondaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chequeSecondaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chequeSecondaire.ForeColorString = "255,0,0,0,0"
        Me.chequeSecondaire.Location = New System.Drawing.Point(6, 42)
        Me.chequeSecondaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chequeSecondaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chequeSecondaire.Name = "chequeSecondaire"
        Me.chequeSecondaire.NumValue = CType(1, Long)
        Me.chequeSecondaire.Size = New System.Drawing.Size(121, 17)
        Me.chequeSecondaire.StringValue = "0"
        Me.chequeSecondaire.TabIndex = 1
        Me.chequeSecondaire.Text = "EvrorenRadioButton7"
        Me.chequeSecondaire.UseVisualStyleBackColor = False
        '
        'chequePrimaire
        '
        Me.chequePrimaire.AutoSize = True
        Me.chequePrimaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.chequePrimaire.BackColorString = "0,255,255,255"
        Me.chequePrimaire.Checked = True
        Me.chequePrimaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chequePrimaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.chequePrimaire.ForeColorString = "255,0,0,0,0"
        Me.chequePrimaire.Location = New System.Drawing.Point(6, 19)
        Me.chequePrimaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chequePrimaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.chequePrimaire.Name = "chequePrimaire"
        Me.chequePrimaire.NumValue = CType(0, Long)
        Me.chequePrimaire.Size = New System.Drawing.Size(121, 17)
        Me.chequePrimaire.StringValue = "0"
        Me.chequePrimaire.TabIndex = 0
        Me.chequePrimaire.TabStop = True
        Me.chequePrimaire.Text = "EvrorenRadioButton8"
        Me.chequePrimaire.UseVisualStyleBackColor = False
        '
        'gbRecu
        '
        Me.gbRecu.Controls.Add(Me.recuSecondaire)
        Me.gbRecu.Controls.Add(Me.recuPrimaire)
        Me.gbRecu.Location = New System.Drawing.Point(12, 12)
        Me.gbRecu.Name = "gbRecu"
        Me.gbRecu.Size = New System.Drawing.Size(423, 67)
        Me.gbRecu.TabIndex = 6
        Me.gbRecu.TabStop = False
        Me.gbRecu.Text = "Recu"
        '
        'gbFacture
        '
        Me.gbFacture.Controls.Add(Me.factureSecondaire)
        Me.gbFacture.Controls.Add(Me.facturePrimaire)
        Me.gbFacture.Location = New System.Drawing.Point(12, 85)
        Me.gbFacture.Name = "gbFacture"
        Me.gbFacture.Size = New System.Drawing.Size(423, 67)
        Me.gbFacture.TabIndex = 7
        Me.gbFacture.TabStop = False
        Me.gbFacture.Text = "Facture"
        '
        'gbCommunication
        '
        Me.gbCommunication.Controls.Add(Me.communicationSecondaire)
        Me.gbCommunication.Controls.Add(Me.communicationPrimaire)
        Me.gbCommunication.Location = New System.Drawing.Point(12, 158)
        Me.gbCommunication.Name = "gbCommunication"
        Me.gbCommunication.Size = New System.Drawing.Size(423, 67)
        Me.gbCommunication.TabIndex = 8
        Me.gbCommunication.TabStop = False
        Me.gbCommunication.Text = "Communication"
        '
        'communicationSecondaire
        '
        Me.communicationSecondaire.AutoSize = True
        Me.communicationSecondaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.communicationSecondaire.BackColorString = "0,255,255,255"
        Me.communicationSecondaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.communicationSecondaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.communicationSecondaire.ForeColorString = "255,0,0,0,0"
        Me.communicationSecondaire.Location = New System.Drawing.Point(6, 42)
        Me.communicationSecondaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.communicationSecondaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.communicationSecondaire.Name = "communicationSecondaire"
        Me.communicationSecondaire.NumValue = CType(1, Long)
        Me.communicationSecondaire.Size = New System.Drawing.Size(121, 17)
        Me.communicationSecondaire.StringValue = "0"
        Me.communicationSecondaire.TabIndex = 3
        Me.communicationSecondaire.Text = "EvrorenRadioButton5"
        Me.communicationSecondaire.UseVisualStyleBackColor = False
        '
        'communicationPrimaire
        '
        Me.communicationPrimaire.AutoSize = True
        Me.communicationPrimaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.communicationPrimaire.BackColorString = "0,255,255,255"
        Me.communicationPrimaire.Checked = True
        Me.communicationPrimaire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.communicationPrimaire.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.communicationPrimaire.ForeColorString = "255,0,0,0,0"
        Me.communicationPrimaire.Location = New System.Drawing.Point(6, 19)
        Me.communicationPrimaire.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.communicationPrimaire.MyStatus = BelmeRen.e_ControlStatus.Normal
        Me.communicationPrimaire.Name = "communicationPrimaire"
        Me.communicationPrimaire.NumValue = CType(0, Long)
        Me.communicationPrimaire.Size = New System.Drawing.Size(121, 17)
        Me.communicationPrimaire.StringValue = "0"
        Me.communicationPrimaire.TabIndex = 2
        Me.communicationPrimaire.TabStop = True
        Me.communicationPrimaire.Text = "EvrorenRadioButton6"
        Me.communicationPrimaire.UseVisualStyleBackColor = False
        '
        'gbCheque
        '
        Me.gbCheque.Controls.Add(Me.chequeSecondaire)
        Me.gbCheque.Controls.Add(Me.chequePrimaire)
        Me.gbCheque.Location = New System.Drawing.Point(12, 231)
        Me.gbCheque.Name = "gbCheque"
        Me.gbCheque.Size = New System.Drawing.Size(423, 67)
        Me.gbCheque.TabIndex = 9
        Me.gbCheque.TabStop = False
        Me.gbCheque.Text = "Cheque"
        '
        'frmGestionAddresse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(447, 359)
        Me.Controls.Add(Me.gbCheque)
        Me.Controls.Add(Me.gbCommunication)
        Me.Controls.Add(Me.gbFacture)
        Me.Controls.Add(Me.gbRecu)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btSave)
        Me.Name = "frmGestionAddresse"
        Me.Controls.SetChildIndex(Me.btSave, 0)
        Me.Controls.SetChildIndex(Me.btClose, 0)
        Me.Controls.SetChildIndex(Me.gbRecu, 0)
        Me.Controls.SetChildIndex(Me.gbFacture, 0)
        Me.Controls.SetChildIndex(Me.gbCommunication, 0)
        Me.Controls.SetChildIndex(Me.gbCheque, 0)
        Me.gbRecu.ResumeLayout(False)
        Me.gbRecu.PerformLayout()
        Me.gbFacture.ResumeLayout(False)
        Me.gbFacture.PerformLayout()
        Me.gbCommunication.ResumeLayout(False)
        Me.gbCommunication.PerformLayout()
        Me.gbCheque.ResumeLayout(False)
        Me.gbCheque.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents recuSecondaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents recuPrimaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents factureSecondaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents facturePrimaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents btSave As BelmeRen.EvrorenButton
    Friend WithEvents btClose As BelmeRen.EvrorenButton
    Friend WithEvents chequeSecondaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents chequePrimaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents gbRecu As System.Windows.Forms.GroupBox
    Friend WithEvents gbFacture As System.Windows.Forms.GroupBox
    Friend WithEvents gbCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents communicationSecondaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents communicationPrimaire As BelmeRen.EvrorenRadioButton
    Friend WithEvents gbCheque As System.Windows.Forms.GroupBox
End Class
