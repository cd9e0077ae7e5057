Imports System.ComponentModel
Public Class ucImageButton
    Public Event MouseClick(sender As Object, e As MouseEventArgs)

    <Category("Data")> _
    Public Property ScanMyChildrenForSetEvent As Boolean
    <Category("Data")> _
    Public Property ScanMyChildrenForTraduction As Boolean


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ScanMyChildrenForSetEvent = False
        ScanMyChildrenForTraduction = False
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub ucImageButton_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If e.KeyCode = Keys.Space Or e.KeyCode = Keys.Return Then
            UserControl1_MouseClick(sender, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        End If
    End Sub

    Private Sub UserControl1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus, pb.GotFocus, Me.GotFocus, MyBase.GotFocus
        MyBase.BackColor = Backcolor_Selected
    End Sub

    Private Sub UserControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub

    Private Sub UserControl1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus, pb.LostFocus, Me.LostFocus, MyBase.LostFocus
        MyBase.BackColor = m_BackColor
    End Sub

    Private Sub UserControl1_LostFocus2(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TabIndexChanged, Me.TabStopChanged
        BackColor = m_BackColor
    End Sub


    Private Sub UserControl1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pb.MouseClick

        Me.Focus()
        RaiseEvent MouseClick(sender, e)

    End Sub

    Private m_BackColor As System.Drawing.Color

    Public Overloads Property BackColor() As System.Drawing.Color
        Get
            Return m_BackColor
        End Get
        Set(value As System.Drawing.Color)
            m_BackColor = value
        End Set
    End Property

    Public Property Backcolor_Selected As Color = Color.Blue

    Public Overloads Property Image As Image
        Set(value As Image)
            pb.Image = value
        End Set
        Get
            Return pb.Image
        End Get
    End Property

    Public Overloads Property SizeMode As PictureBoxSizeMode
        Set(value As PictureBoxSizeMode)
            pb.SizeMode = value
        End Set
        Get
            Return pb.SizeMode
        End Get
    End Property

    <Category("Data")> _
    Public Property TourPadding As Integer = 2

End Class
