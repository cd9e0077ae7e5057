' Builds one row of a policy list from a single DataRow and turns clicks on its parts into
' actions. The constructor fills every label, tooltip, color and icon from the row's columns, and
' it stores three keys: the policy number, the client record and the line class. Every click
' handler reads those keys. A right click anywhere hands the mouse position and the row to
' RightClick. A left click either raises one of the four events with those keys or calls an
' inherited opener. ChangeLanguage later re-reads the language-dependent columns from the same
' stored row.
Imports BelmeRen.Controls
Imports BelmeRen.Extensions.DateExtension
Imports BelmeRen.Extensions.StringExtension
Imports BelmeRen.Objects.Polices

Partial Public Class ucPIDirect
    Inherits ucPILigne

#Region "Evènements"
    ''' <summary>
    ''' Listeners receive the three keys read in the constructor from PoliceNum, FKClasse and
    ''' FKFicheClient. The conversion used there has a fallback argument of 0.
    ''' </summary>
    Public Event OpenFace(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenMultimedia(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenTache(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenSinistre(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)

#End Region

#Region "Variables"
    Private m_FKFicheClient As Integer
    Private m_FkLigne As Integer

    ''' <summary>
    ''' Holds the value of the PoliceNum column. The same number is shown in lblNo.
    ''' </summary>
    Private m_PKPolices As Integer

#End Region

#Region "Constructeur"
    ''' <summary>
    ''' Localised columns are found by appending CurentLangCode to a base name, so a code L reads
    ''' M_TextL, CI_NomMoyenL and so on. The row must contain every such column for that code.
    ''' </summary>
    Public Sub New(Row As DataRow, CurentLangCode As String, ByRef DelteckForm As EvrorenForm, Optional Slave As Boolean = False)
        MyBase.New()
        InitializeComponent()

        Dim couleurTache As Color
        Dim dateTache As Date

        m_data = Row
        m_LangueCourrante = CurentLangCode

        ' When TaskDate is null, dateTache keeps the default value of Date, and that value is
        ' still passed to GetCouleur and the tooltip.
        If Not IsDBNull(Row.Item("TaskDate")) Then
            dateTache = CDate(Row.Item("TaskDate").ToString())
        End If

        ' The original color is kept so that the task tooltip is attached only when GetCouleur
        ' actually returned a different color.
        couleurTache = lblTache.BackColor
        lblTache.BackColor = Tache.GetCouleur(lblTache.BackColor, dateTache)
        If lblTache.BackColor <> couleurTache Then ttLignePolice.SetToolTip(lblTache, Tache.GetContenuPourToolTip(m_data("FKFicheClient").ToString(), m_data("PoliceNum").ToString(), dateTache.ToMysqlDateTimeString))

        ' Master policies get an "M" prefix, so PoliceNum 123 shows as "M123".
        If CBool(Row.Item("IsMaster")) Then
            lblNo.Text = "M" + m_data("PoliceNum").ToString
        Else
            lblNo.Text = m_data("PoliceNum").ToString
        End If

        lblAgence.Text = m_data("M_Text" + m_LangueCourrante).ToString
        lblCies.Text = m_data("CI_NomMoyen" + m_LangueCourrante).ToString
        lblLignes.ForeColorString = m_data("LigneForeColor").ToString()
        lblLignes.Text = m_data("CL_DescLong" + m_LangueCourrante).ToString
        lblGenre.Text = m_data("G_DescCourt" + m_LangueCourrante).ToString
        lblGenre.ForeColorString = m_data("GenreForeColor").ToString()
        lblNoPolice.Text = m_data("NoPolice").ToString

        ttLignePolice.SetToolTip(lblNoPolice, m_data("NoPolice").ToString())

        dlklblFinance.Text = m_data("F_ShortCode").ToString()
        ttLignePolice.SetToolTip(dlklblFinance, m_data("F_NoContract").ToString)

        ' The finance link is hidden when the short code is empty or only spaces.
        dlklblFinance.Visible = Not dlklblFinance.Text.Trim.IsNullOrEmpty()

        ' DateDiff by month counts calendar month boundaries, not full months. Going from the last
        ' day of one month to the first day of the next gives a term of 1.
        lblTerme.Text = CStr(DateDiff(DateInterval.Month, mEvroren.EvrorenCDate(m_data("DateEffective")), mEvroren.EvrorenCDate(m_data("DateEcheance"))))
        lblTerme.Visible = (DelteckForm.m_user.FCavecTermePolice)

        ' Keeps the first 11 characters of the localised expiry text. The value must be at least
        ' that long, or Substring throws.
        lblEcheance.Text = m_data("DateEcheanceDlk" + m_LangueCourrante).ToString().Substring(0, 11)
        lblPrime.Text = mEvroren.EvrorenCDec(m_data("PrimeAnnuel")).ToString("# ### ##0.00 $")


        ' The label shows Solde plus SoldeAcompte. For example, Solde 100 with SoldeAcompte -100
        ' sums to 0, and the label is left blank.
        If (mEvroren.EvrorenCDec(m_data("Solde")) + mEvroren.EvrorenCDec(m_data("SoldeAcompte"))) = 0 Then
            lblSolde.Text = String.Empty
        Else
            lblSolde.Text = (mEvroren.EvrorenCDec(m_data("Solde")) + mEvroren.EvrorenCDec(m_data("SoldeAcompte"))).ToString("# ### ##0.00 $")
        End If
        ' The tooltip itemises each balance column padded to 15 characters. Its last line shows
        ' Solde alone, not the combined sum that the label displays.
        ttLignePolice.SetToolTip(lblSolde, String.Format("Solde acompte:     {0}" + Environment.NewLine + "Solde prime:       {1}" + Environment.NewLine + "Solde non taxable: {2}" + Environment.NewLine + "Solde taxable:     {3}" + Environment.NewLine + "Solde honnoraire:  {4}" + Environment.NewLine + "----------------------" + Environment.NewLine + "Solde police:      {5}", mEvroren.EvrorenCDec(m_data("SoldeAcompte")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldePrime")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldeNonTax")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldeTax")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldeHon")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("Solde")).ToString("# ### ##0.00 $").PadLeft(15)))
        ' Receives the same combined balance that the label uses.
        CacherInfoPolice(DelteckForm.m_user, mEvroren.EvrorenCDec(m_data("Solde")) + mEvroren.EvrorenCDec(m_data("SoldeAcompte")))

        lblStatus.Text = m_data("SP_NomLong" + m_LangueCourrante).ToString
        AjusterStatutLabel()

        lsSlave.Visible = Slave

        lblImages.BackColorString = m_data("ImageBackColor").ToString()

        ' The keys are set only after the labels are filled. Every event and opener below reads
        ' these fields.
        m_PKPolices = mEvroren.EvrorenCInt(m_data("PoliceNum"), 0)
        m_FKFicheClient = mEvroren.EvrorenCInt(m_data("FKFicheClient"), 0)
        m_FkLigne = mEvroren.EvrorenCInt(m_data("FKClasse"), 0)


        ' FKClasse values that match none of the three cases leave picLignes with its designer
        ' image and skip the extra lookups.
        Select Case m_FkLigne
            Case e_Classes.Auto
                picLignes.Image = My.Resources.LigneAuto
                SearchForMarque(m_FKFicheClient.ToString(), m_PKPolices.ToString())
            Case e_Classes.Commercial
                ' A PWLien value takes precedence over a bond link. The FKCautionementLink column
                ' is checked for existence first because the row may not contain it.
                If Not IsDBNull(m_data("PWLien")) Then
                    picLignes.Image = My.Resources.PWWhite
                ElseIf m_data.Table.Columns.Contains("FKCautionementLink") AndAlso Not IsDBNull(m_data("FKCautionementLink")) Then
                    picLignes.Image = My.Resources.bond_icon_17
                Else
                    picLignes.Image = My.Resources.LigneComm
                End If
            Case e_Classes.Habitation
                picLignes.Image = My.Resources.LigneHabi
                SearchForEmplacement(m_FKFicheClient.ToString(), m_PKPolices.ToString())
        End Select

        Dim EcheancePolice As Date = mEvroren.EvrorenCDate(m_data("DateEcheance"))
        ' A past expiry or SP_Code "X" gives red-orange. An expiry within the next month gives
        ' orange; for example, an expiry 20 days away is less than Now after subtracting a month.
        ' Any other expiry keeps the default back color.
        If EcheancePolice < Now Or m_data("SP_Code").ToString = "X" Then
            lblEcheance.BackColor = Color.FromArgb(255, 51, 0)
        ElseIf EcheancePolice.AddMonths(-1) < Now Then
            lblEcheance.BackColor = Color.FromArgb(255, 153, 51)
        End If

        ' The task is added only when the user's preference is set to open both the client record
        ' and the policy task.
        If (DelteckForm.m_user.GetPreferenceOuvertureFicheClient() = PreferenceOuvertureFicheClient.FicheClientEtTachePolice) Then
            AjoutTache(m_FKFicheClient, m_PKPolices, DelteckForm.m_user)
        End If


        ' The insurer color is applied only when the column exists and its trimmed text has at
        ' least 3 characters.
        If m_data.Table.Columns.Contains("CI_Couleur") AndAlso m_data("CI_Couleur").ToString().Trim().Length >= 3 Then
            CouleurAssureur = m_data("CI_Couleur").ToString().Trim()
        End If
    End Sub

#End Region

#Region "Sub"

    ''' <summary>
    ''' Refreshes only the six localised labels, using the new code as the column suffix. The expiry
    ''' text follows the same 11-character rule as in the constructor.
    ''' </summary>
    Public Overrides Sub ChangeLanguage(codeLanguage As String)
        lblAgence.Text = m_data("M_Text" + codeLanguage).ToString
        lblEcheance.Text = m_data("DateEcheanceDlk" + codeLanguage).ToString().Substring(0, 11)
        lblCies.Text = m_data("CI_NomMoyen" + codeLanguage).ToString
        lblLignes.Text = m_data("CL_DescLong" + codeLanguage).ToString
        lblGenre.Text = m_data("G_DescCourt" + codeLanguage).ToString
        lblStatus.Text = m_data("SP_NomLong" + codeLanguage).ToString

    End Sub

    ''' <summary>
    ''' The value lives only in lsSlave's visibility, which the constructor first sets from its
    ''' Slave argument.
    ''' </summary>
    Public Property Slave() As Boolean
        Get
            Return lsSlave.Visible
        End Get
        Set(ByVal value As Boolean)
            lsSlave.Visible = value
        End Set
    End Property

#End Region

#Region "Evènements"
    Private Sub ucPIDirect_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.Events.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the parent's back color and records it as the default. This requires the control to
    ''' already have a Parent when Load fires.
    ''' </summary>
    Private Sub ucPIDirect_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.BackColor = Me.Parent.BackColor
        m_MyDefautBackColor = Me.BackColor
    End Sub
    ''' <summary>
    ''' Right clicks on the control's own background open the same context handling as the child
    ''' labels.
    ''' </summary>
    Private Sub ucPIDirect_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        End If

    End Sub

    ''' <summary>
    ''' A left click opens financing only when FKFinancier converts to a non-empty string. A DBNull
    ''' value converts to an empty string, so the click is ignored in that case.
    ''' </summary>
    Private Sub dlklblFinance_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dlklblFinance.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        ElseIf Not String.IsNullOrEmpty(m_data("FKFinancier").ToString()) Then
            OpenFinancementCall(m_PKPolices, m_FKFicheClient)
        End If
    End Sub
    Private Sub lblImages_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblImages.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenMultimedia(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub
    Private Sub lblStatus_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblCies.MouseClick, lblNoPolice.MouseClick, lblPrime.MouseClick, lblSolde.MouseClick, lblStatus.MouseClick, lblEcheance.MouseClick, lblAgence.MouseClick, lblGenre.MouseClick
    End Sub
    Private Sub lblLigne_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblLignes.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenSinistre(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub
    ''' <summary>
    ''' A left click opens one policy, passing the same single-item list twice. Unlike m_PKPolices,
    ''' this uses CType on PoliceNum directly, with no fallback value.
    ''' </summary>
    Private Sub lblStatus_DblClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblNo.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        Else
            OpenPolice(New List(Of Integer) From {CType(m_data("PoliceNum"), Integer)}, mEvroren.EvrorenCInt(m_data("FKFicheClient"), 0), New List(Of Integer) From {CType(m_data("PoliceNum"), Integer)})
        End If
    End Sub

    Private Sub lblTache_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTache.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenTache(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub

    ''' <summary>
    ''' This is public and shared by lblGenre and picLignes, so clicking either one raises OpenFace.
    ''' </summary>
    Public Sub Genre_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblGenre.MouseClick, picLignes.MouseClick
        If (e.Button = System.Windows.Forms.MouseButtons.Right) Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenFace(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub

    ''' <summary>
    ''' Runs on lblStatus's Click event, in addition to the empty MouseClick handler above, and
    ''' calls OuvrirProcol with no arguments.
    ''' </summary>
    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click
        OuvrirProcol()
    End Sub

    ''' <summary>
    ''' Lets outside code raise OpenTache exactly as a left click on lblTache would.
    ''' </summary>
    Public Sub OuvrirTache()
        RaiseEvent OpenTache(m_PKPolices, m_FKFicheClient, m_FkLigne)
    End Sub

#End Region

End Class
