' Runs a fixed sequence of numbered database schema steps. Changement keeps the caller's routine
' dictionary in a module field, then calls Changements_1_9, which runs each step in the listed
' order. The steps shown issue MySQL ALTER TABLE statements through
' G_DBConnection.AddColumnToTable. AddToDictio writes into the stored dictionary and needs
' Changement to have set it first.
Partial Public Module Changement_1_09
    ''' <summary>
    ''' Assigned only in Changement, so it is Nothing until Changement runs.
    ''' </summary>
    Dim dictioRoutine As Generic.Dictionary(Of String, Routine)
    Public Sub Changement(ByRef DicRout As Generic.Dictionary(Of String, Routine))
        ' Keeps a reference to the caller's dictionary, so entries written by AddToDictio appear
        ' in the caller's dictionary.
        dictioRoutine = DicRout
        Changements_1_9()
    End Sub
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        ' Overwrites an existing key and adds a new one. Adding key "A" twice leaves one entry
        ' holding the second routine, where a plain Add would throw on the duplicate.
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub

    ''' <summary>
    ''' Steps run one after another in ascending suffix order.
    ''' </summary>
    Private Sub Changements_1_9()
        Changements_1_9_0()
        Changements_1_9_1()
        Changements_1_9_5()
        Changements_1_9_7()
        Changements_1_9_8()
        Changements_1_9_9()
        Changements_1_9_14()
        Changements_1_9_16()
        Changements_1_9_17()
        Changements_1_9_18()
        Changements_1_9_19()
        Changements_1_9_20()
        Changements_1_9_21()
        Changements_1_9_22()
        Changements_1_9_23()
        Changements_1_9_24()
        Changements_1_9_25()
        Changements_1_9_28()
        Changements_1_9_31()
        Changements_1_9_32()
        Changements_1_9_37()
        Changements_1_9_41()
        Changements_1_9_42()
        Changements_1_9_43()
        Changements_1_9_44()
        Changements_1_9_45()
        Changements_1_9_46()
        Changements_1_9_48()
        Changements_1_9_50()
        Changements_1_9_51()
        Changements_1_9_52()
        Changements_1_9_55()
        Changements_1_9_58()
        Changements_1_9_59()
        Changement_1_9_60()
        Changements_1_9_64()
        Changements_1_9_66()
        Changements_1_9_70()
        Changements_1_9_72()
        Changements_1_9_74()
        Changements_1_9_76()
        Changements_1_9_81()
        Changements_1_9_87()
        Changements_1_9_92()
        Changements_1_9_94()
        Changements_1_9_102()
        Changements_1_9_109()
        Changements_1_9_112()
        Changements_1_9_113()
        Changements_1_9_124()
        Changements_1_9_125()
        Changements_1_9_131()
        Changements_1_9_135()
        Changements_1_9_141()
        Changements_1_9_144()
    End Sub

    Private Sub Changements_1_9_0()
        ChangementMaxime_1_9_0()
        ChangementStoredProc_1_9_0()
    End Sub
    Private Sub ChangementMaxime_1_9_0()
        ' One statement adds two columns: NoPolice after FKPolice and FKCie after FKFinance. Only
        ' NoPolice is passed as the column name. "DATABASE()" is MySQL's function for the current
        ' schema.
        G_DBConnection.AddColumnToTable("Cheques", "NoPolice", "ALTER TABLE `Cheques` ADD COLUMN `NoPolice` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKPolice`, ADD COLUMN `FKCie` INT(11) NULL AFTER `FKFinance`;", True, "DATABASE()")
    End Sub
    Private Sub ChangementStoredProc_1_9_0()
        'Aucun stored proc à ajouter

    End Sub
    Private Sub Changements_1_9_1()
        ChangementKevin_1_9_1()
        ChangementMaxime_1_9_1()
    End Sub
    Private Sub ChangementKevin_1_9_1()
    End Sub
    Private Sub ChangementMaxime_1_9_1()
        ' PolicyChanged is a nullable TINYINT(1) flag that defaults to 0, placed after NoPolice.
        G_DBConnection.AddColumnToTable("eDocs", "PolicyChanged", "ALTER TABLE `eDocs` ADD COLUMN `PolicyChanged` TINYINT(1) DEFAULT 0 NULL AFTER `NoPolice`;", True, "DATABASE()")
    End Sub
    Private Sub Changements_1_9_5()
        ChangementStoredProc_1_9_5()
    End Sub

End Module
