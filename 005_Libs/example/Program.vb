''' <summary>
''' Imports a folder of insurer download files into the database named in the settings and applies
''' them: the settings file is the first argument, the folder (one subfolder per insurer, *.dat
''' files) the second; the downloads are applied as the automatic-task user (T4CH3).
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        mEvroren.g_SettingsFilePath = args(0)
        mEvroren.g_LoadSettings(True, False)
        mEvroren.G_DBConnection = New cConnectDatabase(mEvroren.g_Settings("CurrentIP"), mEvroren.g_Settings("CurrentDBUserName"), mEvroren.g_Settings("CurrentDBUserPass"), mEvroren.g_Settings("CurrentDBName"), False, 3308)

        Libs.DownloadImportFichier.ImporterDossier(args(1))
        Dim User As New cEmployee With {.ID = CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT PKEmployer FROM Employers WHERE CodeUtil='T4CH3';"))}
        Console.WriteLine("{0} download(s) applied", Libs.Download.ModuleDownload.TraiterDownloads(User, True))
        For Each Row As DataRow In mEvroren.G_DBConnection.GetDataTable("SELECT PKDownload, NoPolice, NomClient, Statut, Avertissement FROM Downloads ORDER BY PKDownload;", False).Rows
            Console.WriteLine("{0}  {1,-12} {2,-25} Statut {3}  {4}", Row("PKDownload"), Row("NoPolice"), Row("NomClient"), Row("Statut"), Row("Avertissement"))
        Next
    End Sub
End Module
