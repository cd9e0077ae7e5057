''' <summary>
''' Custom Component -> TextBox which SIZE can be changed automatically.
''' </summary>
''' <remarks></remarks>
Public Class EvrorenTextBoxAutoSize

#Region "Event Declaration"
    Public Event SizeModified(ByVal OldHeight As Integer, ByVal newHeight As Integer)
#End Region

#Region "Constructor"
    ''' <summary>Tab with container</summary>
    ''' <param name="container">IContainer</param>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()
        If Not container Is Nothing Then
            container.Add(Me)
        End If
    End Sub

    ''' <summary>Without container</summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyClass.InitializeComponent()

        ' Label used to compute the height of the text
        lblSize = New EvrorenLabel
        lblSize.AutoAddMeInTraduction = False
        lblSize.AutoSize = True
        ' Hidden label far below the visible area. Bound to Text and Font, its AutoSize height
        ' tracks the wrapped text.
        lblSize.Location = New Point(0, 10000000)
        lblSize.Name = "lblSize"
        lblSize.Padding = New Padding(0, 3, 0, 5)
        lblSize.DataBindings.Add("Text", Me, "Text")
        ' Multiline lets Height be set freely; a single-line TextBox takes its height from its
        ' font.
        Multiline = True
        lblSize.DataBindings.Add("Font", Me, "Font")
        With lblSize
            ' Pinning minimum and maximum width to the box width makes the label wrap at the same
            ' width, so only its height varies.
            .MaximumSize = New Size(Me.Width, 100000000)
            .MinimumSize = New Size(Me.Width, 0)
        End With
        lblSize.SendToBack()
        Me.Controls.Add(lblSize)
    End Sub
#End Region

#Region "Handles"
    Private Sub TextBoxAutoSize_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Here I was handling destruction of CustomControl
        ' Deleting Label Handles before disposing label

        If Not IsNothing(lblSize) Then
            ' Removed before disposal so the collection never holds a disposed label.
            Me.Controls.Remove(lblSize)
            lblSize.Dispose()
            lblSize = Nothing
        End If
    End Sub
#End Region

#Region "Label Resize, Textbox Resize"
    Private Sub EvrorenTextBoxAutoSize_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        SuspendLayout()
        ' Change textbox width to avoid unvisible space (if Textbox width is modified)
        With lblSize
            .Width = Me.Width
            .MaximumSize = New Size(Me.Width, 100000000)
            .MinimumSize = New Size(Me.Width, 0)
        End With
        ' Height always follows the label, so a height set from outside is undone on the next
        ' resize.
        If Me.Height <> lblSize.Height Then Me.Height = lblSize.Height
        ResumeLayout()
    End Sub

    ''' <summary> Return label height </summary>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Function GetlblHeight() As Integer
        Return lblSize.Height
    End Function

    ''' <summary> Check if Resize needs to be done before Turning the textbox visible (avoid strange behavior sometimes)</summary>
    ''' <remarks></remarks>
    Public Sub CheckForReSize()
        Me.EvrorenTextBoxAutoSize_Resize(Nothing, Nothing)
    End Sub

    ''' <summary>If label is resized, then change size of textbox.height</summary>
    ''' <param name="sender">Object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Private Sub lblSize_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSize.Resize
        ' If Textbox height is different from Label Height then resize, and raise SizeModified event
        If Me.Height <> lblSize.Height Then
            ' Raised before the change, with the old and new heights.
            RaiseEvent SizeModified(Me.Height, lblSize.Height)
            Me.Height = lblSize.Height
        End If
    End Sub
#End Region

End Class
