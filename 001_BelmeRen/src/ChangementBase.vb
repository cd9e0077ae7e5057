''' <summary>
''' Changement keeps the caller's routine dictionary in a module field and then runs
''' Changement_1_xx, which reads SubUpdate from one Licences row as an integer. AddToDictio works on
''' that field, so Changement must run first.
''' </summary>
Module ChangementBase

    Private dictioRoutine As Generic.Dictionary(Of String, Routine)

    Public Sub Changement(ByRef dictRout As Generic.Dictionary(Of String, Routine))
        dictioRoutine = dictRout
        Changement_1_xx()

    End Sub

    ''' <summary>
    ''' An existing key has its routine replaced, so duplicates never raise.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        If dictioRoutine.ContainsKey(KeyItem) = True Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub

    Private Sub Changement_1_xx()
        Dim c As Integer = CInt(G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0))
    End Sub

End Module
