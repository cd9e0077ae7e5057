Namespace My.Resources

    ''' <summary>
    ''' The library's images and icons. The art is not in the tree: each one is a blank placeholder
    ''' of the kind the code reads (a 16 x 16 transparent bitmap or icon).
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' Each initializer runs once, so every read of a property returns the same Bitmap
        ''' instance. Anything that disposes or draws on it affects every later reader.
        ''' </summary>
        Friend ReadOnly Property Activity As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Aide16 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property bond_icon_17 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property CBCornerError As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Close As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Down As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Edit_16 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property G_Add As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property G_Add_Disable As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property GreenCheck As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property LigneAuto As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property LigneComm As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property LigneHabi As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property logo_final_sphère As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Minus As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Minus_Disable As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property PWWhite As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Recherche As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Red_X As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property sms As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property SquareCorner As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property telephoneRouge As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Transparent As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property Up As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        ''' <summary>
        ''' The two icons are built from the HICON of a fresh 16 x 16 bitmap; each property holds
        ''' one such Icon for the life of the module.
        ''' </summary>
        Friend ReadOnly Property Aide As Global.System.Drawing.Icon = Global.System.Drawing.Icon.FromHandle(New Global.System.Drawing.Bitmap(16, 16).GetHicon())
        Friend ReadOnly Property icon As Global.System.Drawing.Icon = Global.System.Drawing.Icon.FromHandle(New Global.System.Drawing.Bitmap(16, 16).GetHicon())
        ''' <summary>Texts of the shared task queue (ucVirageStart.LoadTextValues).</summary>
        Friend ReadOnly Property NavigHead As String = "Tâches à traiter"
        ''' <summary>
        ''' Label for handing a task back.
        ''' </summary>
        Friend ReadOnly Property GiveBack As String = "Remettre"
        ''' <summary>
        ''' Label for postponing a task.
        ''' </summary>
        Friend ReadOnly Property Delay As String = "Reporter"
        ''' <summary>
        ''' Label for a new client.
        ''' </summary>
        Friend ReadOnly Property Nouveaux As String = "Nouveau client"
        ''' <summary>
        ''' Label for completing a task.
        ''' </summary>
        Friend ReadOnly Property Completer As String = "Compléter"
        ''' <summary>
        ''' Label for taking a task from the queue.
        ''' </summary>
        Friend ReadOnly Property LoadActivity As String = "Prendre une tâche"
    End Module
End Namespace
