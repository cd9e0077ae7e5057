' Shows lines of text as a two-column grid of auto-sizing text boxes, with a label on the left and
' a value on the right, and turns the grid back into text. SplitText breaks the text on CRLF and
' then on the split character, and it hooks editable value boxes so that their edits and height
' changes are passed up as this control's TextChanged and SizeModified. The isLoading flag blocks
' height handling until FinalResise is called, so the caller must call SplitText first and
' FinalResise after it. GetTexte rebuilds the text, and the clipboard button copies it.
Imports System.Windows.Forms.Control


''' <summary>
''' Control qui affiche des lignes de texte séparées en libellé et valeur
''' </summary>
Public Class ucAutoSplitTableLayoutPanel
    ''' <summary>
    ''' Déclencheur d'un événement lorsque les textes dans ce UserControl sont modifié
    ''' </summary>
    ''' <param name="sender">s</param>
    ''' <param name="e">e</param>
    Public Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Carries the height difference in pixels of a value box, raised by HeightChange only after
    ''' loading ends.
    ''' </summary>
    Public Event SizeModified(HeightMod As Integer)

    ''' <summary>
    ''' Kept so that GetTexte rejoins each label and value with the same character SplitText split
    ''' them on.
    ''' </summary>
    Private Splitter As String

    ''' <summary>
    ''' variable comme quoi l'initialisation n'est pas encore fini
    ''' </summary>
    Public isLoading As Boolean = False

    ''' <summary>
    ''' Value boxes created by SplitText take their ReadOnly state from this, so setting Read_Only
    ''' before SplitText applies it when the boxes are created.
    ''' </summary>
    Private MyReadOnly As Boolean
    ''' <summary>
    ''' Permet de mettre le controle en lecture seulement
    ''' </summary>
    Public Property Read_Only As Boolean
        Get
            Return MyReadOnly
        End Get
        Set(ByVal value As Boolean)
            MyReadOnly = value
            ' Applies to the value column only. Clearing it also hooks the change handlers on
            ' value boxes that were created read-only.
            SetReadOnly(value)
        End Set
    End Property

  ''' <summary>
  ''' Only boxes outside column 0 change, so labels stay read-only. Each handler is removed before
  ''' it is added, so a box already hooked at creation is not hooked twice and each edit raises the
  ''' event once.
  ''' </summary>
  Private Sub SetReadOnly(ByVal newState As Boolean)
    For Each MyCtrl In Me.Controls
      If MyCtrl.GetType() = GetType(TableLayoutPanel) Then
        For Each MySubCtrl In DirectCast(MyCtrl, TableLayoutPanel).Controls
          If MySubCtrl.GetType() = GetType(EvrorenTextBoxAutoSize) AndAlso DirectCast(MyCtrl, TableLayoutPanel).GetPositionFromControl(DirectCast(MySubCtrl, Control)).Column <> 0 Then
            Dim ValueBox As EvrorenTextBoxAutoSize = DirectCast(MySubCtrl, EvrorenTextBoxAutoSize)
            ValueBox.ReadOnly = newState
            If Not newState Then
              RemoveHandler ValueBox.TextChanged, AddressOf TextBox_TextChanged
              AddHandler ValueBox.TextChanged, AddressOf TextBox_TextChanged
              RemoveHandler ValueBox.SizeModified, AddressOf HeightChange
              AddHandler ValueBox.SizeModified, AddressOf HeightChange
            End If
          End If
        Next
      End If
    Next
  End Sub

    ''' <summary>
    ''' Stays Nothing until SplitText runs, which is why Resize and GetTexte test it first.
    ''' </summary>
    Private WithEvents tlpTextSplit As TableLayoutPanel

    Public Sub New()

      Me.BackColor = Color.White
      ' Cet appel est requis par le concepteur.
      InitializeComponent()
    End Sub

    ''' <summary>
    ''' For example, with ':' the line "Nom:Jean" gives the label "Nom" and the value "Jean". Only
    ''' the first two parts of a line are used.
    ''' </summary>
    Public Sub SplitText(ByRef Text As String, ByRef SplitChar As Char)

        isLoading = True
        Splitter = SplitChar.ToString
        Me.tlpTextSplit = New TableLayoutPanel
        tlpTextSplit.Dock = DockStyle.Fill
        Me.Controls.Add(tlpTextSplit)
        ' An empty Text still gives one element, so one empty label row is created.
        Dim SplittedText As String() = Split(Text, vbCrLf)
        tlpTextSplit.RowCount = SplittedText.Count
        tlpTextSplit.ColumnCount = 2
        tlpTextSplit.RowCount = SplittedText.Count
        ' Labels get a quarter of the width and values get three quarters.
        tlpTextSplit.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 25))
        tlpTextSplit.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 75))
        Dim ControlsPosition As Integer = 0
        For i As Integer = 0 To SplittedText.Count - 1
            Dim CurText As String = SplittedText(i)
            Dim SprittedAgain() As String = CurText.Split(SplitChar)
            Dim CurLeftTextbox As New EvrorenTextBoxAutoSize
            CurLeftTextbox.ReadOnly = True
            CurLeftTextbox.BackColor = SystemColors.Control
            CurLeftTextbox.MyDefaultColors = SystemColors.Control
            CurLeftTextbox.Dock = DockStyle.Fill
            CurLeftTextbox.Text = SprittedAgain(0).Replace(ChrW(10), "").Replace(ChrW(13), "")
            CurLeftTextbox.TabStop = False
            Dim CurHeight As Integer = CurLeftTextbox.Height
            Me.tlpTextSplit.Controls.Add(CurLeftTextbox)
            If SprittedAgain.Count > 1 Then
                Dim CurRightTextbox As New EvrorenTextBoxAutoSize
                ' Only editable boxes are hooked here. A later Read_Only = False hooks the rest
                ' through SetReadOnly.
                CurRightTextbox.ReadOnly = Read_Only
                If CurRightTextbox.ReadOnly = False Then
                    AddHandler CurRightTextbox.TextChanged, AddressOf TextBox_TextChanged
                    AddHandler CurRightTextbox.SizeModified, AddressOf HeightChange
                End If

                CurRightTextbox.Dock = DockStyle.Fill
                ' ChrW(8) stands for a line break inside a value, and GetTexte turns it back. "1
                ' rue" ChrW(8) "Ville" shows as two lines.
                CurRightTextbox.Text = SprittedAgain(1).Replace(ChrW(8), ChrW(13) & ChrW(10))
                If CurRightTextbox.Height > CurLeftTextbox.Height Then
                    CurHeight = CurRightTextbox.Height
                End If

                Me.tlpTextSplit.Controls.Add(CurRightTextbox)
            Else
                ' A line without the split character has no value box, so its label spans both
                ' columns.
                Me.tlpTextSplit.SetColumnSpan(CurLeftTextbox, 2)

            End If

        Next
        ' Every control in the table must be a EvrorenTextBoxAutoSize or the cast fails. This
        ' runs while isLoading is still True, so HeightChange ignores any resize raised here.
        For Each CurTBox As EvrorenTextBoxAutoSize In tlpTextSplit.Controls
            CurTBox.CheckForReSize()
        Next
    End Sub

    ''' <summary>
    ''' For example, a box growing from 20 to 36 gives a Diff of 16. The parent is told first, and
    ''' then this control grows by 16.
    ''' </summary>
    Private Sub HeightChange(ByVal OriHeight As Integer, ByVal NewHeight As Integer)
        If isLoading = True Then
            Exit Sub
        End If

        Dim Diff As Integer = NewHeight - OriHeight
        RaiseEvent SizeModified(Diff)

        Me.Height = Me.Height + Diff
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent TextChanged(Me, e)
    End Sub


    ''' <summary>
    ''' Fits the height to the bottom of the lowest box plus a 5-pixel margin. The cast assumes
    ''' every cell holds an EvrorenTextBoxAutoSize.
    ''' </summary>
    Private Sub ucAutoSplitTableLayoutPanel_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If isLoading = True Then
            Exit Sub
        End If

        If Not tlpTextSplit Is Nothing Then
            Dim MaxPosition As Integer = 0

            For Each CurControl As EvrorenTextBoxAutoSize In tlpTextSplit.Controls

                If CurControl.Top + CurControl.Height > MaxPosition Then
                    MaxPosition = CurControl.Top + CurControl.Height
                End If

            Next
            Me.Height = MaxPosition + 5
        End If
    End Sub

    ''' <summary>
    ''' Ends the loading phase and runs the height fit once directly, because resizes during
    ''' SplitText were ignored.
    ''' </summary>
    Public Sub FinalResise()
        isLoading = False
        Me.ucAutoSplitTableLayoutPanel_Resize(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Rows are grouped by their table row. The first box found in a row is taken as it is, and a
    ''' later box is appended after Splitter with its CRLFs turned back into ChrW(8). With ':' the
    ''' row "Nom" and "Jean" gives "Nom:Jean", and rows are joined with vbCrLf.
    ''' </summary>
    Public Function GetTexte() As String
        Dim stringToReturn As String = String.Empty

        If tlpTextSplit IsNot Nothing Then
            Dim lineNumber As New Dictionary(Of Integer, String)
            For Each textbox As EvrorenTextBoxAutoSize In tlpTextSplit.Controls
                Dim CurPosition As TableLayoutPanelCellPosition = tlpTextSplit.GetPositionFromControl(textbox)
                Dim Row As Integer = CurPosition.Row

                If lineNumber.ContainsKey(Row) Then
                    lineNumber(Row) &= Splitter & textbox.Text.Replace(ChrW(13) & ChrW(10), ChrW(8))
                Else
                    lineNumber.Add(Row, textbox.Text)
                End If
            Next
            For Each kvp As KeyValuePair(Of Integer, String) In lineNumber
                If String.IsNullOrEmpty(stringToReturn) Then
                    stringToReturn &= kvp.Value
                Else
                    stringToReturn &= vbCrLf & kvp.Value
                End If
            Next
        End If
        Return stringToReturn
    End Function


    Private Sub pbCopierClipboard_Click(sender As Object, e As EventArgs) Handles pbCopierClipboard.Click
        Dim tocopy As String = GetTexte()

        ' Every "æ" character is removed from the copied text.
        tocopy = tocopy.Replace("æ", "")

        ' Clipboard.SetText rejects an empty string, so nothing is copied when the grid has no
        ' text.
        If Not String.IsNullOrEmpty(tocopy) Then
            Clipboard.SetText(tocopy)
        End If
    End Sub
End Class
