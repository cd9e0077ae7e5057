''' <summary>
''' Abstract row control that shows one insurance policy, taken from the DataRow in m_data, as a
''' line of labels, and lets subclasses fill it. Subclasses fill m_data and the labels, then call
''' the protected helpers: SearchForMarque or SearchForEmplacement set the lblLignes tooltip,
''' AjusterStatutLabel and CacherInfoPolice rewrite the status, premium and balance labels, and
''' AjoutTache appends task rows that make the control taller. User actions go back to the host as
''' events, such as LoadPoliceDetail, OpenFinancement, OpenBrovada and RightClicked, or as a policy
''' search on the parent form. Focus changes swap the background between
''' g_DisplayColors.SelectedColor and m_MyDefautBackColor.
''' </summary>
Public MustInherit Class ucPILigne

    ''' <summary>
    ''' Derived classes can't raise a base class event in VB, so this and the next three events are
    ''' raised through the protected wrappers below (only OpenBrovada is raised here directly).
    ''' </summary>
    Public Event LoadPoliceDetail(ByVal PKPolices As List(Of Integer), ByVal FKFicheClient As Integer, ByVal Sender As List(Of Integer))
    Public Event OpenFinancement(ByVal pkPolice As Integer, FKFicheClient As Integer)
    Public Event OpenBrovada(polNum As Integer)
    Public Event RightClicked(ByRef Position As Point, ByRef row As DataRow)

    ''' <summary>
    ''' Language code; besides the FR test, it is spliced into SQL column names in
    ''' AjusterStatutLabel, so it must match an existing column suffix such as FR.
    ''' </summary>
    Public m_LangueCourrante As String
    Public Position As Integer
    ''' <summary>
    ''' Policy row behind this line; handlers read columns such as PoliceNum, NoPolice,
    ''' FKFicheClient, DateEffective, DateEcheance, Notes and SP_Code from it.
    ''' </summary>
    Friend m_data As DataRow
    ''' <summary>
    ''' Background restored on LostFocus, since GotFocus overwrites BackColor with the selection
    ''' color.
    ''' </summary>
    Friend m_MyDefautBackColor As Color

    Public MustOverride Sub ChangeLanguage(codeLanguage As String)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Nests lblTerme inside lblEcheance, at its top-right corner, and anchors it there so it
        ' stays on the right edge when lblEcheance is resized.
        lblTerme.Parent = lblEcheance
        lblTerme.Top = 0
        lblTerme.Left = lblEcheance.Width - lblTerme.Width
        lblTerme.Anchor = AnchorStyles.Top Or AnchorStyles.Right

    End Sub

    ''' <summary>
    ''' Builds one "Marque Annee" line per vehicle of the latest DlSequence found in AutoProp for
    ''' this client and policy, and shows them as the lblLignes tooltip.
    ''' </summary>
    Protected Sub SearchForMarque(ByVal FKFicheClient As String, ByVal FKPolice As String)
        Dim QueryStr As String
        ' VB strings have no escapes, so the literal backslash-r backslash-n reaches MySQL, which
        ' reads it as a line break between concatenated vehicles.
        Dim SQL As String = "SELECT GROUP_CONCAT(TRIM(CONCAT(TRIM(IFNULL(Marque,'')),' ',TRIM(IFNULL(Annee,'')))) SEPARATOR '\r\n') 
FROM AutoVehicules AS AV
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND DlSequence = (SELECT MAX(DlSequence) FROM AutoProp WHERE FKFicheClient = {0} AND NoPolice = {1});"
        QueryStr = mEvroren.G_DBConnection.GetDataScalar(String.Format(SQL, FKFicheClient, FKPolice), "").ToString
        ' An empty result leaves any earlier lblLignes tooltip in place; this method and
        ' SearchForEmplacement share that tooltip, so the last call with data wins.
        If QueryStr <> "" Then
            ttLignePolice.SetToolTip(lblLignes, QueryStr)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as SearchForMarque, but lists street, city and postal code of the locations in
    ''' the latest HabiProp sequence.
    ''' </summary>
    Protected Sub SearchForEmplacement(ByVal FKFicheClient As String, ByVal FKPolice As String)
        Dim QueryStr As String
        Dim SQL As String = "SELECT group_concat(trim(concat(IFNULL(Rue,''), ' ', IFNULL(Ville,''), ' ', IFNULL(Cpostal,''), ' '))separator '\r\n') 
