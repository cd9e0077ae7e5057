Imports System.Data.SqlClient
Imports BelmeRen.mDeltek
Imports Microsoft.VisualBasic.ErrObject

Namespace Download
Public Module ModuleDownload
    ''' <summary>
    ''' Copied once at first use; later g_DateNull changes aren't reflected.
    ''' </summary>
    Private DateNull As Date = BelmeRen.mDeltek.g_DateNull

End Module
End Namespace
