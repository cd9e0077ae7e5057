' Renames merge-template placeholders for existing FileFusionList entries, one change per block
' inside UpdateChampFusions. Every block follows the same path: a UNION query finds the FR and EN
' halves of matching rows. For each row, the stored file content in the month table
' FilesChunk<yyyy_MM> is rewritten first, and then that row's ChampFR or ChampEN token list is
' updated. The blocks share VQuery, VTable, VQueryFile and VQueryFusion, and each one reassigns
' them before use, so the run order is the block order. Guards in most selects stop a second run
' from repeating a change.
Partial Public Module Changement_1_14

    ''' <summary>
    ''' Takes no input and returns nothing; all work is SQL sent through G_DBConnection. Each block
    ''' issues one select, then one statement per target per selected row: two per row in most
    ''' blocks, one per row in the Polid block.
    ''' </summary>
    Sub UpdateChampFusions()
        ' Holds the selection query of the current block; it is overwritten at the start of every
        ' block.
        Dim VQuery As String
        '20200211 - 1.16.012 - #6412 - Pour les fusions automatique et en masse, le champs @AP#@ change en @APx@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi','FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@AP#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampFR,'@APx@') = 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN'" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi','FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@AP#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampEN,'@APx@') = 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Picks FusionHabi and FusionAuto rows whose list holds '@AP#@' but not yet '@APx@', with
        ' a positive file key. In a UNION the column names come from the first SELECT, so for an
        ' EN row the column read as FkFileFR holds FkFileEN, and ChampType holds 'EN'. Once the
        ' list gains '@APx@', the row drops out, so a rerun skips it.
        Dim VTable As cEvrorenDataTable = G_DBConnection.GetDataTable(VQuery, False)

        ' File template: {0} is the month suffix of the FilesChunk table and {1} the file id. A
        ' second pass would find nothing, since '@APx@' does not contain '@AP@'.
        Dim VQueryFile As String
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(FileData,'@AP@','@APx@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Each row is one language half of an entry, so an entry whose FR and EN lists both match
        ' is processed twice, once per file key.
        For Each VRow As DataRow In VTable.Rows
            ' UpdateDate chooses the table: yyyy_MM gives a four-digit year, an underscore and a
            ' two-digit month, so month 3 gives a suffix ending in _03. CDate throws on a null
            ' UpdateDate, which ends the routine with earlier statements already executed.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@AP#@','@AP#@'',''@APx@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' The list is made of quoted tokens separated by commas, and the replacement text
            ' closes one token and opens another. For example, 'A','@AP#@' becomes
            ' 'A','@AP#@','@APx@'. Because this runs after the file update, a failure here leaves
            ' the row selectable on a rerun.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6446 -Modif @Polid@ to @NoIARD@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi','FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@Polid#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN'" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi','FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@Polid#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Picks rows of either type whose list still has '@Polid#@'. This block changes only the
        ' list, not any file content. After the rename the token no longer matches, so the same
        ' rows are not picked again.
        VTable = G_DBConnection.GetDataTable(VQuery, False)

        '- update de la fusion
        Dim VQueryFusion As String
        ' '@Polid#@' becomes '@Polid@' in the column named by ChampType, for example ChampEN for
        ' an EN row.
        VQueryFusion = "UPDATE FileFusionList" & vbCrLf _
                     & "SET Champ{0} = REPLACE(Champ{0}, '@Polid#@','@Polid@')" & vbCrLf _
                     & "WHERE PKFusionFile = {1};"
        ' One list update per row; a row with a zero file key is already excluded by the select.
        For Each VRow As DataRow In VTable.Rows
            ' ChampType supplies the column suffix and PKFusionFile limits the update to that
            ' single entry.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFusion, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '- 20200212 - 1.16.011 - #6224 - @NoIARD@ & @NoIARDX@ & @NoIARDXX@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@NoIARD#@') = 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN'" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@NoIARD#@') = 0;"
        ' Picks FusionHabi rows whose list lacks '@NoIARD#@'; neither half tests the file key.
        ' Appending the token below removes the row from this selection, so a rerun does not
        ' append it twice.
        VTable = G_DBConnection.GetDataTable(VQuery, False)

        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(REPLACE(FileData,'@Polid1@','@NoIARD1@'),'@Polid2@','@NoIARD2@'),'@Polid3@','@NoIARD3@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' For each Habi row, the file content is renamed first and the token is then appended to
        ' the list.
        For Each VRow As DataRow In VTable.Rows
            ' Three nested REPLACE calls, innermost first, rename '@Polid1@', '@Polid2@' and
            ' '@Polid3@' to the matching '@NoIARD' number. The patterns differ, so no pass can
            ' undo another.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = CONCAT(Champ{0},',''@NoIARD#@''')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' CONCAT appends a comma and the quoted token, so 'A','B' becomes 'A','B','@NoIARD#@'.
            ' An empty list becomes ,'@NoIARD#@' with a leading comma.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '- 20200113 - #6148 - nouveau @NoEmp@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@NoEmp#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampFR,'@NoHabiEmp@') = 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN'" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@NoEmp#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampEN,'@NoHabiEmp@') = 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Picks FusionHabi rows with '@NoEmp#@' in the list and no '@NoHabiEmp@'. The second test
        ' drops a row once its list has been extended.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFusion = "UPDATE FilesChunk{0}" & vbCrLf _
                     & "SET FileData = REPLACE(FileData,'@NoEmp@','@NoHabiEmp@')" & vbCrLf _
                     & "WHERE FileID = {1};"
        ' VQueryFusion now holds a file template, replacing the Polid list update it held earlier.
        For Each VRow As DataRow In VTable.Rows
            ' Renames every '@NoEmp@' in the stored content to '@NoHabiEmp@'; content that has
            ' already been renamed has no '@NoEmp@' left to match.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFusion, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@NoEmp#@','@NoEmp#@'',''@NoHabiEmp@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' Same insertion as the '@AP#@' block: 'A','@NoEmp#@' becomes
            ' 'A','@NoEmp#@','@NoHabiEmp@', and the old token stays in the list.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200113 - #6154 - @Naissance@ to @CondNaissance@ & @CondNaissance2@ & @CondNaissance3@ & @CondNaissance4@ 
        '20200211 - 1.16.012 - #6398 - Anomalie sur @CondNaissance@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" _
             & vbCrLf & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@Naissance#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampFR,'@NaissCond#@') = 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@Naissance#@') > 0" & vbCrLf _
             & "  AND INSTR(ChampEN,'@NaissCond#@') = 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' The EN half checks ChampEN for '@NaissCond#@'. Whether an EN row is selected
        ' therefore depends on the English list.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FileData,'@Naissance@','@CondNaissance@'),'@Naissance1@','@CondNaissance@'),'@Naissance2@','@CondNaissance2@'),'@Naissance3@','@CondNaissance3@'),'@Naissance4@','@CondNaissance4@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' A row leaves this selection once '@Naissance#@' is renamed, because '@CondNaissance#@'
        ' has no '@' directly before 'Naissance'.
        For Each VRow As DataRow In VTable.Rows
            ' Five nested REPLACE calls run innermost first. '@Naissance@' and '@Naissance1@' both
            ' become '@CondNaissance@', while 2 to 4 keep their digit. Later passes cannot match
            ' earlier output, since each result has 'Cond' between '@' and 'Naissance'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))

            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@Naissance#@','@CondNaissance#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' Renames the list token in place, so the list keeps the same number of entries.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200211 - 1.16.012 - #6397 - Changer @Profession@ par @CondProfession@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" &
             vbCrLf & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@Profession#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@Profession#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Selects FusionAuto rows whose FR or EN list holds '@Profession#@', with a positive file
        ' key.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FileData,'@Profession@','@CondProfession@'),'@Profession1@','@CondProfession@'),'@Profession2@','@CondProfession2@'),'@Profession3@','@CondProfession3@'),'@Profession4@','@CondProfession4@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Same two-step order as the Naissance block: content first, then the list.
        For Each VRow As DataRow In VTable.Rows
            ' As in the Naissance block, '@Profession@' and '@Profession1@' both map to
            ' '@CondProfession@', and the numbered forms 2 to 4 keep their digit.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@Profession#@','@CondProfession#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' After this rename the row no longer holds '@Profession#@', so a rerun does not
            ' select it.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6445 -Modif @SDateEff@ to @SAutoDateEff@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
               & "FROM FileFusionList" & vbCrLf _
               & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
               & "  AND INSTR(ChampFR,'@SDateEff#@') > 0" & vbCrLf _
               & "  AND FKFileFR > 0" & vbCrLf _
               & "UNION" & vbCrLf _
               & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
               & "FROM FileFusionList" & vbCrLf _
               & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
               & "  AND INSTR(ChampEN,'@SDateEff#@') > 0" & vbCrLf _
               & "  AND FKFileEN > 0;"
        ' Handles FusionAuto only; the next block applies the Habi name to FusionHabi rows. An
        ' entry has one FusionType, so only one of the two blocks can rename it.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(REPLACE(REPLACE(FileData,'@SDateEff1@','@SAutoDateEff1@'),'@SDateEff2@','@SAutoDateEff2@'),'@SDateEff3@','@SAutoDateEff3@'),'@SDateEff4@','@SAutoDateEff4@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' One file rewrite and one list update per selected half.
        For Each VRow As DataRow In VTable.Rows
            ' Only the numbered forms 1 to 4 are renamed in the content; a bare '@SDateEff@' is
            ' left as it is.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@SDateEff#@','@SAutoDateEff#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' '@SAutoDateEff#@' does not contain '@SDateEff#@', so the row drops out of this
            ' select after the update.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6445 -Modif @SDateEff@ to @SHabiDateEff@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
               & "FROM FileFusionList" & vbCrLf _
               & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
               & "  AND INSTR(ChampFR,'@SDateEff#@') > 0" & vbCrLf _
               & "  AND FKFileFR > 0" & vbCrLf _
               & "UNION" & vbCrLf _
               & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
               & "FROM FileFusionList" & vbCrLf _
               & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
               & "  AND INSTR(ChampEN,'@SDateEff#@') > 0" & vbCrLf _
               & "  AND FKFileEN > 0;"
        ' Same selection as the Auto block, limited to FusionHabi.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(REPLACE(REPLACE(FileData,'@SDateEff1@','@SHabiDateEff1@'),'@SDateEff2@','@SHabiDateEff2@'),'@SDateEff3@','@SHabiDateEff3@'),'@SDateEff4@','@SHabiDateEff4@')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Runs after the Auto block, but the two never see the same rows because of the FusionType
        ' filter.
        For Each VRow As DataRow In VTable.Rows
            ' Renames the numbered forms 1 to 4 to the '@SHabiDateEff' names; a bare '@SDateEff@'
            ' is not touched.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@SDateEff#@','@SHabiDateEff#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' The list token becomes '@SHabiDateEff#@', which ends this row's selection.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6448 - Changer @MAJ@ par @AutoMAJ@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@MAJ#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@MAJ#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Selects FusionAuto rows whose FR or EN list holds '@MAJ#@', with a positive file key.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(FileData,'@MAJ','@AutoMAJ')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Content first, then the list, so a failed list update leaves the row selectable again.
        For Each VRow As DataRow In VTable.Rows
            ' The pattern has no closing '@', so every token beginning with '@MAJ' is renamed; for
            ' example '@MAJ2@' becomes '@AutoMAJ2@'. A repeat pass changes nothing, since
            ' '@AutoMAJ' has no '@MAJ'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@MAJ#@','@AutoMAJ#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' Renames '@MAJ#@' in the list to '@AutoMAJ#@', which no longer matches the select.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6448 - Changer @MAJ@ par @HabiMAJ@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@MAJ#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@MAJ#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Habi counterpart of the previous block, filtered on FusionHabi.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(FileData,'@MAJ','@HabiMAJ')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Processes each FusionHabi half with the same two statements.
        For Each VRow As DataRow In VTable.Rows
            ' Same prefix match: '@MAJ3@' becomes '@HabiMAJ3@', and any other token that starts
            ' with '@MAJ' is also renamed.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@MAJ#@','@HabiMAJ#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' Gives the list the '@HabiMAJ#@' token, which no longer matches '@MAJ#@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6449 - Changer @RAB@ par @AutoRAB@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
     & "  AND INSTR(ChampFR,'@RAB#@') > 0" & vbCrLf _
     & "  AND FKFileFR > 0" & vbCrLf _
     & "UNION" & vbCrLf _
     & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
     & "  AND INSTR(ChampEN,'@RAB#@') > 0" & vbCrLf _
     & "  AND FKFileEN > 0;"
        ' Selects FusionAuto rows whose list holds '@RAB#@', with a positive file key.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(FileData,'@RAB','@AutoRAB')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' File rewrite, then list update, for each half.
        For Each VRow As DataRow In VTable.Rows
            ' Prefix match with no closing '@': '@RAB1@' becomes '@AutoRAB1@', and every token
            ' starting with '@RAB' is renamed.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@RAB#@','@AutoRAB#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' After this update '@AutoRAB#@' has no '@RAB#@', so the row leaves the selection.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200225 - 1.16.015 - #6449 - Changer @RAB@ par @HabiRAB@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@RAB#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@RAB#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Habi counterpart, filtered on FusionHabi; the Auto block above never touches these rows.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(FileData,'@RAB','@HabiRAB')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Two statements per FusionHabi half, in the same order as the other blocks.
        For Each VRow As DataRow In VTable.Rows
            ' '@RAB2@' becomes '@HabiRAB2@'; a repeat pass finds no '@RAB' to replace.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@RAB#@','@HabiRAB#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' The list token becomes '@HabiRAB#@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '1.16.016 - #6591 - Harmonisation convention @RMPour@ 
        '20200211 - 1.16.012 - #6554 - Renommer le @RMPour@ des XRPA AUTO par @RMPourAuto@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@RMPour#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@RMPour#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Selects FusionAuto rows whose list holds '@RMPour#@'. A row already renamed has
        ' '@RMPourAuto#@' and does not match.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(FileData,'@RMPourAuto','@RMPour'),'@RMPour','@RMPourAuto')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Content first, then the list.
        For Each VRow As DataRow In VTable.Rows
            ' The inner REPLACE first turns any '@RMPourAuto' back into '@RMPour', so the outer
            ' one cannot produce '@RMPourAutoAuto'. For example, '@RMPourAuto@ @RMPour@' becomes
            ' '@RMPour@ @RMPour@' and then '@RMPourAuto@ @RMPourAuto@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@RMPour#@','@RMPourAuto#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' Renames the list token to '@RMPourAuto#@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200211 - 1.16.012 - #6554 - Renommer le @RMPour@ des HABI par @RMPourHabi@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
     & "  AND INSTR(ChampFR,'@RMPour#@') > 0" & vbCrLf _
     & "  AND FKFileFR > 0" & vbCrLf _
     & "UNION" & vbCrLf _
     & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
     & "  AND INSTR(ChampEN,'@RMPour#@') > 0" & vbCrLf _
     & "  AND FKFileEN > 0;"
        ' Same selection as the Auto block, for FusionHabi rows.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(FileData,'@RMPourHabi','@RMPour'),'@RMPour','@RMPourHabi')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Two statements per FusionHabi half.
        For Each VRow As DataRow In VTable.Rows
            ' Normalizes any '@RMPourHabi' to '@RMPour' before renaming, so content with both
            ' forms ends up with only '@RMPourHabi'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                            & "SET Champ{0} = REPLACE(Champ{0}, '@RMPour#@','@RMPourHabi#@')" & vbCrLf _
                                            & "WHERE PKFusionFile = {1};"
            ' The list token becomes '@RMPourHabi#@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200302 - 1.17.000 - #6552 - Changer @RMType@ des AUTO par @RMTypeAuto@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampFR,'@RMType#@') > 0" & vbCrLf _
             & "  AND FKFileFR > 0" & vbCrLf _
             & "UNION" & vbCrLf _
             & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
             & "FROM FileFusionList" & vbCrLf _
             & "WHERE FusionType IN ('FusionAuto')" & vbCrLf _
             & "  AND INSTR(ChampEN,'@RMType#@') > 0" & vbCrLf _
             & "  AND FKFileEN > 0;"
        ' Selects FusionAuto rows whose list holds '@RMType#@', with a positive file key.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(FileData,'@RMTypeAuto','@RMType'),'@RMType','@RMTypeAuto')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Content first, then the list.
        For Each VRow As DataRow In VTable.Rows
            ' The two-step REPLACE first maps '@RMTypeAuto' back to '@RMType' and then renames all
            ' of them. '@RMType2@' becomes '@RMTypeAuto2@', and an existing '@RMTypeAuto2@' stays
            ' '@RMTypeAuto2@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@RMType#@','@RMTypeAuto#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' After the list rename the row no longer contains '@RMType#@'.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next

        '20200227 - 1.16.017 - #6561 - Changer @RMType@ par @RMTypeHabi@
        VQuery = "SELECT PKFusionFile, FkFileFR, DescFR, UpdateDate, 'FR' AS ChampType, ChampFR" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
     & "  AND INSTR(ChampFR,'@RMType#@') > 0" & vbCrLf _
     & "  AND FKFileFR > 0" & vbCrLf _
     & "UNION" & vbCrLf _
     & "SELECT PKFusionFile, FkFileEN, DescEN, UpdateDate, 'EN', ChampEN" & vbCrLf _
     & "FROM FileFusionList" & vbCrLf _
     & "WHERE FusionType IN ('FusionHabi')" & vbCrLf _
     & "  AND INSTR(ChampEN,'@RMType#@') > 0" & vbCrLf _
     & "  AND FKFileEN > 0;"
        ' FusionHabi counterpart of the '@RMType#@' block.
        VTable = G_DBConnection.GetDataTable(VQuery, False)
        '- update du ficher
        VQueryFile = "UPDATE FilesChunk{0}" & vbCrLf _
                   & "SET FileData = REPLACE(REPLACE(FileData,'@RMTypeHabi','@RMType'),'@RMType','@RMTypeHabi')" & vbCrLf _
                   & "WHERE FileID = {1};"
        ' Two statements per FusionHabi half, file content before list.
        For Each VRow As DataRow In VTable.Rows
            ' Same normalize-then-rename steps, using '@RMTypeHabi', so repeated runs leave the
            ' content unchanged.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryFile, CDate(VRow("UpdateDate")).ToString("yyyy_MM"), VRow("FkFileFR")))
            '- update de la fusion 
            Dim VQueryField As String = "UPDATE FileFusionList" & vbCrLf _
                                      & "SET Champ{0} = REPLACE(Champ{0}, '@RMType#@','@RMTypeHabi#@')" & vbCrLf _
                                      & "WHERE PKFusionFile = {1};"
            ' The list token becomes '@RMTypeHabi#@', which ends the row's selection.
            G_DBConnection.ExecuteNonQueryDistant(String.Format(VQueryField, VRow("ChampType"), VRow("PKFusionFile")))
        Next
    End Sub

End Module
