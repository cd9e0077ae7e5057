Imports System.IO

''' <summary>
''' Converts an office document (.fodt, .fods, .rtf, .docx...) to PDF beside it through
''' LibreOffice (libreoffice --headless --convert-to pdf).
''' </summary>
Public Class LibreOffice

    ''' <summary>Returns the path of the PDF; Ouvrir opens it once written.</summary>
    Public Shared Function FichierToPDF(ByVal Fichier As String, ByVal Ouvrir As Boolean) As String
        Dim Pdf As String = Path.ChangeExtension(Fichier, ".pdf")
        Dim Info As New ProcessStartInfo("libreoffice", "--headless --convert-to pdf --outdir """ & Path.GetDirectoryName(Path.GetFullPath(Fichier)) & """ """ & Fichier & """") With {.UseShellExecute = False, .CreateNoWindow = True}
        Using Proc As Process = Process.Start(Info)
            Proc.WaitForExit()
        End Using
        If Ouvrir AndAlso File.Exists(Pdf) Then Process.Start(Pdf)
        Return Pdf
    End Function

    Public Shared Function Fichier_FODT_RTF_ToPDF(ByVal Fichier As String, ByVal Ouvrir As Boolean) As String
        Return FichierToPDF(Fichier, Ouvrir)
    End Function

    Public Shared Sub Wait(ByVal Secondes As Double)
        Threading.Thread.Sleep(CInt(Secondes * 1000))
    End Sub
End Class
