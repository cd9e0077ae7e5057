' Reads and writes per-succursale data in a MySQL database: logos, whether questionnaires with
' questions exist, whether automatic messages exist, and fiscal year bounds. SaveLogo splits a
' file into 1 MiB rows in SuccursaleLogoChunk under one SuccursaleLogo header row. GetLogo rejoins
' those rows in id order and returns either a saved file path or Base64 text. SaveLogo and GetLogo
' open their own connections from connexion's connection string, while the count and fiscal year
' helpers query through existing connection objects. Every member is Shared, so the class holds no
' per-instance state.
Imports System.IO
Imports BelmeRen

Public Class Succursale

    Private Shared ReadOnly BaseCompteSourcePaye As Integer = 1000

    ''' <summary>
    ''' Returns True when at least one question joins to a questionnaire that passes WhereSuc and
    ''' has the given type; the query runs on mEvroren.G_DBConnection.
    ''' </summary>
    Public Shared Function HasSuccursaleHasQuestionnaireAndQuestion(ByRef WhereSuc As String, ByRef connexion As cConnectDatabase, ByRef FKQuestionType As Integer) As Boolean
        Dim res As Boolean = False

        ' {0} receives WhereSuc verbatim, so it must be a complete boolean SQL condition over the
        ' Q and QT aliases; {1} is the questionnaire type id.
        Dim Str As String = "SELECT COUNT(*) FROM Questionnaire AS Q JOIN Question AS QT ON Q.PKQuestionnaire = QT.FKQuestionnaire WHERE {0} AND FKQuestionnaireType = {1};"

        ' With no condition the query would be malformed, so the answer is False without touching
        ' the database.
        If WhereSuc.IsNullOrEmpty Then
            Return False
        End If

        res = CInt(mEvroren.G_DBConnection.GetDataScalar(String.Format(Str, WhereSuc, FKQuestionType, 0))) > 0

        Return res
    End Function

    ''' <summary>
    ''' Replaces every logo of this type for the succursale inside one transaction and returns the
    ''' new SuccursaleLogoID. It deletes old header and chunk rows, inserts a header, reads its id,
    ''' then stores the file in chunks. Any error rolls everything back and rethrows, leaving the
    ''' previous logo intact.
    ''' </summary>
    Public Shared Function SaveLogo(ByRef connexion As cConnectDatabase, type As e_LogoType, succursaleID As Integer, pathToFile As String) As Integer
        Dim Res As Integer = 0
        Using stream As Stream = New StreamReader(pathToFile).BaseStream
            ' Each chunk row holds at most 1048576 bytes; a 2621440-byte file becomes rows of
            ' 1048576, 1048576 and 524288 bytes.
            Dim chunkSize As Integer = 1048576
            Using cmd As New MySql.Data.MySqlClient.MySqlCommand
                Using conn As New MySql.Data.MySqlClient.MySqlConnection(connexion.GetCOnnString)
                    conn.Open()
                    cmd.Connection = conn
                    If cmd.Connection.State = ConnectionState.Open Then
                    Else
                        cmd.Connection.Open()
                    End If
                    ' Counts down as chunks are read and controls the chunk loop; it also sizes
                    ' the final partial chunk.
                    Dim remainingBytes As Integer = stream.Length
                    ' Stored unchanged on every chunk row as FileSize, so each row carries the
                    ' whole file's length rather than its own length.
                    Dim fileLength As Long = stream.Length
                    Dim fileSize As Integer = 0
                    Dim CurrentByteForChunk As Integer = 0
                    Dim currentBytesTotal As Integer
                    Dim varcharName As String = ""
                    Dim totalChunkNumber As Integer = CInt(Math.Ceiling(remainingBytes / chunkSize)) + 1
                    Dim dtm As DateTime = DateTime.Now
                    Dim table As String = "SuccursaleLogo"
                    ' Deletes, the header insert and all chunk inserts commit together or not at
                    ' all.
                    Dim tx As MySql.Data.MySqlClient.MySqlTransaction = conn.BeginTransaction()
                    cmd.Transaction = tx
                    Try
                        'Try to delete any mistake insert
                        cmd.Parameters.Clear()
                        cmd.CommandText = "Select SuccursaleLogoID from " + table + " where LogoType = '" + type.ToString + "' AND SuccursaleID = " + succursaleID.ToString
                        ' The ids are collected and the reader closed before the deletes, because
                        ' the connection cannot run another command while a reader is open.
                        Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                        Dim oldLogoIDs As New List(Of Integer)
                        If (dr.HasRows) Then
                            While dr.Read()
                                oldLogoIDs.Add(Integer.Parse(dr("SuccursaleLogoID").ToString()))
                            End While
                        End If
                        dr.Close()
                        ' The empty-file check comes before any delete, and the catch rolls back,
                        ' so an empty file never removes the existing logo.
                        If remainingBytes = 0 Then
                            Throw New InvalidFileException("The provided file is empty", pathToFile)
                        End If
                        ' Every earlier header row of the same type is removed together with its
                        ' chunk rows, so one header remains per type and succursale.
                        For Each i As Integer In oldLogoIDs
                            cmd.Parameters.Clear()
                            cmd.CommandText = "DELETE FROM " + table + " WHERE SuccursaleLogoID = @SuccursaleLogoID"
                            cmd.Parameters.AddWithValue("@SuccursaleLogoID", i)
                            cmd.ExecuteNonQuery()
                            cmd.Parameters.Clear()
                            cmd.CommandText = "DELETE FROM " + table + "Chunk WHERE SuccursaleLogoID = @SuccursaleLogoID"
                            cmd.Parameters.AddWithValue("@SuccursaleLogoID", i)
                            cmd.ExecuteNonQuery()
                        Next

                        ' Keeps the last segment after either slash kind, for example
                        ' C:\img\logo.png gives logo.png.
                        Dim names As String() = pathToFile.Split(New String() {"/", "\"}, StringSplitOptions.None)
                        Dim fileName As String = names(names.Count() - 1)

                        'Add the file
                        cmd.Parameters.Clear()
                        cmd.CommandText = "INSERT INTO " + table + " (SuccursaleID, Name, LogoType, UpdateDate) VALUES (@SuccursaleID, @Name, @LogoType, @UpdateDate)"
                        cmd.Parameters.AddWithValue("@SuccursaleID", succursaleID)
                        cmd.Parameters.AddWithValue("@Name", fileName)
                        cmd.Parameters.AddWithValue("@LogoType", type.ToString)
                        cmd.Parameters.AddWithValue("@UpdateDate", DateTime.Now.ToMysqlDateString)
                        cmd.ExecuteNonQuery()

                        cmd.Parameters.Clear()
                        ' LAST_INSERT_ID on this same connection yields the header's
                        ' auto-increment id, which links the chunk rows and becomes the return
                        ' value.
                        cmd.CommandText = "SELECT LAST_INSERT_ID()"
                        Res = cmd.ExecuteScalar()

                        'Add the chunk
                        While remainingBytes > 0
                            ' Seeks to the chunk boundary for the current index, so chunk 2 starts
                            ' at byte 2097152.
                            stream.Position = CurrentByteForChunk * chunkSize
                            Dim fileContent As Byte()
                            ' The last chunk's array is sized to the remainder, so no padding
                            ' bytes are stored.
                            If remainingBytes > chunkSize Then
                                ReDim fileContent(chunkSize - 1)
                                currentBytesTotal = stream.Read(fileContent, 0, chunkSize)
                            Else
                                ReDim fileContent(remainingBytes - 1)
                                currentBytesTotal = stream.Read(fileContent, 0, remainingBytes)
                            End If

                            ' A read returning nothing ends the loop instead of repeating forever.
                            If currentBytesTotal = 0 Then
                                Exit While
                            End If

                            fileSize += currentBytesTotal
                            remainingBytes -= currentBytesTotal

                            'Enregistre les chunks
                            cmd.Parameters.Clear()

                            cmd.CommandText = "Insert Into SuccursaleLogoChunk (SuccursaleLogoID,FileSize,FileData) Values (@SuccursaleLogoID,@FileSize,@FileData)"
                            cmd.Parameters.AddWithValue("@SuccursaleLogoID", Res)
                            cmd.Parameters.AddWithValue("@FileSize", fileLength)
                            cmd.Parameters.AddWithValue("@FileData", fileContent)
                            cmd.ExecuteNonQuery()
                            ' Waits one second after each chunk, so saving takes about one extra
                            ' second per MiB.
                            Threading.Thread.Sleep(1000)
                            CurrentByteForChunk += 1
                        End While
                        cmd.Parameters.Clear()
                        tx.Commit()
                    Catch ex As Exception
                        tx.Rollback()
                        Throw ex
                    End Try
                    If cmd.Connection.State = ConnectionState.Open Then
                        cmd.Connection.Close()
                    End If
                End Using
            End Using
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Joins the chunks of the first matching logo in id order. It then either writes them to a
    ''' file in pathToSaveFolder and returns that path, or returns the bytes as Base64 text. The result is
    ''' empty when there is no header row or no chunk row.
    ''' </summary>
    Public Shared Function GetLogo(ByRef connexion As cConnectDatabase, type As e_LogoType, succursaleID As Integer, saveToDisc As Boolean, pathToSaveFolder As String) As String
        Dim Res As String = String.Empty
        Dim final As Byte() = New Byte() {}
        Dim Name As String = String.Empty

        Using cmd As New MySql.Data.MySqlClient.MySqlCommand
            Dim dr As MySql.Data.MySqlClient.MySqlDataReader
            Dim table As String = "SuccursaleLogo"

            Using conn As New MySql.Data.MySqlClient.MySqlConnection(connexion.GetCOnnString)
                conn.Open()
                cmd.Connection = conn
                If cmd.Connection.State = ConnectionState.Open Then
                    cmd.Connection.Close()
                    cmd.Connection.Open()
                Else
                    cmd.Connection.Open()
                End If

                cmd.Parameters.Clear()

                cmd.CommandText = "Select SuccursaleLogoID, Name from " + table + " where LogoType = '" + type.ToString + "' AND SuccursaleID = " + succursaleID.ToString
                dr = cmd.ExecuteReader()
                If (dr.HasRows) Then
                    dr.Read()
                    Dim ID As Integer = Integer.Parse(dr("SuccursaleLogoID").ToString())
                    Name = dr("Name").ToString
                    dr.Close()

                    cmd.Parameters.Clear()

                    Dim drChunk As MySql.Data.MySqlClient.MySqlDataReader
                    ' Ordering by chunk id rejoins the bytes in the order SaveLogo inserted them.
                    cmd.CommandText = "Select * from " + table + "Chunk where SuccursaleLogoID = " & ID & " ORDER BY SuccursaleLogoChunkID "
                    drChunk = cmd.ExecuteReader()
                    If (drChunk.HasRows) Then
                        While drChunk.Read()
                            final = final.Concat(DirectCast(drChunk("FileData"), Byte())).ToArray()
                        End While
                        cmd.Parameters.Clear()
                        If saveToDisc Then
                            ' The stored name is split at its last dot; logo.v2.png gives base
                            ' logo.v2 and extension .png, while a name without a dot, such as
                            ' report, gives an empty base and .report.
                            Dim nameSplited As List(Of String) = Name.Split(New String() {"."}, StringSplitOptions.RemoveEmptyEntries).ToList
                            Dim nameToUse As New List(Of String)
                            For index As Integer = 0 To nameSplited.Count - 2
                                nameToUse.Add(nameSplited(index))
                            Next
                            ' The returned value is both the path written to and the method's
                            ' result.
                            Name = GetNextFileName(pathToSaveFolder, String.Join(".", nameToUse), "." + nameSplited.Last, True, False)
                            Using writer As New BinaryWriter(New StreamWriter(Name).BaseStream)
                                writer.Write(final)
                                writer.Flush()
                            End Using
                            Res = Name
                        Else
                            Res = Convert.ToBase64String(final)
                        End If
                    End If
                End If
                ' The header reader is still open only when no header row was found, because the
                ' other path closes it earlier.
                If Not dr.IsClosed Then
                    dr.Close()
                End If
                cmd.Connection.Close()
                cmd.Dispose()
            End Using
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Counts QuickMessage rows for the succursale whose Type equals the enum member's name, and
    ''' returns True when the count is at least one.
    ''' </summary>
    Public Shared Function HasAutomaticMessageFor(connexion As cConnectDatabase, succursaleID As Integer, typeMessageAutomatique As TypeQuickAutomatique) As Boolean
        Return Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM QuickMessage WHERE FKSuccursale = " & succursaleID & " AND Type = '" & typeMessageAutomatique.ToString() & "'").ToString) > 0
    End Function

    ''' <summary>
    ''' Reads the first row for the succursale and parses both columns from their string form with
    ''' DateTime.Parse, so the result follows the current culture's date format.
    ''' </summary>
    Public Shared Function GetAnneeFiscale(succursaleID As Integer, ByRef connexion As cConnectDatabase) As AnneeFiscale
        Dim Str As String = "SELECT AnneeFiscDebut, AnneeFiscFin FROM Succursales WHERE ID = " & succursaleID.ToString

        Dim dt As cEvrorenDataTable = connexion.GetDataTable(Str, False)
        Return New AnneeFiscale() With {.Debut = DateTime.Parse(dt.Rows(0)("AnneeFiscDebut").ToString),
                                         .Fin = DateTime.Parse(dt.Rows(0)("AnneeFiscFin").ToString)}
    End Function

End Class
