''' <summary>
''' A message box whose buttons follow the user's language.
''' </summary>
Public Class cMessageBox
    ''' <summary>
    ''' Every other overload calls this one. Only English installs a hook; any other language shows
    ''' the box with the system's own button text.
    ''' </summary>
    Public Shared Function Show(ByVal Text As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons, ByVal Icon As MessageBoxIcon, ByVal Langue As e_Langue) As DialogResult
        Dim Hook As ISusMsgBoxHook = Nothing
        If Langue = e_Langue.English Then
            Hook = New CSysMsgBoxHookEn
            Try
                ' The hook is installed before MessageBox.Show so it is already in place when the
                ' box opens. A failure clears Hook, so the Finally block does not try to unhook.
                Hook.HookDialog()
            Catch ex As Exception
                ' Outside Windows there is no hook: the buttons keep the system's text.
                Hook = Nothing
            End Try
        End If
        Try
            Return MessageBox.Show(Text, Caption, Buttons, Icon)
        Finally
            ' Finally runs whether Show returns or throws, so a hook installed above is removed
            ' exactly once per call.
            If Hook IsNot Nothing Then Hook.UnHookDialog()
        End Try
    End Function

    Public Shared Function Show(ByVal Text As String, ByVal Caption As String, ByVal Buttons As MessageBoxButtons, ByVal Langue As e_Langue) As DialogResult
        Return Show(Text, Caption, Buttons, MessageBoxIcon.None, Langue)
    End Function

    ''' <summary>
    ''' With no language given the box is French, so no hook is installed.
    ''' </summary>
    Public Shared Function Show(ByVal Text As String, ByVal Buttons As MessageBoxButtons, Optional ByVal Langue As e_Langue = e_Langue.Français) As DialogResult
        Return Show(Text, "", Buttons, MessageBoxIcon.None, Langue)
    End Function

    Public Shared Function Show(ByVal Text As String, ByVal Langue As e_Langue) As DialogResult
        ' One OK button, with no caption and no icon.
        Return Show(Text, "", MessageBoxButtons.OK, MessageBoxIcon.None, Langue)
    End Function
End Class
