' Declares a private module-level date, initialized once from the shared g_DateNull value.
Imports System.Data.SqlClient
Imports BelmeRen.mEvroren
Imports Microsoft.VisualBasic.ErrObject

Namespace Download
Public Module ModuleDownload
    Private DateNull As Date = BelmeRen.mEvroren.g_DateNull

End Module
End Namespace
