''' <summary>
''' Base class of the objects that hook the Windows message boxes.
''' </summary>
Public MustInherit Class ISusMsgBoxHook
    ''' <summary>
    ''' Derived classes decide which text a hooked message box gets.
    ''' </summary>
    Public MustOverride Sub HookDialog()
    Public MustOverride Sub UnHookDialog()
End Class
