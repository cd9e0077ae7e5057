''' <summary>
''' Brings the database named in the settings to version 1.19: loads the settings (the file given
''' as first argument, else the usual Settings.ini), connects, loads the licence, runs the upgrade.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        If args.Length > 0 Then mEvroren.g_SettingsFilePath = args(0)
        mEvroren.g_LoadSettings(True, False)
        mEvroren.G_DBConnection = New cConnectDatabase(mEvroren.g_Settings("CurrentIP"), mEvroren.g_Settings("CurrentDBUserName"), mEvroren.g_Settings("CurrentDBUserPass"), mEvroren.g_Settings("CurrentDBName"), False, 3308)
        mEvroren.g_Licence.LoadLicence(1)

        Dim Start As Date = Now
        ChangementBD.ChangementBDAll()
        ChangementBD.UpdateSMS()
        Console.WriteLine("FinishedUpdateFor {0} ({1:0}s)", mEvroren.G_DBConnection.GetDataScalar("SELECT FinishedUpdateFor FROM Licences LIMIT 1;"), (Now - Start).TotalSeconds)
    End Sub
End Module
