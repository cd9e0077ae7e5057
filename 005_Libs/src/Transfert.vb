' Dumps each base table of one MySQL schema into .sql text files. Each table gets a file with a
' CREATE TABLE statement rebuilt from SHOW COLUMNS. Tables outside the exception list also get
' files of single-row INSERT statements. Rows are read in pages of 500000 through LIMIT offsets,
' and a page is cut into a new file each time 250000 statements have been buffered. One
' StringBuilder serves both phases and is cleared after each write so no text carries into the
' next file. GetNextFileName is called once for every new file.
Imports System.IO
Imports System.Text
Imports MySql.Data.MySqlClient

Public Class Transfert

    Public Shared Sub Download(connexion As BelmeRen.cConnectDatabase, pathToSaveFolder As String, tableName As String)

        ' Tables named here get their CREATE file but no data file.
        Dim exceptedTables As List(Of String) = New List(Of String)({"EventTemporel", "EventPonctuel"})
        ' The tableName argument is compared with table_schema, so it names the schema, not a
        ' table. Views and any table whose name contains chunk are left out.
        Dim showTables As BelmeRen.cEvrorenDataTable = connexion.GetDataTable("SELECT table_name, table_type, engine FROM information_schema.tables WHERE table_schema = '" & MySqlHelper.EscapeString(tableName) & "' AND TABLE_TYPE = 'BASE TABLE' AND NOT table_name LIKE '%chunk%' ORDER BY table_name DESC", False)

        For Each tableRow As DataRow In showTables.Rows

            'CREATE TABLE
            Dim bufferCreateTable As StringBuilder = New StringBuilder()
            Using twCreateTable As StreamWriter = New StreamWriter(GetNextFileName(pathToSaveFolder, "DumpCreate-" & tableRow("table_name").ToString, ".sql", True, False))
                bufferCreateTable.Append("CREATE TABLE " & tableRow("table_name").ToString & " ( ")
                ' Backquotes inside the name are doubled so it stays a single quoted identifier.
                Dim showAttributes As DataTable = connexion.GetDataTable("SHOW COLUMNS FROM `" & tableRow("table_name").ToString.Replace("`", "``") & "`", False)
                For Each attributeRow As DataRow In showAttributes.Rows
                    ' The column name is quoted, since names such as D_Gestion--AdminExcel are
                    ' not plain identifiers.
                    bufferCreateTable.Append("`" & attributeRow("Field").ToString.Replace("`", "``") & "` " & attributeRow("Type").ToString & " " & attributeRow("Extra").ToString)
                    ' An auto_increment column must be the key, or the CREATE is refused on restore.
                    ' A key of several columns is not written per column (a table has only one
                    ' PRIMARY KEY), so such a table is restored without its key.
                    If attributeRow("Key").ToString = "PRI" AndAlso showAttributes.Select("[Key] = 'PRI'").Length = 1 Then bufferCreateTable.Append(" PRIMARY KEY")
                    ' A literal default such as N/A is quoted; CURRENT_TIMESTAMP and a bit value
                    ' such as b'0' stay as they are.
                    If Not String.IsNullOrEmpty(attributeRow("Default").ToString) Then
                        bufferCreateTable.Append(" DEFAULT " & If(attributeRow("Default").ToString.ToUpper.StartsWith("CURRENT_TIMESTAMP") OrElse attributeRow("Default").ToString.StartsWith("b'"), attributeRow("Default").ToString, "'" & attributeRow("Default").ToString.Replace("'", "''") & "'"))
                    End If
                    bufferCreateTable.Append(",")
                Next
                ' Drops the comma left after the last column before the statement is closed.
                bufferCreateTable.Remove(bufferCreateTable.Length - 1, 1)
                bufferCreateTable.Append(");")
                twCreateTable.Write(bufferCreateTable.ToString)
                bufferCreateTable.Clear()
                twCreateTable.Flush()
            End Using

            'INSERT
            bufferCreateTable.Clear()

            If Not exceptedTables.Contains(tableRow("table_name").ToString) Then
                ' maxLine caps the statements buffered before a file is written and a new one
                ' started. A full page of 500000 rows reaches that cap twice.
                Dim maxLine As Integer = 250000
                Dim fileI As Integer = 0
                Dim filePath As String = GetNextFileName(pathToSaveFolder, "DumpData-" & tableRow("table_name").ToString, ".sql", True, False)
                Dim twCreateTable As StreamWriter = New StreamWriter(filePath)
                ' Page fileI starts at row fileI * 500000. For example, fileI = 2 gives LIMIT
                ' 1000000, 500000. Despite its name, fileI counts pages, not files.
                Dim datas As DataTable = connexion.GetDataTable("SELECT * FROM `" & tableRow("table_name").ToString.Replace("`", "``") & "` LIMIT " & CStr(fileI * 500000) & ", 500000", False)
                ' A page that comes back with no rows ends the loop, so reading stops once the
                ' offset passes the last row of the table.
                While datas.Rows.Count > 0
                    Dim lineI As Integer = 0
                    For Each dataRow As DataRow In datas.Rows
                        bufferCreateTable.Append("INSERT INTO " & tableRow("table_name").ToString & " VALUES (")
                        For i As Integer = 0 To datas.Columns.Count - 1
                            ' A NULL is written as NULL and binary data as a hex literal. Every
                            ' other value is a quoted string, with embedded single quotes doubled:
                            ' a flag as 1 or 0, a date in the MySQL form, a number with a point.
                            Dim value As Object = dataRow(i)
                            ' These conversions come before the type tests below, so booleans and
                            ' dates both end in the quoted branch as 1/0 or as the text from
                            ' mEvroren.SqlDateTime.
                            If TypeOf value Is Boolean Then value = Convert.ToInt32(value)
                            If TypeOf value Is Date Then value = mEvroren.SqlDateTime(CDate(value))
                            If IsDBNull(value) Then
                                bufferCreateTable.Append("NULL")
                            ElseIf TypeOf value Is Byte() Then
                                ' BitConverter yields pairs such as 0A-FF. Removing the dashes
                                ' leaves the plain hex digits that X'...' needs.
                                bufferCreateTable.Append("X'" & BitConverter.ToString(CType(value, Byte())).Replace("-", "") & "'")
                            Else
                                ' Without the invariant culture, a machine set to a comma decimal
                                ' would write 1,5 instead of 1.5.
                                bufferCreateTable.Append("'" & Convert.ToString(value, Globalization.CultureInfo.InvariantCulture).Replace("'", "''") & "'")
                            End If
                            bufferCreateTable.Append(",")
                        Next
                        ' Removes the comma after the last value so the VALUES list closes
                        ' cleanly.
                        bufferCreateTable.Remove(bufferCreateTable.Length - 1, 1)
                        bufferCreateTable.Append(");")
                        lineI += 1
                        ' Once maxLine statements are buffered, they are written and the writer is
                        ' swapped for a fresh file. lineI restarts at 0 so the next file is
                        ' counted from scratch.
                        If lineI = maxLine Then
                            twCreateTable.Write(bufferCreateTable.ToString)
                            bufferCreateTable.Clear()
                            twCreateTable.Flush()
                            twCreateTable.Dispose()
                            filePath = GetNextFileName(pathToSaveFolder, "DumpData-" & tableRow("table_name").ToString, ".sql", True, False)
                            twCreateTable = New StreamWriter(filePath)
                            lineI = 0
                        End If
                    Next
                    ' At the end of each page the remaining statements are written and another
                    ' file is opened, so every page begins a new file.
                    twCreateTable.Write(bufferCreateTable.ToString)
                    twCreateTable.Flush()
                    twCreateTable.Dispose()
                    bufferCreateTable.Clear()
                    fileI += 1
                    filePath = GetNextFileName(pathToSaveFolder, "DumpData-" & tableRow("table_name").ToString, ".sql", True, False)
                    twCreateTable = New StreamWriter(filePath)
                    datas = connexion.GetDataTable("SELECT * FROM `" & tableRow("table_name").ToString.Replace("`", "``") & "` LIMIT " & CStr(fileI * 500000) & ", 500000", False)
                End While
                If bufferCreateTable.Length > 0 Then
                    twCreateTable.Write(bufferCreateTable.ToString)
                End If
                twCreateTable.Flush()
                twCreateTable.Dispose()
                ' The last file opened holds nothing when no rows followed it, such as the one
                ' opened after the final page or for an empty table. A zero-length file is deleted
                ' here.
                Dim fileInfos As FileInfo = New FileInfo(filePath)
                If fileInfos.Length = 0 Then
                    File.Delete(filePath)
                End If
            End If
        Next

    End Sub

End Class
