Imports System.ComponentModel

Public Class EvrorenTextbox
    Inherits TextBox
    Implements ITabOnEnterPossible
#Region "Textbox Properties"
    Public Property SelectAllOnFocus As Boolean
    Public Property ChangeBackColorOnFocus As Boolean = True
    Public Property TabOnEnter As Boolean = True Implements ITabOnEnterPossible.TabOnEnter
    Public Property MyDefaultColors As Color
    Public Property MyStatus As e_ControlStatus = e_ControlStatus.Normal
    Public Property dataColumnName As String
    Public Property CapitalizeFistLetter As Boolean = False
#End Region

#Region "Searchmly found word"
    ' Search stuff
    Private m_DefaultBackColor As Color
    Private lstMotTrouve As List(Of Integer) = New List(Of Integer)
    Private LongueurMot As Integer
#End Region

#Region "PrintText"
    ' Printing text
    WithEvents pdDocument As New Printing.PrintDocument
    Dim NbPage As Integer = 0                         'Number of pages
    Dim TextPrint As String
#End Region

#Region "FonctionCSharp"
    <Browsable(False)> _
    Public Property ForeColorString() As String
        Get
            ' Format is A,R,G,B,FontStyle, e.g. "255,0,0,255,1" is opaque blue in bold.
            Return ForeColor.A.ToString & "," & ForeColor.R.ToString() & "," & _
                   ForeColor.G.ToString() & "," & ForeColor.B.ToString & "," & _
                   Font.Style
        End Get
        Set(ByVal Value As String)
            If Not IsNothing(Value) Then
                Dim parts As String() = Value.Split(",")
                ' Fewer than four parts leave the color unchanged, and a fifth part sets the style
                ' while keeping font name and size. Non-numeric parts throw, and values outside
                ' 0-255 make FromArgb throw.
                If parts.Length > 3 Then
                    ' Reconstruction  
                    ForeColor = Color.FromArgb(CType(parts(0), Integer), _
                                           CType(parts(1), Integer), _
                                           CType(parts(2), Integer), _
                                           CType(parts(3), Integer))
                End If
                If parts.Length > 4 Then
                    Font = New Font(Font.Name, Font.Size, CType(parts(4), FontStyle))
                End If
            End If
        End Set
    End Property
    <Browsable(False)> _
    Public Property BackColorString() As String
        Get
            Return BackColor.A.ToString & "," & BackColor.R.ToString() & "," & _
                   BackColor.G.ToString() & "," & BackColor.B.ToString
        End Get
        Set(ByVal Value As String)
            If Not IsNothing(Value) Then
                'Color 
                Dim parts As String() = Value.Split(",")
                If parts.Length > 3 Then
                    ' Reconstruction  
                    BackColor = Color.FromArgb(CType(parts(0), Integer), _
                                           CType(parts(1), Integer), _
                                           CType(parts(2), Integer), _
                                           CType(parts(3), Integer))
                    ' Also becomes the color LostFocus restores, so the focus highlight does not
                    ' stay.
                    m_DefaultBackColor = BackColor
                    If Not IsNothing(Tag) Then
                        MyDefaultColors = BackColor
                    End If
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' Use this rather than BackColor: it updates both stored defaults, so losing focus returns to
    ''' this color.
    ''' </summary>
    Property SetBackColor As Color
        Get

            Return BackColor

        End Get
        Set(value As Color)
            BackColor = value
            MyDefaultColors = value
            m_DefaultBackColor = value
        End Set
    End Property
