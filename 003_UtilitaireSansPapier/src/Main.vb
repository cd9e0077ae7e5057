Imports System.IO
Imports BelmeRen
Imports IniVerifierUpdater
Imports SevenZip
Imports MySql.Data.MySqlClient
Module Main

    ''' <summary>
    ''' The signed-in employee, shared by Main, AuthenticateUser and AddEmail. It stays Nothing
    ''' until a database lookup or the login dialog fills it, and a transfer form is only built once
    ''' it is set.
    ''' </summary>
    Dim user As cEmployee
    ''' <summary>
    ''' The transfer form most recently opened; Main and AddEmail each replace it with a new
    ''' instance before showing it modally.
    ''' </summary>
    Dim frm As frmTransfertSansPapier

    Private Property Foward As Renci.SshNet.ForwardedPortLocal
    Dim SSH As Renci.SshNet.SshClient


    Sub Main()

        Application.EnableVisualStyles()

        ' The arguments are copied into a mutable list so recognized switches can be removed
        ' before the remaining arguments are handed to the form.
        Dim args As New List(Of String)(My.Application.CommandLineArgs)
        Dim autoParse As Boolean = False

        ' Settings must be loaded before the switch handling below, because that handling
        ' overwrites the database-name entries that CreateDatabaseConnection then reads.
        mEvroren.g_LoadSettings(False, False)

        If args.Contains("-AutoInsertTache") Then
            args.Remove("-AutoInsertTache")
            If args.Count > 0 Then
                ' The database name is the second-to-last path segment after slashes are
                ' normalized. For example, "C:/data/Client1/job.txt" splits into C:, data, Client1
                ' and job.txt, giving "Client1".
                Dim pathParts() As String = Split(args(0).Replace("/", "\"), "\")
                mEvroren.g_Settings.Item("CurrentDBName") = pathParts(pathParts.Length - 2)
                mEvroren.g_Settings.Item("DBName") = pathParts(pathParts.Length - 2)
            Else
                ' With the auto-insert switch but no path after it, there is no database to
                ' target, so the program ends without connecting.
                Exit Sub
            End If
        End If

        IniVerifier.UpdateIni()

        CreateDatabaseConnection()

        If mEvroren.G_DBConnection IsNot Nothing Then
            With mEvroren.G_DBConnection
                ' The public version check runs only when both the table and its column exist, so
                ' schemas without them skip the check instead of failing.
                If .TableExist("ApplicationVersion", "'EvrorenPublic'") AndAlso Mdeltek.G_DBConnection.ColumnExistInTable("SansPapierSurWeb", "ApplicationVersion", "'EvrorenPublic'") Then

                    Dim repositoryVersion As Version = New Version(mEvroren.G_DBConnection.GetDataScalar("SELECT Number FROM EvrorenPublic.`ApplicationVersion` WHERE SansPapierSurWeb ORDER BY `PKVersion` DESC LIMIT 1;", "1.1.0.0"))

                    ' The prompt appears only when the repository version is strictly newer than
                    ' the running one. Answering Yes opens the support page and ends the process
                    ' at once.
                    If (repositoryVersion) > My.Application.Info.Version AndAlso MsgBox("Une version du sans papier plus récente est disponible.  Voulez-vous la télécharger et l'installer?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Process.Start("http://support.example/")
                        End
                    End If

                End If


                If mEvroren.g_Licence.IsActif Then
                    ' The flag is removed from args so it is not passed to the form as a file
                    ' argument.
                    If args.Contains("-AutoParseFolder") Then
                        autoParse = True
                        args.Remove("-AutoParseFolder")
                    End If

                    ' False means no update was staged, so the normal workflow continues. True
                    ' means files were unpacked, and the batch script takes over instead of the
                    ' form.
                    If UpdateApplication() = False Then

                        Dim isAutomatic As Boolean = False
                        Dim processName As String = "UtilitaireSansPapier"
                        Dim fullArgsString As String

                        ' More than one process with this name means another instance is already
                        ' running. In that case an email request reuses the last user recorded in
                        ' settings instead of prompting for a login.
                        If Process.GetProcessesByName(processName).Length > 1 Then
                            fullArgsString = String.Join(" ", args)

                            If fullArgsString.Contains("-email:") Then
                                Dim lastUser As String = If(mEvroren.g_Settings.Item("DernierUtilisateur"), "")
                                ' The stored user code is escaped before it is concatenated into
                                ' the query.
                                Dim u = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = '" & MySqlHelper.EscapeString(lastUser) & "';", False)
                                If u.Rows.Count > 0 Then
                                    user = New cEmployee
                                    user.LoadEmploye(u.Rows(0))
                                End If

                            End If
                        End If

                        If user Is Nothing Then
                            AuthenticateUser()
                        End If

                        If user IsNot Nothing Then
                            If args.Contains("-AutoInsertTache") Then
                                args.Remove("-AutoInsertTache")
                            End If
                            fullArgsString = String.Join(" ", args)
                            ' An email request has the shape "-email:from|to|subject|path". After
                            ' the prefix is stripped, the pipe-separated parts fill the form's
                            ' four text parameters in that order, and Main returns once the dialog
                            ' closes.
                            If fullArgsString.Contains("-email:") Then
                                Dim arguments As String = fullArgsString.Replace("-email:", "")
                                Dim mail As String() = arguments.Split("|"c)
                                frm = New frmTransfertSansPapier(user, mail(0), mail(1), mail(2), mail(3))
                                frm.ShowDialog()
                                Exit Sub
                            End If
                            ' Any remaining arguments, such as file paths, go to the form together
                            ' with the auto-parse flag; with none, the form receives Nothing.
                            If args.Count > 0 Then
                                frm = New frmTransfertSansPapier(user, args, autoParse)
                                frm.ShowDialog()
                            Else
                                frm = New frmTransfertSansPapier(user, Nothing, autoParse)
                                frm.ShowDialog()
                            End If
                        End If

                    Else
                        Process.Start(System.Environment.CurrentDirectory & "\update\unzip\finishupdate.bat")
                    End If
                Else
                    MessageBox.Show("Licence expiré / Licence expired", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Else
            MessageBox.Show("Aucune Connection Trouvé", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Opens the transfer form for one email using the user already held by the module. It returns
    ''' True once the dialog closes, whatever the user did in it.
    ''' </summary>
    Public Function AddEmail(ByVal emailDe As String, ByVal emailA As String, ByVal sujet As String, ByVal path As String) As Boolean
        frm = New frmTransfertSansPapier(user, emailDe, emailA, sujet, path)
        frm.ShowDialog()
        Return True
    End Function

    Private Sub CreateDatabaseConnection()

        ' Uses the Current* settings, which the auto-insert switch may have changed, and connects
        ' on port 3308.
        mEvroren.G_DBConnection = New cConnectDatabase(mEvroren.g_Settings("CurrentIP"), mEvroren.g_Settings("CurrentDBUserName"), mEvroren.g_Settings("CurrentDBUserPass"), mEvroren.g_Settings("CurrentDBName"), True, 3308)

    End Sub

    ''' <summary>
    ''' When the database offers several connections, the user picks one from a drop-down. The
    ''' chosen row's values overwrite the Current* settings and a new connection is opened;
    ''' cancelling sets the global connection to Nothing.
    ''' </summary>
    Private Sub CheckIfOverwriteConnectionString()

        With mEvroren.G_DBConnection
            If .TableExist("ConnectionInternMulti", "DATABASE()") Then
                Dim strSQL As String = "CALL SP_V_GetPossibleConnection();"
                Dim msg As String = "Quelle Connection voulez vous utiliser?"

                Dim frm As New frmBasicDropDown(msg, mEvroren.G_DBConnection.GetDataTable(strSQL, False), "DisplayName", "DisplayName", "")

                If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim drv = CType(frm.cboList.SelectedItem, DataRowView)
                    mEvroren.g_Settings("CurrentIP") = drv("LePort")
                    mEvroren.g_Settings("CurrentDBUserName") = drv("UserName")
                    mEvroren.g_Settings("CurrentDBUserPass") = drv("pwd")
                    mEvroren.g_Settings("CurrentDBName") = drv("BDName")
                    ' The old connection is closed before it is replaced so it is not left open.
                    mEvroren.G_DBConnection.Close()
                    mEvroren.G_DBConnection = New cConnectDatabase(mEvroren.g_Settings("CurrentIP"), mEvroren.g_Settings("CurrentDBUserName"), mEvroren.g_Settings("CurrentDBUserPass"), mEvroren.g_Settings("CurrentDBName"), False, 3308)
                Else
                    mEvroren.G_DBConnection = Nothing
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' When the auto-insert switch is on the command line, the fixed automation account is tried
    ''' first. If that switch is absent, or the account is not found, the interactive login runs
    ''' instead.
    ''' </summary>
    Private Sub AuthenticateUser()

        ' Reads the original command line, because Main's list has already had the switch removed.
        Dim args As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs

        If args.Count > 0 Then
            If args.Contains("-AutoInsertTache") Then
                Dim u = mEvroren.G_DBConnection.GetDataTable("SELECT * FROM Employers WHERE CodeUtil = 'T4CH3';", False)
                If u.Rows.Count > 0 Then
                    user = New cEmployee
                    user.LoadEmploye(u.Rows(0))
                End If
            End If
        End If

        If user Is Nothing Then
            user = EvrorenLogin.GetUser(False, "Normal")
        End If
    End Sub

    ''' <summary>
    ''' Downloads and unpacks the newest packaged version from the update database when it is newer
    ''' than the running one. It returns True only when a version with files was found and
    ''' extracted.
    ''' </summary>
    Private Function UpdateApplication() As Boolean

        Dim updateRequired As Boolean = False

        ' 1. SE CONNECTER À LA BD REPO VIA CONNECTION STRING
        '    ---------------------------------------------
        Dim updateConnectionString = mEvroren.g_DistantConnectionString.Replace("=" & mEvroren.g_Settings.Item("CurrentDBName"), "=" & mEvroren.g_Settings.Item("ClientUpdateDbName"))
        ' The update database is reached by swapping the current database name for the update
        ' database name in the distant connection string; the password is appended when the string
        ' does not already contain it.
        If (Not updateConnectionString.Contains(";Password=" & mEvroren.g_Settings.Item("CurrentDBUserPass"))) Then
            updateConnectionString &= ";Password=" & mEvroren.g_Settings.Item("CurrentDBUserPass")
        End If

        Dim cdb As New cConnectDatabase(updateConnectionString)

        ' 2. RÉCUPÉRER LA DERNIÈRE VERSION
        '    -----------------------------
        Dim dtRepositoryVersion As DataTable = cdb.GetDataTable("SELECT AV.* FROM ApplicationVersion AS AV JOIN ApplicationVersionFileSansPapier AS AVSP ON AVSP.FKApplicationVersionID = AV.PKVersion GROUP BY AV.PKVersion ORDER BY PKVersion DESC LIMIT 1", False)


        ' 3. COMPARER LA DERNIÈRE VERSION AVEC LA VERSION DE L'APPLICATION
        '    ------------------------------------------------
        Dim newVersionDTRowIndex As Integer = GetNewVersionRowNumber(My.Application.Info.Version, dtRepositoryVersion)

        ' 4. MÀJ D'APPLICATION NÉCESSAIRE
        '    SI UNE NOUVELLE VERSION EST DISPONIBLE, TÉLÉCHARGER FICHIER AVANT DE FERMĖ UTILITAIRE
        If newVersionDTRowIndex > -1 Then
            ' The key is read from the row chosen by GetNewVersionRowNumber.
            Dim applicationVersionID As Int32 = Int32.Parse(dtRepositoryVersion.Rows(newVersionDTRowIndex).Item("PKVersion"))

            ' A version with no file rows produces no archive, so updateRequired stays False.
            Dim fileCount As Integer = cdb.GetDataScalarNumeric(String.Format("SELECT COUNT(*) FROM ApplicationVersionFileSansPapier WHERE FKApplicationVersionID = {0}", applicationVersionID), 0)

            If fileCount > 0 Then
                Dim updatingFolder As String = (System.Environment.CurrentDirectory & "\update")
                Dim pathArchive As String = DownloadDataToDisk(updatingFolder, applicationVersionID, cdb)

                Dim unzipFolder As String = (updatingFolder & "\unzip")
                UnzipItem(unzipFolder, pathArchive)
                updateRequired = True
            End If
        End If

        Return updateRequired
    End Function

    Private Function GetNewVersionRowNumber(ByVal localVersion As Version, ByRef repoVersionTable As DataTable) As Integer

        Dim newVersionDTRowIndex As Integer = -1
        Dim repositoryVersion As Version

        For i As Integer = 0 To repoVersionTable.Rows.Count - 1
            repositoryVersion = New Version(repoVersionTable.Rows(i).Item("Number").ToString())
            If localVersion.CompareTo(repositoryVersion) < 0 Then
                newVersionDTRowIndex = i
                localVersion = repositoryVersion
            End If
        Next

        Return newVersionDTRowIndex
    End Function

    Private Function DownloadDataToDisk(ByVal updatingFolder As String, ByVal applicationVersionID As Integer, ByVal connexion As cConnectDatabase) As String

        If Not Directory.Exists(updatingFolder) Then
            Directory.CreateDirectory(updatingFolder)
        End If

        Dim pathArchive As String = updatingFolder & "\update.zip"
        ' The archive is deleted first so each download starts from an empty file.
        If IO.File.Exists(pathArchive) Then
            IO.File.Delete(pathArchive)
        End If
        Dim fs As Stream = File.Create(pathArchive)

        Using bw As New BinaryWriter(fs)

            ' Ordering by the primary key fixes the sequence of the chunks; any other order would
            ' scramble the archive bytes.
            For Each dr As DataRow In connexion.GetDataTable("SELECT * FROM ApplicationVersionFileSansPapier WHERE FKApplicationVersionID = " & applicationVersionID.ToString() & " ORDER BY PKApplicationVersionFileSansPapier", False).Rows
                bw.Write(CType(dr("File"), Byte()))
            Next

            bw.Close()
        End Using

        Return pathArchive
    End Function

    ''' <summary>
    ''' Empties the extraction folder, recreates it and unpacks the archive into it. Extraction runs
    ''' only when the archive file holds at least one byte.
    ''' </summary>
    Private Sub UnzipItem(ByRef unzipFolder As String, ByRef archiveName As String)

        CleanAndDeleteFolderAndSubFolder(unzipFolder)

        Directory.CreateDirectory(unzipFolder)

        Dim containsData As Boolean
        ' Opening a reader and checking EndOfStream is how an empty archive file is detected.
        Dim sr As New StreamReader(archiveName)
        containsData = Not sr.EndOfStream
        sr.Close()
        sr.Dispose()

        If containsData Then
            Using reader As New SevenZipExtractor(archiveName)

                reader.ExtractArchive(unzipFolder)
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Recursively deletes every file and subfolder under path but keeps path itself; a folder that
    ''' does not exist is ignored.
    ''' </summary>
    Private Sub CleanAndDeleteFolderAndSubFolder(ByVal path As String)

        If (System.IO.Directory.Exists(path)) Then
            Dim filePath As String
            For Each filePath In System.IO.Directory.GetFiles(path)
                System.IO.File.Delete(filePath)
            Next

            Dim folderPath As String

            For Each folderPath In System.IO.Directory.GetDirectories(path)
                ' Each subfolder is emptied first, because Directory.Delete without the recursive
                ' flag refuses a folder that is not empty.
                CleanAndDeleteFolderAndSubFolder(folderPath)
                System.IO.Directory.Delete(folderPath)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies a folder tree and overwrites existing files. Any source path containing "Launcher" is
    ''' skipped entirely, including its subfolders.
    ''' </summary>
    Private Sub DirectoryCopy( _
    ByVal sourceDirName As String, _
    ByVal destDirName As String, _
    ByVal copySubDirs As Boolean)

        If sourceDirName.Contains("Launcher") = False Then
            Dim dir As New DirectoryInfo(sourceDirName)
            Dim dirs As DirectoryInfo() = dir.GetDirectories()

            If Not dir.Exists Then
                Throw New DirectoryNotFoundException( _
                    "Source directory does not exist or could not be found: " _
                    & sourceDirName)
            End If

            ' If the destination directory doesn't exist, create it.
            If Not Directory.Exists(destDirName) Then
                Directory.CreateDirectory(destDirName)
            End If

            ' Get the files in the directory and copy them to the new location.
            Dim files As FileInfo() = dir.GetFiles()
            For Each file In files
                Dim temppath As String = Path.Combine(destDirName, file.Name)

                ' IOExceptions are ignored only for destination paths containing that name; copy
                ' failures on other files propagate to the caller.
                If temppath.ToLowerInvariant().Contains("supportdeltek") Then
                    Try
                        file.CopyTo(temppath, True)
                    Catch ioexception As IOException

                    End Try
                Else
                    file.CopyTo(temppath, True)
                End If


            Next

            ' If copying subdirectories, copy them and their contents to new location.
            If copySubDirs Then
                For Each subdir In dirs
                    Dim temppath As String = Path.Combine(destDirName, subdir.Name)

                    ' The same flag is passed down, so the whole tree is copied, while each
                    ' subfolder still gets its own Launcher check.
                    DirectoryCopy(subdir.FullName, temppath, copySubDirs)
                Next
            End If
        End If
    End Sub
End Module
