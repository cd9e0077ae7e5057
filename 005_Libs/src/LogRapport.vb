' Records report requests in the AskedRapportLog table and converts report tables to and from XML.
' PreSaveRapportLog creates the row. UpdateEnteteLog and UpdateTables later fill its Parametre and
' table columns, matching PKAskedRapportLog to the integer they receive. XmlByteToDataTable
' rebuilds a table from XML bytes such as those UpdateTables stores.
Imports System.IO
Imports System.Security.Permissions
Imports System.Text
Imports BelmeRen

Public Class LogRapport

  ''' <summary>
  ''' ReadXml can rebuild the columns here because UpdateTables writes the schema along with the
  ''' rows.
  ''' </summary>
  Public Shared Function XmlByteToDataTable(XmlByte() As Byte) As cEvrorenDataTable
    Dim Datatable As New cEvrorenDataTable
    Dim stream = New MemoryStream(XmlByte)
    stream.Seek(0, SeekOrigin.Begin)
    Datatable.ReadXml(stream)
    stream.Dispose()

    Return Datatable
  End Function
  ''' <summary>
  ''' DateAsked takes the database server's current time, not the local clock, formatted for MySQL;
  ''' the method returns whatever Insert returns for the new row.
  ''' </summary>
  Public Shared Function PreSaveRapportLog(UserID As Integer, Ident As String, FKRapport As Integer, DescFR As String, DescEN As String, ChampVisible As String) As Integer
    Dim LogRapportQueries = New Dictionary(Of String, String)
    LogRapportQueries.Add("FKEmployer", UserID.ToString)
    LogRapportQueries.Add("FKRapports", FKRapport.ToString)
    LogRapportQueries.Add("ChampsVisibleDefault", ChampVisible)
    LogRapportQueries.Add("DateAsked", DateExtension.ToMysqlDateTimeString(mDeltek.G_DBConnection.GetCurrentDateTime))
    LogRapportQueries.Add("DescFR", DescFR)
    LogRapportQueries.Add("DescEN", DescEN)
    LogRapportQueries.Add("Ident", Ident)

    Return mDeltek.G_DBConnection.Insert("AskedRapportLog", LogRapportQueries)
  End Function

  ''' <summary>
  ''' Each table is written only when it has rows, and it is renamed first (Body, BodyTotal, Pied),
  ''' which renames the caller's object too; when all three are empty or Nothing, no update is sent.
  ''' </summary>
  Public Shared Sub UpdateTables(FKAskedRapportLog As Integer, TableBody As cEvrorenDataTable, TableTotal As cEvrorenDataTable, TableResume As cEvrorenDataTable, Connexion As cConnectDatabase)
    Dim LogRapportQueries = New Dictionary(Of String, String)

    If TableBody IsNot Nothing AndAlso TableBody.Rows.Count > 0 Then
      Dim Stream = New MemoryStream
      TableBody.TableName = "Body"
      TableBody.WriteXml(Stream, XmlWriteMode.WriteSchema)
      Stream.Seek(0, SeekOrigin.Begin)
      ' WriteXml emits UTF-8 by default, so decoding the bytes with UTF8 stores the XML, schema
      ' included, as text.
      LogRapportQueries.Add("TableMain", Encoding.UTF8.GetString(Stream.ToArray))
      Stream.Dispose()
    End If

    If TableTotal IsNot Nothing AndAlso TableTotal.Rows.Count > 0 Then
      Dim Stream = New MemoryStream
      TableTotal.TableName = "BodyTotal"
      TableTotal.WriteXml(Stream, XmlWriteMode.WriteSchema)
      Stream.Seek(0, SeekOrigin.Begin)
      LogRapportQueries.Add("TableTotal", Encoding.UTF8.GetString(Stream.ToArray))
      Stream.Dispose()
    End If

    If TableResume IsNot Nothing AndAlso TableResume.Rows.Count > 0 Then
      Dim Stream = New MemoryStream
      TableResume.TableName = "Pied"
      TableResume.WriteXml(Stream, XmlWriteMode.WriteSchema)
      Stream.Seek(0, SeekOrigin.Begin)
      LogRapportQueries.Add("TableResume", Encoding.UTF8.GetString(Stream.ToArray))
      Stream.Dispose()
    End If

    If LogRapportQueries.Count > 0 Then
      Connexion.Update("AskedRapportLog", LogRapportQueries, "PKAskedRapportLog = " & FKAskedRapportLog.ToString, True)
    End If

  End Sub

  Public Shared Sub UpdateEnteteLog(Texte As String, FKAskedRapportLog As Integer)

    Dim LogRapportQuery = New Dictionary(Of String, String)
    LogRapportQuery.Add("Parametre", Texte)
    mDeltek.G_DBConnection.Update("AskedRapportLog", LogRapportQuery, "PKAskedRapportLog = " & FKAskedRapportLog, False)

  End Sub

End Class