#End Region

    Public Sub SetDatabindings(PorpertyName As String, Datasource As Object, Datamember As String)
        If Not IsNothing(DataBindings) Then
            ' Clears earlier bindings so a second call replaces rather than adds.
            DataBindings.Clear()
        End If
        DataBindings.Add(PorpertyName, Datasource, Datamember)

        'Check if maxlength needs to be applied
        If TypeOf (Datasource) Is DataTable Or TypeOf (Datasource) Is cEvrorenDataTable Then
            ' DataColumn.MaxLength is -1 when unlimited, so only a positive limit is copied;
            ' otherwise MaxLength keeps its value. Datamember must name a column of the table.
            If CType(Datasource, DataTable).Columns(Datamember).MaxLength > 0 Then
                MaxLength = CType(Datasource, DataTable).Columns(Datamember).MaxLength
            End If
        ElseIf TypeOf (Datasource) Is DataView Then
            If CType(Datasource, DataView).Table.Columns(Datamember).MaxLength > 0 Then
                MaxLength = CType(Datasource, DataView).Table.Columns(Datamember).MaxLength
            End If
        End If
    End Sub

    ' Special function when gotfocus and selectallonfocus && EvrorenTextbox
    Private Sub InternalGotFocus(sender As Object, e As System.EventArgs) Handles Me.GotFocus
        If Me.SelectAllOnFocus Then
            Me.SelectAll()
        End If
        If Me.ChangeBackColorOnFocus Then
            MyBase.BackColor = g_DisplayColors.SelectedColor
        End If
    End Sub

    Private Sub EvrorenTextbox_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ' Restores m_DefaultBackColor, which only BackColorString and SetBackColor change. A color
        ' assigned straight to BackColor is replaced here after the first focus.
        MyBase.backcolor = m_DefaultBackColor
    End Sub

    Private Sub EvrorenTextbox_PreviewKeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+A means Select ALL
        If e.Control AndAlso e.KeyCode = Keys.A Then
            Me.SelectAll()

            ' Ctrl + F means Search
        ElseIf e.Control AndAlso e.KeyCode = Keys.F AndAlso MyBase.Multiline Then
            Dim StrSearch As String

            'Get a string to search in text
            StrSearch = InputBox("Search")

            'Need to search only if there is something to search
            If Not StrSearch.IsNullOrEmpty Then
                'Get nb Of times the string is in text
                Me.NumberOfOccurence(StrSearch)
                'Search and Select next word
                Me.GetNextWord()
            Else
                ' An empty entry, which InputBox also returns on Cancel, clears the matches so F3
                ' and Shift+F3 do nothing.
                lstMotTrouve.Clear()
            End If

            ' Shift + F3 means Previous Search
        ElseIf e.Shift AndAlso e.KeyCode = Keys.F3 Then
            'Will search only if searched word has been found
            If lstMotTrouve.Count > 0 Then
                Me.GetPreviousWord()
            End If

            ' F3 means Next Search
        ElseIf e.KeyCode = Keys.F3 Then
            'Will search only if searched word has been found
            If lstMotTrouve.Count > 0 Then
                ' Reached only without Shift, because the Shift+F3 test comes first and this one
                ' ignores modifiers.
                Me.GetNextWord()
            End If

            'Ctrl+P -> Print Text
        ElseIf e.Control AndAlso e.KeyCode = Keys.P Then
            'Look for the parent form
            Dim ctlParent As Control = Me
            ' Climbs to the nearest EvrorenForm ancestor. With none, the loop stops at the top
            ' control and nothing prints.
            While Not TypeOf (ctlParent.Parent) Is EvrorenForm And Not ctlParent.Parent Is Nothing
                ctlParent = ctlParent.Parent
            End While
            If TypeOf (ctlParent.Parent) Is EvrorenForm Then
                'Will print only if there's text to print
                If Not Text.Trim.IsNullOrEmpty Then
                    ' The key is marked handled only when a preview is actually shown.
                    e.Handled = True
                    Me.NbPage = 0
                    Me.TextPrint = Text
                    'Display form
                    Dim frm As EvrorenForm = CType(ctlParent.Parent, EvrorenForm)
                    PrintText(frm.m_user)
                End If
            End If
        End If
    End Sub

    Private Sub Me_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' I do not want m_AlreadyFocused to continue to be true when this.leave
        If Me.SelectAllOnFocus Then
            ' Reset so the next click into the control selects all again.
            m_AlreadyFocused = False
        End If
    End Sub

    Private Sub Me_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Color is a structure, so this tests for Color.Empty, and the default is captured only
        ' once.
        If Me.MyDefaultColors = Nothing Then
            Me.MyDefaultColors = MyBase.BackColor
        End If

        ' Select all only when focus came from the keyboard or code. After a click, the mouse-up
        ' would place the caret and undo the selection, so that case is handled in MouseUp.
        If Me.SelectAllOnFocus AndAlso System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
            ' If this is a click into the control, then ignore it until later.
            Me.SelectAll()
            ' This is a focus by the tab key or code, leave this code as is.
            m_AlreadyFocused = True

        End If
    End Sub

    Dim m_AlreadyFocused As Boolean

    Private Sub Me_MouseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseUp
        ' SelectionLength = 0 keeps a drag-selection made with the focusing click.
        ' m_AlreadyFocused limits select-all to the first click of each focus visit.
        If Me.SelectAllOnFocus AndAlso Not m_AlreadyFocused AndAlso Me.SelectionLength = 0 Then
            m_AlreadyFocused = True
            Me.SelectAll()
        End If
    End Sub

    Sub New()
        MyBase.New()
    End Sub

    Private Sub EvrorenTextbox_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
        'Will capitalize first letters of all words if setting is enabled
        If CapitalizeFistLetter Then
            Dim regex As String = "\b(\w|['-])+\b"
            ' Capitalizes the first character of each run of letters, digits, underscores,
            ' apostrophes and hyphens, and leaves the rest as typed, so "jean-luc o'neil" becomes
            ' "Jean-luc O'neil".
            Dim newString As String = System.Text.RegularExpressions.Regex.Replace(CType(sender, EvrorenTextbox).Text, regex, Function(m) m.Value(0).ToString.ToUpper + m.Value.Substring(1))
            ' Only "Et" and "And" between spaces or at the very end go back to lowercase. "rock
            ' and roll" gives "Rock and Roll", but "And," before punctuation stays capitalized.
            For Each s As String In {"Et", "And"}
                newString = newString.Replace(" " + s + " ", " " + s.ToLower + " ")
                If newString.EndsWith(" " + s) Then
                    ' Cuts the trailing word by its length and appends it lowercased, e.g. "Salt
                    ' And" becomes "Salt and".
                    newString = newString.Substring(0, newString.Length - s.Length) + s.ToLower
                End If
            Next
            ' Assigning Text moves the caret, so its position is saved and restored. The
            ' assignment raises TextChanged again, and a second pass leaves the text unchanged.
            Dim intSel As Integer = CType(sender, EvrorenTextbox).SelectionStart
            CType(sender, EvrorenTextbox).Text = newString
            CType(sender, EvrorenTextbox).SelectionStart = intSel
        End If
    End Sub
