' Shows a fixed-border popup list that acts as the drop-down part of a combo-like control. A
' caller binds data through DataSource, DisplayMember and ValueMember, sizes the form with
' NumItem, and listens for SelectedIndexChanged and GiveFocusBack. A mouse click, Enter or Tab
' hides the form and reports the chosen index. Other typed keys report the current index, hand
' focus back and are replayed with SendKeys so the owner receives them. The DrawItem handler
' paints each row in a colour read from the bound row's ForeColor column, and the selection fill
' changes while the list has focus.
Imports System.Windows.Forms

Public Class frmDropDownList
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As Integer)
    Public Event GiveFocusBack()
    ''' <summary>
    ''' Gap between the form height and ListBox1's height, measured in Load; NumItem adds it so the
    ''' computed height goes to the list area rather than the whole form. It stays zero until Load
    ''' runs.
    ''' </summary>
    Dim m_defaultHeightPadding As Integer
    ''' <summary>
    ''' Fill for selected rows, switched between MenuHighlight and LightBlue by the list's focus
    ''' handlers.
    ''' </summary>
    Dim SelectedColor As Color = Color.LightBlue
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub


    Public WriteOnly Property DataSource() As Object
        Set(ByVal Value As Object)
            ListBox1.DataSource = Value
        End Set
    End Property


    ''' <summary>
    ''' Largest list-area height NumItem will size to; beyond it the height stays at this value plus
    ''' padding.
    ''' </summary>
    Dim _DropDownHeight As Integer = 200
    Public Property DropDownHeight() As Integer
        Get
            Return _DropDownHeight
        End Get
        Set(ByVal value As Integer)
            _DropDownHeight = value
        End Set
    End Property
    ''' <summary>
    ''' Set it after Load, or the padding term is still zero and the form comes out too short for
    ''' its list.
    ''' </summary>
    Public WriteOnly Property NumItem() As Integer

        Set(ByVal Value As Integer)

            ' The fit test and the height both use ItemHeight + 2. With ItemHeight 13
            ' and a limit of 200, 10 items give 150 plus padding and 20 items give 200 plus
            ' padding.
            If (Value * (ListBox1.ItemHeight + 2)) <= Me.DropDownHeight Then
                Me.Height = (Value * (ListBox1.ItemHeight + 2)) + m_defaultHeightPadding
            Else
                Me.Height = Me.DropDownHeight + m_defaultHeightPadding
            End If

        End Set

    End Property

    Public Property DisplayMember() As String
        Get
            Return Me.ListBox1.DisplayMember
        End Get
        Set(ByVal Value As String)
            Me.ListBox1.DisplayMember = Value
        End Set
    End Property

    Public Property ValueMember() As String
        Get
            Return Me.ListBox1.ValueMember
        End Get
        Set(ByVal Value As String)
            Me.ListBox1.ValueMember = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports the inner list's focus, so an owner polling Focused sees true while the user is in
    ''' the list even though the form itself is not the focused control.
    ''' </summary>
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            If (Me.ListBox1.Focused = True) Then
                Return True
            End If
            Return False
        End Get
    End Property

    Private Sub cTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MinimizeBox = False
        MaximizeBox = False
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

        ' Whatever the form adds around ListBox1 at this point, such as caption and borders,
        ' becomes the padding NumItem relies on.
        m_defaultHeightPadding = Me.Height - ListBox1.Height
    End Sub

    ''' <summary>
    ''' Resets to the first row rather than to no selection; -1 is used only for an empty list,
    ''' where index 0 would throw.
    ''' </summary>
    Public Sub ClearSelected()

        If (ListBox1.Items.Count > 0) Then
            ListBox1.SelectedIndex = 0
        Else
            ListBox1.SelectedIndex = -1
        End If

    End Sub

    Private Sub ListBox1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseClick
        ' The popup is hidden and pending messages are pumped before the event is raised, so it
        ' has disappeared by the time handlers run.
        Me.Visible = False
        System.Windows.Forms.Application.DoEvents()
        RaiseEvent SelectedIndexChanged(ListBox1, ListBox1.SelectedIndex)
    End Sub

    Private Sub ListBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress

        ' Chr(13) is Enter and Chr(9) is Tab; both commit the choice like a mouse click.
        If (e.KeyChar = Chr(13) Or e.KeyChar = Chr(9)) Then
            Me.Visible = False
            System.Windows.Forms.Application.DoEvents()
            RaiseEvent SelectedIndexChanged(ListBox1, ListBox1.SelectedIndex)
        ElseIf (e.KeyChar = "("c) Then
        ElseIf (e.KeyChar = "&"c And ListBox1.SelectedIndex > 0) Then
        Else
            ' For any other character, the current index is reported and focus goes back to the
            ' owner. The key is marked handled here and resent with SendKeys, so it reaches the
            ' newly focused control instead.
            RaiseEvent SelectedIndexChanged(ListBox1, ListBox1.SelectedIndex)
            RaiseEvent GiveFocusBack()
            e.Handled = True
            ' SendKeys treats these characters as syntax, so they are wrapped in braces to be sent
            ' literally; '+' is sent as '{+}'.
            If ("+^%~(){}[]".IndexOf(e.KeyChar) >= 0) Then
                System.Windows.Forms.SendKeys.Send("{" & e.KeyChar & "}")
            Else
                System.Windows.Forms.SendKeys.Send(e.KeyChar)
            End If

        End If

    End Sub

    Private Sub ListBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        e.DrawBackground()

        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            Using selBrush As New SolidBrush(SelectedColor)
                e.Graphics.FillRectangle(selBrush, e.Bounds)
            End Using
        End If

        If e.Index > -1 Then

            ' Each bound item must be a DataRowView with a ForeColor column, or the cast fails
            ' during painting.
            Dim Valeur As String = DirectCast(ListBox1.Items(e.Index), DataRowView)("ForeColor").ToString
            Dim myColor As Color = Me.GetColor(Valeur)


            Using sb As New SolidBrush(myColor)
                e.Graphics.DrawString(ListBox1.GetItemText(ListBox1.Items(e.Index)), e.Font, sb, e.Bounds)
            End Using
        End If

        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Splits the text on commas and passes the first four parts to FromArgb as alpha, red, green
    ''' and blue; '255,200,0,0' gives an opaque red. With three or fewer parts, as in '200,0,0', it
    ''' falls back to black, and parts beyond the fourth are ignored.
    ''' </summary>
    Private Function GetColor(ByVal Couleur As String) As Color
        Dim RGBValues() As String
        Dim ResColor As Color
        RGBValues = Split(Couleur, ",")
        If (RGBValues.Count > 3) Then
            ResColor = Color.FromArgb(RGBValues(0), RGBValues(1), RGBValues(2), RGBValues(3))
        Else
            ResColor = Color.Black
        End If
        Return ResColor

    End Function


    ''' <summary>
    ''' The focus handlers only swap the colour and repaint; DrawItem picks up the new fill.
    ''' </summary>
    Private Sub Me_GotFocus() Handles ListBox1.GotFocus
        SelectedColor = System.Drawing.SystemColors.MenuHighlight
        ListBox1.Refresh()
    End Sub
    Private Sub me_LostFocus() Handles ListBox1.LostFocus
        SelectedColor = Color.LightBlue
        ListBox1.Refresh()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' The event is raised only while the list has focus, so selection changes made in code
        ' while it is unfocused, such as ClearSelected or data binding, stay silent.
        If (ListBox1.Focused = True) Then
            System.Windows.Forms.Application.DoEvents()
            RaiseEvent SelectedIndexChanged(ListBox1, ListBox1.SelectedIndex)
            ListBox1.Refresh()
        End If
    End Sub

End Class
