' Builds one clickable row in a list of policies from a single DataRow. The constructor copies
' language-specific text, amounts, dates and icons into labels and colours some of them by task
' date, balance and due date. The policy number, client file and class read from the row are kept
' in fields and passed with each event the row raises, so the host form can open the matching
' screen. A right-click on most controls hands the mouse position and the row to the inherited
' RightClick, and ChangeLanguage later re-reads only the text columns named with a language
' suffix.
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class ucPIAgence
    Inherits BelmeRen.ucPILigne

    Public Event OpenFace(ByVal PKPolices As Integer, ByVal FKFicheClient As Integer, ByVal FkLigne As Integer)
    Public Event OpenMultimedia(ByVal PKPolices As Integer, ByVal FKFicheClient As Integer, ByVal FkLigne As Integer)
    Public Event OpenTache(ByVal PKPolices As Integer, ByVal FKFicheClient As Integer, ByVal FkLigne As Integer)
    Public Event OpenSinistre(ByVal PKPolices As Integer, ByVal FKFicheClient As Integer, ByVal FkLigne As Integer)

    ''' <summary>
    ''' Filled once in the constructor through EvrorenCInt with 0 as its second argument, then sent
    ''' unchanged with OpenFace, OpenMultimedia, OpenTache and OpenSinistre.
    ''' </summary>
    Private m_PKPolices As Integer
    Private m_FKFicheClient As Integer
    Private m_FkLigne As Integer

    Public Sub New(ByVal Row As DataRow, ByVal CurentLangCode As String, ByRef ZenlariaForm As EvrorenForm, Optional ByVal Slave As Boolean = False)
        InitializeComponent()
        m_LangueCourrante = CurentLangCode
        m_data = Row

        ' When TaskDate is DBNull, DtTache keeps its default Date value, and that value still goes
        ' to Tache.GetCouleur.
        Dim DtTache As Date
        If Not IsDBNull(Row("TaskDate")) Then DtTache = Row("TaskDate").ToString
        Dim oldcolor = lblTache.BackColor
        lblTache.BackColor = Tache.GetCouleur(lblTache.BackColor, DtTache)
        ' The task tooltip is set only when GetCouleur returned a colour different from the
        ' label's original one.
        If lblTache.BackColor <> oldcolor Then
            ttLignePolice.SetToolTip(lblTache, Tache.GetContenuPourToolTip(m_data("FKFicheClient").ToString, m_data("PoliceNum").ToString, DtTache.ToMysqlDateTimeString))
        End If

        ' A master policy shows its number prefixed with "M", so policy 1234 is displayed as
        ' M1234.
        If CBool(Row("IsMaster")) Then
            lblNo.Text = "M" & m_data("PoliceNum").ToString
        Else
            lblNo.Text = m_data("PoliceNum").ToString
        End If
        ' Text columns are chosen by appending the current language code to a base column name,
        ' which ChangeLanguage repeats later with a new code.
        lblAgence.Text = m_data("M_Text" & m_LangueCourrante).ToString
        lblCies.Text = m_data("CI_NomMoyen" & m_LangueCourrante).ToString

        lblLignes.ForeColorString = m_data("LigneForeColor").ToString
        lblLignes.Text = m_data("CL_DescLong" & m_LangueCourrante).ToString

        lblGenre.ForeColorString = m_data("GenreForeColor").ToString
        lblGenre.Text = m_data("G_DescCourt" & m_LangueCourrante).ToString

        lblNoPolice.Text = m_data("NoPolice").ToString
        ttLignePolice.SetToolTip(lblNoPolice, m_data("NoPolice").ToString)

        dlklblFinance.Text = m_data("F_ShortCode").ToString
        ttLignePolice.SetToolTip(dlklblFinance, m_data("F_NoContract").ToString)

        ' The finance link is shown only when the financing short code is not blank once trimmed.
        dlklblFinance.Visible = Not dlklblFinance.Text.Trim.IsNullOrEmpty

        If mEvroren.EvrorenCDec(m_data("Solde")) <> 0 Then dlklblFinance.ForeColor = Color.Red

        ' DateDiff with DateInterval.Month counts calendar-month boundaries crossed, not whole
        ' months, so the 15th of one month to the 14th of the month twelve months later gives 12.
        lblTerme.Text = DateDiff(DateInterval.Month, mEvroren.EvrorenCDate(m_data("DateEffective")), mEvroren.EvrorenCDate(m_data("DateEcheance"))).ToString

        lblTerme.Visible = ZenlariaForm.m_user.FCavecTermePolice

        lblEcheance.Text = m_data("DateEcheanceDlk" & m_LangueCourrante).ToString.Substring(0, 11)

        lblPrime.Text = mEvroren.EvrorenCDec(m_data("PrimeAnnuel")).ToString("# ### ##0.00 $")
        ' The displayed balance is Solde plus SoldeAcompte, so 100 and -25 show 75.00. The red
        ' finance link above uses Solde alone.
        lblSolde.Text = (mEvroren.EvrorenCDec(m_data("Solde")) + mEvroren.EvrorenCDec(m_data("SoldeAcompte"))).ToString("# ### ##0.00 $")
        ' Each amount is padded to 15 characters so the figures line up in the multi-line tooltip
        ' under their captions.
        ttLignePolice.SetToolTip(lblSolde, String.Format("Solde acompte:     {0}" & System.Environment.NewLine & "Solde prime:       {1}" & System.Environment.NewLine & "Solde non taxable: {2}" & System.Environment.NewLine & "Solde taxable:     {3}" & System.Environment.NewLine & "Solde honnoraire:  {4}" _
                                                       + System.Environment.NewLine & "----------------------" & System.Environment.NewLine & "Solde police:      {5}", mEvroren.EvrorenCDec(m_data("SoldeAcompte")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldePrime")).ToString("# ### ##0.00 $").PadLeft(15), _
                                                                  mEvroren.EvrorenCDec(m_data("SoldeNonTax")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldeTax")).ToString("# ### ##0.00 $").PadLeft(15), mEvroren.EvrorenCDec(m_data("SoldeHon")).ToString("# ### ##0.00 $").PadLeft(15), _
                                                                  mEvroren.EvrorenCDec(m_data("Solde")).ToString("# ### ##0.00 $").PadLeft(15)))

        ' CacherInfoPolice receives the same combined balance that lblSolde displays.
        CacherInfoPolice(ZenlariaForm.m_user, mEvroren.EvrorenCDec(m_data("Solde")) + mEvroren.EvrorenCDec(m_data("SoldeAcompte")))

        lblStatus.Text = m_data("SP_NomLong" & m_LangueCourrante).ToString
        AjusterStatutLabel()

        lsSlave.Visible = Slave

        lblImages.BackColorString = m_data("ImageBackColor").ToString

        m_PKPolices = mEvroren.EvrorenCInt(m_data("PoliceNum"), 0)
        m_FKFicheClient = mEvroren.EvrorenCInt(m_data("FKFicheClient"), 0)
        m_FkLigne = mEvroren.EvrorenCInt(m_data("FKClasse"), 0)

        ' The class key picks the icon. Auto and Habitation rows also start a lookup keyed by the
        ' client file and policy number.
        Select Case m_FkLigne
            Case e_Classes.Auto
                picLignes.Image = My.Resources.LigneAuto
                SearchForMarque(m_FKFicheClient.ToString, m_PKPolices.ToString)
            Case e_Classes.Commercial
                ' A non-null PWLien takes precedence over a bond link. FKCautionementLink is
                ' checked for existence first because the table might not have that column.
                If Not IsDBNull(m_data("PWLien")) Then
                    picLignes.Image = My.Resources.PWWhite
                ElseIf m_data.Table.Columns.Contains("FKCautionementLink") AndAlso Not IsDBNull(m_data("FKCautionementLink")) Then
                    picLignes.Image = My.Resources.bond_icon_17
                Else
                    picLignes.Image = My.Resources.LigneComm
                End If

            Case e_Classes.Habitation
                picLignes.Image = My.Resources.LigneHabi
                SearchForEmplacement(m_FKFicheClient.ToString, m_PKPolices.ToString)
        End Select

        ' A due date already past, or status code "X", gives red. A due date within the next month
        ' gives orange. Example: due 20 days from now, one month earlier is in the past, so
        ' orange. Otherwise the label keeps its colour.
        Dim dtRecu As Date = mEvroren.EvrorenCDate(m_data("DateEcheance"))
        If dtRecu < Now Or m_data("SP_Code").ToString = "X" Then
            lblEcheance.BackColor = Color.FromArgb(255, 51, 0)
        ElseIf dtRecu.AddMonths(-1) < Now Then
            lblEcheance.BackColor = Color.FromArgb(255, 153, 53)
        End If
        ' A task is added when the row is built, but only for users whose preference is to open
        ' the client file together with the policy task.
        If ZenlariaForm.m_user.GetPreferenceOuvertureFicheClient = PreferenceOuvertureFicheClient.FicheClientEtTachePolice Then
            AjoutTache(m_FKFicheClient, m_PKPolices, ZenlariaForm.m_user)
        End If

        ' CouleurAssureur is replaced only when the column exists and its trimmed value has at
        ' least 3 characters.
        If m_data.Table.Columns.Contains("CI_Couleur") Then
            If m_data("CI_Couleur").ToString.Trim.Length >= 3 Then CouleurAssureur = m_data("CI_Couleur").ToString.Trim
        End If
    End Sub

    ''' <summary>
    ''' Only the text columns with a language suffix are re-read. Amounts, colours, icons and the
    ''' event keys stay as the constructor set them.
    ''' </summary>
    Public Overrides Sub ChangeLanguage(codeLanguage As String)
        lblAgence.Text = m_data("M_Text" & codeLanguage).ToString
        ' The due-date text must be at least 11 characters long, or Substring throws.
        lblEcheance.Text = m_data("DateEcheanceDlk" & codeLanguage).ToString.Substring(0, 11)
        lblCies.Text = m_data("CI_NomMoyen" & codeLanguage).ToString
        lblLignes.Text = m_data("CL_DescLong" & codeLanguage).ToString
        lblGenre.Text = m_data("G_DescCourt" & codeLanguage).ToString
        lblStatus.Text = m_data("SP_NomLong" & codeLanguage).ToString
    End Sub

    Public Sub Genre_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLignes.MouseClick, lblGenre.MouseClick

        ' The right button opens the context menu for this row. Any other button raises OpenFace.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenFace(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub


    ''' <summary>
    ''' Mirrors the visibility of the lsSlave marker, which the constructor also sets from its Slave
    ''' argument.
    ''' </summary>
    Public Property Slave() As Boolean
        Get
            Return lsSlave.Visible
        End Get
        Set(ByVal value As Boolean)
            lsSlave.Visible = value
        End Set
    End Property

    Private Sub ucPIAgence_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Events.Dispose()
        MyBase.Dispose()
    End Sub

    Private Sub ucPIAgence_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Parent must already be assigned when Load runs. The inherited colour is saved as this
        ' row's default back colour.
        BackColor = Parent.BackColor
        m_MyDefautBackColor = BackColor
    End Sub

    Private Sub ucPIAgence_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then RightClick(MousePosition, m_data)
    End Sub

    Private Sub dlklblFinance_Click(sender As Object, e As MouseEventArgs) Handles dlklblFinance.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick(MousePosition, m_data)
        ElseIf Not String.IsNullOrEmpty(m_data("FKFinancier").ToString) Then
            OpenFinancementCall(m_PKPolices, m_FKFicheClient)
        End If
    End Sub

    Private Sub lblImages_Click(sender As Object, e As MouseEventArgs) Handles lblImages.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenMultimedia(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub

    ''' <summary>
    ''' These labels react only to the right button here. The other mouse handlers for some of them
    ''' do the left-click actions.
    ''' </summary>
    Private Sub lblStatus_Click(sender As Object, e As MouseEventArgs) Handles lblStatus.MouseClick, lblAgence.MouseClick, lblCies.MouseClick, lblEcheance.MouseClick, lblGenre.MouseClick, lblNoPolice.MouseClick, lblPrime.MouseClick, lblSolde.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then RightClick(MousePosition, m_data)
    End Sub


    Private Sub lblLigne_Click(sender As Object, e As MouseEventArgs) Handles lblLignes.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenSinistre(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub

    Private Sub lblStatus_DblClick(sender As Object, e As MouseEventArgs) Handles lblNo.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then RightClick(MousePosition, m_data) : Exit Sub
        ' The same one-element list holding the policy number is passed as both the first and the
        ' last argument.
        Me.OpenPolice(New List(Of Integer) From {CInt(m_data("PoliceNum"))}, mEvroren.EvrorenCInt(m_data("FKFicheClient"), 0), New List(Of Integer) From {CInt(m_data("PoliceNum"))})
    End Sub

    Private Sub lblTache_Click(sender As Object, e As MouseEventArgs) Handles lblTache.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RightClick(MousePosition, m_data)
        Else
            RaiseEvent OpenTache(m_PKPolices, m_FKFicheClient, m_FkLigne)
        End If
    End Sub

    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click
        ' The status label also has a plain Click handler, bound separately from the MouseClick
        ' handler that shows the context menu.
        OuvrirProcol()
    End Sub

    ''' <summary>
    ''' Lets code outside the row raise OpenTache with the stored keys, exactly as a left click on
    ''' the task label does.
    ''' </summary>
    Public Sub OuvrirTache()
        RaiseEvent OpenTache(m_PKPolices, m_FKFicheClient, m_FkLigne)
    End Sub

    Private Sub ucPIAgence_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

End Class
