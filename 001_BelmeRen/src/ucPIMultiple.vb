''' <summary>
''' Permet d'afficher plus d'une police
''' </summary>
Partial Public Class ucPIMultiple
    Inherits ucPILigne

    ''' <summary>
    ''' Raised with this control's Position and the signed change in height, so a listener can move
    ''' the rows below it. The value is positive on expand and negative on collapse.
    ''' </summary>
    Public Event DisplaySizeChange(Position As Integer, HeightModifier As Integer)
    Public Event OpenFace(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenMultimedia(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenTache(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event RightClicked(ByRef Position As Point, ByRef row As DataRow)
    Public Event OpenSinistre(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)

    ''' <summary>
    ''' Regroupe toutes les rangées dans le épkPoliceLigne
    ''' </summary>
    Private m_rows As ArrayList
    ''' <summary>
    ''' Summary row that fills the header labels; the individual rows in m_rows build the child
    ''' lines instead.
    ''' </summary>
    Private m_data As DataRow
    ''' <summary>
    ''' Both heights are replaced in the constructor by the designer height. HeightMax then grows by
    ''' each child line's height, so it becomes the expanded height and HeightMin stays the
    ''' collapsed height.
    ''' </summary>
    Private HeightMax As Int32 = 24
    Private HeightMin As Int32 = 24
    ''' <summary>
    ''' Child lines keyed by PoliceNum; Dictionary.Add throws if two rows share the same PoliceNum.
    ''' </summary>
    Private m_ListeLignes As Generic.Dictionary(Of Int32, ucPILigne) = New Generic.Dictionary(Of Int32, ucPILigne)()
    ''' <summary>
    ''' PoliceNum of every row in m_rows, in order, including rows whose FKMode builds no child
    ''' line; lblNo_Click passes this list on.
    ''' </summary>
    Private m_ListePKPolices As Generic.List(Of Int32) = New Generic.List(Of Int32)()
    Private m_user As cEmployee

    ''' <summary>
    ''' Rows must contain DataRow items, or the DirectCast calls fail. The header column names in
    ''' TheRow are built as a prefix plus the language code, for example "M_Text" &amp;
    ''' m_CodeLangueCourrante.
    ''' </summary>
    Public Sub New(Rows As ArrayList, TheRow As DataRow, ByVal m_CodeLangueCourrante As String, ByRef ZenlariaForm As EvrorenForm)
        m_user = ZenlariaForm.m_user
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' "0" means no image colour; the loop replaces it with the ImageBackColor of the last row
        ' whose value is neither empty nor "0".
        Dim currentColor As String = "0"

        'La génération des contrôles ont changé le padding du bouton à 0,0,3,3
        btnShowMore.Padding = New Padding(-20)

        ScanMyChildrenForSetEvent = True
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        HeightMin = Me.Height
        HeightMax = Me.Height
        m_rows = Rows
        m_data = TheRow
        lblNo.Text = "*"
        If Rows.Count > 0 Then
            ' Shows "S" plus the first row's PoliceNum in bold; with an empty Rows the label keeps
            ' "*" in the regular font.
            lblNo.Text = "S" & DirectCast(Rows(0), DataRow)("PoliceNum").ToString()
            lblNo.Font = New Drawing.Font(lblNo.Font.FontFamily, lblNo.Font.Size, FontStyle.Bold)
        End If
        lblAgence.Text = m_data("M_Text" & m_CodeLangueCourrante).ToString()
        lblCies.Text = m_data("CI_NomMoyen" & m_CodeLangueCourrante).ToString()
        lblLignes.Text = m_data("CL_DescLong" & m_CodeLangueCourrante).ToString()
        lblGenre.Text = m_data("G_DescCourt" & m_CodeLangueCourrante).ToString()
        lblNoPolice.Text = m_data("NoPolice").ToString()
        ' Keeps the first 11 characters of the text date, which needs a string at least 11
        ' characters long.
        lblEcheance.Text = m_data("DateEcheanceDlk" & m_CodeLangueCourrante).ToString().Substring(0, 11)
        lblPrime.Text = EvrorenCDec(m_data("PrimeAnnuel")).ToString("# ### ##0.00 $")
        lblSolde.Text = EvrorenCDec(m_data("Solde")).ToString("# ### ##0.00 $")
        If EvrorenCDec(m_data("Solde")) <> 0 Then
            dlklblFinance.ForeColor = Drawing.Color.Red
        End If

        ' DateDiff by month counts month boundaries crossed, so an effective date of Jan 31 with
        ' an échéance of Feb 1 gives 1.
        lblTerme.Text = DateDiff(DateInterval.Month, EvrorenCDate(m_data("DateEffective")), EvrorenCDate(m_data("DateEcheance"))).ToString()
        lblTerme.Visible = ZenlariaForm.m_user.FCavecTermePolice
        ' Each amount is formatted and then padded to 15 characters so the figures line up under
        ' one another in the tooltip.
        ttLignePolice.SetToolTip(lblSolde, String.Format("Solde acompte:     {0}" & Environment.NewLine & "Solde prime:       {1}" & Environment.NewLine & "Solde non taxable: {2}" & Environment.NewLine & "Solde taxable:     {3}" & Environment.NewLine & "Solde honnoraire:  {4}" & Environment.NewLine & "----------------------" & Environment.NewLine & "Solde police:      {5}", EvrorenCDec(m_data("SoldeAcompte")).ToString("# ### ##0.00 $").PadLeft(15), EvrorenCDec(m_data("SoldePrime")).ToString("# ### ##0.00 $").PadLeft(15), EvrorenCDec(m_data("SoldeNonTax")).ToString("# ### ##0.00 $").PadLeft(15), EvrorenCDec(m_data("SoldeTax")).ToString("# ### ##0.00 $").PadLeft(15), EvrorenCDec(m_data("SoldeHon")).ToString("# ### ##0.00 $").PadLeft(15), EvrorenCDec(m_data("Solde")).ToString("# ### ##0.00 $").PadLeft(15)))

        ' Receives the sum of both balances, so a Solde of 100 with a SoldeAcompte of -100 passes
        ' 0.
        CacherInfoPolice(ZenlariaForm.m_user, EvrorenCDec(m_data("Solde")) + EvrorenCDec(m_data("SoldeAcompte")))

        lblStatus.Text = m_data("SP_NomLong" & m_CodeLangueCourrante).ToString()
        '==============GERER l'image financiere=====================

        dlklblFinance.Text = m_data("F_ShortCode").ToString()
        ttLignePolice.SetToolTip(dlklblFinance, m_data("F_NoContract").ToString())
        ' The finance label is hidden when F_ShortCode is blank or whitespace.
        dlklblFinance.Visible = Not dlklblFinance.Text.Trim.IsNullOrEmpty()
        dlklblFinance.BringToFront()
        lblTerme.Text = DateDiff(DateInterval.Month, EvrorenCDate(m_data("DateEffective")), EvrorenCDate(m_data("DateEcheance"))).ToString()
        lblTerme.BringToFront()
        'Si la date d'échéance est passée, mettre l'échéance en rouge.
        Dim DateEcheance As Date = EvrorenCDate(m_data("DateEcheance").ToString.Substring(0, 11))
        ' Or evaluates both operands. The échéance is painted red-orange when it is in the past or
        ' when the status code is "X".
        If DateEcheance < Now() Or m_data("SP_Code").ToString() = "X" Then
            lblEcheance.BackColor = Drawing.Color.FromArgb(255, 51, 0)
        End If

        Dim s As DataRow = Nothing
        Dim currentFirstBookMark As String = Nothing
        Dim currentDate As Date

        'Traiter chacunes des lignes 
        For Each ele As Object In m_rows
            s = DirectCast(ele, DataRow)
            m_ListePKPolices.Add(s("PoliceNum"))

            If Not IsDBNull(s("TaskDate")) Then
                Dim smallDate = CDate(s("TaskDate").ToString())

                ' currentDate starts as Nothing (Date.MinValue), so the first TaskDate is taken as
                ' is and later ones keep the minimum; dates of Mar 5 then Feb 2 leave Feb 2.
                ' currentFirstBookMark holds the PoliceNum of the last row that had a TaskDate.
                currentDate = If(currentDate = Nothing, smallDate, DateExtension.Min(currentDate, smallDate))
                currentFirstBookMark = s("PoliceNum").ToString
            End If
            If s("ImageBackColor").ToString <> String.Empty And s("ImageBackColor").ToString <> "0" Then
                currentColor = s("ImageBackColor").ToString()
            End If
            ' FKMode chooses the child type, ucPIDirect or ucPIAgence; a row with any other mode
            ' gets no child line.
            If s("FKMode").ToString = g_PKDirect.ToString Then
                '===============================
                Dim uc As ucPIDirect = New ucPIDirect(s, m_CodeLangueCourrante, ZenlariaForm, True)
                ' The line is added off-screen and then moved to HeightMax, so lines stack under
                ' the header. With a header of 24 and two lines of 20, they land at 24 and 44 and
                ' HeightMax ends at 64.
                uc.Location = New Point(0, -10000)
                uc.Name = s("PoliceNum").ToString
                Controls.Add(uc)
                uc.Location = New Point(0, HeightMax)
                HeightMax += uc.Height
                ' Index of the line in the order it was added: 0, 1, 2 and so on.
                uc.Position = m_ListeLignes.Count
                ' Lines stay disabled while the group is collapsed; btnShowMore_Click toggles
                ' them.
                uc.Enabled = False
                uc.BackColor = Me.BackColor
                m_ListeLignes.Add(s("PoliceNum"), uc)
                ' Each child event is routed through this control's own events, so the parent only
                ' subscribes to this control; ucPIMultiple_Disposed removes the same six handlers.
                AddHandler uc.LoadPoliceDetail, AddressOf GetGroupe
                AddHandler uc.OpenFace, AddressOf OpenThisFace
                AddHandler uc.OpenMultimedia, AddressOf OpenThisMultimedia
                AddHandler uc.OpenTache, AddressOf OpenThisTache
                AddHandler uc.RightClicked, AddressOf RightClick
                AddHandler uc.OpenSinistre, AddressOf OpenThisSinistre
            ElseIf s("FKMode").ToString = g_PKAgence.ToString Then
                '===============================
                Dim uc As ucPIAgence = New ucPIAgence(s, m_CodeLangueCourrante, ZenlariaForm, True)
                uc.Location = New Point(0, -10000)
                uc.Name = s("PoliceNum").ToString
                Controls.Add(uc)
                uc.Location = New Point(0, HeightMax)
                uc.BackColor = Me.BackColor
                HeightMax += uc.Height
                uc.Position = m_ListeLignes.Count
                uc.Enabled = False
                m_ListeLignes.Add(s("PoliceNum"), uc)
                AddHandler uc.LoadPoliceDetail, AddressOf GetGroupe
                AddHandler uc.OpenFace, AddressOf OpenThisFace
                AddHandler uc.OpenMultimedia, AddressOf OpenThisMultimedia
                AddHandler uc.OpenTache, AddressOf OpenThisTache
                AddHandler uc.RightClicked, AddressOf RightClick
                AddHandler uc.OpenSinistre, AddressOf OpenThisSinistre
            End If
        Next
        'Vous n'avez qu'à passer au travers la première ligne pour déterminer la couleur du bouton 
        'et s'il y a une situation qui s'applique sur une police, la couleur l'emporte
        If currentDate <> Nothing Then
            ' The colour before the change is kept so the tooltip is only set when
            ' Tache.GetCouleur actually changed the colour.
            Dim initColor = btnShowMore.BackColor
            btnShowMore.BackColor = Tache.GetCouleur(btnShowMore.BackColor, currentDate)
            btnShowMore.MyDefaultColors = btnShowMore.BackColor

            If initColor <> btnShowMore.BackColor Then
                ' s is the last row of the loop here; it cannot be Nothing because a TaskDate was
                ' found.
                ttLignePolice.SetToolTip(btnShowMore, Tache.GetContenuPourToolTip(s("FKFicheClient").ToString(), currentFirstBookMark, currentDate.ToMysqlDateTimeString()))
            End If
        End If
        ' An image colour turns the image label into a coloured "X".
        If currentColor <> "0" Then
            lblImages.BackColorString = currentColor
            lblImages.Text = "X"
            lblImages.TextAlign = ContentAlignment.MiddleCenter
            lblImages.Visible = True
        Else
            lblImages.Visible = False
        End If

        Me.BackColor = ZenlariaForm.DarkBackColor
        ' Kept so that the LostFocus handler can restore the background after GotFocus highlights
        ' it.
        m_MyDefautBackColor = ZenlariaForm.DarkBackColor
    End Sub

    ''' <summary>
    ''' Forwards the new language to the child lines only; the header labels keep the text set in
    ''' the constructor.
    ''' </summary>
    Public Overrides Sub ChangeLanguage(ByVal codeLanguage As String)
        For Each item As Generic.KeyValuePair(Of Int32, ucPILigne) In m_ListeLignes
            item.Value.ChangeLanguage(codeLanguage)
        Next
    End Sub

    ''' <summary>
    ''' Permet d'afficher plus d'informations
    ''' </summary>
    Private Sub btnShowMore_Click(sender As Object, e As EventArgs) Handles btnShowMore.Click
        ' The current height decides the direction. The event is raised before the height changes
        ' and carries the difference, for example +40 from 24 to 64 and -40 back. With no child
        ' lines, HeightMax equals HeightMin, so every click takes this branch with a difference of
        ' 0.
        If Me.Height = HeightMin Then
            lblCies.Visible = False
            For Each item As Generic.KeyValuePair(Of Int32, ucPILigne) In m_ListeLignes
                item.Value.Enabled = True
            Next
            RaiseEvent DisplaySizeChange(Position, HeightMax - Me.Height)
            Me.Height = HeightMax
        Else
            lblCies.Visible = True
            RaiseEvent DisplaySizeChange(Position, HeightMin - Me.Height)
            Me.Height = HeightMin
            For Each item As Generic.KeyValuePair(Of Int32, ucPILigne) In m_ListeLignes
                item.Value.Enabled = False
            Next
        End If
    End Sub

    Private Sub btnShowMore_GotFocus(sender As Object, e As EventArgs) Handles btnShowMore.GotFocus
        ' Highlights the whole group while the button has focus.
        Me.BackColor = g_DisplayColors.SelectedColor
    End Sub

    Private Sub btnShowMore_KeyPress(sender As Object, e As KeyPressEventArgs) Handles btnShowMore.KeyPress

    End Sub

    ''' <summary>
    ''' Detaches the six handlers added in the constructor from each child line and disposes the
    ''' line, checking its concrete type because the events are declared on ucPIDirect and
    ''' ucPIAgence.
    ''' </summary>
    Private Sub ucPIMultiple_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        For Each item As Generic.KeyValuePair(Of Int32, ucPILigne) In m_ListeLignes
            If TypeOf item.Value Is ucPIDirect Then
                With DirectCast(item.Value, ucPIDirect)
                    RemoveHandler .LoadPoliceDetail, AddressOf GetGroupe
                    RemoveHandler .OpenFace, AddressOf OpenThisFace
                    RemoveHandler .OpenMultimedia, AddressOf OpenThisMultimedia
                    RemoveHandler .OpenTache, AddressOf OpenThisTache
                    RemoveHandler .RightClicked, AddressOf RightClick
                    RemoveHandler .OpenSinistre, AddressOf OpenThisSinistre

                    .Dispose()
                End With
            ElseIf TypeOf item.Value Is ucPIAgence Then
                With DirectCast(item.Value, ucPIAgence)
                    RemoveHandler .LoadPoliceDetail, AddressOf GetGroupe
                    RemoveHandler .OpenFace, AddressOf OpenThisFace
                    RemoveHandler .OpenMultimedia, AddressOf OpenThisMultimedia
                    RemoveHandler .OpenTache, AddressOf OpenThisTache
                    RemoveHandler .RightClicked, AddressOf RightClick
                    RemoveHandler .OpenSinistre, AddressOf OpenThisSinistre

                    .Dispose()
                End With
            End If

        Next
        m_user = Nothing

    End Sub

    Private Sub ucPIMultiple_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The lblNoPolice tooltip joins the distinct policy numbers of the child lines with "/",
        ' so duplicate numbers appear once.
        ttLignePolice.SetToolTip(lblNoPolice, String.Join("/", m_ListeLignes.Select(Function(item) item.Value.lblNoPolice.Text).Distinct().ToList()))
        Me.BackColor = m_MyDefautBackColor

        CheckAutoSize()

        ' When the user's preference asks for it, the group opens expanded by calling the click
        ' handler directly; the handler ignores its arguments.
        If m_user.GetPreferenceAutoExpendSouscription() Then
            btnShowMore_Click(Me, Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Switches AutoSize off while keeping the current size, then lets ChangeSize push the width to
    ''' the child lines and notify the parent.
    ''' </summary>
    Private Sub CheckAutoSize()
        If Me.AutoSize Then
            Dim intWidth As Int32 = Me.Width
            Dim intHeight As Int32 = Me.Height
            Me.AutoSize = False

            ChangeSize(intWidth, intHeight, True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the width to this control and to every child line but leaves the height unchanged.
    ''' When ChangeDisplay is set, the event carries HeightMin - Newheight, so HeightMin 24 with
    ''' Newheight 30 gives -6. No ByRef argument is modified.
    ''' </summary>
    Public Overloads Sub ChangeSize(ByRef NewWidth As Int32, ByRef Newheight As Int32, ByRef ChangeDisplay As Boolean)
        Me.Width = NewWidth

        For Each item As Generic.KeyValuePair(Of Int32, ucPILigne) In m_ListeLignes
            item.Value.Width = NewWidth
        Next

        If ChangeDisplay Then
            RaiseEvent DisplaySizeChange(Position, HeightMin - Newheight)
        End If

    End Sub

    ''' <summary>
    ''' Losing focus on the button or on the control brings back the background saved in the
    ''' constructor.
    ''' </summary>
    Private Sub btnShowMore_LostFocus(sender As Object, e As EventArgs) Handles btnShowMore.LostFocus, Me.LostFocus
        Me.BackColor = m_MyDefautBackColor

    End Sub

    ''' <summary>
    ''' Set to True in the constructor; this file only assigns it.
    ''' </summary>
    Public Property ScanMyChildrenForSetEvent As Boolean

    ''' <summary>
    ''' Handles LoadPoliceDetail from the child lines as well as lblNo clicks, and passes the
    ''' arguments unchanged to OpenPolice.
    ''' </summary>
    Private Sub GetGroupe(PoliceNum As List(Of Int32), FKFicheClient As Int32, Sender As List(Of Int32))
        OpenPolice(PoliceNum, FKFicheClient, Sender)
    End Sub

    Private Sub lblNo_Click(sender As Object, e As EventArgs) Handles lblNo.Click
        ' Opens the whole group: every PoliceNum, the client key from the summary row and an empty
        ' sender list.
        GetGroupe(m_ListePKPolices, m_data("FKFicheClient"), New List(Of Int32)())
    End Sub

    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click, lblAgence.Click, lblCies.Click, lblEcheance.Click, lblGenre.Click, lblLignes.Click, lblNoPolice.Click, lblPrime.Click, lblSolde.Click, Me.Click
        ' Any click on the header moves focus to the button, whose GotFocus handler applies the
        ' selected colour.
        btnShowMore.Focus()
    End Sub

    Private Sub OpenThisFace(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        ' Re-raises the child's event with the same arguments so listeners of this control receive
        ' it.
        RaiseEvent OpenFace(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub OpenThisMultimedia(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenMultimedia(PKPolices, FKFicheClient, FkLigne)
    End Sub
    Private Sub OpenThisTache(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenTache(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub RightClick(ByRef Position As Point, ByRef row As DataRow)
        ' Position and row are forwarded by reference, so a listener that changes them changes
        ' them for the child that raised the event.
        RaiseEvent RightClicked(Position, row)
    End Sub

    Private Sub OpenThisSinistre(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenSinistre(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub ucPIMultiple_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim intHeight As Int32
        Dim intWidth As Int32 = Me.Width
        intHeight = 1
    End Sub

End Class
