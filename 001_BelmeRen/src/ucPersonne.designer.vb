Partial Class ucPersonne
    Inherits System.Windows.Forms.UserControl

    'REMARQUE : la procédure suivante est requise par le concepteur de formulaires Windows
    'Elle peut être modifiée à l'aide du concepteur de formulaires Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucPersonne))
        Dim c As mEvroren.Colors = New mEvroren.Colors()
        Me.gbPersonne = New System.Windows.Forms.GroupBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.radUnknownPermisPerdu = New EvrorenRadioButton()
        Me.RadNoPermisPerdu = New EvrorenRadioButton()
        Me.radYesPermisPerdu = New EvrorenRadioButton()
        Me.txtPermisPerdu = New EvrorenTextbox()
        Me.pQuestionPropoCons = New System.Windows.Forms.Panel()
        Me.rbUnknownPropoCons = New EvrorenRadioButton()
        Me.rbNonPropoCons = New EvrorenRadioButton()
        Me.rbYesPropoCons = New EvrorenRadioButton()
        Me.lbPermisPerdu = New System.Windows.Forms.Label()
        Me.txtPropoCons = New EvrorenTextbox()
        Me.lblPropoCons = New System.Windows.Forms.Label()
        Me.chkShowInFact = New EvrorenCheckBox()
        Me.pQuestionFallite = New System.Windows.Forms.Panel()
        Me.rbUnknownFallite = New EvrorenRadioButton()
        Me.rbNonFallite = New EvrorenRadioButton()
        Me.rbYesFallite = New EvrorenRadioButton()
        Me.txtFallite = New EvrorenTextbox()
        Me.chkSameAdd = New EvrorenCheckBox()
        Me.lblFallite = New System.Windows.Forms.Label()
        Me.chkShowInSearch = New EvrorenCheckBox()
        Me.btChangeTypeClient = New EvrorenButton()
        Me.btChangRel = New EvrorenButton()
        Me.cbCommPar = New EvrorenCombobox()
        Me.txtWebSite = New EvrorenTextbox()
        Me.lblWebSite = New System.Windows.Forms.Label()
        Me.lblCommPar = New System.Windows.Forms.Label()
        Me.ucddDepuisLe = New ucDropDownCalandar()
        Me.lblDepuisLe = New System.Windows.Forms.Label()
        Me.btCopyAdress = New EvrorenButton()
        Me.ucEmailClient = New ucEmailCB()
        Me.cbOccupation = New EvrorenComboboxProfession()
        Me.lblRemarque = New System.Windows.Forms.Label()
        Me.txtRemarque = New EvrorenTextbox()
        Me.lblAtt = New System.Windows.Forms.Label()
        Me.txtEnvoiAtt = New EvrorenTextbox()
        Me.BottomMarker = New System.Windows.Forms.Label()
        Me.cbEmployeur = New EvrorenTextbox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.radUnknownCote = New EvrorenRadioButton()
        Me.radNoCote = New EvrorenRadioButton()
        Me.radYesCote = New EvrorenRadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.radUnknownDejaAnnul = New EvrorenRadioButton()
        Me.radNoDejaAnnul = New EvrorenRadioButton()
        Me.radYesDejaAnnul = New EvrorenRadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.radUnknownContrat = New EvrorenRadioButton()
        Me.radNoContrat = New EvrorenRadioButton()
        Me.radYesContrat = New EvrorenRadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.radUnknownAntecedents = New EvrorenRadioButton()
        Me.radNoAntecedents = New EvrorenRadioButton()
        Me.radYesAntecedents = New EvrorenRadioButton()
        Me.txtNoteCote = New EvrorenTextbox()
        Me.lblCote = New System.Windows.Forms.Label()
        Me.txtNoteDejaAnnul = New EvrorenTextbox()
        Me.lblDejaAnnul = New System.Windows.Forms.Label()
        Me.txtNoteContrat = New EvrorenTextbox()
        Me.lblContrat = New System.Windows.Forms.Label()
        Me.txtNoteAntecedents = New EvrorenTextbox()
        Me.lblAntecedents = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAge = New EvrorenTextbox()
        Me.txtNomSalut = New EvrorenTextbox()
        Me.lblSalut = New System.Windows.Forms.Label()
        Me.btnDisable = New System.Windows.Forms.PictureBox()
        Me.btnClose = New System.Windows.Forms.PictureBox()
        Me.cbStatus = New EvrorenCombobox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbSalutation = New EvrorenCombobox()
        Me.cbCategorie = New EvrorenCombobox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAdresse = New ucAddresse()
        Me.lblTitre = New EvrorenLabel()
        Me.ucNaissance = New ucDropDownCalandar()
        Me.lblNaissance = New System.Windows.Forms.Label()
        Me.txtPermisConduite = New EvrorenTextbox()
        Me.lblCourriel = New System.Windows.Forms.Label()
        Me.lblPermisConduire = New System.Windows.Forms.Label()
        Me.lblAdresse = New System.Windows.Forms.Label()
        Me.lblEmployeur = New System.Windows.Forms.Label()
        Me.lblOccupation = New System.Windows.Forms.Label()
        Me.lblTelTrav = New System.Windows.Forms.Label()
        Me.cbSexe = New EvrorenCombobox()
        Me.lblSexe = New System.Windows.Forms.Label()
        Me.txtPrenom = New EvrorenTextbox()
        Me.lblPrenom = New System.Windows.Forms.Label()
        Me.txtNom = New EvrorenTextbox()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.TopMarker = New System.Windows.Forms.Label()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.timerGrowth = New System.Windows.Forms.Timer(Me.components)
        Me.timerShink = New System.Windows.Forms.Timer(Me.components)
        Me.btnMaximize = New System.Windows.Forms.PictureBox()
        Me.btnMinimize = New System.Windows.Forms.PictureBox()
        Me.ucbtUp = New ucImageButton()
        Me.ucbtDown = New ucImageButton()
        Me.btnSize = New EvrorenButton()
        Me.ucpcNumber = New ucPhoneCB()
        Me.gbPersonne.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pQuestionPropoCons.SuspendLayout()
        Me.pQuestionFallite.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.btnDisable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnMaximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbPersonne
        '
        Me.gbPersonne.Controls.Add(Me.ucpcNumber)
        Me.gbPersonne.Controls.Add(Me.Panel5)
        Me.gbPersonne.Controls.Add(Me.txtPermisPerdu)
        Me.gbPersonne.Controls.Add(Me.pQuestionPropoCons)
        Me.gbPersonne.Controls.Add(Me.lbPermisPerdu)
        Me.gbPersonne.Controls.Add(Me.txtPropoCons)
        Me.gbPersonne.Controls.Add(Me.lblPropoCons)
        Me.gbPersonne.Controls.Add(Me.chkShowInFact)
        Me.gbPersonne.Controls.Add(Me.pQuestionFallite)
        Me.gbPersonne.Controls.Add(Me.txtFallite)
        Me.gbPersonne.Controls.Add(Me.chkSameAdd)
        Me.gbPersonne.Controls.Add(Me.lblFallite)
        Me.gbPersonne.Controls.Add(Me.chkShowInSearch)
        Me.gbPersonne.Controls.Add(Me.btChangeTypeClient)
        Me.gbPersonne.Controls.Add(Me.btChangRel)
        Me.gbPersonne.Controls.Add(Me.cbCommPar)
        Me.gbPersonne.Controls.Add(Me.txtWebSite)
        Me.gbPersonne.Controls.Add(Me.lblWebSite)
        Me.gbPersonne.Controls.Add(Me.lblCommPar)
        Me.gbPersonne.Controls.Add(Me.ucddDepuisLe)
        Me.gbPersonne.Controls.Add(Me.lblDepuisLe)
        Me.gbPersonne.Controls.Add(Me.btCopyAdress)
        Me.gbPersonne.Controls.Add(Me.ucEmailClient)
        Me.gbPersonne.Controls.Add(Me.cbOccupation)
        Me.gbPersonne.Controls.Add(Me.lblRemarque)
        Me.gbPersonne.Controls.Add(Me.txtRemarque)
        Me.gbPersonne.Controls.Add(Me.lblAtt)
        Me.gbPersonne.Controls.Add(Me.txtEnvoiAtt)
        Me.gbPersonne.Controls.Add(Me.BottomMarker)
        Me.gbPersonne.Controls.Add(Me.cbEmployeur)
        Me.gbPersonne.Controls.Add(Me.Panel4)
        Me.gbPersonne.Controls.Add(Me.Panel3)
        Me.gbPersonne.Controls.Add(Me.Panel2)
        Me.gbPersonne.Controls.Add(Me.Panel1)
        Me.gbPersonne.Controls.Add(Me.txtNoteCote)
        Me.gbPersonne.Controls.Add(Me.lblCote)
        Me.gbPersonne.Controls.Add(Me.txtNoteDejaAnnul)
        Me.gbPersonne.Controls.Add(Me.lblDejaAnnul)
        Me.gbPersonne.Controls.Add(Me.txtNoteContrat)
        Me.gbPersonne.Controls.Add(Me.lblContrat)
        Me.gbPersonne.Controls.Add(Me.txtNoteAntecedents)
        Me.gbPersonne.Controls.Add(Me.lblAntecedents)
        Me.gbPersonne.Controls.Add(Me.Label7)
        Me.gbPersonne.Controls.Add(Me.txtAge)
        Me.gbPersonne.Controls.Add(Me.txtNomSalut)
        Me.gbPersonne.Controls.Add(Me.lblSalut)
        Me.gbPersonne.Controls.Add(Me.btnDisable)
        Me.gbPersonne.Controls.Add(Me.btnClose)
        Me.gbPersonne.Controls.Add(Me.cbStatus)
        Me.gbPersonne.Controls.Add(Me.Label5)
        Me.gbPersonne.Controls.Add(Me.cbSalutation)
        Me.gbPersonne.Controls.Add(Me.cbCategorie)
        Me.gbPersonne.Controls.Add(Me.Label4)
        Me.gbPersonne.Controls.Add(Me.Label3)
        Me.gbPersonne.Controls.Add(Me.txtAdresse)
        Me.gbPersonne.Controls.Add(Me.lblTitre)
        Me.gbPersonne.Controls.Add(Me.ucNaissance)
        Me.gbPersonne.Controls.Add(Me.lblNaissance)
        Me.gbPersonne.Controls.Add(Me.txtPermisConduite)
        Me.gbPersonne.Controls.Add(Me.lblCourriel)
        Me.gbPersonne.Controls.Add(Me.lblPermisConduire)
        Me.gbPersonne.Controls.Add(Me.lblAdresse)
        Me.gbPersonne.Controls.Add(Me.lblEmployeur)
        Me.gbPersonne.Controls.Add(Me.lblOccupation)
        Me.gbPersonne.Controls.Add(Me.lblTelTrav)
        Me.gbPersonne.Controls.Add(Me.cbSexe)
        Me.gbPersonne.Controls.Add(Me.lblSexe)
        Me.gbPersonne.Controls.Add(Me.txtPrenom)
        Me.gbPersonne.Controls.Add(Me.lblPrenom)
        Me.gbPersonne.Controls.Add(Me.txtNom)
        Me.gbPersonne.Controls.Add(Me.lblNom)
        Me.gbPersonne.Controls.Add(Me.TopMarker)
        Me.gbPersonne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbPersonne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbPersonne.Location = New System.Drawing.Point(5, 5)
        Me.gbPersonne.Margin = New System.Windows.Forms.Padding(50)
        Me.gbPersonne.Name = "gbPersonne"
        Me.gbPersonne.Size = New System.Drawing.Size(878, 436)
        Me.gbPersonne.TabIndex = 0
        Me.gbPersonne.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.radUnknownPermisPerdu)
        Me.Panel5.Controls.Add(Me.RadNoPermisPerdu)
        Me.Panel5.Controls.Add(Me.radYesPermisPerdu)
        Me.Panel5.Location = New System.Drawing.Point(170, 193)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(197, 20)
        Me.Panel5.TabIndex = 23
        Me.Panel5.TabStop = True
        '
        'radUnknownPermisPerdu
        '
        Me.radUnknownPermisPerdu.AutoSize = True
        Me.radUnknownPermisPerdu.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radUnknownPermisPerdu.BackColorString = "0,255,255,255"
        Me.radUnknownPermisPerdu.Checked = True
        Me.radUnknownPermisPerdu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radUnknownPermisPerdu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radUnknownPermisPerdu.ForeColorString = "255,0,0,0,0"
        Me.radUnknownPermisPerdu.Location = New System.Drawing.Point(101, 3)
        Me.radUnknownPermisPerdu.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radUnknownPermisPerdu.MyStatus = e_ControlStatus.Normal
        Me.radUnknownPermisPerdu.Name = "radUnknownPermisPerdu"
        Me.radUnknownPermisPerdu.NumValue = 0
        Me.radUnknownPermisPerdu.Size = New System.Drawing.Size(95, 17)
        Me.radUnknownPermisPerdu.StringValue = "0"
        Me.radUnknownPermisPerdu.TabIndex = 2
        Me.radUnknownPermisPerdu.TabStop = True
        Me.radUnknownPermisPerdu.Text = "Pas Demander"
        Me.radUnknownPermisPerdu.UseVisualStyleBackColor = True
        '
        'RadNoPermisPerdu
        '
        Me.RadNoPermisPerdu.AutoSize = True
        Me.RadNoPermisPerdu.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RadNoPermisPerdu.BackColorString = "0,255,255,255"
        Me.RadNoPermisPerdu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.RadNoPermisPerdu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RadNoPermisPerdu.ForeColorString = "255,0,0,0,0"
        Me.RadNoPermisPerdu.Location = New System.Drawing.Point(50, 3)
        Me.RadNoPermisPerdu.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.RadNoPermisPerdu.MyStatus = e_ControlStatus.Normal
        Me.RadNoPermisPerdu.Name = "RadNoPermisPerdu"
        Me.RadNoPermisPerdu.NumValue = 0
        Me.RadNoPermisPerdu.Size = New System.Drawing.Size(45, 17)
        Me.RadNoPermisPerdu.StringValue = "0"
        Me.RadNoPermisPerdu.TabIndex = 1
        Me.RadNoPermisPerdu.TabStop = True
        Me.RadNoPermisPerdu.Text = "Non"
        Me.RadNoPermisPerdu.UseVisualStyleBackColor = True
        '
        'radYesPermisPerdu
        '
        Me.radYesPermisPerdu.AutoSize = True
        Me.radYesPermisPerdu.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radYesPermisPerdu.BackColorString = "0,255,255,255"
        Me.radYesPermisPerdu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radYesPermisPerdu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radYesPermisPerdu.ForeColorString = "255,0,0,0,0"
        Me.radYesPermisPerdu.Location = New System.Drawing.Point(3, 3)
        Me.radYesPermisPerdu.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radYesPermisPerdu.MyStatus = e_ControlStatus.Normal
        Me.radYesPermisPerdu.Name = "radYesPermisPerdu"
        Me.radYesPermisPerdu.NumValue = 0
        Me.radYesPermisPerdu.Size = New System.Drawing.Size(41, 17)
        Me.radYesPermisPerdu.StringValue = "0"
        Me.radYesPermisPerdu.TabIndex = 0
        Me.radYesPermisPerdu.TabStop = True
        Me.radYesPermisPerdu.Text = "Oui"
        Me.radYesPermisPerdu.UseVisualStyleBackColor = True
        '
        'txtPermisPerdu
        '
        Me.txtPermisPerdu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPermisPerdu.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisPerdu.BackColorString = "255,255,255,255"
        Me.txtPermisPerdu.CapitalizeFistLetter = False
        Me.txtPermisPerdu.ChangeBackColorOnFocus = True
        Me.txtPermisPerdu.dataColumnName = Nothing
        Me.txtPermisPerdu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPermisPerdu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPermisPerdu.ForeColorString = "255,0,0,0,0"
        Me.txtPermisPerdu.Location = New System.Drawing.Point(376, 195)
        Me.txtPermisPerdu.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisPerdu.MyStatus = e_ControlStatus.Normal
        Me.txtPermisPerdu.Name = "txtPermisPerdu"
        Me.txtPermisPerdu.SelectAllOnFocus = True
        Me.txtPermisPerdu.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisPerdu.Size = New System.Drawing.Size(498, 20)
        Me.txtPermisPerdu.TabIndex = 24
        Me.txtPermisPerdu.TabOnEnter = True
        '
        'pQuestionPropoCons
        '
        Me.pQuestionPropoCons.Controls.Add(Me.rbUnknownPropoCons)
        Me.pQuestionPropoCons.Controls.Add(Me.rbNonPropoCons)
        Me.pQuestionPropoCons.Controls.Add(Me.rbYesPropoCons)
        Me.pQuestionPropoCons.Location = New System.Drawing.Point(170, 320)
        Me.pQuestionPropoCons.Name = "pQuestionPropoCons"
        Me.pQuestionPropoCons.Size = New System.Drawing.Size(197, 20)
        Me.pQuestionPropoCons.TabIndex = 65
        Me.pQuestionPropoCons.TabStop = True
        '
        'rbUnknownPropoCons
        '
        Me.rbUnknownPropoCons.AutoSize = True
        Me.rbUnknownPropoCons.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbUnknownPropoCons.BackColorString = "0,255,255,255"
        Me.rbUnknownPropoCons.Checked = True
        Me.rbUnknownPropoCons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbUnknownPropoCons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbUnknownPropoCons.ForeColorString = "255,0,0,0,0"
        Me.rbUnknownPropoCons.Location = New System.Drawing.Point(101, 3)
        Me.rbUnknownPropoCons.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbUnknownPropoCons.MyStatus = e_ControlStatus.Normal
        Me.rbUnknownPropoCons.Name = "rbUnknownPropoCons"
        Me.rbUnknownPropoCons.NumValue = 0
        Me.rbUnknownPropoCons.Size = New System.Drawing.Size(95, 17)
        Me.rbUnknownPropoCons.StringValue = "0"
        Me.rbUnknownPropoCons.TabIndex = 2
        Me.rbUnknownPropoCons.TabStop = True
        Me.rbUnknownPropoCons.Text = "Pas Demander"
        Me.rbUnknownPropoCons.UseVisualStyleBackColor = True
        '
        'rbNonPropoCons
        '
        Me.rbNonPropoCons.AutoSize = True
        Me.rbNonPropoCons.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbNonPropoCons.BackColorString = "0,255,255,255"
        Me.rbNonPropoCons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbNonPropoCons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbNonPropoCons.ForeColorString = "255,0,0,0,0"
        Me.rbNonPropoCons.Location = New System.Drawing.Point(50, 3)
        Me.rbNonPropoCons.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbNonPropoCons.MyStatus = e_ControlStatus.Normal
        Me.rbNonPropoCons.Name = "rbNonPropoCons"
        Me.rbNonPropoCons.NumValue = 0
        Me.rbNonPropoCons.Size = New System.Drawing.Size(45, 17)
        Me.rbNonPropoCons.StringValue = "0"
        Me.rbNonPropoCons.TabIndex = 1
        Me.rbNonPropoCons.TabStop = True
        Me.rbNonPropoCons.Text = "Non"
        Me.rbNonPropoCons.UseVisualStyleBackColor = True
        '
        'rbYesPropoCons
        '
        Me.rbYesPropoCons.AutoSize = True
        Me.rbYesPropoCons.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbYesPropoCons.BackColorString = "0,255,255,255"
        Me.rbYesPropoCons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbYesPropoCons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbYesPropoCons.ForeColorString = "255,0,0,0,0"
        Me.rbYesPropoCons.Location = New System.Drawing.Point(3, 3)
        Me.rbYesPropoCons.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbYesPropoCons.MyStatus = e_ControlStatus.Normal
        Me.rbYesPropoCons.Name = "rbYesPropoCons"
        Me.rbYesPropoCons.NumValue = 0
        Me.rbYesPropoCons.Size = New System.Drawing.Size(41, 17)
        Me.rbYesPropoCons.StringValue = "0"
        Me.rbYesPropoCons.TabIndex = 0
        Me.rbYesPropoCons.TabStop = True
        Me.rbYesPropoCons.Text = "Oui"
        Me.rbYesPropoCons.UseVisualStyleBackColor = True
        '
        'lbPermisPerdu
        '
        Me.lbPermisPerdu.AutoSize = True
        Me.lbPermisPerdu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPermisPerdu.Location = New System.Drawing.Point(13, 196)
        Me.lbPermisPerdu.Name = "lbPermisPerdu"
        Me.lbPermisPerdu.Size = New System.Drawing.Size(86, 13)
        Me.lbPermisPerdu.TabIndex = 22
        Me.lbPermisPerdu.Text = "Perte de permis?"
        '
        'txtPropoCons
        '
        Me.txtPropoCons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPropoCons.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPropoCons.BackColorString = "255,255,255,255"
        Me.txtPropoCons.CapitalizeFistLetter = False
        Me.txtPropoCons.ChangeBackColorOnFocus = True
        Me.txtPropoCons.dataColumnName = Nothing
        Me.txtPropoCons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPropoCons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPropoCons.ForeColorString = "255,0,0,0,0"
        Me.txtPropoCons.Location = New System.Drawing.Point(376, 322)
        Me.txtPropoCons.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPropoCons.MyStatus = e_ControlStatus.Normal
        Me.txtPropoCons.Name = "txtPropoCons"
        Me.txtPropoCons.SelectAllOnFocus = True
        Me.txtPropoCons.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPropoCons.Size = New System.Drawing.Size(498, 20)
        Me.txtPropoCons.TabIndex = 66
        Me.txtPropoCons.TabOnEnter = True
        '
        'lblPropoCons
        '
        Me.lblPropoCons.AutoSize = True
        Me.lblPropoCons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPropoCons.Location = New System.Drawing.Point(13, 325)
        Me.lblPropoCons.Name = "lblPropoCons"
        Me.lblPropoCons.Size = New System.Drawing.Size(131, 13)
        Me.lblPropoCons.TabIndex = 64
        Me.lblPropoCons.Text = "Proposition consommateur"
        '
        'chkShowInFact
        '
        Me.chkShowInFact.AutoSize = True
        Me.chkShowInFact.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowInFact.dataColumnName = Nothing
        Me.chkShowInFact.Location = New System.Drawing.Point(12, 396)
        Me.chkShowInFact.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkShowInFact.MyStatus = e_ControlStatus.Normal
        Me.chkShowInFact.Name = "chkShowInFact"
        Me.chkShowInFact.NumValue = 0
        Me.chkShowInFact.Size = New System.Drawing.Size(135, 17)
        Me.chkShowInFact.StringValue = "0"
        Me.chkShowInFact.TabIndex = 63
        Me.chkShowInFact.Text = "Afficher dans la facture"
        Me.chkShowInFact.UseVisualStyleBackColor = True
        '
        'pQuestionFallite
        '
        Me.pQuestionFallite.Controls.Add(Me.rbUnknownFallite)
        Me.pQuestionFallite.Controls.Add(Me.rbNonFallite)
        Me.pQuestionFallite.Controls.Add(Me.rbYesFallite)
        Me.pQuestionFallite.Location = New System.Drawing.Point(170, 345)
        Me.pQuestionFallite.Name = "pQuestionFallite"
        Me.pQuestionFallite.Size = New System.Drawing.Size(197, 20)
        Me.pQuestionFallite.TabIndex = 32
        Me.pQuestionFallite.TabStop = True
        '
        'rbUnknownFallite
        '
        Me.rbUnknownFallite.AutoSize = True
        Me.rbUnknownFallite.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbUnknownFallite.BackColorString = "0,255,255,255"
        Me.rbUnknownFallite.Checked = True
        Me.rbUnknownFallite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbUnknownFallite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbUnknownFallite.ForeColorString = "255,0,0,0,0"
        Me.rbUnknownFallite.Location = New System.Drawing.Point(101, 3)
        Me.rbUnknownFallite.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbUnknownFallite.MyStatus = e_ControlStatus.Normal
        Me.rbUnknownFallite.Name = "rbUnknownFallite"
        Me.rbUnknownFallite.NumValue = 0
        Me.rbUnknownFallite.Size = New System.Drawing.Size(95, 17)
        Me.rbUnknownFallite.StringValue = "0"
        Me.rbUnknownFallite.TabIndex = 2
        Me.rbUnknownFallite.TabStop = True
        Me.rbUnknownFallite.Text = "Pas Demander"
        Me.rbUnknownFallite.UseVisualStyleBackColor = True
        '
        'rbNonFallite
        '
        Me.rbNonFallite.AutoSize = True
        Me.rbNonFallite.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbNonFallite.BackColorString = "0,255,255,255"
        Me.rbNonFallite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbNonFallite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbNonFallite.ForeColorString = "255,0,0,0,0"
        Me.rbNonFallite.Location = New System.Drawing.Point(50, 3)
        Me.rbNonFallite.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbNonFallite.MyStatus = e_ControlStatus.Normal
        Me.rbNonFallite.Name = "rbNonFallite"
        Me.rbNonFallite.NumValue = 0
        Me.rbNonFallite.Size = New System.Drawing.Size(45, 17)
        Me.rbNonFallite.StringValue = "0"
        Me.rbNonFallite.TabIndex = 1
        Me.rbNonFallite.TabStop = True
        Me.rbNonFallite.Text = "Non"
        Me.rbNonFallite.UseVisualStyleBackColor = True
        '
        'rbYesFallite
        '
        Me.rbYesFallite.AutoSize = True
        Me.rbYesFallite.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbYesFallite.BackColorString = "0,255,255,255"
        Me.rbYesFallite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.rbYesFallite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.rbYesFallite.ForeColorString = "255,0,0,0,0"
        Me.rbYesFallite.Location = New System.Drawing.Point(3, 3)
        Me.rbYesFallite.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.rbYesFallite.MyStatus = e_ControlStatus.Normal
        Me.rbYesFallite.Name = "rbYesFallite"
        Me.rbYesFallite.NumValue = 0
        Me.rbYesFallite.Size = New System.Drawing.Size(41, 17)
        Me.rbYesFallite.StringValue = "0"
        Me.rbYesFallite.TabIndex = 0
        Me.rbYesFallite.TabStop = True
        Me.rbYesFallite.Text = "Oui"
        Me.rbYesFallite.UseVisualStyleBackColor = True
        '
        'txtFallite
        '
        Me.txtFallite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFallite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFallite.BackColorString = "255,255,255,255"
        Me.txtFallite.CapitalizeFistLetter = False
        Me.txtFallite.ChangeBackColorOnFocus = True
        Me.txtFallite.dataColumnName = Nothing
        Me.txtFallite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtFallite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtFallite.ForeColorString = "255,0,0,0,0"
        Me.txtFallite.Location = New System.Drawing.Point(376, 347)
        Me.txtFallite.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFallite.MyStatus = e_ControlStatus.Normal
        Me.txtFallite.Name = "txtFallite"
        Me.txtFallite.SelectAllOnFocus = True
        Me.txtFallite.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFallite.Size = New System.Drawing.Size(498, 20)
        Me.txtFallite.TabIndex = 33
        Me.txtFallite.TabOnEnter = True
        '
        'chkSameAdd
        '
        Me.chkSameAdd.AutoSize = True
        Me.chkSameAdd.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSameAdd.dataColumnName = Nothing
        Me.chkSameAdd.Location = New System.Drawing.Point(12, 151)
        Me.chkSameAdd.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkSameAdd.MyStatus = e_ControlStatus.Normal
        Me.chkSameAdd.Name = "chkSameAdd"
        Me.chkSameAdd.NumValue = 0
        Me.chkSameAdd.Size = New System.Drawing.Size(147, 17)
        Me.chkSameAdd.StringValue = "0"
        Me.chkSameAdd.TabIndex = 62
        Me.chkSameAdd.Text = "Meme addresse(Principal)"
        Me.chkSameAdd.UseVisualStyleBackColor = True
        '
        'lblFallite
        '
        Me.lblFallite.AutoSize = True
        Me.lblFallite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFallite.Location = New System.Drawing.Point(13, 350)
        Me.lblFallite.Name = "lblFallite"
        Me.lblFallite.Size = New System.Drawing.Size(84, 13)
        Me.lblFallite.TabIndex = 31
        Me.lblFallite.Text = "Fallite antérieur?"
        '
        'chkShowInSearch
        '
        Me.chkShowInSearch.AutoSize = True
        Me.chkShowInSearch.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShowInSearch.Checked = True
        Me.chkShowInSearch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowInSearch.dataColumnName = Nothing
        Me.chkShowInSearch.Location = New System.Drawing.Point(12, 171)
        Me.chkShowInSearch.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.chkShowInSearch.MyStatus = e_ControlStatus.Normal
        Me.chkShowInSearch.Name = "chkShowInSearch"
        Me.chkShowInSearch.NumValue = 1
        Me.chkShowInSearch.Size = New System.Drawing.Size(150, 17)
        Me.chkShowInSearch.StringValue = "1"
        Me.chkShowInSearch.TabIndex = 61
        Me.chkShowInSearch.Text = "Montrer dans la recherche"
        Me.chkShowInSearch.UseVisualStyleBackColor = True
        '
        'btChangeTypeClient
        '
        Me.btChangeTypeClient.BackColor = System.Drawing.SystemColors.Control
        Me.btChangeTypeClient.Location = New System.Drawing.Point(732, 12)
        Me.btChangeTypeClient.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btChangeTypeClient.MyStatus = e_ControlStatus.Normal
        Me.btChangeTypeClient.Name = "btChangeTypeClient"
        Me.btChangeTypeClient.RelativeControlName = Nothing
        Me.btChangeTypeClient.Size = New System.Drawing.Size(100, 21)
        Me.btChangeTypeClient.TabIndex = 60
        Me.btChangeTypeClient.Text = "Changer type"
        Me.btChangeTypeClient.UseVisualStyleBackColor = True
        Me.btChangeTypeClient.Visible = False
        '
        'btChangRel
        '
        Me.btChangRel.BackColor = System.Drawing.SystemColors.Control
        Me.btChangRel.Location = New System.Drawing.Point(626, 12)
        Me.btChangRel.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btChangRel.MyStatus = e_ControlStatus.Normal
        Me.btChangRel.Name = "btChangRel"
        Me.btChangRel.RelativeControlName = Nothing
        Me.btChangRel.Size = New System.Drawing.Size(100, 21)
        Me.btChangRel.TabIndex = 59
        Me.btChangRel.Text = "Changer relation"
        Me.btChangRel.UseVisualStyleBackColor = True
        Me.btChangRel.Visible = False
        '
        'cbCommPar
        '
        Me.cbCommPar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCommPar.AutoOrder = False
        Me.cbCommPar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbCommPar.BackColorString = "255,255,255,255"
        Me.cbCommPar.dataColumnName = Nothing
        Me.cbCommPar.DropDownHeight = 150
        Me.cbCommPar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCommPar.DropMeDownOnFocus = False
        Me.cbCommPar.FKIDAsso = 0
        Me.cbCommPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCommPar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbCommPar.ForeColorString = "255,0,0,0,0"
        Me.cbCommPar.FormattingEnabled = True
        Me.cbCommPar.IntegralHeight = False
        Me.cbCommPar.Items.AddRange(New Object() {"F", "M"})
        Me.cbCommPar.Location = New System.Drawing.Point(771, 114)
        Me.cbCommPar.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbCommPar.Name = "cbCommPar"
        Me.cbCommPar.Read_Only = False
        Me.cbCommPar.Size = New System.Drawing.Size(102, 21)
        Me.cbCommPar.TabIndex = 58
        Me.cbCommPar.TabOnEnter = True
        Me.cbCommPar.TextColorColumn = ""
        '
        'txtWebSite
        '
        Me.txtWebSite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtWebSite.BackColorString = "255,255,255,255"
        Me.txtWebSite.CapitalizeFistLetter = False
        Me.txtWebSite.ChangeBackColorOnFocus = True
        Me.txtWebSite.dataColumnName = Nothing
        Me.txtWebSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtWebSite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtWebSite.ForeColorString = "255,0,0,0,0"
        Me.txtWebSite.Location = New System.Drawing.Point(575, 76)
        Me.txtWebSite.MaxLength = 250
        Me.txtWebSite.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtWebSite.MyStatus = e_ControlStatus.Normal
        Me.txtWebSite.Name = "txtWebSite"
        Me.txtWebSite.SelectAllOnFocus = True
        Me.txtWebSite.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtWebSite.Size = New System.Drawing.Size(165, 20)
        Me.txtWebSite.TabIndex = 56
        Me.txtWebSite.TabOnEnter = True
        '
        'lblWebSite
        '
        Me.lblWebSite.AutoSize = True
        Me.lblWebSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWebSite.Location = New System.Drawing.Point(572, 60)
        Me.lblWebSite.Name = "lblWebSite"
        Me.lblWebSite.Size = New System.Drawing.Size(48, 13)
        Me.lblWebSite.TabIndex = 57
        Me.lblWebSite.Text = "Site web"
        '
        'lblCommPar
        '
        Me.lblCommPar.AutoSize = True
        Me.lblCommPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommPar.Location = New System.Drawing.Point(770, 98)
        Me.lblCommPar.Name = "lblCommPar"
        Me.lblCommPar.Size = New System.Drawing.Size(89, 13)
        Me.lblCommPar.TabIndex = 55
        Me.lblCommPar.Text = "Communiquer par"
        '
        'ucddDepuisLe
        '
        Me.ucddDepuisLe.BackColor = System.Drawing.Color.Transparent
        Me.ucddDepuisLe.ChangedValue = False
        Me.ucddDepuisLe.CurrentLangCode = "FR"
        Me.ucddDepuisLe.dataColumnName = Nothing
        Me.ucddDepuisLe.DisplayFormat = EvrorenDateFormat.JJ_MMM_AAAA
        Me.ucddDepuisLe.EditFormat = EvrorenDateFormat.JJ_mm_AAAA
        Me.ucddDepuisLe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucddDepuisLe.KeepHours = True
        Me.ucddDepuisLe.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ucddDepuisLe.Location = New System.Drawing.Point(667, 114)
        Me.ucddDepuisLe.Margin = New System.Windows.Forms.Padding(5)
        Me.ucddDepuisLe.MaximumSize = New System.Drawing.Size(16667, 31)
        Me.ucddDepuisLe.MinimumSize = New System.Drawing.Size(0, 20)
        Me.ucddDepuisLe.MskBackColor = System.Drawing.SystemColors.Window
        Me.ucddDepuisLe.mskText = "  -   -"
        Me.ucddDepuisLe.MyDefaultColors = System.Drawing.Color.Transparent
        Me.ucddDepuisLe.MyStatus = e_ControlStatus.Normal
        Me.ucddDepuisLe.Name = "ucddDepuisLe"
        Me.ucddDepuisLe.Read_Only = False
        Me.ucddDepuisLe.SaveDate = True
        Me.ucddDepuisLe.ScanMyChildrenForTraduction = False
        Me.ucddDepuisLe.Separator = "-"
        Me.ucddDepuisLe.ShowCalandarOver = False
        Me.ucddDepuisLe.ShowCalandarRightAlinged = False
        Me.ucddDepuisLe.Size = New System.Drawing.Size(97, 20)
        Me.ucddDepuisLe.TabIndex = 15
        Me.ucddDepuisLe.UiColors = Nothing
        Me.ucddDepuisLe.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'lblDepuisLe
        '
        Me.lblDepuisLe.AutoSize = True
        Me.lblDepuisLe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDepuisLe.Location = New System.Drawing.Point(667, 98)
        Me.lblDepuisLe.Name = "lblDepuisLe"
        Me.lblDepuisLe.Size = New System.Drawing.Size(51, 13)
        Me.lblDepuisLe.TabIndex = 53
        Me.lblDepuisLe.Text = "Depuis le"
        '
        'btCopyAdress
        '
        Me.btCopyAdress.BackColor = System.Drawing.SystemColors.Control
        Me.btCopyAdress.Location = New System.Drawing.Point(520, 12)
        Me.btCopyAdress.MyDefaultColors = System.Drawing.Color.Empty
        Me.btCopyAdress.MyStatus = e_ControlStatus.Normal
        Me.btCopyAdress.Name = "btCopyAdress"
        Me.btCopyAdress.RelativeControlName = Nothing
        Me.btCopyAdress.Size = New System.Drawing.Size(100, 21)
        Me.btCopyAdress.TabIndex = 51
        Me.btCopyAdress.Text = "Copy addr princ"
        Me.btCopyAdress.UseVisualStyleBackColor = True
        '
        'ucEmailClient
        '
        Me.ucEmailClient.BackColor = System.Drawing.Color.White
        Me.ucEmailClient.Client = 0
        Me.ucEmailClient.Location = New System.Drawing.Point(351, 76)
        Me.ucEmailClient.Name = "ucEmailClient"
        Me.ucEmailClient.Read_Only = False
        Me.ucEmailClient.Size = New System.Drawing.Size(218, 20)
        Me.ucEmailClient.TabIndex = 7
        Me.ucEmailClient.User = Nothing
        '
        'cbOccupation
        '
        Me.cbOccupation.AutoOrder = False
        Me.cbOccupation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbOccupation.BackColorString = "255,255,255,255"
        Me.cbOccupation.dataColumnName = Nothing
        Me.cbOccupation.DropDownHeight = 150
        Me.cbOccupation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOccupation.DropDownWidth = 300
        Me.cbOccupation.DropMeDownOnFocus = False
        Me.cbOccupation.EnableAjout = False
        Me.cbOccupation.FKIDAsso = 0
        Me.cbOccupation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbOccupation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbOccupation.ForeColorString = "255,0,0,0,0"
        Me.cbOccupation.FormattingEnabled = True
        Me.cbOccupation.IntegralHeight = False
        Me.cbOccupation.Langue = ""
        Me.cbOccupation.Location = New System.Drawing.Point(491, 114)
        Me.cbOccupation.m_user = Nothing
        Me.cbOccupation.MaxDropDownItems = 20
        Me.cbOccupation.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbOccupation.Name = "cbOccupation"
        Me.cbOccupation.Read_Only = False
        Me.cbOccupation.Size = New System.Drawing.Size(168, 21)
        Me.cbOccupation.TabIndex = 14
        Me.cbOccupation.TabOnEnter = True
        Me.cbOccupation.TextColorColumn = ""
        Me.cbOccupation.TypeProf = Nothing
        Me.cbOccupation.ValueMembers = "Code"
        '
        'lblRemarque
        '
        Me.lblRemarque.AutoSize = True
        Me.lblRemarque.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemarque.Location = New System.Drawing.Point(13, 379)
        Me.lblRemarque.Name = "lblRemarque"
        Me.lblRemarque.Size = New System.Drawing.Size(56, 13)
        Me.lblRemarque.TabIndex = 31
        Me.lblRemarque.Text = "Remarque"
        '
        'txtRemarque
        '
        Me.txtRemarque.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRemarque.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRemarque.BackColorString = "255,255,255,255"
        Me.txtRemarque.CapitalizeFistLetter = False
        Me.txtRemarque.ChangeBackColorOnFocus = True
        Me.txtRemarque.dataColumnName = Nothing
        Me.txtRemarque.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtRemarque.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtRemarque.ForeColorString = "255,0,0,0,0"
        Me.txtRemarque.Location = New System.Drawing.Point(173, 376)
        Me.txtRemarque.Multiline = True
        Me.txtRemarque.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRemarque.MyStatus = e_ControlStatus.Normal
        Me.txtRemarque.Name = "txtRemarque"
        Me.txtRemarque.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRemarque.SelectAllOnFocus = False
        Me.txtRemarque.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRemarque.Size = New System.Drawing.Size(677, 37)
        Me.txtRemarque.TabIndex = 32
        Me.txtRemarque.TabOnEnter = True
        '
        'lblAtt
        '
        Me.lblAtt.AutoSize = True
        Me.lblAtt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAtt.Location = New System.Drawing.Point(247, 98)
        Me.lblAtt.Name = "lblAtt"
        Me.lblAtt.Size = New System.Drawing.Size(53, 13)
        Me.lblAtt.TabIndex = 50
        Me.lblAtt.Text = "Envoi Att."
        '
        'txtEnvoiAtt
        '
        Me.txtEnvoiAtt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEnvoiAtt.BackColorString = "255,255,255,255"
        Me.txtEnvoiAtt.CapitalizeFistLetter = True
        Me.txtEnvoiAtt.ChangeBackColorOnFocus = True
        Me.txtEnvoiAtt.dataColumnName = Nothing
        Me.txtEnvoiAtt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtEnvoiAtt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtEnvoiAtt.ForeColorString = "255,0,0,0,0"
        Me.txtEnvoiAtt.Location = New System.Drawing.Point(250, 115)
        Me.txtEnvoiAtt.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEnvoiAtt.MyStatus = e_ControlStatus.Normal
        Me.txtEnvoiAtt.Name = "txtEnvoiAtt"
        Me.txtEnvoiAtt.SelectAllOnFocus = True
        Me.txtEnvoiAtt.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtEnvoiAtt.Size = New System.Drawing.Size(140, 20)
        Me.txtEnvoiAtt.TabIndex = 12
        Me.txtEnvoiAtt.TabOnEnter = True
        '
        'BottomMarker
        '
        Me.BottomMarker.AutoSize = True
        Me.BottomMarker.BackColor = System.Drawing.Color.Red
        Me.BottomMarker.Location = New System.Drawing.Point(801, 429)
        Me.BottomMarker.Name = "BottomMarker"
        Me.BottomMarker.Size = New System.Drawing.Size(19, 13)
        Me.BottomMarker.TabIndex = 2
        Me.BottomMarker.Text = "    "
        '
        'cbEmployeur
        '
        Me.cbEmployeur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbEmployeur.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbEmployeur.BackColorString = "255,255,255,255"
        Me.cbEmployeur.CapitalizeFistLetter = False
        Me.cbEmployeur.ChangeBackColorOnFocus = True
        Me.cbEmployeur.dataColumnName = Nothing
        Me.cbEmployeur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbEmployeur.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbEmployeur.ForeColorString = "255,0,0,0,0"
        Me.cbEmployeur.Location = New System.Drawing.Point(635, 166)
        Me.cbEmployeur.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbEmployeur.MyStatus = e_ControlStatus.Normal
        Me.cbEmployeur.Name = "cbEmployeur"
        Me.cbEmployeur.SelectAllOnFocus = True
        Me.cbEmployeur.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbEmployeur.Size = New System.Drawing.Size(238, 20)
        Me.cbEmployeur.TabIndex = 18
        Me.cbEmployeur.TabOnEnter = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.radUnknownCote)
        Me.Panel4.Controls.Add(Me.radNoCote)
        Me.Panel4.Controls.Add(Me.radYesCote)
        Me.Panel4.Location = New System.Drawing.Point(170, 294)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(197, 20)
        Me.Panel4.TabIndex = 29
        Me.Panel4.TabStop = True
        '
        'radUnknownCote
        '
        Me.radUnknownCote.AutoSize = True
        Me.radUnknownCote.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radUnknownCote.BackColorString = "0,255,255,255"
        Me.radUnknownCote.Checked = True
        Me.radUnknownCote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radUnknownCote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radUnknownCote.ForeColorString = "255,0,0,0,0"
        Me.radUnknownCote.Location = New System.Drawing.Point(101, 3)
        Me.radUnknownCote.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radUnknownCote.MyStatus = e_ControlStatus.Normal
        Me.radUnknownCote.Name = "radUnknownCote"
        Me.radUnknownCote.NumValue = 0
        Me.radUnknownCote.Size = New System.Drawing.Size(95, 17)
        Me.radUnknownCote.StringValue = "0"
        Me.radUnknownCote.TabIndex = 2
        Me.radUnknownCote.TabStop = True
        Me.radUnknownCote.Text = "Pas Demander"
        Me.radUnknownCote.UseVisualStyleBackColor = True
        '
        'radNoCote
        '
        Me.radNoCote.AutoSize = True
        Me.radNoCote.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radNoCote.BackColorString = "0,255,255,255"
        Me.radNoCote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radNoCote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radNoCote.ForeColorString = "255,0,0,0,0"
        Me.radNoCote.Location = New System.Drawing.Point(50, 3)
        Me.radNoCote.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radNoCote.MyStatus = e_ControlStatus.Normal
        Me.radNoCote.Name = "radNoCote"
        Me.radNoCote.NumValue = 0
        Me.radNoCote.Size = New System.Drawing.Size(45, 17)
        Me.radNoCote.StringValue = "0"
        Me.radNoCote.TabIndex = 1
        Me.radNoCote.TabStop = True
        Me.radNoCote.Text = "Non"
        Me.radNoCote.UseVisualStyleBackColor = True
        '
        'radYesCote
        '
        Me.radYesCote.AutoSize = True
        Me.radYesCote.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radYesCote.BackColorString = "0,255,255,255"
        Me.radYesCote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radYesCote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radYesCote.ForeColorString = "255,0,0,0,0"
        Me.radYesCote.Location = New System.Drawing.Point(3, 3)
        Me.radYesCote.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radYesCote.MyStatus = e_ControlStatus.Normal
        Me.radYesCote.Name = "radYesCote"
        Me.radYesCote.NumValue = 0
        Me.radYesCote.Size = New System.Drawing.Size(41, 17)
        Me.radYesCote.StringValue = "0"
        Me.radYesCote.TabIndex = 0
        Me.radYesCote.TabStop = True
        Me.radYesCote.Text = "Oui"
        Me.radYesCote.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.radUnknownDejaAnnul)
        Me.Panel3.Controls.Add(Me.radNoDejaAnnul)
        Me.Panel3.Controls.Add(Me.radYesDejaAnnul)
        Me.Panel3.Location = New System.Drawing.Point(170, 268)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(197, 20)
        Me.Panel3.TabIndex = 26
        Me.Panel3.TabStop = True
        '
        'radUnknownDejaAnnul
        '
        Me.radUnknownDejaAnnul.AutoSize = True
        Me.radUnknownDejaAnnul.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radUnknownDejaAnnul.BackColorString = "0,255,255,255"
        Me.radUnknownDejaAnnul.Checked = True
        Me.radUnknownDejaAnnul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radUnknownDejaAnnul.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radUnknownDejaAnnul.ForeColorString = "255,0,0,0,0"
        Me.radUnknownDejaAnnul.Location = New System.Drawing.Point(101, 3)
        Me.radUnknownDejaAnnul.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radUnknownDejaAnnul.MyStatus = e_ControlStatus.Normal
        Me.radUnknownDejaAnnul.Name = "radUnknownDejaAnnul"
        Me.radUnknownDejaAnnul.NumValue = 0
        Me.radUnknownDejaAnnul.Size = New System.Drawing.Size(95, 17)
        Me.radUnknownDejaAnnul.StringValue = "0"
        Me.radUnknownDejaAnnul.TabIndex = 2
        Me.radUnknownDejaAnnul.TabStop = True
        Me.radUnknownDejaAnnul.Text = "Pas Demander"
        Me.radUnknownDejaAnnul.UseVisualStyleBackColor = True
        '
        'radNoDejaAnnul
        '
        Me.radNoDejaAnnul.AutoSize = True
        Me.radNoDejaAnnul.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radNoDejaAnnul.BackColorString = "0,255,255,255"
        Me.radNoDejaAnnul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radNoDejaAnnul.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radNoDejaAnnul.ForeColorString = "255,0,0,0,0"
        Me.radNoDejaAnnul.Location = New System.Drawing.Point(50, 3)
        Me.radNoDejaAnnul.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radNoDejaAnnul.MyStatus = e_ControlStatus.Normal
        Me.radNoDejaAnnul.Name = "radNoDejaAnnul"
        Me.radNoDejaAnnul.NumValue = 0
        Me.radNoDejaAnnul.Size = New System.Drawing.Size(45, 17)
        Me.radNoDejaAnnul.StringValue = "0"
        Me.radNoDejaAnnul.TabIndex = 1
        Me.radNoDejaAnnul.TabStop = True
        Me.radNoDejaAnnul.Text = "Non"
        Me.radNoDejaAnnul.UseVisualStyleBackColor = True
        '
        'radYesDejaAnnul
        '
        Me.radYesDejaAnnul.AutoSize = True
        Me.radYesDejaAnnul.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radYesDejaAnnul.BackColorString = "0,255,255,255"
        Me.radYesDejaAnnul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radYesDejaAnnul.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radYesDejaAnnul.ForeColorString = "255,0,0,0,0"
        Me.radYesDejaAnnul.Location = New System.Drawing.Point(3, 3)
        Me.radYesDejaAnnul.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radYesDejaAnnul.MyStatus = e_ControlStatus.Normal
        Me.radYesDejaAnnul.Name = "radYesDejaAnnul"
        Me.radYesDejaAnnul.NumValue = 0
        Me.radYesDejaAnnul.Size = New System.Drawing.Size(41, 17)
        Me.radYesDejaAnnul.StringValue = "0"
        Me.radYesDejaAnnul.TabIndex = 0
        Me.radYesDejaAnnul.TabStop = True
        Me.radYesDejaAnnul.Text = "Oui"
        Me.radYesDejaAnnul.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.radUnknownContrat)
        Me.Panel2.Controls.Add(Me.radNoContrat)
        Me.Panel2.Controls.Add(Me.radYesContrat)
        Me.Panel2.Location = New System.Drawing.Point(170, 242)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(197, 20)
        Me.Panel2.TabIndex = 23
        Me.Panel2.TabStop = True
        '
        'radUnknownContrat
        '
        Me.radUnknownContrat.AutoSize = True
        Me.radUnknownContrat.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radUnknownContrat.BackColorString = "0,255,255,255"
        Me.radUnknownContrat.Checked = True
        Me.radUnknownContrat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radUnknownContrat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radUnknownContrat.ForeColorString = "255,0,0,0,0"
        Me.radUnknownContrat.Location = New System.Drawing.Point(101, 3)
        Me.radUnknownContrat.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radUnknownContrat.MyStatus = e_ControlStatus.Normal
        Me.radUnknownContrat.Name = "radUnknownContrat"
        Me.radUnknownContrat.NumValue = 0
        Me.radUnknownContrat.Size = New System.Drawing.Size(95, 17)
        Me.radUnknownContrat.StringValue = "0"
        Me.radUnknownContrat.TabIndex = 2
        Me.radUnknownContrat.TabStop = True
        Me.radUnknownContrat.Text = "Pas Demander"
        Me.radUnknownContrat.UseVisualStyleBackColor = True
        '
        'radNoContrat
        '
        Me.radNoContrat.AutoSize = True
        Me.radNoContrat.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radNoContrat.BackColorString = "0,255,255,255"
        Me.radNoContrat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radNoContrat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radNoContrat.ForeColorString = "255,0,0,0,0"
        Me.radNoContrat.Location = New System.Drawing.Point(50, 3)
        Me.radNoContrat.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radNoContrat.MyStatus = e_ControlStatus.Normal
        Me.radNoContrat.Name = "radNoContrat"
        Me.radNoContrat.NumValue = 0
        Me.radNoContrat.Size = New System.Drawing.Size(45, 17)
        Me.radNoContrat.StringValue = "0"
        Me.radNoContrat.TabIndex = 1
        Me.radNoContrat.TabStop = True
        Me.radNoContrat.Text = "Non"
        Me.radNoContrat.UseVisualStyleBackColor = True
        '
        'radYesContrat
        '
        Me.radYesContrat.AutoSize = True
        Me.radYesContrat.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radYesContrat.BackColorString = "0,255,255,255"
        Me.radYesContrat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radYesContrat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radYesContrat.ForeColorString = "255,0,0,0,0"
        Me.radYesContrat.Location = New System.Drawing.Point(3, 3)
        Me.radYesContrat.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radYesContrat.MyStatus = e_ControlStatus.Normal
        Me.radYesContrat.Name = "radYesContrat"
        Me.radYesContrat.NumValue = 0
        Me.radYesContrat.Size = New System.Drawing.Size(41, 17)
        Me.radYesContrat.StringValue = "0"
        Me.radYesContrat.TabIndex = 0
        Me.radYesContrat.TabStop = True
        Me.radYesContrat.Text = "Oui"
        Me.radYesContrat.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.radUnknownAntecedents)
        Me.Panel1.Controls.Add(Me.radNoAntecedents)
        Me.Panel1.Controls.Add(Me.radYesAntecedents)
        Me.Panel1.Location = New System.Drawing.Point(170, 217)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(197, 20)
        Me.Panel1.TabIndex = 20
        Me.Panel1.TabStop = True
        '
        'radUnknownAntecedents
        '
        Me.radUnknownAntecedents.AutoSize = True
        Me.radUnknownAntecedents.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radUnknownAntecedents.BackColorString = "0,255,255,255"
        Me.radUnknownAntecedents.Checked = True
        Me.radUnknownAntecedents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radUnknownAntecedents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radUnknownAntecedents.ForeColorString = "255,0,0,0,0"
        Me.radUnknownAntecedents.Location = New System.Drawing.Point(101, 3)
        Me.radUnknownAntecedents.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radUnknownAntecedents.MyStatus = e_ControlStatus.Normal
        Me.radUnknownAntecedents.Name = "radUnknownAntecedents"
        Me.radUnknownAntecedents.NumValue = 0
        Me.radUnknownAntecedents.Size = New System.Drawing.Size(95, 17)
        Me.radUnknownAntecedents.StringValue = "0"
        Me.radUnknownAntecedents.TabIndex = 2
        Me.radUnknownAntecedents.TabStop = True
        Me.radUnknownAntecedents.Text = "Pas Demander"
        Me.radUnknownAntecedents.UseVisualStyleBackColor = True
        '
        'radNoAntecedents
        '
        Me.radNoAntecedents.AutoSize = True
        Me.radNoAntecedents.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radNoAntecedents.BackColorString = "0,255,255,255"
        Me.radNoAntecedents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radNoAntecedents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radNoAntecedents.ForeColorString = "255,0,0,0,0"
        Me.radNoAntecedents.Location = New System.Drawing.Point(50, 3)
        Me.radNoAntecedents.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radNoAntecedents.MyStatus = e_ControlStatus.Normal
        Me.radNoAntecedents.Name = "radNoAntecedents"
        Me.radNoAntecedents.NumValue = 0
        Me.radNoAntecedents.Size = New System.Drawing.Size(45, 17)
        Me.radNoAntecedents.StringValue = "0"
        Me.radNoAntecedents.TabIndex = 1
        Me.radNoAntecedents.TabStop = True
        Me.radNoAntecedents.Text = "Non"
        Me.radNoAntecedents.UseVisualStyleBackColor = True
        '
        'radYesAntecedents
        '
        Me.radYesAntecedents.AutoSize = True
        Me.radYesAntecedents.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.radYesAntecedents.BackColorString = "0,255,255,255"
        Me.radYesAntecedents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.radYesAntecedents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.radYesAntecedents.ForeColorString = "255,0,0,0,0"
        Me.radYesAntecedents.Location = New System.Drawing.Point(3, 3)
        Me.radYesAntecedents.MyDefaultColors = System.Drawing.SystemColors.ControlText
        Me.radYesAntecedents.MyStatus = e_ControlStatus.Normal
        Me.radYesAntecedents.Name = "radYesAntecedents"
        Me.radYesAntecedents.NumValue = 0
        Me.radYesAntecedents.Size = New System.Drawing.Size(41, 17)
        Me.radYesAntecedents.StringValue = "0"
        Me.radYesAntecedents.TabIndex = 0
        Me.radYesAntecedents.TabStop = True
        Me.radYesAntecedents.Text = "Oui"
        Me.radYesAntecedents.UseVisualStyleBackColor = True
        '
        'txtNoteCote
        '
        Me.txtNoteCote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoteCote.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteCote.BackColorString = "255,255,255,255"
        Me.txtNoteCote.CapitalizeFistLetter = False
        Me.txtNoteCote.ChangeBackColorOnFocus = True
        Me.txtNoteCote.dataColumnName = Nothing
        Me.txtNoteCote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoteCote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoteCote.ForeColorString = "255,0,0,0,0"
        Me.txtNoteCote.Location = New System.Drawing.Point(376, 296)
        Me.txtNoteCote.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteCote.MyStatus = e_ControlStatus.Normal
        Me.txtNoteCote.Name = "txtNoteCote"
        Me.txtNoteCote.SelectAllOnFocus = True
        Me.txtNoteCote.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteCote.Size = New System.Drawing.Size(498, 20)
        Me.txtNoteCote.TabIndex = 30
        Me.txtNoteCote.TabOnEnter = True
        '
        'lblCote
        '
        Me.lblCote.AutoSize = True
        Me.lblCote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCote.Location = New System.Drawing.Point(13, 299)
        Me.lblCote.Name = "lblCote"
        Me.lblCote.Size = New System.Drawing.Size(152, 13)
        Me.lblCote.TabIndex = 28
        Me.lblCote.Text = "Consentement cote de crédit ?"
        '
        'txtNoteDejaAnnul
        '
        Me.txtNoteDejaAnnul.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoteDejaAnnul.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteDejaAnnul.BackColorString = "255,255,255,255"
        Me.txtNoteDejaAnnul.CapitalizeFistLetter = False
        Me.txtNoteDejaAnnul.ChangeBackColorOnFocus = True
        Me.txtNoteDejaAnnul.dataColumnName = Nothing
        Me.txtNoteDejaAnnul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoteDejaAnnul.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoteDejaAnnul.ForeColorString = "255,0,0,0,0"
        Me.txtNoteDejaAnnul.Location = New System.Drawing.Point(376, 270)
        Me.txtNoteDejaAnnul.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteDejaAnnul.MyStatus = e_ControlStatus.Normal
        Me.txtNoteDejaAnnul.Name = "txtNoteDejaAnnul"
        Me.txtNoteDejaAnnul.SelectAllOnFocus = True
        Me.txtNoteDejaAnnul.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteDejaAnnul.Size = New System.Drawing.Size(498, 20)
        Me.txtNoteDejaAnnul.TabIndex = 27
        Me.txtNoteDejaAnnul.TabOnEnter = True
        '
        'lblDejaAnnul
        '
        Me.lblDejaAnnul.AutoSize = True
        Me.lblDejaAnnul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDejaAnnul.Location = New System.Drawing.Point(13, 271)
        Me.lblDejaAnnul.Name = "lblDejaAnnul"
        Me.lblDejaAnnul.Size = New System.Drawing.Size(138, 13)
        Me.lblDejaAnnul.TabIndex = 25
        Me.lblDejaAnnul.Text = "Déjà été annulé ou refusé ?"
        '
        'txtNoteContrat
        '
        Me.txtNoteContrat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoteContrat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteContrat.BackColorString = "255,255,255,255"
        Me.txtNoteContrat.CapitalizeFistLetter = False
        Me.txtNoteContrat.ChangeBackColorOnFocus = True
        Me.txtNoteContrat.dataColumnName = Nothing
        Me.txtNoteContrat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoteContrat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoteContrat.ForeColorString = "255,0,0,0,0"
        Me.txtNoteContrat.Location = New System.Drawing.Point(376, 244)
        Me.txtNoteContrat.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteContrat.MyStatus = e_ControlStatus.Normal
        Me.txtNoteContrat.Name = "txtNoteContrat"
        Me.txtNoteContrat.SelectAllOnFocus = True
        Me.txtNoteContrat.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteContrat.Size = New System.Drawing.Size(498, 20)
        Me.txtNoteContrat.TabIndex = 24
        Me.txtNoteContrat.TabOnEnter = True
        '
        'lblContrat
        '
        Me.lblContrat.AutoSize = True
        Me.lblContrat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContrat.Location = New System.Drawing.Point(13, 245)
        Me.lblContrat.Name = "lblContrat"
        Me.lblContrat.Size = New System.Drawing.Size(116, 13)
        Me.lblContrat.TabIndex = 22
        Me.lblContrat.Text = "Contrat courtier client ?"
        '
        'txtNoteAntecedents
        '
        Me.txtNoteAntecedents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNoteAntecedents.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteAntecedents.BackColorString = "255,255,255,255"
        Me.txtNoteAntecedents.CapitalizeFistLetter = False
        Me.txtNoteAntecedents.ChangeBackColorOnFocus = True
        Me.txtNoteAntecedents.dataColumnName = Nothing
        Me.txtNoteAntecedents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNoteAntecedents.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNoteAntecedents.ForeColorString = "255,0,0,0,0"
        Me.txtNoteAntecedents.Location = New System.Drawing.Point(376, 219)
        Me.txtNoteAntecedents.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteAntecedents.MyStatus = e_ControlStatus.Normal
        Me.txtNoteAntecedents.Name = "txtNoteAntecedents"
        Me.txtNoteAntecedents.SelectAllOnFocus = True
        Me.txtNoteAntecedents.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNoteAntecedents.Size = New System.Drawing.Size(498, 20)
        Me.txtNoteAntecedents.TabIndex = 21
        Me.txtNoteAntecedents.TabOnEnter = True
        '
        'lblAntecedents
        '
        Me.lblAntecedents.AutoSize = True
        Me.lblAntecedents.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAntecedents.Location = New System.Drawing.Point(13, 220)
        Me.lblAntecedents.Name = "lblAntecedents"
        Me.lblAntecedents.Size = New System.Drawing.Size(128, 13)
        Me.lblAntecedents.TabIndex = 19
        Me.lblAntecedents.Text = "Antécédents Judiciaires ?"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(845, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Age"
        '
        'txtAge
        '
        Me.txtAge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAge.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAge.BackColorString = "255,255,255,255"
        Me.txtAge.CapitalizeFistLetter = False
        Me.txtAge.ChangeBackColorOnFocus = True
        Me.txtAge.dataColumnName = Nothing
        Me.txtAge.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtAge.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtAge.ForeColorString = "255,0,0,0,0"
        Me.txtAge.Location = New System.Drawing.Point(845, 76)
        Me.txtAge.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAge.MyStatus = e_ControlStatus.Normal
        Me.txtAge.Name = "txtAge"
        Me.txtAge.ReadOnly = True
        Me.txtAge.SelectAllOnFocus = True
        Me.txtAge.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtAge.Size = New System.Drawing.Size(27, 20)
        Me.txtAge.TabIndex = 9
        Me.txtAge.TabOnEnter = True
        '
        'txtNomSalut
        '
        Me.txtNomSalut.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNomSalut.BackColorString = "255,255,255,255"
        Me.txtNomSalut.CapitalizeFistLetter = True
        Me.txtNomSalut.ChangeBackColorOnFocus = True
        Me.txtNomSalut.dataColumnName = Nothing
        Me.txtNomSalut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNomSalut.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNomSalut.ForeColorString = "255,0,0,0,0"
        Me.txtNomSalut.Location = New System.Drawing.Point(120, 115)
        Me.txtNomSalut.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNomSalut.MyStatus = e_ControlStatus.Normal
        Me.txtNomSalut.Name = "txtNomSalut"
        Me.txtNomSalut.SelectAllOnFocus = True
        Me.txtNomSalut.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNomSalut.Size = New System.Drawing.Size(124, 20)
        Me.txtNomSalut.TabIndex = 11
        Me.txtNomSalut.TabOnEnter = True
        '
        'lblSalut
        '
        Me.lblSalut.AutoSize = True
        Me.lblSalut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSalut.Location = New System.Drawing.Point(117, 99)
        Me.lblSalut.Name = "lblSalut"
        Me.lblSalut.Size = New System.Drawing.Size(56, 13)
        Me.lblSalut.TabIndex = 19
        Me.lblSalut.Text = "Nom Salut"
        '
        'btnDisable
        '
        Me.btnDisable.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDisable.Image = CType(resources.GetObject("btnDisable.Image"), System.Drawing.Image)
        Me.btnDisable.Location = New System.Drawing.Point(845, 0)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(28, 16)
        Me.btnDisable.TabIndex = 45
        Me.btnDisable.TabStop = False
        Me.btnDisable.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(845, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(28, 16)
        Me.btnClose.TabIndex = 42
        Me.btnClose.TabStop = False
        '
        'cbStatus
        '
        Me.cbStatus.AutoOrder = False
        Me.cbStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbStatus.BackColorString = "255,255,255,255"
        Me.cbStatus.dataColumnName = Nothing
        Me.cbStatus.DropDownHeight = 150
        Me.cbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStatus.DropMeDownOnFocus = False
        Me.cbStatus.FKIDAsso = 0
        Me.cbStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbStatus.ForeColorString = "255,0,0,0,0"
        Me.cbStatus.FormattingEnabled = True
        Me.cbStatus.IntegralHeight = False
        Me.cbStatus.Items.AddRange(New Object() {"F", "M"})
        Me.cbStatus.Location = New System.Drawing.Point(396, 114)
        Me.cbStatus.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbStatus.Name = "cbStatus"
        Me.cbStatus.Read_Only = False
        Me.cbStatus.Size = New System.Drawing.Size(89, 21)
        Me.cbStatus.TabIndex = 13
        Me.cbStatus.TabOnEnter = True
        Me.cbStatus.TextColorColumn = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(393, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Statut"
        '
        'cbSalutation
        '
        Me.cbSalutation.AutoOrder = False
        Me.cbSalutation.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbSalutation.BackColorString = "255,255,255,255"
        Me.cbSalutation.dataColumnName = Nothing
        Me.cbSalutation.DropDownHeight = 150
        Me.cbSalutation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSalutation.DropMeDownOnFocus = False
        Me.cbSalutation.FKIDAsso = 0
        Me.cbSalutation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSalutation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbSalutation.ForeColorString = "255,0,0,0,0"
        Me.cbSalutation.FormattingEnabled = True
        Me.cbSalutation.IntegralHeight = False
        Me.cbSalutation.Items.AddRange(New Object() {"F", "M"})
        Me.cbSalutation.Location = New System.Drawing.Point(16, 116)
        Me.cbSalutation.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbSalutation.Name = "cbSalutation"
        Me.cbSalutation.Read_Only = False
        Me.cbSalutation.Size = New System.Drawing.Size(98, 21)
        Me.cbSalutation.TabIndex = 10
        Me.cbSalutation.TabOnEnter = True
        Me.cbSalutation.TextColorColumn = ""
        '
        'cbCategorie
        '
        Me.cbCategorie.AutoOrder = False
        Me.cbCategorie.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbCategorie.BackColorString = "255,255,255,255"
        Me.cbCategorie.dataColumnName = Nothing
        Me.cbCategorie.DropDownHeight = 150
        Me.cbCategorie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCategorie.DropMeDownOnFocus = False
        Me.cbCategorie.FKIDAsso = 0
        Me.cbCategorie.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCategorie.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbCategorie.ForeColorString = "255,0,0,0,0"
        Me.cbCategorie.FormattingEnabled = True
        Me.cbCategorie.IntegralHeight = False
        Me.cbCategorie.Items.AddRange(New Object() {"F", "M"})
        Me.cbCategorie.Location = New System.Drawing.Point(439, 165)
        Me.cbCategorie.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbCategorie.Name = "cbCategorie"
        Me.cbCategorie.Read_Only = False
        Me.cbCategorie.Size = New System.Drawing.Size(188, 21)
        Me.cbCategorie.TabIndex = 17
        Me.cbCategorie.TabOnEnter = True
        Me.cbCategorie.TextColorColumn = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(13, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Salutation / Courrier"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(436, 150)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Catégorie"
        '
        'txtAdresse
        '
        Me.txtAdresse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdresse.APP = ""
        Me.txtAdresse.BackColor = System.Drawing.SystemColors.Window
        Me.txtAdresse.CPPostal = ""
        Me.txtAdresse.Location = New System.Drawing.Point(472, 37)
        Me.txtAdresse.MaximumSize = New System.Drawing.Size(10000, 20)
        Me.txtAdresse.MinimumSize = New System.Drawing.Size(0, 20)
        Me.txtAdresse.MyStatus = e_ControlStatus.Normal
        Me.txtAdresse.Name = "txtAdresse"
        Me.txtAdresse.Province = ""
        Me.txtAdresse.Read_Only = False
        Me.txtAdresse.Rue = ""
        Me.txtAdresse.Size = New System.Drawing.Size(402, 20)
        Me.txtAdresse.TabIndex = 3
        Me.txtAdresse.txtBackColor = System.Drawing.SystemColors.Window
        Me.txtAdresse.UiColors = c
        Me.txtAdresse.Value = ""
        Me.txtAdresse.Ville = ""
        '
        'lblTitre
        '
        Me.lblTitre.AutoAddMeInTraduction = True
        Me.lblTitre.AutoSize = True
        Me.lblTitre.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblTitre.BackColorString = "255,240,240,240"
        Me.lblTitre.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTitre.ForeColorString = "255,0,0,0,1"
        Me.lblTitre.Location = New System.Drawing.Point(30, -2)
        Me.lblTitre.Name = "lblTitre"
        Me.lblTitre.Size = New System.Drawing.Size(87, 20)
        Me.lblTitre.TabIndex = 0
        Me.lblTitre.Text = "Assuré(e)"
        '
        'ucNaissance
        '
        Me.ucNaissance.BackColor = System.Drawing.Color.Transparent
        Me.ucNaissance.ChangedValue = False
        Me.ucNaissance.CurrentLangCode = "FR"
        Me.ucNaissance.dataColumnName = Nothing
        Me.ucNaissance.DisplayFormat = EvrorenDateFormat.JJ_MMM_AAAA
        Me.ucNaissance.EditFormat = EvrorenDateFormat.JJ_mm_AAAA
        Me.ucNaissance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucNaissance.KeepHours = True
        Me.ucNaissance.LoadedWithValue = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.ucNaissance.Location = New System.Drawing.Point(748, 76)
        Me.ucNaissance.Margin = New System.Windows.Forms.Padding(5)
        Me.ucNaissance.MaximumSize = New System.Drawing.Size(16667, 31)
        Me.ucNaissance.MinimumSize = New System.Drawing.Size(0, 20)
        Me.ucNaissance.MskBackColor = System.Drawing.SystemColors.Window
        Me.ucNaissance.mskText = "  -   -"
        Me.ucNaissance.MyDefaultColors = System.Drawing.Color.Transparent
        Me.ucNaissance.MyStatus = e_ControlStatus.Normal
        Me.ucNaissance.Name = "ucNaissance"
        Me.ucNaissance.Read_Only = False
        Me.ucNaissance.SaveDate = True
        Me.ucNaissance.ScanMyChildrenForTraduction = False
        Me.ucNaissance.Separator = "-"
        Me.ucNaissance.ShowCalandarOver = False
        Me.ucNaissance.ShowCalandarRightAlinged = False
        Me.ucNaissance.Size = New System.Drawing.Size(89, 20)
        Me.ucNaissance.TabIndex = 8
        Me.ucNaissance.UiColors = Nothing
        Me.ucNaissance.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'lblNaissance
        '
        Me.lblNaissance.AutoSize = True
        Me.lblNaissance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNaissance.Location = New System.Drawing.Point(748, 58)
        Me.lblNaissance.Name = "lblNaissance"
        Me.lblNaissance.Size = New System.Drawing.Size(57, 13)
        Me.lblNaissance.TabIndex = 17
        Me.lblNaissance.Text = "Naissance"
        '
        'txtPermisConduite
        '
        Me.txtPermisConduite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisConduite.BackColorString = "255,255,255,255"
        Me.txtPermisConduite.CapitalizeFistLetter = False
        Me.txtPermisConduite.ChangeBackColorOnFocus = True
        Me.txtPermisConduite.dataColumnName = Nothing
        Me.txtPermisConduite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPermisConduite.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPermisConduite.ForeColorString = "255,0,0,0,0"
        Me.txtPermisConduite.Location = New System.Drawing.Point(169, 166)
        Me.txtPermisConduite.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisConduite.MyStatus = e_ControlStatus.Normal
        Me.txtPermisConduite.Name = "txtPermisConduite"
        Me.txtPermisConduite.SelectAllOnFocus = True
        Me.txtPermisConduite.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPermisConduite.Size = New System.Drawing.Size(259, 20)
        Me.txtPermisConduite.TabIndex = 16
        Me.txtPermisConduite.TabOnEnter = True
        '
        'lblCourriel
        '
        Me.lblCourriel.AutoSize = True
        Me.lblCourriel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourriel.Location = New System.Drawing.Point(348, 60)
        Me.lblCourriel.Name = "lblCourriel"
        Me.lblCourriel.Size = New System.Drawing.Size(42, 13)
        Me.lblCourriel.TabIndex = 12
        Me.lblCourriel.Text = "Courriel"
        '
        'lblPermisConduire
        '
        Me.lblPermisConduire.AutoSize = True
        Me.lblPermisConduire.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPermisConduire.Location = New System.Drawing.Point(165, 150)
        Me.lblPermisConduire.Name = "lblPermisConduire"
        Me.lblPermisConduire.Size = New System.Drawing.Size(93, 13)
        Me.lblPermisConduire.TabIndex = 30
        Me.lblPermisConduire.Text = "# Permis Conduire"
        '
        'lblAdresse
        '
        Me.lblAdresse.AutoSize = True
        Me.lblAdresse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdresse.Location = New System.Drawing.Point(469, 20)
        Me.lblAdresse.Name = "lblAdresse"
        Me.lblAdresse.Size = New System.Drawing.Size(45, 13)
        Me.lblAdresse.TabIndex = 4
        Me.lblAdresse.Text = "Adresse"
        '
        'lblEmployeur
        '
        Me.lblEmployeur.AutoSize = True
        Me.lblEmployeur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmployeur.Location = New System.Drawing.Point(629, 151)
        Me.lblEmployeur.Name = "lblEmployeur"
        Me.lblEmployeur.Size = New System.Drawing.Size(56, 13)
        Me.lblEmployeur.TabIndex = 32
        Me.lblEmployeur.Text = "Employeur"
        '
        'lblOccupation
        '
        Me.lblOccupation.AutoSize = True
        Me.lblOccupation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOccupation.Location = New System.Drawing.Point(493, 98)
        Me.lblOccupation.Name = "lblOccupation"
        Me.lblOccupation.Size = New System.Drawing.Size(62, 13)
        Me.lblOccupation.TabIndex = 31
        Me.lblOccupation.Text = "Occupation"
        '
        'lblTelTrav
        '
        Me.lblTelTrav.AutoSize = True
        Me.lblTelTrav.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTelTrav.Location = New System.Drawing.Point(10, 60)
        Me.lblTelTrav.Name = "lblTelTrav"
        Me.lblTelTrav.Size = New System.Drawing.Size(106, 13)
        Me.lblTelTrav.TabIndex = 9
        Me.lblTelTrav.Text = "Téléhone Résidence"
        '
        'cbSexe
        '
        Me.cbSexe.AutoOrder = False
        Me.cbSexe.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cbSexe.BackColorString = "255,255,255,255"
        Me.cbSexe.dataColumnName = Nothing
        Me.cbSexe.DropDownHeight = 150
        Me.cbSexe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSexe.DropMeDownOnFocus = False
        Me.cbSexe.FKIDAsso = 0
        Me.cbSexe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSexe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cbSexe.ForeColorString = "255,0,0,0,0"
        Me.cbSexe.FormattingEnabled = True
        Me.cbSexe.IntegralHeight = False
        Me.cbSexe.Items.AddRange(New Object() {"F", "M"})
        Me.cbSexe.Location = New System.Drawing.Point(425, 36)
        Me.cbSexe.MyDefaultColors = System.Drawing.Color.Empty
        Me.cbSexe.Name = "cbSexe"
        Me.cbSexe.Read_Only = False
        Me.cbSexe.Size = New System.Drawing.Size(41, 21)
        Me.cbSexe.TabIndex = 2
        Me.cbSexe.TabOnEnter = True
        Me.cbSexe.TextColorColumn = ""
        '
        'lblSexe
        '
        Me.lblSexe.AutoSize = True
        Me.lblSexe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSexe.Location = New System.Drawing.Point(422, 20)
        Me.lblSexe.Name = "lblSexe"
        Me.lblSexe.Size = New System.Drawing.Size(31, 13)
        Me.lblSexe.TabIndex = 3
        Me.lblSexe.Text = "Sexe"
        '
        'txtPrenom
        '
        Me.txtPrenom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrenom.BackColorString = "255,255,255,255"
        Me.txtPrenom.CapitalizeFistLetter = True
        Me.txtPrenom.ChangeBackColorOnFocus = True
        Me.txtPrenom.dataColumnName = Nothing
        Me.txtPrenom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtPrenom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtPrenom.ForeColorString = "255,0,0,0,0"
        Me.txtPrenom.Location = New System.Drawing.Point(219, 37)
        Me.txtPrenom.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrenom.MyStatus = e_ControlStatus.Normal
        Me.txtPrenom.Name = "txtPrenom"
        Me.txtPrenom.SelectAllOnFocus = True
        Me.txtPrenom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPrenom.Size = New System.Drawing.Size(197, 20)
        Me.txtPrenom.TabIndex = 1
        Me.txtPrenom.TabOnEnter = True
        '
        'lblPrenom
        '
        Me.lblPrenom.AutoSize = True
        Me.lblPrenom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrenom.Location = New System.Drawing.Point(216, 20)
        Me.lblPrenom.Name = "lblPrenom"
        Me.lblPrenom.Size = New System.Drawing.Size(43, 13)
        Me.lblPrenom.TabIndex = 2
        Me.lblPrenom.Text = "Prénom"
        '
        'txtNom
        '
        Me.txtNom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.BackColorString = "255,255,255,255"
        Me.txtNom.CapitalizeFistLetter = True
        Me.txtNom.ChangeBackColorOnFocus = True
        Me.txtNom.dataColumnName = Nothing
        Me.txtNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtNom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtNom.ForeColorString = "255,0,0,0,0"
        Me.txtNom.Location = New System.Drawing.Point(13, 37)
        Me.txtNom.MyDefaultColors = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.MyStatus = e_ControlStatus.Normal
        Me.txtNom.Name = "txtNom"
        Me.txtNom.SelectAllOnFocus = True
        Me.txtNom.SetBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtNom.Size = New System.Drawing.Size(197, 20)
        Me.txtNom.TabIndex = 0
        Me.txtNom.TabOnEnter = True
        '
        'lblNom
        '
        Me.lblNom.AutoSize = True
        Me.lblNom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNom.Location = New System.Drawing.Point(10, 20)
        Me.lblNom.Name = "lblNom"
        Me.lblNom.Size = New System.Drawing.Size(29, 13)
        Me.lblNom.TabIndex = 1
        Me.lblNom.Text = "Nom"
        '
        'TopMarker
        '
        Me.TopMarker.AutoSize = True
        Me.TopMarker.BackColor = System.Drawing.Color.Red
        Me.TopMarker.Location = New System.Drawing.Point(801, 160)
        Me.TopMarker.Name = "TopMarker"
        Me.TopMarker.Size = New System.Drawing.Size(19, 13)
        Me.TopMarker.TabIndex = 18
        Me.TopMarker.Text = "    "
        Me.TopMarker.Visible = False
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "-.GIF")
        Me.imgList.Images.SetKeyName(1, "+.GIF")
        Me.imgList.Images.SetKeyName(2, "Minimize.PNG")
        Me.imgList.Images.SetKeyName(3, "Maximize.PNG")
        Me.imgList.Images.SetKeyName(4, "Close.PNG")
        Me.imgList.Images.SetKeyName(5, "Down.PNG")
        Me.imgList.Images.SetKeyName(6, "Up.PNG")
        '
        'btnMaximize
        '
        Me.btnMaximize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMaximize.Image = My.Resources.Resources.Down
        Me.btnMaximize.Location = New System.Drawing.Point(850, 431)
        Me.btnMaximize.Name = "btnMaximize"
        Me.btnMaximize.Size = New System.Drawing.Size(28, 16)
        Me.btnMaximize.TabIndex = 43
        Me.btnMaximize.TabStop = False
        Me.btnMaximize.Visible = False
        '
        'btnMinimize
        '
        Me.btnMinimize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMinimize.Image = My.Resources.Resources.Up
        Me.btnMinimize.Location = New System.Drawing.Point(850, 431)
        Me.btnMinimize.Name = "btnMinimize"
        Me.btnMinimize.Size = New System.Drawing.Size(28, 16)
        Me.btnMinimize.TabIndex = 44
        Me.btnMinimize.TabStop = False
        Me.btnMinimize.Visible = False
        '
        'ucbtUp
        '
        Me.ucbtUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucbtUp.Backcolor_Selected = System.Drawing.Color.Blue
        Me.ucbtUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ucbtUp.Image = My.Resources.Resources.Up
        Me.ucbtUp.Location = New System.Drawing.Point(850, 431)
        Me.ucbtUp.Margin = New System.Windows.Forms.Padding(0)
        Me.ucbtUp.Name = "ucbtUp"
        Me.ucbtUp.ScanMyChildrenForSetEvent = False
        Me.ucbtUp.ScanMyChildrenForTraduction = False
        Me.ucbtUp.Size = New System.Drawing.Size(28, 16)
        Me.ucbtUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.ucbtUp.TabIndex = 0
        Me.ucbtUp.TourPadding = 2
        Me.ucbtUp.Visible = False
        '
        'ucbtDown
        '
        Me.ucbtDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucbtDown.Backcolor_Selected = System.Drawing.Color.Blue
        Me.ucbtDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ucbtDown.Image = My.Resources.Resources.Down
        Me.ucbtDown.Location = New System.Drawing.Point(850, 431)
        Me.ucbtDown.Margin = New System.Windows.Forms.Padding(0)
        Me.ucbtDown.Name = "ucbtDown"
        Me.ucbtDown.ScanMyChildrenForSetEvent = False
        Me.ucbtDown.ScanMyChildrenForTraduction = False
        Me.ucbtDown.Size = New System.Drawing.Size(28, 16)
        Me.ucbtDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.ucbtDown.TabIndex = 45
        Me.ucbtDown.TourPadding = 2
        '
        'btnSize
        '
        Me.btnSize.BackColor = System.Drawing.SystemColors.Control
        Me.btnSize.ImageIndex = 0
        Me.btnSize.ImageList = Me.imgList
        Me.btnSize.Location = New System.Drawing.Point(0, 4)
        Me.btnSize.MyDefaultColors = System.Drawing.SystemColors.Control
        Me.btnSize.MyStatus = e_ControlStatus.Normal
        Me.btnSize.Name = "btnSize"
        Me.btnSize.RelativeControlName = ""
        Me.btnSize.Size = New System.Drawing.Size(14, 14)
        Me.btnSize.TabIndex = 0
        Me.btnSize.TabStop = False
        Me.btnSize.UseVisualStyleBackColor = True
        Me.btnSize.Visible = False
        '
        'ucpcNumber
        '
        Me.ucpcNumber.Location = New System.Drawing.Point(10, 73)
        Me.ucpcNumber.Name = "ucpcNumber"
        Me.ucpcNumber.Size = New System.Drawing.Size(333, 28)
        Me.ucpcNumber.TabIndex = 67
        '
        'ucPersonne
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ucbtUp)
        Me.Controls.Add(Me.ucbtDown)
        Me.Controls.Add(Me.btnMaximize)
        Me.Controls.Add(Me.btnSize)
        Me.Controls.Add(Me.btnMinimize)
        Me.Controls.Add(Me.gbPersonne)
        Me.Name = "ucPersonne"
        Me.Padding = New System.Windows.Forms.Padding(5, 5, 5, 10)
        Me.Size = New System.Drawing.Size(888, 451)
        Me.gbPersonne.ResumeLayout(False)
        Me.gbPersonne.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pQuestionPropoCons.ResumeLayout(False)
        Me.pQuestionPropoCons.PerformLayout()
        Me.pQuestionFallite.ResumeLayout(False)
        Me.pQuestionFallite.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.btnDisable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnMaximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
