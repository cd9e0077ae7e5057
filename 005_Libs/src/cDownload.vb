' Holds the state of a disposable download object: its key, row index and status, plus a text-case
' setting shared by all instances.
Imports VB = Microsoft.VisualBasic
Imports System.Net.Sockets
Imports System
Imports System.Data.Common
Imports Base
Imports MySql.Data.MySqlClient
Imports Libs.PointageCommun.sPointageCommun

Imports ExcelLibrary
Imports ExcelLibrary.SpreadSheet

Partial Public Class cDownload : Implements IDisposable


#Region "RAZ Message"
    ''' <summary>
    ''' Shared field: one value for every instance, initially InChanger.
    ''' </summary>
    Private Shared m_CaseText As eCaseText = eCaseText.InChanger

#End Region

#Region "Propriétés"

    Private m_PkDownload As Integer
    Private m_eRowIndex As Integer

    Private m_DownloadStatut As eDownloadStatus

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Pour détecter les appels redondants
#End Region

End Class