FROM `HabiEmplacements` 
WHERE FKFicheClient = {0}
  AND NoPolice = {1}
  AND DlSequence = (SELECT MAX(DlSequence) FROM HabiProp WHERE FKFicheClient = {0} AND NoPolice = {1});"
        QueryStr = mEvroren.G_DBConnection.GetDataScalar(String.Format(SQL, FKFicheClient, FKPolice), "").ToString
        If QueryStr <> "" Then
            ttLignePolice.SetToolTip(lblLignes, QueryStr)
        End If
    End Sub

    ''' <summary>
    ''' One handler for the control and all its labels. Clicking the policy number swaps it for an
    ''' edit box; any other label just moves focus to the row, which fires GotFocus and the
    ''' highlight.
    ''' </summary>
    Private Sub lblStatus_Click(sender As Object, e As System.EventArgs) Handles Me.Click,
                                                                                 lblStatus.Click,
                                                                                 lblNoPolice.Click,
                                                                                 lblLignes.Click,
                                                                                 lblGenre.Click,
                                                                                 lblEcheance.Click,
                                                                                 lblAgence.Click,
                                                                                 lblNo.Click,
                                                                                 lblPrime.Click,
                                                                                 lblSolde.Click
        If TypeOf sender Is EvrorenLabel Then
            If DirectCast(sender, EvrorenLabel).Name = lblNoPolice.Name Then
                ' The box takes the label's width and text so the swap happens in place;
                ' txtNoPolice_LostFocus reverses it without copying the text back.
                txtNoPolice.Width = lblNoPolice.Width
                txtNoPolice.Text = lblNoPolice.Text
                lblNoPolice.Visible = False
                txtNoPolice.Visible = True
                txtNoPolice.Focus()
            Else
                Me.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Protected wrapper so subclasses can raise RightClicked; Position and row are passed ByRef,
    ''' so handlers may replace them.
    ''' </summary>
    Protected Sub RightClick(ByRef Position As Point, ByRef row As DataRow)
        RaiseEvent RightClicked(Position, row)
    End Sub

    Protected Sub OpenPolice(ByVal PoliceNum As List(Of Integer), ByVal FKFicheClient As Integer, ByVal Sender As List(Of Integer))
        RaiseEvent LoadPoliceDetail(PoliceNum, FKFicheClient, Sender)
    End Sub

    Protected Sub OpenFinancementCall(PoliceNum As Integer, FKFicheClient As Integer)
        RaiseEvent OpenFinancement(PoliceNum, FKFicheClient)
    End Sub

    Private Sub lblCies_Click(sender As Object, e As System.EventArgs) Handles lblCies.Click
        If m_data IsNot Nothing Then
            ' PoliceNum must hold an integer, or Integer.Parse throws.
            RaiseEvent OpenBrovada(Integer.Parse(m_data("PoliceNum").ToString))
        End If
    End Sub

    Private Sub txtNoPolice_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtNoPolice.KeyPress
        ' Only Enter starts a search; the trimmed box text goes to the parent form's
        ' RecherchePoliceSub.
        If e.KeyChar = ControlChars.Cr Then
            ' Any exception is ignored, including the failed cast when the parent form is not an
            ' EvrorenForm.
            Try
                CType(Me.ParentForm, EvrorenForm).RecherchePoliceSub(txtNoPolice.Text.ToString.Trim())
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub txtNoPolice_LostFocus(sender As Object, e As System.EventArgs) Handles txtNoPolice.LostFocus
        txtNoPolice.Visible = False
        lblNoPolice.Visible = True
    End Sub

#Region "Events"

    ''' <summary>
    ''' Highlight while focused; the next handler puts back m_MyDefautBackColor.
    ''' </summary>
    Private Sub ucPILigne_GotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        Me.BackColor = g_DisplayColors.SelectedColor
    End Sub

    Private Sub ucPILigne_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        Me.BackColor = m_MyDefautBackColor
    End Sub

    ''' <summary>
    ''' Fonts and tooltips depend on m_data, so a subclass must assign m_data before the control
    ''' loads for this to have any effect.
    ''' </summary>
    Private Sub ucPILigne_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetLabelFontOfPrime()
        If m_data IsNot Nothing AndAlso Not m_data("Notes").ToString.IsNullOrEmpty Then
            ttLignePolice.SetToolTip(lblNo, m_data("Notes").ToString)
        End If
        If m_data IsNot Nothing AndAlso Not m_data("A_NomAssurer").ToString.IsNullOrEmpty Then
            ttLignePolice.SetToolTip(lblAgence, m_data("A_NomAssurer").ToString)
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Applies the family and size of fontToUse to every direct child Label and recurses into
    ''' nested ucPILigne rows; each Label keeps its own colour and loses any style except the two
    ''' re-applied below.
    ''' </summary>
    Public Sub SetFont(fontToUse As Font)
        If Not IsNothing(fontToUse) Then
            For Each item As Control In Me.Controls.Cast(Of Control).Where(Function(lbl) TypeOf lbl Is Label Or TypeOf lbl Is ucPILigne)
                If TypeOf item Is Label Then
                    Dim labelCtrl As Label = CType(item, Label)
                    ' The new Font takes family and size only, so earlier styles are dropped here
                    ' and rebuilt just after.
                    labelCtrl.Font = New Font(fontToUse.FontFamily, fontToUse.Size)
                    ' Red labels are made bold on top of the new font.
                    If labelCtrl.ForeColor = Color.Red Then
                        labelCtrl.Font = New Font(labelCtrl.Font, FontStyle.Bold)
                    End If
                    If labelCtrl.Name = lblPrime.Name Then
                        ' Re-applies the italic or regular premium style, which this reset just
                        ' removed; it must run after the assignment because it reads lblPrime's
                        ' new family and size.
                        SetLabelFontOfPrime()
                    End If
                Else
                    Dim ucLignePolice As ucPILigne = CType(item, ucPILigne)
                    ucLignePolice.SetFont(fontToUse)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Marks a policy term shorter than a year by italicizing the premium.
    ''' </summary>
    Private Sub SetLabelFontOfPrime()
        If m_data IsNot Nothing Then
            ' Counts days from DateEffective to DateEcheance: a 365-day term stays Regular, a
            ' 182-day term turns Italic. Both columns must parse as dates.
            If DateDiff(DateInterval.Day, Date.Parse(m_data("DateEffective").ToString), Date.Parse(m_data("DateEcheance").ToString)) >= 365 Then
                lblPrime.Font = New Font(lblPrime.Font.FontFamily, lblPrime.Font.Size, FontStyle.Regular)
            Else
                lblPrime.Font = New Font(lblPrime.Font.FontFamily, lblPrime.Font.Size, FontStyle.Italic)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a program directory from a CurrentUser registry key and, if the directory exists and
    ''' m_data is set, launches the manager executable found there with the client, policy and
    ''' form-title arguments.
    ''' </summary>
    Protected Sub OuvrirProcol()
        Dim RepertoireProcol As String = String.Empty
        Dim ConcernatName As String = String.Empty
        Dim regCU As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Procol\I-Blink\Windoc", True)
        If regCU IsNot Nothing Then
            ' A missing value gives an empty path, which fails the Directory.Exists test below, so
            ' nothing is launched.
            RepertoireProcol = IIf(regCU.GetValue("Répertoire du moteur") Is Nothing, "", regCU.GetValue("Répertoire du moteur")).ToString
            regCU.Close()
        End If
        If IO.Directory.Exists(RepertoireProcol) Then
            If m_data IsNot Nothing Then
                If Me.ParentForm IsNot Nothing Then
                    ConcernatName = Me.ParentForm.Text
                    If ConcernatName.Contains("-") Then
                        ' Keeps the text after the first dash of the form title: "Fiche - ABC"
                        ' gives "ABC".
                        ConcernatName = ConcernatName.Substring(ConcernatName.IndexOf("-") + 1).Trim()
                    End If
                End If
                ' Double quotes are stripped from each value so none can end its quoted argument
                ' early.
                Shell(RepertoireProcol & "\ProcolWinManager.exe -u=1 -p=1 c1=""" & m_data("FKFicheClient").ToString().Replace("""", "") & _
                     """ c2=""" & m_data("NoPolice").ToString().Replace("""", "") & """ c3=""" & _
                     ConcernatName.Replace("""", "") & """ c4=""" & m_data("NoPolice").ToString().Replace("""", "") & "|" & m_data("PoliceNum").ToString().Replace("""", "") & """ c5="""" c6="""" base=EVROREN  str=11040", AppWinStyle.NormalFocus)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the non-archived tasks of one client and policy and appends one ucLigneTache per task
    ''' below the existing content, growing the control.
    ''' </summary>
    Protected Sub AjoutTache(FKFicheClient As Integer, PKPolices As Integer, ByRef user As cEmployee)
        Dim selectQuery As String = String.Format("WHERE ArchiveTache = 0 AND m.FKFicheClient = {0} AND m.FKPolice = {1}", FKFicheClient, PKPolices)

        Dim TacheInfoSource As System.Data.DataTable
        ' Left empty, so the {2} slot adds no ORDER BY and rows come back in whatever order the
        ' grouped query yields.
        Dim orderClause As String = ""

        ' user.ID fills {0} for the per-employee subtype ordering and the pending-reminder join.
        ' GROUP BY PKTache folds the rows multiplied by the phone-number join, and each
        ' GROUP_CONCAT picks one phone type.
        TacheInfoSource = G_DBConnection.GetDataTable(String.Format("SELECT IF(m.IsQuestionnaire,REPLACE(REPLACE(m.Contenu,'æ',' : '),'" & vbBack & "','" & vbCrLf & "'),m.Contenu) AS ShownContenu,
m.Contenu, 
m.DatePour, 
ABS(m.FKFicheClient) AS FKFicheClient, 
CONCAT(c.Prenom, ' ', c.Nom) AS  PourQui, 
DATE_FORMAT(DatePour,'%T') AS HeurePour, 
CAST(m.FKPolice AS CHAR) AS 'FKPolice', 
m.DateHeureCreation, 
CONCAT(e.Prenom, ' ' ,e.Nom) AS DeQui, 
ms.NomTypeFR, 
m.FkConcernat, 
ms.PkType, 
ms.NomTypeEN, 
ms.SetColor, 
st.PkSousType, 
st.NomSousTypeFR, 
st.NomSousTypeEN, 
st.CodeType, 
m.PkTache,
m.FkType,
m.FkSousType, 
m.ArchiveTache,
m.FkEmployerModifi,
m.NoMemoOriginal,
m.FKPriorite,
tp.PrioriteImage,
tp.PrioriteNameFR,
tp.PrioriteNameEN,
C1.Classe,
C1.DescCourtFR,
C1.DescCourtEN,
CONCAT(c.Nom, ', ', c.Prenom) AS PourQuiNom,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS PourQuiMainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiHomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiFaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiWorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiMobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiPagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PourQuiInternationalNumber,
IsQuestionnaire,
NoTelephone,
IFNULL(PS.Cote,0) AS Cote,
IFNULL(PS.Annul,0) AS Annul,
IFNULL(PS.Nouv,0) AS Nouv,
IFNULL(PS.Renou,0) AS Renou,
IFNULL(PS.Prop,0) AS Prop,
IFNULL(PS.Total,0) AS Total,
m.InformWhenCompleted,
m.ClosingOf,
P.DateEcheance AS PoliceEcheance,
P.NoPolice AS PoliceNoAssu,
IFNULL(STO.CustomOrder,m.FkSousType) AS CustomOrder,
TR.PKTacheReminder AS TacheReminder
FROM Taches AS m 
LEFT JOIN FicheClient AS f
  ON f.PKFicheClient = m.FKFicheClient
LEFT JOIN Clients AS c
  ON c.PKClient = f.FKClient
LEFT JOIN TachesType AS ms
  ON ms.PkType = m.FkType
LEFT JOIN TachesSousType AS st
  ON st.PkSousType = m.FkSousType
LEFT JOIN Employers AS e
  ON e.PkEmployer = m.FkEmployerDeQui
LEFT JOIN TachesAQui AS ma
  ON ma.FkTache = m.PkTache
LEFT JOIN TachesPriorite AS tp
  ON tp.PKPriorite = m.FKPriorite
LEFT JOIN Polices P
  ON P.FKFicheClient = m.FKFicheClient
  AND P.PoliceNum = m.FKPolice
LEFT JOIN Classes C1
  ON C1.PKClasse = P.FKClasse 
LEFT JOIN PolicesStatut AS PS
  ON PS.FKFicheClient = m.FKFicheClient
LEFT JOIN TacheSousTypeOrder AS STO
  ON STO.FKSousType = m.FkSousType
  AND STO.FKEmployer = {0}
LEFT JOIN TacheReminder AS TR
  ON TR.FKNoMemoOriginal = m.NoMemoOriginal
  AND TR.FKEmployer = {0}
  AND TR.Actif
  AND NOT TR.Snoozed
  AND NOT TR.Opened
  AND NOT TR.Reminded
LEFT JOIN PhoneNumber AS PN
  ON PN.`FKClient` = c.`PKClient`
  AND PN.`Actif`
LEFT JOIN PhoneNumberType AS PNT
  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`
{1}
GROUP BY PKTache
{2};", user.ID, selectQuery, orderClause), False)

        ' Stacks rows in order: with Height 30 and two 20-pixel tasks they land at Top 30 and 50,
        ' and Height ends at 70.
        For Each tacheRow As DataRow In TacheInfoSource.Rows
            Dim TacherowControl As New ucLigneTache(tacheRow, m_LangueCourrante, user)
            TacherowControl.Name = "infoTachelst" & tacheRow("PKTache").ToString
            TacherowControl.BackColor = Me.BackColor
            TacherowControl.TabStop = False
            Me.Controls.Add(TacherowControl)
            ' Indented 15 pixels, and the width fills the rest of the client area; the anchor
            ' keeps it stretched when the row is resized.
            TacherowControl.Left = 15
            TacherowControl.Width = Me.ClientSize.Width - TacherowControl.Left
            TacherowControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            TacherowControl.Top = Me.Height
            TacherowControl.TabStop = False
            Me.Height += TacherowControl.Height
        Next
    End Sub

    ''' <summary>
    ''' Only users holding the D_Client_CacherInfoPol right see masked values; others keep what the
    ''' subclass wrote.
    ''' </summary>
    Protected Sub CacherInfoPolice(ByRef user As cEmployee, leSolde As Decimal)

        If user.DoesHeHasThisUserRights("D_Client_CacherInfoPol", -1, -1) Then
            lblEcheance.Text = "-- --- ----"
            lblPrime.Text = "--- $"

            ' Only the sign of the balance is shown: positive gives débit, negative gives crédit,
            ' and zero gives dashes.
            If leSolde > 0 Then
                lblSolde.Text = "débit  $"
            ElseIf leSolde < 0 Then
                lblSolde.Text = "crédit $"
            Else
                lblSolde.Text = "--- $"
            End If

            ttLignePolice.SetToolTip(lblSolde, "---")
        End If
    End Sub

    ''' <summary>
    ''' Requires m_data to be set, since it reads columns without a null check; it may overwrite
    ''' lblStatus for statuses N, R and X.
    ''' </summary>
    Protected Sub AjusterStatutLabel()
        ' For N or R, the check applies only when the row's branch has a nonzero MotDeplaceDansFC.
        If (m_data("SP_Code").ToString = "N" Or m_data("SP_Code").ToString = "R") AndAlso EvrorenCInt(G_DBConnection.GetDataScalar("SELECT MotDeplaceDansFC FROM `Succursales` WHERE ID=" & m_data("FKSuccursales").ToString & ";", 0), 0) <> 0 Then
            ' Sums the DEP operations dated on the policy's effective date, where SousCode Y
            ' counts 0, X counts -1 and anything else counts 1. Two plain rows plus one X give 1,
            ' so the status reads as moved.
            If CInt(G_DBConnection.GetDataScalar("SELECT SUM(IF(O.SousCode='Y',0,IF(O.SousCode='X',-1,1))) FROM Operation AS O JOIN Polices AS P ON O.`FKClient`=P.`FKFicheClient` AND O.`FkPolice`=P.`PoliceNum` AND DATE(O.`DateEff`)=DATE(P.`DateEffective`) WHERE O.FKClient=" & m_data("FKFicheClient").ToString & " AND O.FKPolice=" & m_data("PoliceNum").ToString & " AND O.`Code`='DEP' GROUP BY O.`FKClient`, O.`FkPolice`;", 0)) > 0 Then
                If m_LangueCourrante = "FR" Then
                    lblStatus.Text = "Déplacée"
                Else
                    lblStatus.Text = "Move"
                End If
            End If
        End If
        If m_data("SP_Code").ToString = "X" Then
            ' Builds the short status name plus the distinct reason descriptions in the current
            ' language; if either side of CONCAT is null, the long status name is used instead.
            Dim SqlQuery As String = G_DBConnection.GetDataScalar("SELECT IFNULL(CONCAT(SP.`NomCourt" & m_LangueCourrante & "`,' - ',GROUP_CONCAT(DISTINCT `Desc" & m_LangueCourrante & "`)),SP.`NomLong" & m_LangueCourrante & "`) AS Descrip 
FROM Operation AS O JOIN Polices AS P ON O.`FKClient`=P.`FKFicheClient` AND O.`FkPolice`=P.`PoliceNum` AND DATE(O.`DateEff`)=DATE(P.`DateEffective`)  
	LEFT JOIN `OperRaisons` AS OpR ON OpR.`PKOperRaison` = O.`RaisonCode` 
	LEFT JOIN lstStatusPolice AS SP ON SP.PKStatusPolice = P.FKStatusPolice 
WHERE O.FKClient=" & m_data("FKFicheClient").ToString & " AND O.FKPolice=" & m_data("PoliceNum").ToString & " AND  
O.`Code`='X' AND P.FKStatusPolice = 2 
GROUP BY O.`FKClient`, O.`FkPolice`;", "").ToString
            ' An empty result keeps the status text set by the subclass.
            If SqlQuery <> "" Then
                lblStatus.Text = SqlQuery
            End If
        End If
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Forwards straight to the insurer label's colour string; nothing is stored here.
    ''' </summary>
    Public Property CouleurAssureur As String
        Get
            Return lblCies.BackColorString
        End Get
        Set(value As String)
            lblCies.BackColorString = value
        End Set
    End Property
#End Region

    Private Sub dlklblFinance_MouseHover(sender As Object, e As System.EventArgs) Handles dlklblFinance.MouseHover
        ' Turns ShowAlways on so the tooltip appears even when the form is not active, then shows
        ' it explicitly, but only if it has text.
        If ttLignePolice.ShowAlways = False Then
            ttLignePolice.ShowAlways = True
        End If
        If Not ttLignePolice.GetToolTip(dlklblFinance).ToString.IsNullOrEmpty Then
            ttLignePolice.Show(ttLignePolice.GetToolTip(dlklblFinance).ToString(), dlklblFinance)
        End If
    End Sub

    ''' <summary>
    ''' Releases the policy row reference when the control is disposed.
    ''' </summary>
    Private Sub ucPILigne_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        m_data = Nothing
        m_MyDefautBackColor = Nothing
    End Sub

End Class
