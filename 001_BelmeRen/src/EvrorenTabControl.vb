''' <summary>
''' A TabControl whose tabs carry a close button; a click on it raises TabClose with that tab's index.
''' </summary>
Public Class EvrorenTabControl
    Inherits TabControl

    ''' <summary>
    ''' Raised from OnMouseDown with the zero-based index of the tab whose close box was hit. The
    ''' control removes no page itself, so the handler has to do that.
    ''' </summary>
    Public Event TabClose(ByVal Index As Integer)

    Public Sub New()
        ' Owner drawing makes OnDrawItem run for each tab, and that is where the tab text and the
        ' close "x" are painted.
        DrawMode = TabDrawMode.OwnerDrawFixed
    End Sub

    Private Function CloseButtonBounds(ByVal Index As Integer) As Rectangle
        Dim Tab As Rectangle = GetTabRect(Index)
        ' The close box is a square one pixel inside the tab's height, flush with the tab's right
        ' edge. For a tab 20 high ending at x=120 it runs from x=100 and is 18 wide.
        Return New Rectangle(Tab.Right - Tab.Height, Tab.Top + 1, Tab.Height - 2, Tab.Height - 2)
    End Function

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim Tab As Rectangle = GetTabRect(e.Index)
        TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, Font, Tab, ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        TextRenderer.DrawText(e.Graphics, "x", Font, CloseButtonBounds(e.Index), ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        MyBase.OnDrawItem(e)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        For i As Integer = 0 To TabPages.Count - 1
            ' A hit on a close box raises the event and returns before the base handler runs, so
            ' MouseDown subscribers never see that click.
            If CloseButtonBounds(i).Contains(e.Location) Then
                RaiseEvent TabClose(i)
                Return
            End If
        Next
        MyBase.OnMouseDown(e)
    End Sub
End Class
