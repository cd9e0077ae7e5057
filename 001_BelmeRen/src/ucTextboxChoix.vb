' A TextBox that opens a borderless popup form holding a ListBox of DataTable rows that match the
' typed text. After the control first gets focus, each text change builds a LIKE filter through
' lesAccents and applies it to a DataView shared with the list. It then creates the popup if none
' exists and rebinds the list. Picking an item puts the value column into Value and the display
' text into Text, and a flag stops that Text change from filtering again. The popup closes when
' focus moves to something other than the popup or its list, or when a one-second timer sees that
' the control has moved on screen.
Imports System.Windows.Forms
Imports System.Drawing
Imports BelmeRen.mEvroren

Public Class ucTextboxChoix
    Inherits TextBox
#Region "Champs"
    'Alimentation de la liste AutoComplétante
    Private mAutoCompletTable As DataTable
    ''' <summary>
    ''' Popup form; when it is Nothing or disposed, the next text change creates a new one.
    ''' </summary>
    Private WithEvents mFrm As Form = Nothing
    Private WithEvents mLst As ListBox
    'on instancie
    Private WithEvents mTimerCheckMove As New Timer
    'Chargement et position au départ du focus
    Private mIsLoading As Boolean = True

    Private mDisplayField As String
    Private mSearchField As String
    Private mValueField As String
    Private mValue As String = ""

    'Dimensions / Positionnement de la list AutoComplétante
    Private mLstWidth As Integer = 150
    Private mLstHeight As Integer = 200
    ''' <summary>
    ''' Read at construction, so the default gap between textbox and list equals the textbox height
    ''' at that moment.
    ''' </summary>
    Private mTop As Integer = Me.Height
    Private mLeft As Integer = 0
    Private mPositionUnder As Boolean = True

    'Verification pour savoir si les méthodes sont activées
    Private mCreatingList As Boolean = False


    Private mDataView As New DataView
    Private mDataTable As New DataTable
    Private mRows() As DataRow

    'Sélection manuelle dans la liste
    Private mSelectingFromList As Boolean = False

    'Nombre d'éléments présents avant la création de la scrollBar
    Private mListShowNumberItems As Integer = 10

    'Savoir si la liste se déplace
    Private mOriginalPos As System.Drawing.Point

    Private mColors As New mEvroren.Colors
#End Region

#Region "Accesseurs"
    ''' <summary>
    ''' Replaces the placeholder table and points the shared DataView at it; DisplayField,
    ''' SearchField and ValueField are not changed and must name columns of the new table.
    ''' </summary>
    Public WriteOnly Property Data As DataTable
        Set(value As DataTable)
            mAutoCompletTable = value
            mDataView.Table = mAutoCompletTable
        End Set
    End Property

    Public Property Colors As mEvroren.Colors
        Get
            Return mColors
        End Get
        Set(value As mEvroren.Colors)
            mColors = value
        End Set
    End Property

    Public Property DisplayField As String
        Get
            Return mDisplayField
        End Get
        Set(ByVal value As String)
            mDisplayField = value
        End Set
    End Property

    Public Property SearchField As String
        Get
            Return mSearchField
        End Get
        Set(ByVal value As String)
            mSearchField = value
        End Set
    End Property

    Public Property ValueField As String
        Get
            Return mValueField
        End Get
        Set(ByVal value As String)
            mValueField = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

    Public Property ListWidth() As Integer
        Get
            Return mLstWidth
        End Get
        Set(ByVal value As Integer)
            mLstWidth = value
            ' Also turns off item-count sizing, so the stored height is used even when only the
            ' width was set.
            mListShowNumberItems = 0
        End Set
    End Property

    Public Property ListHeight() As Integer
        Get
            Return mLstHeight
        End Get
        Set(ByVal value As Integer)
            mLstHeight = value
            mListShowNumberItems = 0
        End Set
    End Property

    Public Property ListShowNumberItems() As Integer
        Get
            Return mListShowNumberItems
        End Get
        Set(ByVal value As Integer)
            mListShowNumberItems = value
        End Set
    End Property

    Public Property ListTop() As Integer
        Get
            Return mTop
        End Get
        Set(ByVal value As Integer)
            mTop = value
        End Set
    End Property

    Public Property Listleft() As Integer
        Get
            Return mLeft
        End Get
        Set(ByVal value As Integer)
            mLeft = value
        End Set
    End Property

    Public Property PositionUnder() As Boolean
        Get
            Return mPositionUnder
        End Get
        Set(value As Boolean)
            mPositionUnder = value
        End Set
    End Property
#End Region

    Public Sub New()
        mIsLoading = True

        mColors.ErrorColor = Drawing.Color.Red
        mColors.SelectedColor = Drawing.Color.LightBlue

        mTimerCheckMove.Interval = 1000

        Dim mCol As DataColumn
        mAutoCompletTable = New DataTable

        ' Placeholder table with one row in three string columns, so the view has data before Data
        ' is set.
        mAutoCompletTable.TableName = "EmptyListLst"
        'création des colonnes
        mCol = mAutoCompletTable.Columns.Add()
        mCol.ColumnName = "empty1"
        mCol.DataType = GetType(String)

        mCol = mAutoCompletTable.Columns.Add()
        mCol.ColumnName = "empty2"
        mCol.DataType = GetType(String)

        mCol = mAutoCompletTable.Columns.Add()
        mCol.ColumnName = "empty3"
        mCol.DataType = GetType(String)


        'création de la ligne de données
        Dim mDr As DataRow
        mDr = mAutoCompletTable.NewRow()
        mDr("empty1") = "Vide"

        mDr("empty2") = "Vide"
        mDr("empty3") = "Vide"
        mAutoCompletTable.Rows.Add(mDr)

        'Affectation de la table à la vue
        mDataView.Table = mAutoCompletTable
    End Sub

    Private Sub me_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Both flags must be False: setup must be finished and the change must not come from a
        ' list pick.
        If Not mIsLoading And Not mSelectingFromList Then

            'Si nulle on ne fait pas l'auto-complétion
            If Not IsNothing(mAutoCompletTable) AndAlso mAutoCompletTable.Columns.Count > 0 AndAlso mAutoCompletTable.Rows.Count > 0 Then
                'On passe mCreatingList en True pour stoper la péremption des focus
                'si l'on change de focus lors du chargement de la liste
                mCreatingList = True

                'Remplissage de la liste
                SetDataInList()

                'Creation de la list
                If IsNothing(mFrm) Then
                    ' Creates the popup once; later keystrokes reuse it and only rebind the list.
                    CreateList(mDataView, mPositionUnder)
                ElseIf mFrm.IsDisposed Then
                    CreateList(mDataView, mPositionUnder)
                End If

                'Databind de la liste
                DatabindLst()

                'On remet mCreatingList sur False pour autoriser la péremption
                mCreatingList = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns typed text into the inner part of a chain of LIKE clauses, so rows match both the
    ''' plain and the accented forms of each e.
    ''' </summary>
    Private Function lesAccents(ByVal txt As String) As String
        Dim ctrlArray As ArrayList
        Dim mRetour As String = ""
        Dim mTexte As String
        Dim c As Char
        Dim position As Integer
        ' Wraps wildcard and bracket characters in brackets and doubles single quotes, so the text
        ' matches literally inside the quoted pattern; for example, 50% becomes 50[%].
        For Each c In txt.ToCharArray
            If CStr(c) = "*" Or CStr(c) = "%" Or CStr(c) = "[" Or CStr(c) = "]" Then
                mRetour = mRetour & "[" & c & "]"
            ElseIf CStr(c) = "'" Then
                mRetour = mRetour & "''"
            Else
                mRetour = mRetour & c
            End If
        Next
        'Changement des accents
        Dim accents As New Dictionary(Of String, String())
        accents.Add("a", New String() {"á", "à", "ä", "â"})
        accents.Add("e", New String() {"é", "è", "ë", "ê"})
        accents.Add("i", New String() {"í", "ì", "ï", "î"})
        accents.Add("o", New String() {"ó", "ò", "ö", "ô"})
        accents.Add("u", New String() {"ú", "ù", "ü", "û"})
        accents.Add("c", New String() {"ç"})

        mTexte = mRetour
        For Each mElem As KeyValuePair(Of String, String()) In accents
            Dim tx As String = mElem.Key
            For Each s As String In mElem.Value
                mTexte = Replace(mTexte, s, tx, 1, -1, CompareMethod.Text)
            Next
        Next

        'Ajout de versions accentuées pour les e
        'Très très gourmand en performances...
        mTexte = mRetour
        ' The variants below start from the escaped text with every accented e turned into a plain
        ' e.
        mTexte = Replace(mTexte, "é", "e", 1, -1, CompareMethod.Text)
        mTexte = Replace(mTexte, "è", "e", 1, -1, CompareMethod.Text)
        mTexte = Replace(mTexte, "ë", "e", 1, -1, CompareMethod.Text)
        mTexte = Replace(mTexte, "ê", "e", 1, -1, CompareMethod.Text)
        position = InStr(mTexte, "e", CompareMethod.Binary)

        ctrlArray = New ArrayList
        ctrlArray.Add(mTexte)
        ' Each lowercase e yields four copies with only that e accented. Mid keeps the prefix,
        ' because Replace with a start position returns only the text from that position on. For
        ' example, te gives te, té, tè, të and tê.
        While position > 0
            ctrlArray.Add(Mid(mTexte, 1, position - 1) & Replace(mTexte, "e", "é", position, 1, CompareMethod.Text))
            ctrlArray.Add(Mid(mTexte, 1, position - 1) & Replace(mTexte, "e", "è", position, 1, CompareMethod.Text))
            ctrlArray.Add(Mid(mTexte, 1, position - 1) & Replace(mTexte, "e", "ë", position, 1, CompareMethod.Text))
            ctrlArray.Add(Mid(mTexte, 1, position - 1) & Replace(mTexte, "e", "ê", position, 1, CompareMethod.Text))
            position = InStr(position + 1, mTexte, "e", CompareMethod.Binary)
        End While

        ' SetDataInList adds the outer "like '%" and "%'", so with a search column col and the
        ' text te the result reads col like '%te%' OR col like '%té%' and so on for the five
        ' variants.
        Return Join(ctrlArray.ToArray(), "%' OR " & mSearchField & " like '%")
    End Function


    ''' <summary>
    ''' True only when both the popup and its list exist and neither has been disposed.
    ''' </summary>
    Private Function IsListCreated() As Boolean
        IsListCreated = False
        'On vérifie si une liste existe si oui, on la détruit, ou on la met dessous au cgmt de focus
        If Not IsNothing(mFrm) AndAlso Not mFrm.IsDisposed AndAlso Not IsNothing(mLst) AndAlso Not mLst.IsDisposed Then
            IsListCreated = True
        End If
    End Function

    Private Sub CreateList(ByRef dV As DataView, ByVal PutUnder As Boolean)
        Dim mScreen As Screen
        Dim mPosScreen As Drawing.Point

        'Creation de la liste
        mFrm = New Form
        'Position brute du composant
        mOriginalPos = PointToScreen(New Drawing.Point(0, 0))
        mTimerCheckMove.Start()
        'position calculé du composant
        mPosScreen = PointToScreen(New Drawing.Point(0, 0))
        mPosScreen.X = mPosScreen.X + mLeft
        'Cherche quel écran à cette position
        mScreen = Screen.FromPoint(mPosScreen)

        'Cumul de Exceed
        mFrm.Opacity = 0
        mLst = New ListBox()
        mFrm.Show(Me)

        If mListShowNumberItems > 0 Then
            ' Example: an item height of 13 and 10 items gives (13+2)*10 = 150 pixels.
            mLstHeight = (mLst.ItemHeight + 2) * mListShowNumberItems
        End If
        With mLst
            .Top = 0
            .Left = 0
            .Name = "mLstBox"
            .Size = New Size(mLstWidth, mLstHeight)
            .DataSource = dV
            .DisplayMember = mDisplayField
            .ValueMember = mValueField
        End With

        ' Above the textbox, the list starts at the top minus the gap minus the list height; below
        ' it, the list starts at the top plus the gap plus the textbox height.
        If PutUnder = False Then
            mPosScreen.Y = mPosScreen.Y - mTop - mLstHeight
        Else
            mPosScreen.Y = mPosScreen.Y + mTop + Me.Height
        End If

        With mFrm
            .FormBorderStyle = FormBorderStyle.None
            .AutoSize = False
            .ShowInTaskbar = False
            .Top = mPosScreen.Y
            .Left = mPosScreen.X
            ' The popup is sized to exactly fit the list.
            .Size = New Size(mLst.Size.Width, mLst.Size.Height)
        End With

        mLst.SelectedIndex = -1
        mFrm.Controls.Add(mLst)
        mFrm.Opacity = 100
    End Sub

    Private Sub SetDataInList()
        'Search in DataView
        mDataView.RowFilter = mSearchField & " like '%" & lesAccents(Me.Text.ToString) & "%'"
        'Search in Ds
        mRows = mAutoCompletTable.Select(mSearchField & " like '%" & lesAccents(Me.Text.ToString) & "%'")
        For Each row In mRows
            mDataTable.ImportRow(row)
        Next
    End Sub

    Private Sub DatabindLst()
        'Ajout des données dans la liste
        With CType(mFrm.Controls.Item("mLstBox"), ListBox)
            .SelectedIndex = -1
            .DataSource = mDataView
            .DisplayMember = mDisplayField
            .ValueMember = mValueField
        End With
    End Sub

    Private Sub cTextboxChoix_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        'Chargement du composant fini
        mIsLoading = False
    End Sub

    Private Sub cTextboxChoix_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' While the list is being built, focus lost to the new popup is taken back. Otherwise the
        ' popup closes unless the popup or its list has focus.
        If Not mCreatingList And IsListCreated() Then
            'Si la liste a le focus on ne ferme pas la liste
            'Sinon la liste se ferme lorsqu'on clique dans un de ses items
            If Not (mFrm.Focused Or mLst.Focused) Then
                mFrm.Close()
            End If
        ElseIf IsListCreated() Then
            Me.Focus()
        End If
    End Sub

    Private Sub MyTimerTick() Handles mTimerCheckMove.Tick
        ' Any shift of the control on screen, such as the parent form being dragged, closes the
        ' popup; the next CreateList starts the timer again.
        If mOriginalPos <> PointToScreen(New Point(0, 0)) Then
            'La liste doit se fermer
            mFrm.Close()
            mTimerCheckMove.Stop()
        End If
    End Sub

    Private Sub mFrm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles mFrm.FormClosed
        mTimerCheckMove.Stop()
    End Sub

    Private Sub me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        mTimerCheckMove.Stop()
        mTimerCheckMove.Dispose()
    End Sub

    Private Sub mLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mLst.SelectedIndexChanged
        ' Skips the -1 index set when the list is created or rebound.
        If mLst.SelectedIndex > -1 Then
            mSelectingFromList = True
            'Affichage de la value et recupération du display dans le textbox
            Me.Value = mLst.SelectedValue.ToString
            Me.Text = mLst.GetItemText(mLst.SelectedItem)
            mSelectingFromList = False
        End If
    End Sub

    Private Sub SetOnMove(ByRef mParent As Control)
        'Recherche de la form parent
        If Not IsNothing(mParent.Parent) Then

        End If
    End Sub

    Private Sub SetDefaultFields()
        'Si 1 colonne
        If mAutoCompletTable.Columns.Count = 1 Then
            mDisplayField = mAutoCompletTable.Columns(0).ColumnName
            mSearchField = mAutoCompletTable.Columns(0).ColumnName
            mValueField = mAutoCompletTable.Columns(0).ColumnName
            'Si 2 colonnes
        ElseIf mAutoCompletTable.Columns.Count = 2 Then
            mDisplayField = mAutoCompletTable.Columns(1).ColumnName
            mSearchField = mAutoCompletTable.Columns(1).ColumnName
            mValueField = mAutoCompletTable.Columns(0).ColumnName
            'Si 3 colonnes
        Else
            mDisplayField = mAutoCompletTable.Columns(1).ColumnName
            mSearchField = mAutoCompletTable.Columns(2).ColumnName
            mValueField = mAutoCompletTable.Columns(0).ColumnName
        End If
    End Sub
End Class
