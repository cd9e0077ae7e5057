''' <summary>
''' Loads a stored file as a string and prepares chunk tables for file storage. GetFile reads the
''' first row of the given DataTable and takes the file ID from the FkFile column for the user's
''' current language code. When that value is DBNull, empty or "0", it uses the other language's
''' column instead: FkFileFR for English users, FkFileEN otherwise. G_DBConnection then fetches the
''' file, with Empty as a callback that does nothing. CreateTableChunkIfNotExist escapes the name
''' both as a quoted value and as a backtick identifier. It creates the chunk table only when
''' information_schema lists no table of that name in the current database.
''' </summary>
Public Class Fichier

    Public Shared Function GetFile(ByRef user As cEmployee, ByRef data As DataTable, TableName As String, Optional isRTF_FODT As Boolean = False) As String

        Dim fieldFkName As String = "FkFile" + user.CodeLangueCourrante
        Dim Result As String = String.Empty

        If Not IsDBNull(data.AsEnumerable.ElementAtOrDefault(0)(fieldFkName)) AndAlso Not String.IsNullOrEmpty(data.AsEnumerable.ElementAtOrDefault(0)(fieldFkName).ToString) AndAlso data.AsEnumerable.ElementAtOrDefault(0)(fieldFkName).ToString <> "0" Then
            Result = data.AsEnumerable.ElementAtOrDefault(0)(fieldFkName).ToString
        Else
            If user.LangueCourrante = e_Langue.English Then
                fieldFkName = "FkFileFR"
            Else
                fieldFkName = "FkFileEN"
            End If
            Result = data.AsEnumerable.ElementAtOrDefault(0)(fieldFkName).ToString
        End If
        Return G_DBConnection.GetFileAsStringFromBD(Integer.Parse(Result), TableName, AddressOf Empty, isRTF_FODT)


    End Function

    Public Shared Sub Empty(ByVal thing As Object)
        ' Do nothing. Terminate call
    End Sub

    Public Shared Sub CreateTableChunkIfNotExist(TableName As String)
        Dim safeNameValue As String = If(TableName, String.Empty).Replace("\", "\\").Replace("'", "''")
        Dim safeNameIdentifier As String = If(TableName, String.Empty).Replace("`", "``")
        If CType(G_DBConnection.GetDataScalar("SELECT COUNT(table_schema) FROM information_schema.tables WHERE table_Schema = DATABASE() AND table_name = '" & safeNameValue & "';", 0), Integer) = 0 Then
            Dim query As String = "CREATE TABLE `" & safeNameIdentifier & "` (" & _
                "`PKFileChunk` int(11) NOT NULL AUTO_INCREMENT," & _
                "`FileID` int(11) DEFAULT NULL," & _
                "`FileSize` int(11) unsigned DEFAULT NULL," & _
                "`FileData` MEDIUMBLOB," & _
                "`UpdateDate` datetime DEFAULT '1900-01-01 00:00:00'," & _
                "PRIMARY KEY (`PKFileChunk`)," & _
                "KEY `FileIndex` (`FileID`)" & _
                ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;"
            G_DBConnection.CreateTableWhitSql(TableName, query, "0", "DATABASE()")
        End If
    End Sub

End Class