#Region "SearchText"
    ''' <summary>Search one text in the whole text</summary>
    ''' <param name="SearchedWord">Text to search</param>
    ''' <returns>Number of occurence of the text likely to be searched</returns>
    Private Function NumberOfOccurence(ByRef SearchedWord As String) As Integer
        Dim intIndex As Integer = 0
        Dim intOcc As Integer = 0

        ' Get number of occurence of wanted word in text
        ' Correspondant index is stored in a list of integers
        lstMotTrouve.Clear()

        ' Word Length
        LongueurMot = SearchedWord.Length
        Do
            ' Case-sensitive, non-overlapping scan that resumes after each match's end. "aa" in
            ' "aaaa" gives [0, 2]; "bc" in "abcabc" gives [1, 4] and returns 2.
            intIndex = Me.Text.IndexOf(SearchedWord, intIndex)
            If intIndex <> -1 Then
                lstMotTrouve.Add(intIndex)       'add index
                intOcc += 1                      'increment number or word
                intIndex += SearchedWord.Length  'increment index
            End If
        Loop While (intIndex <> -1)

        Return intOcc
    End Function

    ''' <summary>Select next found word</summary>
    ''' <remarks></remarks>
    Private Sub GetNextWord()
        For i As Integer = 0 To lstMotTrouve.Count - 1
            ' Check if cursor is before this occurence index
            If lstMotTrouve(i) >= (Me.SelectionStart + Me.SelectionLength) Then
                SetIndexTo(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Select previous word</summary>
    ''' <remarks></remarks>
    Private Sub GetPreviousWord()
        Dim intIndex As Integer = -1

        ' Check in all index of searched words if there are before cursor
        For i As Integer = 0 To lstMotTrouve.Count - 1
            ' if searchindex is before cursor, take it
            If lstMotTrouve(i) < Me.SelectionStart Then
                intIndex = i
            End If
        Next

        ' I will search only if index is different from -1
        If intIndex >= 0 Then
            SetIndexTo(intIndex)
        End If
    End Sub

    ''' <summary>Select searched Word</summary>
    ''' <param name="IndexMotTrouve">Integer (IB)</param>
    ''' <remarks></remarks>
    Private Sub SetIndexTo(ByRef IndexMotTrouve As Integer)
        Me.SelectionStart = lstMotTrouve(IndexMotTrouve)
        Me.SelectionLength = LongueurMot
        Me.ScrollToCaret()
    End Sub
#End Region

#Region "PrintText"
    ''' <summary>Print the Text</summary>
    ''' <param name="User"></param>
    ''' <remarks></remarks>
    Private Sub PrintText(ByRef User As cEmployee)
        'Create preview dialog which will contain preview of the text 
        Dim clsPreview As New PrintPreviewDialog
        clsPreview.Icon = My.Resources.Resources.icon
        clsPreview.Height = 768
        clsPreview.Width = 1024
        clsPreview.Document = pdDocument

        'Show printpreview dialog
        clsPreview.ShowDialog()
        clsPreview.Dispose()
    End Sub

    ''' <summary>Dealing with PrintPage Event (send text to printer)</summary>
    ''' <remarks></remarks>
    Private Sub pdDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdDocument.PrintPage
        Dim charsFitted As Integer = 0                  'char fitted
        Dim linesFitted As Integer = 0                  'Number of lines
        ' Pages always use 12 point regular in the control's font family, whatever the on-screen
        ' size.
        Dim fntFontComplet As Font = New Font(Font.Name, 12, FontStyle.Regular)

        ' First text length
        Dim TextSize As SizeF = e.Graphics.MeasureString(TextPrint, fntFontComplet, e.MarginBounds.Size, StringFormat.GenericTypographic, charsFitted, linesFitted)

        'Print Text
        e.Graphics.DrawString(TextPrint, fntFontComplet, Brushes.Black, CType(e.MarginBounds, RectangleF), StringFormat.GenericTypographic)

        ' Drops the characters that fit on this page, e.g. 5000 characters with 2100 fitted leaves
        ' 2900 for the next page. An empty remainder ends the document.
        TextPrint = TextPrint.Substring(charsFitted)
        e.HasMorePages = Not TextPrint.IsNullOrEmpty
        fntFontComplet.Dispose()

    End Sub

    ''' <summary>Used to recat with documt begin to print</summary>
    ''' <remarks></remarks>
    Private Sub pdDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles pdDocument.BeginPrint
        ' PrintPage consumes TextPrint page by page, so it is refilled at each print run. The
        ' preview and a print started from it both begin with the full text.
        Me.TextPrint = Me.Text
    End Sub
#End Region

End Class
