' Runs the 1.14 database upgrade steps in a fixed order, then marks the distant Licences rows as
' finished for 1.14. Changement stores the caller's routine dictionary in module state before any
' step runs, and AddToDictio writes into that shared dictionary.
Partial Public Module Changement_1_14

#Region "Déclarations"

    ''' <summary>
    ''' Set only by Changement, so AddToDictio needs Changement to have run first.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, mEvroren.Routine)

#End Region

    Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
        ' Keeps a reference to the caller's dictionary, so entries added here appear in the
        ' caller's dictionary.
        dictioRoutine = dictRout
        Mise_A_Jour()
    End Sub

#Region "Fonctions utiles pour le dictionnaire de routines d'update"
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
        ' Overwrites an existing key instead of letting Add throw on a duplicate.
        If dictioRoutine.ContainsKey(KeyItem) = True Then
            dictioRoutine.Item(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub
#End Region

#Region "Update"
    Private Sub Mise_A_Jour()

        Changement_1_14_1()
        Changement_1_14_10()
        Changement_1_14_11()
        Changement_1_14_17()
        Changement_1_14_20()
        Changement_1_14_26()
        Changement_1_14_30()
        Changement_1_14_35()
        Changement_1_14_45()
        Changement_1_14_50()

        ' Reached only if all ten steps return without an exception.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET FinishedUpdateFor = 1.14;")


    End Sub

#End Region

    Private Sub Changement_1_14_1()

        ChangementZenmelia_1_14_1()

    End Sub

    Private Sub ChangementZenmelia_1_14_1()
        ' Flag columns default to 0 except Actif, which defaults to 1. ModifiedDate refreshes on
        ' every row update.
        mEvroren.G_DBConnection.CreateTableWhitSql("TacheReminder",
                                                  "CREATE TABLE `TacheReminder`(  
  `PKTacheReminder` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKNoMemoOriginal` INT(11),
  `ReminderDate` DATETIME,
  `Reminded` TINYINT(1) DEFAULT 0,
  `Snoozed` TINYINT(1) DEFAULT 0,
  `Opened` TINYINT(1) DEFAULT 0,
  `Actif` TINYINT(1) DEFAULT 1,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  `ModifiedDate` TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL,
  PRIMARY KEY (`PKTacheReminder`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;",
                                                  "0", "DATABASE()")
    End Sub

    Private Sub Changement_1_14_10()
        ChangementMaxime_1_14_10()
        ChangementIxmelix_1_14_10()

    End Sub

End Module
