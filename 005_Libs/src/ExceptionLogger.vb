' Records an exception in a text file inside a local ExceptionLogs folder and as a row in the
' ExceptionLog database table. Log writes the file first, so when the insert fails the file entry
' already exists. A failure while writing the file stops the database step. The overload for
' unhandled-exception arguments unwraps the exception and follows the same path.
Imports System.IO
Imports System.Text
Imports BelmeRen.mEvroren

Public Class ExceptionLogger

    Public Shared Sub Log(ByRef sender As Object, ByRef ex As System.Exception, currentUserName As String, currentCabinet As String, additionnalData As String)
        LogInTextFile(sender, ex, additionnalData)
        LogInDataBase(ex, currentUserName, currentCabinet, additionnalData)
    End Sub

    Public Shared Sub Log(ByRef sender As Object, ByRef ex As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs, currentUserName As String, currentCabinet As String, additionnalData As String)
        Log(sender, ex.Exception, currentUserName, currentCabinet, additionnalData)
    End Sub

    ''' <summary>
    ''' Builds one block framed by start and end timestamps, holding sender, message, stack trace
    ''' and additional data. The sender must not be Nothing, since ToString is called on it.
    ''' </summary>
    Private Shared Sub LogInTextFile(ByRef sender As Object, ByRef ex As System.Exception, additionnalData As String)
        Dim Log As New StringBuilder()

        Log.AppendFormat("----------------------- Start {1} -------------------------------{0}", Environment.NewLine, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"))
        Log.AppendFormat("{0}------- Sender name ------{0}{1}", Environment.NewLine, sender.ToString())
        Log.AppendFormat("{0}------- Exception Message ------{0}{1}", Environment.NewLine, ex.Message)
        Log.AppendFormat("{0}--------- Stack trace ---------{0}{1}", Environment.NewLine, ex.StackTrace)
        Log.AppendFormat("{0}--------- Additionnal Data ---------{0}{1}", Environment.NewLine, additionnalData)
        Log.AppendFormat("----------------------- End {1} -------------------------------{0}", Environment.NewLine, DateTime.Now.ToString("yyyy-MM-dd-HH-mm-ss"))

        ' The folder is created on first use so opening the file below does not fail on a missing
        ' directory.
        Dim folderPath As String = g_FolderIntermediaireLocalApp & "ExceptionLogs\"

        If (Not Directory.Exists(folderPath)) Then
            Directory.CreateDirectory(folderPath)
        End If

        Dim file As String = ModuleGeneral.GetNextFileName(folderPath, "ExceptionLog", ".txt", True, False)

        ' Append mode adds to the file, rather than overwriting it, if GetNextFileName returns an
        ' existing one.
        Using sw As New StreamWriter(file, True)
            sw.WriteLine(Log.ToString())
            sw.Flush()
        End Using
    End Sub

    Private Shared Sub LogInDataBase(ByRef ex As System.Exception, currentUserName As String, currentCabinet As String, additionnalData As String)

        ' Opens a new connection from the settings on every call, against EvrorenPublic.
        Dim connexion As New BelmeRen.cConnectDatabase(BelmeRen.mEvroren.g_Settings.Item("CurrentIP"),
                                                             BelmeRen.mEvroren.g_Settings.Item("CurrentDBUserName"),
                                                             BelmeRen.mEvroren.g_Settings.Item("CurrentDBUserPass"),
                                                             "EvrorenPublic", False, 3308)

        Dim info As New Dictionary(Of String, String)()
        info.Add("UserName", currentUserName)
        info.Add("Cabinet", currentCabinet)
        ' Message, stack trace and additional data share one column, separated by line breaks.
        info.Add("Exception", ex.Message & Environment.NewLine & ex.StackTrace & Environment.NewLine & additionnalData)

        connexion.Insert("ExceptionLog", info)

    End Sub
End Class
