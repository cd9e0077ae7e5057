Imports System.Data.SqlServerCe

''' <summary>
''' Declares no members, so it holds no state and does nothing.
''' </summary>
Public Class cLogsEventTemporel

End Class
