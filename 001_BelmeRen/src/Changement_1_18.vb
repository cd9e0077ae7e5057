' Upgrades data to 1.18: Changement keeps the caller's routine dictionary in a shared field, reads
' the SubUpdate marker from Licences, runs in ascending order each step whose threshold is at or
' above it, then marks 1.18 finished and resets SubUpdate to 0.
Partial Module Changement_1_18
	Private dictioRoutine As Dictionary(Of String, mEvroren.Routine)

	Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
		dictioRoutine = dictRout
		ExecuterChangements()
	End Sub

	''' <summary>
	''' Replaces the value of an existing key rather than failing on a duplicate.
	''' </summary>
	Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
		If dictioRoutine.ContainsKey(KeyItem) Then
			dictioRoutine(KeyItem) = ValueItem
		Else
			dictioRoutine.Add(KeyItem, ValueItem)
		End If
	End Sub

	Private Sub ExecuterChangements()
		' With SubUpdate 30, steps 01 and 10 are skipped.
		Dim lastUpdate As Integer = CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0))

		If lastUpdate <= 1 Then
			Changement_1_18_01()
		End If

		If lastUpdate <= 10 Then
			Changement_1_18_10()
		End If

		If lastUpdate <= 30 Then
			Changement_1_18_30()
		End If

		If lastUpdate <= 40 Then
			Changement_1_18_40()
		End If

		If lastUpdate <= 50 Then
			Changement_1_18_50()
		End If

		If lastUpdate <= 70 Then
			Changement_1_18_70()
		End If

		mEvroren.G_DBConnection.Update("Licences", _
			New Dictionary(Of String, String) From {{"FinishedUpdateFor", "1.18"}, _
										   {"SubUpdate", "0"}}, "", False)
	End Sub

	Private Sub Changement_1_18_01()
		ChangementMaxime_1_18_01()
		ChangementIxmelix_1_18_01()

		' Storing 2 makes a rerun skip this step, as 2 exceeds its threshold of 1.
		mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 2;")
	End Sub

End Module
