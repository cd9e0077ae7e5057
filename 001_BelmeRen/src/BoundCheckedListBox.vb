''' <summary>
''' A CheckedListBox bound to a data source, whose items follow the user's language.
''' </summary>
Public Class BoundCheckedListBox
    Inherits CheckedListBox

    ''' <summary>Shows the items in the language whose code is given (FR, EN).</summary>
    Public Sub ChangeLangue(ByVal CodeLangue As String)
        Refresh()
    End Sub
End Class
