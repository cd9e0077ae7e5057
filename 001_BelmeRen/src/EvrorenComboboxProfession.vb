' Combobox that lists either profession codes ("EMPCD") or employer codes ("EMPL"), merging
' CodeCSIO rows with rows users added to ProfessionSupplementaire, bound through a DataView.
' Callers first set the connection, language and type, usually through LoadProfession or
' LoadBusinessType, which store that shared state and then load. DrawItem paints added rows in
' green. When adding is allowed, a plus button appears on hover or focus; clicking it inserts a
' row, reloads, selects the row and raises ProfessionAdded. In DropDownList style, typed letters
' go into a read-only box beside the list, which filters the view on accent-free lowercase
' descriptions.
Imports System.ComponentModel

Public Class EvrorenComboboxProfession
    Inherits EvrorenCombobox

    ''' <summary>
    ''' Both halves return the same eight columns so UNION can merge them, and {0} becomes the
    ''' display column used for ORDER BY. The colour columns mark where a row came from: CodeCSIO
    ''' rows get 0,0,0 and added rows 0,128,0, which DrawItem reads back. The lowercase SansAccents
    ''' columns are what the typing filter matches.
    ''' </summary>
    Public Const qListProfesssion As String = "SELECT CAST(`Code` AS CHAR) AS `Code`, DescFR, DescEN, '0' AS CouleurR,'0' AS CouleurG,'0' AS CouleurB, Lower(SansAccents(DescFR)) AS DescFRSansAccents, Lower(SansAccents(DescEN)) AS DescENSansAccents" & vbCrLf &
                                                "FROM EvrorenPublic.CodeCSIO" & vbCrLf &
                                                "WHERE Groupe = 'EMPCD'" & vbCrLf &
                                                "UNION" & vbCrLf &
                                                "SELECT CAST(PKProfession AS CHAR) AS `Code`, DescFR, DescEN, '0' AS CouleurR,'128' AS CouleurG,'0' AS CouleurB, Lower(SansAccents(DescFR)) AS DescFRSansAccents, Lower(SansAccents(DescEN)) AS DescENSansAccents" & vbCrLf &
                                                "FROM ProfessionSupplementaire" & vbCrLf &
                                                "WHERE TypeProfession = 'EMPCD' ORDER BY {0};"

    ''' <summary>
    ''' Same shape as qListProfesssion but for the 'EMPL' group; LoadBusi always uses it, and
    ''' LoadProf uses it when m_TypeProfession is "EMPL".
    ''' </summary>
    Public Const qListEmployeur As String = "SELECT CAST(`Code` AS CHAR) AS `Code`, DescFR, DescEN, '0' AS CouleurR,'0' AS CouleurG,'0' AS CouleurB, Lower(SansAccents(DescFR)) AS DescFRSansAccents, Lower(SansAccents(DescEN)) AS DescENSansAccents" & vbCrLf &
                                                "FROM EvrorenPublic.CodeCSIO" & vbCrLf &
                                                "WHERE Groupe = 'EMPL'" & vbCrLf &
                                                "UNION SELECT CAST(PKProfession AS CHAR) AS `Code`, DescFR, DescEN, '0' AS CouleurR,'128' AS CouleurG,'0' AS CouleurB, Lower(SansAccents(DescFR)) AS DescFRSansAccents, Lower(SansAccents(DescEN)) AS DescENSansAccents" & vbCrLf &
                                                "FROM ProfessionSupplementaire" & vbCrLf &
                                                "WHERE TypeProfession = 'EMPL' ORDER BY {0};"


    ''' <summary>
    ''' While shown it is moved onto the combobox's parent so it can sit over the right edge; it
    ''' goes back to Me when hidden.
    ''' </summary>
    Private WithEvents lblPlus As PictureBox

    Private m_con As cConnectDatabase
    Private m_Lang As String = ""
    Private m_DroitAjouterProfession As Boolean = False
    ''' <summary>
    ''' Chooses the query and is written to TypeProfession on inserted rows.
    ''' </summary>
    Private m_TypeProfession As String
    ''' <summary>
    ''' Any type other than "EMPCD", including Nothing, gives the employer query; unlike LoadProf,
    ''' an empty m_Lang is not replaced here, so the placeholder becomes plain "Desc".
    ''' </summary>
    Public ReadOnly Property GetQuerry As String
        Get
            Select Case m_TypeProfession
                Case "EMPCD"
                    Return String.Format(qListProfesssion, "Desc" & m_Lang)
                Case Else
                    Return String.Format(qListEmployeur, "Desc" & m_Lang)
            End Select
        End Get
    End Property
    Public Property TypeProf() As String
        Get
            Return m_TypeProfession
        End Get
        Set(ByVal value As String)
            m_TypeProfession = value
        End Set
    End Property
    Public Property EnableAjout() As Boolean
        Get
            Return m_DroitAjouterProfession
        End Get
        Set(ByVal value As Boolean)
            m_DroitAjouterProfession = value

        End Set
    End Property

    ''' <summary>
    ''' Only stores the connection; nothing loads until LoadProf or a Load* method runs.
    ''' </summary>
    Public WriteOnly Property SetConnection As cConnectDatabase
        Set(value As cConnectDatabase)
            m_con = value
        End Set
    End Property

    Private m_ValueMember As String = "Code"
    ''' <summary>
    ''' Applied to ValueMember on each load; the default "Code" matches the query alias, and
    ''' lblPlus_Click reads this column to select a new row.
    ''' </summary>
    Public Property ValueMembers As String
        Get
            Return m_ValueMember
        End Get
        Set(value As String)
            m_ValueMember = value
        End Set
    End Property

    ''' <summary>
    ''' The helper controls may be parented to the form while shown, so they are detached before
    ''' being disposed.
    ''' </summary>
    Private Sub ComboProfession_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        If Not IsNothing(lblPlus) Then
            lblPlus.Parent = Nothing
            lblPlus.Dispose()
            lblPlus = Nothing
        End If

        m_con = Nothing

        If Not IsNothing(txt) Then
            txt.Parent = Nothing
            txt.Dispose()
            txt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The Load* methods switch DrawMode to OwnerDrawVariable so that this handler paints. Items
    ''' are DataRowViews from the bound view, so the colour columns come straight from the query.
    ''' </summary>
    Private Sub EvrorenCombobox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Me.DrawItem

        Dim NewFont As Font
        Dim TextColor As Color
        Dim TextBrush As Brush
        Dim rowView As DataRowView

        If CType(sender, ComboBox).Items.Count > 0 Then

            If e.Index >= 0 Then 'Pour ne pas dessiner un element missing dans la liste

                rowView = CType(CType(sender, ComboBox).Items(e.Index), DataRowView)
                ' Example: an added row gives (0,128,0) and is drawn green; a CodeCSIO row gives
                ' (0,0,0).
                TextColor = Color.FromArgb(CType(rowView.Item("CouleurR"), Integer), CType(rowView.Item("CouleurG"), Integer), CType(rowView.Item("CouleurB"), Integer))

                ' Black means "no colour", so standard rows use e.ForeColor, for example the
                ' highlight text colour on the selected item.
                If TextColor = Color.FromArgb(0, 0, 0) Then
                    TextColor = e.ForeColor
                End If

                TextBrush = New SolidBrush(TextColor)
                NewFont = New Font(e.Font.FontFamily, e.Font.Size, FontStyle.Regular)
                e.DrawBackground()
                e.Graphics.DrawString(CType(sender, ComboBox).GetItemText(rowView), NewFont, TextBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                e.DrawFocusRectangle()
                ' A brush and a font are created for each item and released right after drawing.
                TextBrush.Dispose()
                NewFont.Dispose()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Width and Height still hold their defaults here, so this placement is provisional;
    ''' AfficherPlus recomputes the position each time the button is shown.
    ''' </summary>
    Public Sub New()
        txt = New TextBox
        lblPlus = New PictureBox
        With lblPlus
            .Name = "lblPlus"
            .AutoSize = False
            .Top = 1
            .Left = Me.Width - 34
            .Height = Me.Height - 2
            .Width = 14
            .Image = My.Resources.G_Add
            .Parent = Me
            .SizeMode = PictureBoxSizeMode.StretchImage
            .BringToFront()
            .Enabled = False
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .Visible = False
            .BringToFront()
        End With
        Controls.Add(lblPlus)
        lblPlus.BringToFront()
        ' The button starts hidden and disabled, and its Enabled state then follows the combobox's
        ' own Enabled.
        lblPlus.DataBindings.Add("Enabled", Me, "Enabled")
    End Sub
   
    ''' <summary>
    ''' Reloads so that DisplayMember follows the new Desc column, then restores the previous
    ''' selection by its value string.
    ''' </summary>
    Public Property Langue() As String
        Get
            Return m_Lang
        End Get
        Set(ByVal value As String)
            m_Lang = value
            If Not IsNothing(SelectedValue) Then
                Dim selValue As String = SelectedValue.ToString
                LoadProf()
                SelectedValue = selValue
            Else
                LoadProf()
            End If
        End Set
    End Property

    Private _m_user As cEmployee
    ''' <summary>
    ''' Its ID is written as FKEmployer on inserted rows, so it must be set before the plus button
    ''' is used.
    ''' </summary>
    Public Property m_user() As cEmployee
        Get
            Return _m_user
        End Get
        Set(ByVal value As cEmployee)
            _m_user = value
        End Set
    End Property

    ''' <summary>
    ''' Puts the control in profession mode, stores all state, turns on owner drawing, then loads.
    ''' </summary>
    Public Sub LoadProfession(ByRef con As cConnectDatabase, ByVal Lang As String, ByVal EnableAjout As Boolean)
        m_TypeProfession = "EMPCD"
        m_con = con
        m_Lang = Lang
        m_DroitAjouterProfession = EnableAjout
        DrawMode = DrawMode.OwnerDrawVariable
        LoadProf()
    End Sub

    ''' <summary>
    ''' Layout is suspended while the DataSource is replaced, and the earlier selection is put back
    ''' by its value.
    ''' </summary>
    Public Sub reloadProf()
        Me.SuspendLayout()
        If Not IsNothing(SelectedValue) Then
            Dim Value As String = SelectedValue.ToString
            LoadProf()
            SelectedValue = Value
        Else
            LoadProf()
        End If
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Does nothing without a connection. An empty language falls back to "DescFR"; m_Lang "EN"
    ''' gives DescEN as both the sort column and the display member. Each load builds a new view,
    ''' which has no RowFilter.
    ''' </summary>
    Public Sub LoadProf()
        If Not IsNothing(m_con) Then
            Dim lang As String = "Desc" & m_Lang
            If lang = "Desc" Then
                lang = "DescFR"
            End If

            DataSource = m_con.GetDataTable(String.Format(If(m_TypeProfession = "EMPL", qListEmployeur, qListProfesssion), lang), False).DefaultView
            DisplayMember = lang
            ValueMember = ValueMembers
        End If
    End Sub

    ''' <summary>
    ''' Employer counterpart of LoadProfession; it loads through LoadBusi.
    ''' </summary>
    Public Sub LoadBusinessType(ByRef con As cConnectDatabase, ByVal Lang As String, ByVal EnableAjout As Boolean)
        m_TypeProfession = "EMPL"
        m_con = con
        m_Lang = Lang
        m_DroitAjouterProfession = EnableAjout
        DrawMode = DrawMode.OwnerDrawVariable
        LoadBusi()
    End Sub

    ''' <summary>
    ''' Like LoadProf but always uses the employer query, whatever m_TypeProfession holds.
    ''' </summary>
    Private Sub LoadBusi()
        If Not IsNothing(m_con) Then
            Dim lang As String = "Desc" & m_Lang
            If lang = "Desc" Then
                lang = "DescFR"
            End If

            DataSource = m_con.GetDataTable(String.Format(qListEmployeur, lang), False).DefaultView
            DisplayMember = lang

            ValueMember = ValueMembers
        End If
    End Sub

    ''' <summary>
    ''' Handlers receive the combobox itself, passed ByRef, after a row has been added.
    ''' </summary>
    Public Delegate Sub ProfessionAddedEventHandler(ByRef obj As Object)
    Public Event ProfessionAdded As ProfessionAddedEventHandler

    ''' <summary>
    ''' Acts only with a connection and a non-blank language. A blank English text is replaced by
    ''' the French one; a blank French text skips the insert.
    ''' </summary>
    Private Sub lblPlus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPlus.Click
        If Not IsNothing(m_con) And m_Lang.Trim <> String.Empty Then
            Dim frm As New frmInputMultiLangue("Quel est la nouvelle profession", "Ajout profession")
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim TextFR As String = frm.Francais
                Dim TextEN As String = frm.Anglais

                If TextEN.Trim = String.Empty Then
                    TextEN = TextFR
                End If
                If TextFR.Trim <> String.Empty Then
                    ' The returned key is matched against the Code column below to find the new
                    ' row.
                    Dim Key As Integer = m_con.Insert("ProfessionSupplementaire",
                                                      New ArrayList From {"DescFR", "DescEN", "TypeProfession", "FKEmployer"},
                                                      New ArrayList From {TextFR, TextEN, m_TypeProfession, m_user.ID})


                    ' The list is reloaded before the lookup so that the new row is present.
                    If m_TypeProfession = "EMPCD" Then
                        LoadProf()
                    Else
                        LoadBusi()
                    End If


                    Dim dv As DataView = CType(DataSource, DataView)

                    Dim myValue As String
                    ' Example: key 42 gives the filter Code = '42', quoted because the query casts
                    ' Code to CHAR.
                    dv.RowFilter = "Code = '" & Key & "'"
                    If dv.Count > 0 Then 'selectionner l'item insérer, peut souvant celui-ci est inséré en données supplémentaire que les 2 listes le contiennent, d'ou la condition
                        myValue = dv.Item(0).Item(ValueMember).ToString
                    End If
                    ' The filter is cleared right away so the full list stays visible.
                    dv.RowFilter = ""

                    SelectedValue = myValue
                    ' Raised only after a non-blank French text has been inserted and the list
                    ' reloaded.
                    RaiseEvent ProfessionAdded(Me)
                End If

            End If
            frm.Dispose()
            frm = Nothing
        End If
    End Sub
     
#Region "GestionPlus"
    ''' <summary>
    ''' Mouse-over and keyboard focus are tracked separately, and the button is hidden only when
    ''' both are false.
    ''' </summary>
    Private FocusMouse As Boolean = False
    Private FocusCtr As Boolean = False
    Private Sub ComboProfession_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        FocusMouse = False
        CacherPlus()
    End Sub
    Private Sub ComboProfession_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        FocusCtr = False
        CacherPlus()
    End Sub
    Private Sub ComboProfession_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, Me.MouseHover
        FocusMouse = True
        AfficherPlus()
    End Sub
    Private Sub ComboProfession_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        FocusCtr = True
        AfficherPlus()
    End Sub

    ''' <summary>
    ''' Example: a combobox with Left 100 and Width 200 puts the 14-pixel button at x 266 on the
    ''' parent, with the same anchor. Without the add right, the button stays hidden and disabled.
    ''' </summary>
    Private Sub AfficherPlus()
        If m_DroitAjouterProfession Then
            lblPlus.Parent = Parent
            lblPlus.Top = Top + 1
            lblPlus.Left = Left + Width - 34
            lblPlus.Anchor = Anchor
            lblPlus.BringToFront()
            lblPlus.Visible = True
            lblPlus.Enabled = True
        Else
            lblPlus.Visible = False
            lblPlus.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Moving the button back to Me takes it off the parent.
    ''' </summary>
    Private Sub CacherPlus()
        If Not FocusCtr And Not FocusMouse Then
            lblPlus.Visible = False
            lblPlus.Parent = Me
        End If
    End Sub


#End Region

    ''' <summary>
    ''' A read-only box shown to the right of the open list, showing the letters typed so far.
    ''' </summary>
    Private WithEvents txt As TextBox

#Region "EvenementListe"
    ''' <summary>
    ''' Each opening clears the search text, which through TextChanged also removes any earlier
    ''' filter. Left = Right places the box against the combobox's right edge in the parent's
    ''' coordinates.
    ''' </summary>
    Private Sub EvrorenComboboxProfession_DropDown(sender As Object, e As EventArgs) Handles Me.DropDown
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            With txt
                .Parent = Parent
                .Left = Right
                .Top = Top
                .Height = Height
                .Text = String.Empty
                .Visible = True
                .BringToFront()
                .ReadOnly = True
            End With
        End If
    End Sub
    Private Sub txt_TextChanged(sender As Object, e As EventArgs) Handles txt.TextChanged
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            SuspendLayout()
            If txt.Text <> String.Empty Then
                Dim lang As String = "Desc" & m_Lang
                If lang = "Desc" Then
                    lang = "DescFR"
                End If

                Dim dv As DataView = CType(DataSource, DataView)
                ' Example: in English, typing "ing" gives DescENSansAccents like '%ing%' OR
                ' DescENSansAccents = ''.
                dv.RowFilter = lang & "SansAccents like '%" & txt.Text.ToLower.RemoveDiactrics & "%' OR " & lang & "SansAccents = ''" 'Creant un vidage du filtre sur une nouvelle ligne vide

            Else
                ' The displayed text is saved before the filter is dropped and restored
                ' afterwards.
                Dim texte As String = Me.Text
                Dim dv As DataView = CType(DataSource, DataView)
                dv.RowFilter = ""
                Me.Text = texte
            End If
            ResumeLayout()
        End If
    End Sub


    ''' <summary>
    ''' Letters are appended to the search text and Backspace removes the last one. Because the
    ''' event is marked handled, other keys do nothing, and each change refilters through
    ''' txt_TextChanged.
    ''' </summary>
    Private Sub EvrorenComboboxProfession_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            If Char.IsLetter(e.KeyChar) Then
                txt.Text &= CStr(e.KeyChar)
            ElseIf CStr(e.KeyChar) = Chr(Keys.Back) And txt.Text.Length > 0 Then
                txt.Text = txt.Text.Substring(0, txt.Text.Length - 1)
            End If
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only hides the box and returns it to Me; the row filter stays until the next drop-down
    ''' clears the text or the list is reloaded.
    ''' </summary>
    Private Sub EvrorenComboboxProfession_DropDownClosed(sender As Object, e As EventArgs) Handles Me.DropDownClosed
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            txt.Visible = False
            txt.Parent = Me
        End If

    End Sub
#End Region
End Class
