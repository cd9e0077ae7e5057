''' <summary>
''' A button that takes the shared highlight color while focused and, on losing focus with status
''' Normal, returns to a stored default background. The default starts as the system control color.
''' Assigning BackColorString replaces both the current and the default background. When the
''' restored color is the system control color, visual-style painting is switched back on.
''' </summary>
Public Class EvrorenButton
    Inherits System.Windows.Forms.Button

    Private DefaultColor As Color = SystemColors.Control


    Private RelativeString As String = ""

    Private Sub InnerGetFocus() Handles Me.GotFocus
        Me.BackColor = mEvroren.g_DisplayColors.SelectedColor
    End Sub

    Public Sub SetWidth(ByVal NewWidth As Integer)
        Me.Width = NewWidth
    End Sub

    Public Property MyStatus As e_ControlStatus

    Public Property MyDefaultColors() As System.Drawing.Color
        Get
            Return Me.DefaultColor
        End Get
        Set(ByVal MyValue As Drawing.Color)
            Me.DefaultColor = MyValue
        End Set
    End Property

    Public Property RelativeControlName() As String
        Get
            Return Me.RelativeString
        End Get
        Set(ByVal MyValue As String)
            Me.RelativeString = MyValue
        End Set
    End Property


    Private Sub EvrorenButton_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' With any other status the highlight color stays after focus leaves.
        If Me.MyStatus = e_ControlStatus.Normal Then
            Me.BackColor = Me.MyDefaultColors
            If Me.BackColor = SystemColors.Control Then
                Me.UseVisualStyleBackColor = True
            End If
        End If
    End Sub

    <System.ComponentModel.Browsable(False)> _
<System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property BackColorString() As String
        Get
            ' Four comma-separated parts in A,R,G,B order, e.g. opaque red gives "255,255,0,0",
            ' which the setter reads back in the same order.
            Return Me.BackColor.A.ToString() & "," & Me.BackColor.R.ToString() & "," & Me.BackColor.G.ToString() & "," & Me.BackColor.B.ToString()
        End Get
        Set(ByVal MyValue As String)
            If Not IsNothing(MyValue) Then
                Dim TextArray() As String = MyValue.Split(",")
                ' With fewer than four parts, e.g. "255,0", the button turns transparent and the
                ' default color is left unchanged. Parts after the fourth are ignored.
                If TextArray.Length > 3 Then
                    Me.BackColor = Color.FromArgb(TextArray(0), TextArray(1), TextArray(2), TextArray(3))
                    DefaultColor = Me.BackColor
                Else
                    Me.BackColor = Color.Transparent
                End If
            End If
        End Set
    End Property

    Sub New()
        ' DefaultColor still holds the system control color here, so that is the first default
        ' recorded below.
        Me.BackColor = DefaultColor
        Me.UseVisualStyleBackColor = True

        Me.MyStatus = e_ControlStatus.Normal

        Me.MyDefaultColors = Me.BackColor
    End Sub

End Class
