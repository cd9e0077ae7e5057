''' <summary>
''' Loads settings first because the configuration form's constructor reads g_Settings when built.
''' </summary>
Module Main

    Sub Main()
        Application.EnableVisualStyles()
        mEvroren.g_LoadSettings(False, False)
        Application.Run(New frmConfigCreator)
    End Sub

End Module
