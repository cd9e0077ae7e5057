' Sends a file to a printer and returns the printer name used, or Nothing when the user cancels or
' no printer is installed. A missing printer name is chosen first. The file is then printed
' through the PrintTo verb of its handler on Windows, or through lp on Unix. The process is waited
' on for up to ten seconds before its window is asked to close.
Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports System.Drawing.Printing
Imports BelmeRen

Public Module PrintFiles

  Public Function Print(ByVal FilePath As String, ByRef user As BelmeRen.cEmployee, Optional PrinterName As String = "") As String

    ' With several printers the user picks one from a popup; with exactly one, a new
    ' PrinterSettings supplies the default printer's name.
    If PrinterName.Trim.Length = 0 Then
      Dim lstPrinter As New List(Of String)()
      If PrinterSettings.InstalledPrinters.Count > 1 Then
        For i = 0 To PrinterSettings.InstalledPrinters.Count - 1
          lstPrinter.Add(PrinterSettings.InstalledPrinters(i))
        Next
        Using frmPop As New frmPopup("Veuilliez choisir l'imprimante", user, True)
        frmPop.Text = "Imprimantes"
        frmPop.cbChoice.DataSource = lstPrinter
        frmPop.ShowDialog()
        If frmPop.DialogResult = DialogResult.OK Then
          PrinterName = frmPop.cbChoice.SelectedValue.ToString()
        Else
          MsgBox("Annulation de l'imprimerie")
          Return Nothing
        End If
        End Using
      ElseIf PrinterSettings.InstalledPrinters.Count = 1 Then
        Dim settings As New PrinterSettings()
        PrinterName = settings.PrinterName
      Else
        MsgBox("Il n'y a pas d'imprimante installé dans l'ordinateur")
        Return Nothing
      End If
    End If


    Dim printProcess As New Process()
    ' The printer name is quoted so that a name containing spaces reaches the handler as one
    ' argument.
    printProcess.StartInfo.Arguments = "" & Chr(34) + "" & PrinterName & Chr(34) + ""
    printProcess.StartInfo.Verb = "PrintTo"
    printProcess.StartInfo.FileName = FilePath
    If Environment.OSVersion.Platform = PlatformID.Unix Then
      ' No PrintTo verb off Windows: the CUPS client sends the file to the named queue.
      printProcess.StartInfo = New ProcessStartInfo("lp", "-d " & Chr(34) & PrinterName & Chr(34) & " " & Chr(34) & FilePath & Chr(34)) With {.UseShellExecute = False}
    End If

    printProcess.Start()
    printProcess.WaitForExit(10000)
    Try
      printProcess.CloseMainWindow()
    Catch iex As InvalidOperationException
      'ignorer le processus est endémarrer
    Catch ex As Exception
    Finally
      ' Close releases the Process object's resources in every case; it does not end the printing
      ' application.
      printProcess.Close()
    End Try
    Return PrinterName
  End Function

End Module
