' Shows a client's insurance policies as a vertical stack of line controls inside pnMain, with one
' line per ungrouped policy and one per policy group. LoadFicheClient picks the filtered or
' unfiltered queries, and LoadData builds and positions the lines. The load then rebuilds m_Data,
' the table Reorder sorts when a column header is clicked. m_ListeLignes holds the lines by policy
' number, and m_ListeLignesOrdonner holds them in display order, matching each line's Position.
' MoveItems uses that order to shift the lines below a group that changes size, and events from
' the lines are relayed to this control's own events.
#Region " Import "
Imports System.ComponentModel
#End Region ' Import

''' <summary>
''' A load through LoadFicheClient must come before any header click, since Reorder reads
''' m_OrderType and m_Data, which only the load methods create.
''' </summary>
Public Class ucPolicesInfos

#Region "Events"

    ''' <summary>
    ''' From this control, IsVie is always False, because LoadPolice is the only place that raises
    ''' this event.
    ''' </summary>
    Public Event LoadPoliceDetail(PoliceNum As List(Of Integer), FKFicheClient As Integer, Sender As List(Of Integer), IsVie As Boolean)
    Public Event OpenFace(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenMultimedia(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenTache(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenSinistre(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
    Public Event OpenBrovada(polNum As Integer)
    ''' <summary>
    ''' Parameters are ByRef and are passed straight through from the child line, so a handler that
    ''' changes Position or row changes the values seen by the line that raised RightClicked.
    ''' </summary>
    Public Event rightClick(ByRef Position As Point, ByRef row As DataRow)

#End Region 'Events

#Region "Variables"
    ''' <summary>
    ''' Suffix appended to language-specific column names; with "FR", the company column becomes
    ''' "CI_NomMoyenFR".
    ''' </summary>
    Private m_CodeLangueCourrante As String = "FR"
    ''' <summary>
    ''' Table that Reorder sorts: ungrouped policies plus one imported row per group, each looked up
    ''' in m_ListeLignes by its PoliceNum.
    ''' </summary>
    Private m_Data As cEvrorenDataTable
    Private m_DelteckForm As EvrorenForm
    ''' <summary>
    ''' Every line on screen, keyed by PoliceNum as text; a group line is keyed by the PoliceNum of
    ''' its group row.
    ''' </summary>
    Private m_ListeLignes As New Dictionary(Of String, ucPILigne)
    ''' <summary>
    ''' Policy rows of AllData collected per Groupe value while loading, then handed to the
    ''' ucPIMultiple of that group.
    ''' </summary>
    Private m_ListeLignesMultiple As New Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Lines in display order; a line's index here equals its Position, which MoveItems relies on.
    ''' </summary>
    Private m_ListeLignesOrdonner As New List(Of ucPILigne)
    ''' <summary>
    ''' Direction the next sort of each column will use; Reorder flips it after every sort.
    ''' </summary>
    Private m_OrderType As Dictionary(Of String, String)
    Private m_PKFicheClient As Integer
    ''' <summary>
    ''' Used when the user has no font preference; parsed by the Font type converter like the stored
    ''' preference.
    ''' </summary>
    Private Const DefaultFontOfLigne As String = "Microsoft Sans Serif, 9.75pt"
#End Region

#Region " Interface Icontrol Commandes "
#End Region 'Interface Icontrol Commandes 

#Region "Properties"
    ''' <summary>
    ''' Counts rows of m_Data, so it is only usable after a load, since m_Data is Nothing until
    ''' then.
    ''' </summary>
    Public ReadOnly Property HasPolice As Boolean
        Get
            Return (m_Data.Rows.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' One per direct or agency policy plus one per group, so policies inside a group are not
    ''' counted separately.
    ''' </summary>
    Public ReadOnly Property NumberOfVisibleLigne As Integer
        Get
            Return m_ListeLignes.Count
        End Get
    End Property
#End Region

#Region "constructor"
    ''' <summary>
    ''' The form is stored before InitializeComponent so it is already set while the designer code
    ''' runs; the styles turn on double-buffered painting by this control.
    ''' </summary>
    Public Sub New(DelteckForm As EvrorenForm)

        ' Cet appel est requis par le Concepteur Windows Form.
        m_DelteckForm = DelteckForm
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

    End Sub

    ''' <summary>
    ''' Leaves m_DelteckForm as Nothing until SetMyParent is set, and the lines built by LoadData
    ''' receive that value.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()

    End Sub
#End Region

#Region "Mehod private"


    Private Sub gbMain_Enter(sender As Object, e As EventArgs) Handles gbMain.Enter

    End Sub

    ''' <summary>
    ''' Header label and panel both sort by company name; the language suffix must match the column
    ''' name present in m_Data.
    ''' </summary>
    Private Sub lblCies_Click(sender As Object, e As EventArgs) Handles pnlCies.Click, lblCies.Click
        Reorder("CI_NomMoyen" & m_CodeLangueCourrante)
    End Sub

    Private Sub lblNo_Click(sender As Object, e As EventArgs) Handles pnlNo.Click, lblNo.Click
        Reorder("PoliceNumOrder")
    End Sub

    Private Sub lblStatus_Click(sender As Object, e As EventArgs) Handles lblStatus.Click, pnlStatus.Click
        Reorder("SP_NomLong" & m_CodeLangueCourrante)
    End Sub

    ''' <summary>
    ''' Rebuilds every line from AllData (all policy rows) and GroupData (one row per group), stacks
    ''' them top to bottom, equalises their widths and applies the user's font. It does nothing if
    ''' pnMain is already disposed.
    ''' </summary>
    Private Sub LoadData(GroupData As cEvrorenDataTable, AllData As cEvrorenDataTable, ByRef user As cEmployee)
        If Not pnMain.IsDisposed Then

            ' Running top of the next line; each added line advances it by its own height.
            Dim currentIndex As Integer = 0
            m_ListeLignes.Clear()
            m_ListeLignesOrdonner.Clear()
            m_ListeLignesMultiple.Clear()

            'Nettoyage du panel 
            While pnMain.Controls.Count > 0
                ' Disposing a child control removes it from pnMain.Controls, and that is what
                ' shrinks the count and moves the loop forward.
                If TypeOf (pnMain.Controls.Item(0)) Is ucPIMultiple Then
                    CType(pnMain.Controls.Item(0), ucPIMultiple).Dispose()
                ElseIf TypeOf (pnMain.Controls.Item(0)) Is ucPIDirect Then
                    CType(pnMain.Controls.Item(0), ucPIDirect).Dispose()
                ElseIf TypeOf (pnMain.Controls.Item(0)) Is ucPIAgence Then
                    CType(pnMain.Controls.Item(0), ucPIAgence).Dispose()
                End If
            End While
            pnMain.Controls.Clear()
            ' Hidden while lines are added and sized, and shown again once the panel is resized
            ' below.
            pnMain.Visible = False
            ' Common width given to every line at the end, capped at this control's width.
            Dim WidthMaxLigne As Integer = 0

            For Each PoliceRow As DataRow In AllData.Rows
                ' A Groupe value of "0" marks an ungrouped policy that gets its own line; any
                ' other value gathers the row under that group.
                If Not PoliceRow.Item("Groupe").ToString() = "0" Then
                    'Vérification si le groupe a déjà été crée sinon création de celui-ci
                    If m_ListeLignesMultiple.ContainsKey(PoliceRow.Item("Groupe").ToString()) = False Then
                        m_ListeLignesMultiple.Add(PoliceRow.Item("Groupe").ToString(), New ArrayList() From {PoliceRow})
                    Else
                        m_ListeLignesMultiple(PoliceRow.Item("Groupe").ToString()).Add(PoliceRow)
                    End If
                Else
                    ' FKMode chooses a direct or an agency line; an ungrouped row matching neither
                    ' mode gets no line at all.
                    If PoliceRow.Item("FKMode").ToString() = g_PKDirect.ToString() Then
                        Dim PILigne As New ucPIDirect(PoliceRow, m_CodeLangueCourrante, m_DelteckForm, False)
                        PILigne.AutoSize = False
                        ' The left and top of each ucLigneTache child are recorded before the line
                        ' joins pnMain and restored after it, so any repositioning on adding does
                        ' not move them.
                        Dim ListControlDim As New Dictionary(Of Control, Integer())
                        For Each ControlItem As Control In PILigne.Controls
                            If TypeOf (ControlItem) Is ucLigneTache Then
                                ListControlDim.Add(ControlItem, {ControlItem.Left, ControlItem.Top, ControlItem.Width, ControlItem.Height})
                            End If
                        Next
                        pnMain.Controls.Add(PILigne)
                        For Each keyValuePairItem As KeyValuePair(Of Control, Integer()) In ListControlDim
                            keyValuePairItem.Key.Location = New Point(keyValuePairItem.Value(0), keyValuePairItem.Value(1))
                        Next
                        ' Name and dictionary key are both the PoliceNum text; a duplicate
                        ' PoliceNum would make the Add below throw.
                        PILigne.Name = PoliceRow.Item("PoliceNum").ToString()
                        ' With heights of 30, the first line sits at top 0, the second at 30, and
                        ' currentIndex becomes 60.
                        PILigne.Location = New Point(0, currentIndex)
                        PILigne.Width = pnMain.ClientSize.Width - 5
                        currentIndex = currentIndex + PILigne.Height
                        ' Position is the index this line will have in m_ListeLignesOrdonner,
                        ' because it is added there right after.
                        PILigne.Position = m_ListeLignesOrdonner.Count
                        PILigne.BackColor = Me.BackColor
                        m_ListeLignes.Add(PoliceRow.Item("PoliceNum").ToString(), PILigne)
                        m_ListeLignesOrdonner.Add(PILigne)
                        AddHandler PILigne.LoadPoliceDetail, AddressOf LoadPolice
                        AddHandler PILigne.OpenFace, AddressOf OpenThisFace
                        AddHandler PILigne.OpenMultimedia, AddressOf OpenThisMultimedia
                        AddHandler PILigne.OpenTache, AddressOf OpenThoseTache
                        AddHandler PILigne.OpenSinistre, AddressOf OpenThoseSinistre
                        AddHandler PILigne.OpenBrovada, AddressOf OpenThisBrovada
                        AddHandler PILigne.RightClicked, AddressOf RightClicked

                        If WidthMaxLigne < PILigne.Width Then
                            WidthMaxLigne = PILigne.Width
                        End If

                        ' With pnMain client width 800, each line is 795 wide; if this control is
                        ' only 780 wide, the common width drops to 780.
                        If WidthMaxLigne > Me.Width Then
                            WidthMaxLigne = Me.Width
                        End If
                    ElseIf PoliceRow.Item("FKMode").ToString() = g_PKAgence.ToString() Then
                        ' Same steps as for a direct line, but built as an agency line.
                        Dim PILigne As New ucPIAgence(PoliceRow, m_CodeLangueCourrante, m_DelteckForm, False)
                        PILigne.AutoSize = False
                        Dim ListControlDim As New Dictionary(Of Control, Integer())
                        For Each ControlItem As Control In PILigne.Controls
                            If TypeOf (ControlItem) Is ucLigneTache Then
                                ListControlDim.Add(ControlItem, {ControlItem.Left, ControlItem.Top, ControlItem.Width, ControlItem.Height})
                            End If
                        Next
                        pnMain.Controls.Add(PILigne)
                        For Each keyValuePairItem As KeyValuePair(Of Control, Integer()) In ListControlDim
                            keyValuePairItem.Key.Location = New Point(keyValuePairItem.Value(0), keyValuePairItem.Value(1))
                        Next
                        ListControlDim.Clear()
                        PILigne.Width = pnMain.ClientSize.Width - 5
                        PILigne.Name = PoliceRow.Item("PoliceNum").ToString()
                        PILigne.Location = New Point(0, currentIndex)
                        currentIndex = currentIndex + PILigne.Height
                        PILigne.Position = m_ListeLignesOrdonner.Count
                        PILigne.BackColor = Me.BackColor
                        AddHandler PILigne.LoadPoliceDetail, AddressOf LoadPolice
                        AddHandler PILigne.OpenFace, AddressOf OpenThisFace
                        AddHandler PILigne.OpenMultimedia, AddressOf OpenThisMultimedia
                        AddHandler PILigne.OpenTache, AddressOf OpenThoseTache
                        AddHandler PILigne.OpenSinistre, AddressOf OpenThoseSinistre
                        AddHandler PILigne.OpenBrovada, AddressOf OpenThisBrovada
                        AddHandler PILigne.RightClicked, AddressOf RightClicked
                        m_ListeLignes.Add(PoliceRow.Item("PoliceNum").ToString(), PILigne)
                        m_ListeLignesOrdonner.Add(PILigne)

                        If WidthMaxLigne < PILigne.Width Then
                            WidthMaxLigne = PILigne.Width
                        End If

                        If WidthMaxLigne > Me.Width Then
                            WidthMaxLigne = Me.Width
                        End If
                    End If
                End If
            Next

            'Chargement des polices pour groupe
            For Each GroupeRow As DataRow In GroupData.Rows
                'Création du multiple
                Dim multiple As New ucPIMultiple(m_ListeLignesMultiple(GroupeRow("Groupe").ToString), GroupeRow, m_CodeLangueCourrante, m_DelteckForm)
                ' The constructor above reads m_ListeLignesMultiple by this row's Groupe, so
                ' AllData must hold at least one member of each group in GroupData or the indexer
                ' throws.
                pnMain.Controls.Add(multiple)
                multiple.Name = GroupeRow.Item("Groupe").ToString()
                multiple.Location = New Point(0, currentIndex)
                multiple.AutoSize = False
                multiple.Width = pnMain.ClientSize.Width - 5
                multiple.BackColor = Me.BackColor
                currentIndex = currentIndex + multiple.Height
                ' Group lines are placed after all ungrouped lines, so their Positions follow the
                ' ungrouped ones.
                multiple.Position = m_ListeLignesOrdonner.Count
                m_ListeLignesOrdonner.Add(multiple)
                ' Keyed by the group row's PoliceNum, the same row later imported into m_Data, so
                ' Reorder can find the group line.
                m_ListeLignes.Add(GroupeRow.Item("PoliceNum").ToString(), multiple)
                ' Only group lines change height on their own; MoveItems then shifts every line
                ' below by the difference.
                AddHandler multiple.DisplaySizeChange, AddressOf MoveItems
                AddHandler multiple.LoadPoliceDetail, AddressOf LoadPolice
                AddHandler multiple.OpenFace, AddressOf OpenThisFace
                AddHandler multiple.OpenTache, AddressOf OpenThoseTache
                AddHandler multiple.OpenMultimedia, AddressOf OpenThisMultimedia
                AddHandler multiple.OpenBrovada, AddressOf OpenThisBrovada
                AddHandler multiple.RightClicked, AddressOf RightClicked
                AddHandler multiple.OpenSinistre, AddressOf OpenThoseSinistre
                If WidthMaxLigne < multiple.Width Then
                    WidthMaxLigne = multiple.Width
                End If

                If WidthMaxLigne > Me.Width Then
                    WidthMaxLigne = Me.Width
                End If
            Next

            ' Gives every line the same width so the columns line up.
            For Each ligneKey As KeyValuePair(Of String, ucPILigne) In m_ListeLignes
                'Redimensionner la  longueur de la ligne
                ligneKey.Value.Width = WidthMaxLigne
                If ligneKey.Value Is GetType(ucPIMultiple) Then
                    Dim ucPIM As ucPIMultiple = CType(ligneKey.Value, ucPIMultiple)
                    Dim space As Integer = 0
                    Dim Refresh As Boolean = False
                    ucPIM.ChangeSize(WidthMaxLigne, space, Refresh)
                End If
            Next
            ' The panel fills its parent with equal side margins and a 2-pixel bottom gap; a
            ' parent 1000 wide with pnMain.Left at 10 gives a width of 980.
            pnMain.Width = pnMain.Parent.ClientSize.Width - pnMain.Left * 2
            pnMain.Height = pnMain.Parent.ClientSize.Height - pnMain.Top - 2
            pnMain.Visible = True

            'Passage de couleur Transparent pour traduction correct des boutons
            pnlAgence.BackColor = Color.Transparent
            pnlCies.BackColor = Color.Transparent
            pnlEcheance.BackColor = Color.Transparent
            pnlGenre.BackColor = Color.Transparent
            pnlLigne.BackColor = Color.Transparent
            pnlMedia.BackColor = Color.Transparent
            pnlNo.BackColor = Color.Transparent
            pnlNoPolice.BackColor = Color.Transparent
            pnlPrime.BackColor = Color.Transparent
            pnlSolde.BackColor = Color.Transparent
            pnlStatus.BackColor = Color.Transparent

            ' Get les préférences des usagers
            Dim fontname As String = user.GetPreferenceLignePoliceFont()
            ' An empty preference falls back to the default font text, which the converter then
            ' parses.
            If fontname.IsNullOrEmpty() Then fontname = DefaultFontOfLigne
            ' Parsed once and the same Font is handed to every line.
            Dim fontItem As Font = CType(TypeDescriptor.GetConverter(GetType(Font)).ConvertFromString(fontname), Font)
            For Each ligne As KeyValuePair(Of String, ucPILigne) In m_ListeLignes
                ligne.Value.SetFont(fontItem)
            Next
        End If

    End Sub

#End Region

#Region "Methods public"

    ''' <summary>
    ''' Stores the client key used by every query, then loads either the active policies only or all
    ''' of them.
    ''' </summary>
    Public Sub LoadFicheClient(PKFicheClient As Integer, AllPolice As Boolean, ByRef m_user As cEmployee)
        m_PKFicheClient = PKFicheClient
        If Not AllPolice Then
            LoadFilteredData(m_user)
        Else
            LoadUnfilteredData(m_user)
        End If
    End Sub

    ''' <summary>
    ''' Loads only active policies: a policy is left out when its due date has passed, its status
    ''' code is X, its balance is 0 and it has no task date all at once.
    ''' </summary>
    Public Sub LoadFilteredData(ByRef user As cEmployee)

        Dim dtPolice As cEvrorenDataTable
        ' One row per group, from GROUP BY Groupe; a group is kept when at least one of its
        ' policies passes the activity test.
        dtPolice = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolicesGroupeFiltrer", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", "WHERE P.PoliceNum > 0 AND (((`P`.`Groupe` <> _utf8'0') AND ((`P`.`DateEcheance` >= NOW()) OR (`SP`.`Code` <> _utf8'X') OR (`P`.`Solde` <> 0) OR ( NOT P.TaskDate IS NULL))) ) AND FKFicheClient = " & m_PKFicheClient.ToString()},
                                                                                {"pOrder", " Order BY M_Code" & m_CodeLangueCourrante & " asc, PoliceNumOrder"},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", "GROUP BY `P`.`Groupe`"}
                                                            })
        ' Every active policy of the client, grouped or not; LoadData turns the ungrouped ones
        ' into lines and collects the grouped ones into their groups.
        Dim pdtPolice As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolicesAvecCouleurs", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", " Where P.PoliceNum > 0 AND P.FKFicheClient = " & m_PKFicheClient.ToString() & " AND NOT(DateEcheance < NOW() AND SP.Code = 'X' AND Solde = 0 AND TaskDate IS NULL)"},
                                                                                {"pOrder", " Order BY M_Code" & m_CodeLangueCourrante & " asc,PoliceNumOrder"},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", ""},
                                                                                {"pFicheClient", m_PKFicheClient.ToString()}
                                                            })

        ' LoadData runs before m_OrderType and m_Data are rebuilt; those two are used only by
        ' Reorder.
        LoadData(dtPolice, pdtPolice, user)


        'Initialisation de la gestion de tri
        m_OrderType = New Dictionary(Of String, String) From {
            {"PoliceNumOrder", "ASC"},
            {"M_Code" & m_CodeLangueCourrante, "ASC"},
            {"CI_NomMoyen" & m_CodeLangueCourrante, "ASC"},
            {"CL_DescLong" & m_CodeLangueCourrante, "ASC"},
            {"G_DescLong" & m_CodeLangueCourrante, "ASC"},
            {"NoPolice", "ASC"},
            {"DateEcheance", "ASC"},
            {"PrimeTotal", "ASC"},
            {"Solde", "ASC"},
            {"SP_NomLong" & m_CodeLangueCourrante, "ASC"}
        }

        ' Releases the previous table before replacing it.
        If Not m_Data Is Nothing Then
            m_Data.Clear()
            m_Data.Dispose()
            m_Data = Nothing
        End If
        ' Only ungrouped active policies; group rows are added from dtPolice just below.
        m_Data = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolices", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", " Where Groupe = '0' AND FKFicheClient = " & m_PKFicheClient.ToString() & " AND NOT(DateEcheance < NOW() AND `SP`.`Code` = 'X' AND Solde = 0 AND TaskDate IS NULL)"},
                                                                                {"pOrder", "ORDER BY PoliceNum"},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", ""}
                                                            })

        'Ajout des polices de groupes à la liste quoi ne sont pas filtrés
        For Each Police As Object In dtPolice.Rows
            ' ImportRow copies each group row into m_Data, so a group sorts as a single entry
            ' under its own PoliceNum.
            m_Data.ImportRow(Police)
        Next

    End Sub

    ''' <summary>
    ''' Relays a child line's request and adds IsVie = False.
    ''' </summary>
    Private Sub LoadPolice(PoliceNum As List(Of Integer), FKFicheClient As Integer, Sender As List(Of Integer))
        RaiseEvent LoadPoliceDetail(PoliceNum, FKFicheClient, Sender, False)
    End Sub

    ''' <summary>
    ''' Same steps as LoadFilteredData, with no activity filter, so expired and settled policies
    ''' also appear.
    ''' </summary>
    Public Sub LoadUnfilteredData(ByRef user As cEmployee)

        Dim dtPolice As cEvrorenDataTable
        dtPolice = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolicesGroupeFiltrer", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", " WHERE (`P`.`Groupe` <> _utf8'0') AND FKFicheClient = " & m_PKFicheClient.ToString()},
                                                                                {"pOrder", " Order BY M_Code" & m_CodeLangueCourrante & " asc, PoliceNumOrder"},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", "GROUP BY `P`.`Groupe`"}
                                                            })
        Dim pdtPolice As cEvrorenDataTable = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolicesAvecCouleurs", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", " Where P.FKFicheClient = " & m_PKFicheClient.ToString()},
                                                                                {"pOrder", " Order BY M_Code" & m_CodeLangueCourrante & " asc,PoliceNumOrder"},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", ""},
                                                                                {"pFicheClient", m_PKFicheClient.ToString()}
                                                            })

        LoadData(dtPolice, pdtPolice, user)


        'Initialisation de la gestion de tri
        m_OrderType = New Dictionary(Of String, String) From {
            {"PoliceNum", "ASC"},
            {"M_Code" & m_CodeLangueCourrante, "ASC"},
            {"CI_NomMoyen" & m_CodeLangueCourrante, "ASC"},
            {"CL_DescLong" & m_CodeLangueCourrante, "ASC"},
            {"G_DescLong" & m_CodeLangueCourrante, "ASC"},
            {"NoPolice", "ASC"},
            {"DateEcheance", "ASC"},
            {"PrimeTotal", "ASC"},
            {"Solde", "ASC"},
            {"SP_NomLong" & m_CodeLangueCourrante, "ASC"}
        }

        If Not m_Data Is Nothing Then
            m_Data.Clear()
            m_Data.Dispose()
            m_Data = Nothing
        End If
        m_Data = mEvroren.G_DBConnection.GetDataTableFromStoredProcedure("SP_V_DetailsPolices", New Dictionary(Of String, Object) From {
                                                                                {"pWhere", " Where Groupe = '0' AND FKFicheClient = " & m_PKFicheClient.ToString()},
                                                                                {"pOrder", ""},
                                                                                {"pChamps", ""},
                                                                                {"pGroup", ""}
                                                            })

        'Ajout des polices de groupes à la liste quoi ne sont pas filtrés
        For Each Police As Object In dtPolice.Rows
            m_Data.ImportRow(Police)
        Next

    End Sub
#End Region

#Region "WUC Function"

    ''' <summary>
    ''' Shifts every line after Position by TopAjustement; with Position 2 and 40, the lines at
    ''' indexes 3 and up move down 40 pixels, and a negative value moves them up.
    ''' </summary>
    Private Sub MoveItems(Position As Integer, TopAjustement As Integer)

        For PosIndex As Integer = Position + 1 To m_ListeLignesOrdonner.Count - 1
            Dim ligne As ucPILigne = m_ListeLignesOrdonner.Item(PosIndex)
            ligne.Top = ligne.Top + TopAjustement
        Next

    End Sub
    ''' <summary>
    ''' Each of these relays passes the child line's arguments unchanged to the matching event of
    ''' this control.
    ''' </summary>
    Private Sub OpenThisFace(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenFace(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub OpenThisMultimedia(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenMultimedia(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub OpenThoseTache(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenTache(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub OpenThoseSinistre(PKPolices As Integer, FKFicheClient As Integer, FkLigne As Integer)
        RaiseEvent OpenSinistre(PKPolices, FKFicheClient, FkLigne)
    End Sub

    Private Sub pnlAgence_Click(sender As Object, e As EventArgs) Handles pnlAgence.Click, lblAgence.Click
        Reorder("M_Code" & m_CodeLangueCourrante)
    End Sub

    Private Sub pnlEcheance_Click(sender As Object, e As EventArgs) Handles pnlEcheance.Click, lblEcheance.Click
        Reorder("DateEcheance")
    End Sub

    Private Sub pnlGenre_Click(sender As Object, e As EventArgs) Handles pnlGenre.Click, lblGenre.Click
        Reorder("G_DescLong" & m_CodeLangueCourrante)
    End Sub

    Private Sub pnlLigne_Click(sender As Object, e As EventArgs) Handles pnlLigne.Click, lblLignes.Click
        Reorder("CL_DescLong" & m_CodeLangueCourrante)
    End Sub

    Private Sub pnlNoPolice_Click(sender As Object, e As EventArgs) Handles pnlNoPolice.Click, lblNoPolice.Click
        Reorder("NoPolice")
    End Sub

    Private Sub pnlPrime_Click(sender As Object, e As EventArgs) Handles pnlPrime.Click, lblPrime.Click
        Reorder("PrimeTotal")
    End Sub

    Private Sub pnlSolde_Click(sender As Object, e As EventArgs) Handles pnlSolde.Click, lblSolde.Click
        Reorder("Solde")
    End Sub

    ''' <summary>
    ''' Sorts m_Data's default view on Champ in the stored direction, restacks the lines in that
    ''' order from top 0, renumbers their Position and TabIndex, then flips the direction for the
    ''' next click.
    ''' </summary>
    Private Sub Reorder(Champ As String)
        Dim Indexer As Integer = 0
        Dim currentPosition As Integer = 0
        ' A column with no stored direction is added as ascending, so a first click on it always
        ' sorts ascending.
        If m_OrderType.ContainsKey(Champ) Then
            m_Data.DefaultView.Sort = Champ & " " & m_OrderType.Item(Champ)
        Else
            m_OrderType.Add(Champ, "ASC")
            m_Data.DefaultView.Sort = Champ & " " & m_OrderType.Item(Champ)
        End If
        m_ListeLignesOrdonner.Clear()
        Me.SuspendLayout()
        ' Scrolling back to the top first makes the Location values set below count from the
        ' panel's real origin and not from the current scroll offset.
        pnMain.AutoScrollPosition = New Point(0, 0)
        For Each ligneRow As DataRowView In m_Data.DefaultView
            ' Rows with no matching line are skipped, and a line with no row in m_Data is left out
            ' of m_ListeLignesOrdonner.
            If m_ListeLignes.ContainsKey(ligneRow("PoliceNum").ToString()) Then
                Dim ligne As ucPILigne = m_ListeLignes.Item(ligneRow("PoliceNum").ToString())
                ligne.TabIndex = Indexer
                ligne.Location = New Point(0, currentPosition)
                currentPosition = currentPosition + ligne.Height
                ligne.Position = Indexer
                Indexer = Indexer + 1
                m_ListeLignesOrdonner.Add(ligne)
            End If
        Next
        Me.ResumeLayout()

        ' For example, "Solde" sorts ascending on the first click, is stored as DESC, and then
        ' sorts descending on the second click.
        If m_OrderType.Item(Champ) = "ASC" Then m_OrderType.Item(Champ) = "DESC" Else m_OrderType.Item(Champ) = "ASC"
    End Sub

    ''' <summary>
    ''' Pushes this control's colour onto the header labels, panels and containers; LoadData later
    ''' sets the header panels back to Transparent.
    ''' </summary>
    Private Sub ucPolicesInfos_BackColorChanged(sender As Object, e As EventArgs) Handles Me.BackColorChanged

        Dim backColor As Color = Me.BackColor
        lblGenre.BackColor = backColor
        gbMain.BackColor = backColor
        lblNo.BackColor = backColor
        lblCies.BackColor = backColor
        lblLignes.BackColor = backColor
        lblNoPolice.BackColor = backColor
        lblEcheance.BackColor = backColor
        lblPrime.BackColor = backColor
        lblSolde.BackColor = backColor
        lblStatus.BackColor = backColor
        pnMain.BackColor = backColor
        pnlNo.BackColor = backColor
        pnlCies.BackColor = backColor
        pnlLigne.BackColor = backColor
        pnlGenre.BackColor = backColor
        pnlMedia.BackColor = backColor
        pnlNoPolice.BackColor = backColor
        pnlEcheance.BackColor = backColor
        pnlPrime.BackColor = backColor
        pnlSolde.BackColor = backColor
        pnlStatus.BackColor = backColor
        pnlAgence.BackColor = backColor
        lblAgence.BackColor = backColor
        ShapeContainer1.BackColor = backColor

    End Sub

    Private Sub ucPolicesInfos_Click(sender As Object, e As EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' For each line, unhooks the handlers that LoadData attached and disposes the line, then
    ''' releases m_Data and the line dictionary.
    ''' </summary>
    Private Sub ucPolicesInfos_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Dim Ligneitem As KeyValuePair(Of String, ucPILigne)
        For Each Ligneitem In m_ListeLignes
            If TypeOf (Ligneitem.Value) Is ucPIMultiple Then
                Dim PIM As ucPIMultiple = CType(Ligneitem.Value, ucPIMultiple)
                RemoveHandler PIM.DisplaySizeChange, AddressOf MoveItems
                RemoveHandler PIM.LoadPoliceDetail, AddressOf LoadPolice
                RemoveHandler PIM.OpenFace, AddressOf OpenThisFace
                RemoveHandler PIM.OpenTache, AddressOf OpenThoseTache
                RemoveHandler PIM.OpenMultimedia, AddressOf OpenThisMultimedia
                RemoveHandler PIM.OpenBrovada, AddressOf OpenThisBrovada
                RemoveHandler PIM.RightClicked, AddressOf RightClicked
                RemoveHandler PIM.OpenSinistre, AddressOf OpenThoseSinistre
                PIM.Dispose()
                PIM = Nothing
            ElseIf TypeOf (Ligneitem.Value) Is ucPIDirect Then
                Dim PID As ucPIDirect = CType(Ligneitem.Value, ucPIDirect)
                RemoveHandler PID.LoadPoliceDetail, AddressOf LoadPolice
                RemoveHandler PID.OpenFace, AddressOf OpenThisFace
                RemoveHandler PID.OpenMultimedia, AddressOf OpenThisMultimedia
                RemoveHandler PID.OpenTache, AddressOf OpenThoseTache
                RemoveHandler PID.OpenSinistre, AddressOf OpenThoseSinistre
                RemoveHandler PID.OpenBrovada, AddressOf OpenThisBrovada
                RemoveHandler PID.RightClicked, AddressOf RightClicked
                PID.Dispose()
                PID = Nothing
            ElseIf TypeOf (Ligneitem.Value) Is ucPIAgence Then
                Dim PIA As ucPIAgence = CType(Ligneitem.Value, ucPIAgence)
                RemoveHandler PIA.LoadPoliceDetail, AddressOf LoadPolice
                RemoveHandler PIA.OpenFace, AddressOf OpenThisFace
                RemoveHandler PIA.OpenMultimedia, AddressOf OpenThisMultimedia
                RemoveHandler PIA.OpenTache, AddressOf OpenThoseTache
                RemoveHandler PIA.OpenSinistre, AddressOf OpenThoseSinistre
                RemoveHandler PIA.OpenBrovada, AddressOf OpenThisBrovada
                RemoveHandler PIA.RightClicked, AddressOf RightClicked
                PIA.Dispose()
                PIA = Nothing
            End If
        Next

        ' m_Data is Nothing if no load ever ran, hence the check.
        If Not m_Data Is Nothing Then
            m_Data.Clear()
            m_Data.Dispose()
            m_Data = Nothing
        End If

        m_DelteckForm = Nothing
        If Not m_ListeLignes Is Nothing Then
            m_ListeLignes.Clear()
            m_ListeLignes = Nothing
        End If
    End Sub

    Private Sub ucPolicesInfos_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Re-widens every line to the panel width minus 5, without the cap on this control's width
    ''' that LoadData applies.
    ''' </summary>
    Private Sub ucPolicesInfos_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        For Each value As ucPILigne In m_ListeLignes.Values
            value.Width = pnMain.ClientSize.Width - 5
        Next

    End Sub

    ''' <summary>
    ''' Forces a full repaint because this control paints itself with the UserPaint style.
    ''' </summary>
    Private Sub ucPolicesInfos_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Changes the suffix used for later sorts and queries, and tells each displayed line to switch
    ''' language at once.
    ''' </summary>
    Public WriteOnly Property CodeLangueCourrante As String
        Set(value As String)
            m_CodeLangueCourrante = value
            For Each Ligne As ucPILigne In m_ListeLignesOrdonner
                Ligne.ChangeLanguage(m_CodeLangueCourrante)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Only changes the stored form; lines already built keep the form they were created with.
    ''' </summary>
    Public WriteOnly Property SetMyParent As EvrorenForm
        Set(value As EvrorenForm)
            m_DelteckForm = value
        End Set
    End Property

    ''' <summary>
    ''' The control's text is the caption of gbMain.
    ''' </summary>
    Public Overrides Property Text As String
        Get
            Return gbMain.Text
        End Get
        Set(value As String)
            gbMain.Text = value
        End Set
    End Property
#End Region

#Region "OpenBrovada"

    ''' <summary>
    ''' Relays a line's policy number unchanged.
    ''' </summary>
    Private Sub OpenThisBrovada(polNum As Integer)
        RaiseEvent OpenBrovada(polNum)
    End Sub

#End Region 'OpenBrovada

    ''' <summary>
    ''' Passes ByRef values through, so a handler's changes reach the line that raised RightClicked.
    ''' </summary>
    Private Sub RightClicked(ByRef Position As Point, ByRef row As DataRow)

        RaiseEvent rightClick(Position, row)

    End Sub

End Class
