Public Class ButtonSplit

    Public Sub New(ByVal dt As DataTable)
        Me.DataSource = dt
        Me.DisplayMember = dt.Columns(0).ColumnName
        'if datatable is a Evroren datatable?
        Me.DisplayMember = dt.Columns(0).ColumnName
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' DropDownHeight 1 means the press landed on the text part and the list was suppressed, so
        ' only then does the click pass through.
        If Me.DropDownHeight = 1 Then
            MyBase.OnClick(e)
        End If
    End Sub


    Private Sub me_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDown
        Dim UpperLeftCorner As Point = Me.PointToScreen(New Point(0, 0))
        Dim MousePosition As Point = Control.MousePosition
        ' The arrow is taken as a square of side Height at the right edge. With width 120 and
        ' height 21, it starts 99 pixels in.
        If MousePosition.X > UpperLeftCorner.X + Me.Width - Me.Height Then
            'Si la souris est sur le bouton spin, j'autorise le dropdown
            Me.DropDownHeight = 1110
        Else
            'Sinon, j'interdis le dropdown
            Me.DropDownHeight = 1
        End If
    End Sub

    Private Sub me_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDownClosed
        Dim UpperLeftCorner As Point = Me.PointToScreen(New Point(0, 0))
        Dim MousePosition As Point = Control.MousePosition
        ' Closing with the pointer below the control raises a click.
        If MousePosition.Y > UpperLeftCorner.Y + Me.Height Then
            'Si la souris est sous le controle je genere un click
            MyBase.OnClick(e)
        End If
    End Sub

    Private Sub me_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If Me.DropDownHeight = 1 Then
        End If
    End Sub

End Class
