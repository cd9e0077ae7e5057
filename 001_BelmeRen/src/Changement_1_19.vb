' Applies the 1.19 changes in steps, choosing them from the SubUpdate value in the Licences table.
' Changement stores the caller's routine dictionary in a module field and then runs
' AppliquerChangements, which calls each step whose threshold SubUpdate has not passed.
Imports System.Collections.Generic
Partial Module Changement_1_19

#Region "GLOBAL DECLARATIONS"
    Dim dictioRoutine As Dictionary(Of String, mEvroren.Routine)
#End Region
#Region "CONSTRUCTOR"
    Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))

        dictioRoutine = dictRout
        AppliquerChangements()


    End Sub
#End Region
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)

        ' A duplicate key replaces the stored routine, where Add alone would throw.
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine.Item(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If

    End Sub
#Region "REGROUPEMENT AUTOMATIQUE DES METHODES PAR DEVELOPPEUR"

    Private Sub Changement_1_19_XX()

        ChangementIxmelix_1_19_XX()
        ChangementZenmelia_1_19_XX()

    End Sub
    Private Sub ChangementIxmelix_1_19_XX()
    End Sub

    Private Sub ChangementZenmelia_1_19_XX()
    End Sub

#End Region


    Private Sub AppliquerChangements()

        ' Read only once, so the later checks still use this value after step 01 updates the
        ' table.
        Dim c As Integer = CInt(mEvroren.G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0))

        ' The checks add up: c = 1 runs all three steps, c = 20 runs the last two, and c = 41 runs
        ' none.
        If c <= 1 Then

            Changement_1_19_01()

        End If
        If c <= 20 Then

            Changement_1_19_20()

        End If
        If c <= 40 Then

            Changement_1_19_40()

        End If

    End Sub
    Private Sub Changement_1_19_01()

        ChangementIxmelix_1_19_01()
        ChangementMaxime_1_19_01()
        ' Setting SubUpdate to 20 makes later runs skip this step.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 20;")
    End Sub


End Module
