Partial Module Changement_1_13
    ''' <summary>
    ''' Creates the client web-document and phone-change tables, registers five stored procedures
    ''' through AddToDictio, inserts two report definitions when absent, and rewrites column text of
    ''' the Police and SommaireComptab reports.
    ''' </summary>
    Private Sub ChangementZenmelia_1_13_9()

        'Premier point
        G_DBConnection.CreateTableWhitSql("WebDocumentClient", "CREATE TABLE `WebDocumentClient`(  " & vbNewLine &
                              "  `PKWebDocumentClient` INT(11) NOT NULL AUTO_INCREMENT," + vbNewLine +
                              "  `FKFicheClient` INT(11)," + vbNewLine +
                              "  `FKPolice` INT(11)," + vbNewLine +
                              "  `FileID` INT(11)," + vbNewLine +
                              "  `FileDate` DATE," + vbNewLine +
                              "  `FileName` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL," + vbNewLine +
                              "  `TypeDocument` ENUM('CarteRose') CHARSET utf8 COLLATE utf8_unicode_ci," + vbNewLine +
                              "  `Actif` TINYINT(1) DEFAULT 1," + vbNewLine +
                              "  `ExpirationDate` DATE," + vbNewLine +
                              "  PRIMARY KEY (`PKWebDocumentClient`)" + vbNewLine +
                              ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' R1 is reused for every routine below. Each block sets ChangeTab, RoutineType,
        ' RoutineVariables and RoutineDefinition after R1 = Nothing, so a new block should set all
        ' four as well.
        Dim R1 As Routine
        ' R1 gets members assigned without New, as a value type allows. For the same reason each
        ' later R1 = Nothing resets ChangeTab, RoutineType, RoutineVariables and RoutineDefinition
        ' to their default values rather than leaving a null reference. All five routine blocks in
        ' this method set ChangeTab to False.
        R1.ChangeTab = False
        ' All five blocks register stored procedures. Each RoutineDefinition is only a BEGIN ...
        ' END body with no header, so within this method the procedure's name appears only in the
        ' AddToDictio argument and its parameter list only in RoutineVariables.
        R1.RoutineType = e_RoutineType.StoredProc
        ' The parenthesised text is the procedure's parameter list, so callers pass two integers
        ' with PKEmpl first. For example, CALL SP_WebInfoPolice(7, 42) runs CALL
        ' SP_V_InfoPoliceClient(42) and returns that procedure's rows unchanged.
        R1.RoutineVariables = "(PKEmpl INT, FKFicheClient INT)"
        ' This procedure only forwards FKFicheClient, so its result set is exactly that of
        ' SP_V_InfoPoliceClient. MySQL resolves the CALL when it runs, so registering this
        ' procedure first does not depend on the other already existing.
        R1.RoutineDefinition = "BEGIN" + vbNewLine +
                               vbTab & "CALL SP_V_InfoPoliceClient(FKFicheClient);" + vbNewLine +
                               "END"
        ' The key given here is the name callers use. The body refers to SP_V_InfoPoliceClient by
        ' name and passes it exactly one integer, so that procedure's name and one-parameter
        ' signature must stay in step with this wrapper. A mismatch shows up as an error only when
        ' the wrapper executes.
        AddToDictio("SP_WebInfoPolice", R1)

        ' R1 is rebuilt here for SP_V_InfoPoliceClient, which flattens one client's active
        ' policies into a tree of rows. Profondeur is 1 for each policy, 2 for its vehicles,
        ' habitation sites and drivers, and 3 for its web documents. Child rows put the policy
        ' number in the PoliceNum column, so a reader can hang them under the depth-1 row with the
        ' same PoliceNum. In the NoPolice column they carry a vehicle number, site number or
        ' driver suffix; document rows leave it empty.
        R1 = Nothing
        ' The fixed ORDER BY sorts by client, then PoliceNum, then Profondeur, so each policy row
        ' comes before its items and documents. Within depth 2, NoPolice keeps drivers next to
        ' their vehicle. Vehicle 1 with a principal, an occasional and an excluded driver gives
        ' NoPolice values 1, 1.1, 1.2 and 1.3, which sort together ahead of vehicle 2. DescCourtFR
        ' then breaks ties, for example between two occasional drivers of one vehicle, which both
        ' get the suffix .2 and so sort by name.
        R1.ChangeTab = False
        ' Each vehicle, site and driver branch joins a Sec subquery holding MAX(DLSequence) per
        ' client and policy, so only rows recorded under a policy's latest sequence appear. If a
        ' policy has vehicle rows under sequences 1, 2 and 3, only the sequence-3 vehicles are
        ' listed. The driver branches also match AutoConducteurs on that same DLSequence, so
        ' drivers always come from the same sequence as their vehicle.
        R1.RoutineType = e_RoutineType.StoredProc
        ' FKFicheClient is pasted into every branch as text by CONCAT, so 42 becomes AND
        ' P.FKFicheClient = 42 in each SELECT. A NULL argument makes each CONCAT, and therefore
        ' @pRequete, NULL, and PREPARE then raises an error instead of returning no rows. UNION
        ' removes identical rows, so two occasional drivers with the same name on one vehicle
        ' appear once. The GROUP BY on PKWebDocumentClient gives one row per web document even
        ' when several FilesSansPapier rows match it.
        R1.RoutineVariables = "(FKFicheClient INT)"
        ' All seven SELECTs are joined by UNION, so every branch must return the same ten columns
        ' in the same order. The result takes its column names from InfoPolice, the first branch.
        R1.RoutineDefinition = "BEGIN" + vbNewLine +
                               " DECLARE pRequete TEXT;" + vbNewLine +
                               " DECLARE OrderBy TEXT;" + vbNewLine +
                               " DECLARE InfoPolice TEXT;" + vbNewLine +
                               " DECLARE InfoVehicule TEXT;" + vbNewLine +
                               " DECLARE InfoCondPrinc TEXT;" + vbNewLine +
                               " DECLARE InfoCondOcc TEXT;" + vbNewLine +
                               " DECLARE InfoCondExclut TEXT;" + vbNewLine +
                               " DECLARE InfoHabitation TEXT;" + vbNewLine +
                               " DECLARE InfoDocument TEXT;  " + vbNewLine +
                               "  " + vbNewLine +
                               " SET OrderBy = ""ORDER BY FKFicheClient, PoliceNum, Profondeur, NoPolice, DescCourtFR"";" + vbNewLine +
                               " " + vbNewLine +
                               " SET InfoPolice = CONCAT(""SELECT 1 AS Profondeur, " + vbNewLine +
                               vbTab & vbTab & vbTab & "P.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & "P.PoliceNum, " + vbNewLine +
                               vbTab & vbTab & vbTab & "P.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & "C.DescCourtFR, " + vbNewLine +
                               vbTab & vbTab & vbTab & "C.DescCourtEN, " + vbNewLine +
                               vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & "FROM Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & "JOIN Classes AS C" + vbNewLine +
                               vbTab & vbTab & vbTab & "  ON C.PKClasse = P.FKClasse" + vbNewLine +
                               vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & "AND P.FKFicheClient = "", FKFicheClient);" + vbNewLine +
                               vbNewLine +
                               " SET InfoHabitation = CONCAT(""SELECT '2', " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "HE.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "HE.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "HE.NoEmplacement, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM HabiEmplacements AS HE" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "      FROM HabiEmplacements" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "      GROUP BY FKFicheClient, NoPolice) AS Sec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON Sec.DLSequence = HE.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.FKFicheClient = HE.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.NoPolice = HE.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = HE.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = HE.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AND P.FKFicheClient = "", FKFicheClient);" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbNewLine +
                               " SET InfoVehicule = CONCAT(""SELECT 2, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "VehNo, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules AS AV" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "GROUP BY FKFicheClient, NoPolice) AS Sec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON Sec.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.FKFicheClient = "",FKFicheClient);" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  " + vbNewLine +
                               " SET InfoDocument = CONCAT(""SELECT 3, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "W.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "W.FKPolice,'', " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "W.TypeDocument," + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "W.TypeDocument, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FSP.FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FSP.FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FSP.FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'application/pdf' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM WebDocumentClient AS W" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN FilesSansPapier AS FSP" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON W.FKFicheClient = FSP.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND W.FKPolice = FSP.FKPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND W.FileID = FSP.FileID" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND W.FileDate = FSP.FilesDate" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = W.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = W.FKPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AND P.FKFicheClient = "",FKFicheClient,"" GROUP BY W.PKWebDocumentClient"");" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbNewLine +
                               " SET InfoCondPrinc = CONCAT(""SELECT 2, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(AV.VehNo,'.1'), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT('Conducteur principal: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT('Principal driver: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules AS AV" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN AutoConducteurs AS AC" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON AC.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoCond = AV.NoCondPrinc" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "GROUP BY FKFicheClient, NoPolice) AS Sec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON Sec.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.FKFicheClient = "", FKFicheClient);" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbNewLine +
                               " SET InfoCondOcc = CONCAT(""SELECT 2, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(AV.VehNo,'.2'), CONCAT('Conducteur occasionnel: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT('Ocasional driver: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules AS AV" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN AutoConducteurs AS AC" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON AC.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoCond IN (IFNULL(AV.NoCondOcc1,0),IFNULL(AV.NoCondOcc2,0),IFNULL(AV.NoCondOcc3,0))" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "GROUP BY FKFicheClient, NoPolice) AS Sec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON Sec.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.FKFicheClient = "",FKFicheClient);" + vbNewLine +
                               " " + vbNewLine +
                               " SET InfoCondExclut = CONCAT(""SELECT 2, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.FKFicheClient, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "AV.NoPolice, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT(AV.VehNo,'.3'), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT('Conducteur exclut: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "CONCAT('Excluded driver: ',AC.CondNom), " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileID, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileName, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FilesDate, " + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "'' AS FileType" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules AS AV" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN AutoConducteurs AS AC" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON AC.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND AC.NoCond = AV.NoCondSec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "FROM AutoVehicules" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & vbTab & "GROUP BY FKFicheClient, NoPolice) AS Sec" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON Sec.DLSequence = AV.DLSequence" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND Sec.NoPolice = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "JOIN Polices AS P" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  ON P.FKFicheClient = AV.FKFicheClient" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.PoliceNum = AV.NoPolice" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "WHERE P.FKStatusPolice IN (3,4)" + vbNewLine +
                               vbTab & vbTab & vbTab & vbTab & "  AND P.FKFicheClient = "",FKFicheClient);" + vbNewLine +
                               " " + vbNewLine +
                               " SET @pRequete = CONCAT(InfoPolice, "" UNION "",InfoVehicule, "" UNION "",InfoCondPrinc, "" UNION "",InfoCondOcc, "" UNION "",InfoCondExclut, "" UNION "",InfoHabitation, "" UNION "",InfoDocument, ' ', OrderBy);" & vbNewLine &
                               " PREPARE stmt FROM @pRequete;" & vbNewLine &
                               " EXECUTE stmt;" & vbNewLine &
                                "END"

        ' SP_WebInfoPolice calls this name, so renaming it breaks that procedure.
        AddToDictio("SP_V_InfoPoliceClient", R1)


        'Eliminer les assureurs à nombre de police à zero
        R1 = Nothing
        ' This block builds SELECT Annee, NomLongFR, COUNT(*) AS NbPolice FROM (...) AS Tb and
        ' then appends pGroup and pOrder, so the outer column list is fixed. pGroup supplies the
        ' split. The NbPoliceActif report stores GROUP BY Tb.FKRegroupementDeCies,
        ' Tb.FKSuccursale, Tb.Annee, which gives one count per company group, branch and year.
        ' Grouping text must use Tb, because the aliases O, P and CD are not visible outside the
        ' derived table.
        R1.ChangeTab = False
        ' With the filter stored in the NbPoliceActif report, an operation counts only if its Code
        ' is R, N, A, DUP or DEP and its effective year is below the policy's expiry year. For a
        ' policy expiring 2017-05-01, an R effective 2016-05-01 counts under Annee 2016, while an
        ' N effective 2017-01-10 is dropped because 2017 is not less than 2017. pWhere, pGroup and
        ' pOrder are joined by CONCAT, so each must be an empty string rather than NULL, or the
        ' whole statement becomes NULL and PREPARE fails.
        R1.RoutineType = e_RoutineType.StoredProc
        ' pWhere lands inside the derived table Tb, right after the CieDetails join. Any filter
        ' text passed must therefore bring its own WHERE keyword, and it may use the aliases O, P
        ' and CD.
        R1.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' DISTINCT keeps one row per client, policy, effective year, expiry year and company, so
        ' COUNT(*) counts policies rather than operations. A renewal and an endorsement on one
        ' policy in the same year count once.
        R1.RoutineDefinition = "BEGIN" + vbNewLine +
                                             "    DECLARE pRequete TEXT;" + vbNewLine +
                                             "    " + vbNewLine +
                                             "    SET pRequete = CONCAT(""Annee, NomLongFR, COUNT(*) AS NbPolice" & vbNewLine &
                                             vbTab & vbTab & vbTab & "FROM (SELECT DISTINCT O.FKClient, O.FkPolice, YEAR(O.DateEff) AS Annee, YEAR(P.DateEcheance) AS Echeance, CD.FKRegroupementDeCies, CD.NomLongFR, CD.FKSuccursale" & vbNewLine &
                                             vbTab & vbTab & vbTab & "FROM Operation AS O" & vbNewLine &
                                             vbTab & vbTab & vbTab & "JOIN Polices AS P" & vbNewLine &
                                             vbTab & vbTab & vbTab & "  ON P.FKFicheClient = O.FKClient" & vbNewLine &
                                             vbTab & vbTab & vbTab & "  AND P.PoliceNum = O.FkPolice" & vbNewLine &
                                             vbTab & vbTab & vbTab & "JOIN CieDetails AS CD" & vbNewLine &
                                             vbTab & vbTab & vbTab & "  ON CD.PKCieDetail = O.FKCie"",pWhere,"") AS Tb"");" & vbNewLine &
                                             vbTab & vbTab & vbTab & "  " & vbNewLine &
                                             "    SET @pRequete = CONCAT(""Select "",pRequete, "" "", pGroup, "" "", pOrder);" & vbNewLine &
                                             "    PREPARE stmt FROM @pRequete;" & vbNewLine &
                                             "    EXECUTE stmt;" & vbTab & vbNewLine &
                                             "END"

        ' Report NbPoliceActif finds this procedure through the name in its Tables column, so the
        ' two names must stay equal.
        AddToDictio("SP_V_NbContractActif", R1)

        ' The Ident lookup keeps a rerun of this step from inserting the report a second time.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'NbPoliceActif'") = 0 Then
            ' Tables names the stored procedure the report runs. Order carries LIMIT
            ' 18446744073709551615, the largest unsigned BIGINT, which MySQL treats as no row
            ' limit.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine &
                                                 "values('0','NbPoliceActif','Police actif par assureur par année','Police actif par assureur par année','Police actif par assureur par année','Police actif par assureur par année',NULL,NULL,'','SP_V_NbContractActif','O.Code IN (\'R\',\'N\',\'A\',\'DUP\',\'DEP\')\r\nAND YEAR(O.DateEff) < YEAR(P.DateEcheance)','GROUP BY Tb.FKRegroupementDeCies, Tb.FKSuccursale, Tb.Annee',NULL,'LIMIT 18446744073709551615',NULL,NULL,NULL,NULL,'Producteur,Assureur',NULL,'Evroren',NULL,'P.FKSuccursales','P.FKModule',NULL,NULL,NULL,NULL,'P.FKEmployer','O.PKUser',NULL,'P.FKStatusPolice','P.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-11-18 11:38:18');")
        End If


        ' Both branches use inner joins to LstCodeSousCodes and Employers, so an operation whose
        ' FKCodeSousCode or PkProducteur has no matching row is left out of the list entirely. The
        ' second branch joins Operation a second time as O1 to find the earlier N row, and O1
        ' exists only in that branch. pWhere and pGroup are pasted into both branches, so they may
        ' refer to O, LCSC and E but not to O1.
        R1 = Nothing
        ' The one-year window is measured with DATE_ADD on the N date. For an N effective
        ' 2016-03-15, an X effective 2017-03-14 is listed because 2017-03-15 is later, and an X on
        ' 2017-03-15 is not. For an N on 2016-02-29, DATE_ADD gives 2017-02-28, so an X on
        ' 2017-02-28 already falls outside. An X within a year of two different N rows is produced
        ' twice by the join, and UNION reduces the pair to one row.
        R1.ChangeTab = False
        ' With an empty or blank pChamps, tested through TRIM, each branch uses its own default
        ' list. The last two columns mark the row kind: Nouvelle 1 and Annulation 0 for new
        ' business, 0 and 1 for cancellations, with names taken from the first branch. A non-empty
        ' pChamps replaces both lists with the same text, so a custom list cannot give the
        ' branches different marker values. pOrder is appended once, after the second branch, so
        ' its ORDER BY and LIMIT apply to the combined result.
        R1.RoutineType = e_RoutineType.StoredProc
        ' Both branches paste pWhere right after their own WHERE clause, so pWhere must be empty
        ' or start with AND. It filters O, which is the operation being listed in each branch: the
        ' N row in one, the X row in the other.
        R1.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Branch one lists new-business operations (Code N, SousCode not C) with Nouvelle 1 and
        ' Annulation 0. Branch two lists X operations on a policy that had such an N operation
        ' effective strictly before the X and less than one year before it. An X on the same day
        ' as the N, or exactly one year after it, is left out.
        R1.RoutineDefinition = "BEGIN" + vbNewLine +
                                       vbTab & "DECLARE pRequete TEXT;" + vbNewLine +
                                       vbTab & "DECLARE pChampDefault1 TEXT;" + vbNewLine +
                                       vbTab & "DECLARE pChampDefault2 TEXT;" + vbNewLine +
                                       vbTab & "DECLARE pFrom1 TEXT;" + vbNewLine +
                                       vbTab & "DECLARE pFrom2 TEXT;" + vbNewLine +
                                       vbTab & "" + vbNewLine +
                                       vbTab & "SET pChampDefault1 = """ & "O.FKClient, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.FkPolice, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.DateEff, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.DatePeriode, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.MontantBrut, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.MontantTaxe, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.Honoraire, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.FDMontant, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "O.TypePol, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "LCSC.DescMoyenFR, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "LCSC.DescMoyenEN, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomProducteur, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "1 AS Nouvelle, " + vbNewLine +
                                                    vbTab & vbTab & vbTab & vbTab & "0 AS Annulation" & """;" & vbNewLine &
                                      vbTab & "SET pFrom1 = """ & "FROM Operation AS O" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "JOIN LstCodeSousCodes AS LCSC" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "  ON LCSC.PKCodeSousCode = O.FKCodeSousCode" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "JOIN Employers AS E" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "  ON E.PKEmployer = O.PkProducteur" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "WHERE O.Code = 'N'" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "AND O.SousCode <> 'C'" + vbNewLine +
                                                   vbTab & vbTab & vbTab & "" & """;" & vbNewLine &
                                       vbTab & vbNewLine &
                                    vbTab & "SET pChampDefault2 = """ & "O.FKClient, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.FkPolice, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.DateEff, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.DatePeriode, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.MontantBrut, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.MontantTaxe, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.Honoraire, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.FDMontant, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "O.TypePol, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "LCSC.DescMoyenFR, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "LCSC.DescMoyenEN, " + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))),"+vbNewLine &
                                                                vbTab & vbTab & vbTab & vbTab & "0," + vbNewLine +
                                                                vbTab & vbTab & vbTab & vbTab & "1" & """;" & vbNewLine &
                                    vbTab & "SET pFrom2 = """ & "FROM Operation AS O" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "JOIN Operation AS O1" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  ON O1.FKClient = O.FKClient" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  AND O1.FkPolice = O.FkPolice" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  AND O1.Code = 'N'" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  AND O1.SousCode <> 'C'" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  AND O1.DateEff < O.DateEff" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  AND DATE_ADD(O1.DateEff, INTERVAL 1 YEAR) > O.DateEff" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "JOIN LstCodeSousCodes AS LCSC" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  ON LCSC.PKCodeSousCode = O.FKCodeSousCode" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "JOIN Employers AS E" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "  ON E.PKEmployer = O.PkProducteur" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "WHERE O.Code = 'X'" + vbNewLine +
                                                                 vbTab & vbTab & vbTab & "" & """;" & vbNewLine &
                                    vbNewLine &
                                    vbTab & "IF TRIM(pChamps) = """" THEN " & vbNewLine &
                                       vbTab & "    SET @pRequete = CONCAT(""SELECT "",pChampDefault1,"" "",pFrom1,"" "",pWhere,"" "",pGroup,"" UNION SELECT "",pChampDefault2,"" "",pFrom2,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                                       vbTab & "ELSE " & vbNewLine &
                                       vbTab & "    SET @pRequete = CONCAT(""SELECT "",pChamps,"" "",pFrom1,"" "",pWhere,"" "",pGroup,"" UNION SELECT "",pChamps,"" "",pFrom2,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                                       vbTab & "END IF;" & vbNewLine &
                                    "          " & vbNewLine &
                               "PREPARE stmt FROM @pRequete;" + vbNewLine +
                               "EXECUTE stmt;  " + vbNewLine +
                               vbTab & "" + vbNewLine +
                               "END"

        ' Report NouvelEtAnnulDeNouv reaches this procedure through its Tables column, so the name
        ' here and the one inserted below must match.
        AddToDictio("SP_V_NouvelleEtAnnulNouvelle", R1)

        ' The Ident test lets a rerun skip this insert. In the row, SelectColumns, Where and
        ' GroupBy are NULL, and the two column lists hold the twelve default columns other than
        ' the Nouvelle and Annulation markers. Every Champ column given a value, including
        ' ChampChoixAgenceDirect, uses alias O, which is the alias both branches give to the
        ' listed operation. DateDefault holds the name ChampDatePerName, whose value in this row
        ' is O.DatePeriode.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'NouvelEtAnnulDeNouv';", 0) = 0 Then
            ' ChampsVisibleDefault and ChampsTotalDispo name columns of the procedure's default
            ' field list, so renaming a column there means updating both lists.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbNewLine &
                                                 "values('0','NouvelEtAnnulDeNouv','Liste de nouvelle et annulation de nouvelle police','Liste de nouvelle et annulation de nouvelle police','Liste de nouvelle et annulation de nouvelle police','Liste de nouvelle et annulation de nouvelle police','FKClient,FkPolice,DateEff,DatePeriode,MontantBrut,MontantTaxe,Honoraire,FDMontant,TypePol,DescMoyenFR,DescMoyenEN,NomProducteur','FKClient,FkPolice,DateEff,DatePeriode,MontantBrut,MontantTaxe,Honoraire,FDMontant,TypePol,DescMoyenFR,DescMoyenEN,NomProducteur',NULL,'SP_V_NouvelleEtAnnulNouvelle',NULL,NULL,NULL,'ORDER BY TypePol,FKClient, FkPolice\r\nLIMIT 18446744073709551615',NULL,NULL,NULL,NULL,'Date,DatePer,Producteur,Assureur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','NoWhere','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-11-28 11:54:21');")
        End If


        ' This replaces the SelectColumns text of the Police report. The FooterSum set just after
        ' keeps one alias per column here, blank for text and SUM for PrimeAnnuel, Prime and
        ' Solde, so a column added here must be added there too.
        UpdateRapportTable.UpdateTable("Police", "P.FKFicheClient," + vbNewLine +
                                                 "TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom," + vbNewLine +
                                                 "TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert," + vbNewLine +
                                                "CI.NomCourtFR  AS CI_NomCourtFR," + vbNewLine +
                                                "CI.NomCourtEN  AS CI_NomCourtEN," + vbNewLine +
                                                "M.CodeFR  AS M_CodeFR," + vbNewLine +
                                                "M.CodeEN  AS M_CodeEN," + vbNewLine +
                                                "P.PoliceNum," + vbNewLine +
                                                "P.NoPolice," + vbNewLine +
                                                "P.DateEffective," + vbNewLine +
                                                "CL.DescCourtFR  AS CL_DescCourtFR," + vbNewLine +
                                                "CL.DescCourtEN  AS CL_DescCourtEN," + vbNewLine +
                                                "P.PrimeAnnuel," + vbNewLine +
                                                "P.PrimeTotal AS Prime," + vbNewLine +
                                                "Solde AS Solde," + vbNewLine +
                                                "CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel," + vbNewLine +
                                                "E.CodeUtil," + vbNewLine +
                                                "CONCAT(E.Prenom,' ',E.Nom) AS E_Nom",
                                         UpdateRapportCol.SelectColumns)


        'Remplacement de la sommation des primes et des commissions
        UpdateRapportTable.UpdateTable("Police", " '' AS FKFicheClient,
 '' AS Cli_Nom,
 '' AS Cli_NomInvert,
 ''  AS CI_NomCourtFR,
 ''  AS CI_NomCourtEN,
 ''  AS M_CodeFR,
 ''  AS M_CodeEN,
 '' AS NoPolice,
 '' AS PoliceNum,
 '' AS DateEffective,
 '' AS CL_DescCourtFR,
 ''  AS CL_DescCourtEN,
 SUM(P.PrimeAnnuel) AS PrimeAnnuel,
 SUM(P.PrimeTotal) AS Prime,
 SUM(P.Solde) AS Solde,
 '' AS Tel,
 '' AS CodeUtil,
 '' AS E_Nom", UpdateRapportCol.FooterSum)



        ' SP_V_RapportMoisAnnee works in two prepared steps. First a CREATE TEMPORARY TABLE sums
        ' the filtered operations into one row per calendar year of DatePeriode. Then a SELECT
        ' joins each year's row N to the previous year's row B. AnneePour is Annee + 1, so N.Annee
        ' = B.AnneePour pairs 2016 with the row whose Annee is 2015. The DROP TABLE IF EXISTS
        ' steps clear tables left by an earlier call, since temporary tables last for the whole
        ' connection.
        R1 = Nothing
        ' The contract counters add 1 for each operation with Code N or R and subtract 1 when its
        ' SousCode is Y; the AnnulContract counters do the same for Code X. For one March with two
        ' N, one R with SousCode Y and one X, MarsContract is 1 + 1 - 1 = 1 and MarsAnnulContract
        ' is 1. A month without operations sums to 0, because each IF yields 0 for rows outside
        ' it. Only years with at least one operation left after pWhere get a row.
        R1.ChangeTab = False
        ' Each Pour column is ROUND(N/B*100, 2) - 100. A TotalPrime of 1100 after 1000 gives
        ' 110.00 - 100 = 10.00, and 900 after 1000 gives -10.00. The first year, and any year
        ' after a year with no operations, finds no B row through the LEFT JOIN, so the division
        ' is NULL and IFNULL shows 0. A previous total of 0 also divides to NULL in MySQL and
        ' shows 0, so a 0 alone does not mean the total was unchanged.
        R1.RoutineType = e_RoutineType.StoredProc
        ' pWhere is pasted right after the LEFT JOIN to FicheClient. It must be empty or begin
        ' with WHERE, and it may use the aliases O, LCSC and FC.
        R1.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' MySQL cannot open the same TEMPORARY table twice in one query, so the year-over-year
        ' self join reads the copy tempMoisAnnee2 instead of tempMoisAnnee itself.
        R1.RoutineDefinition = "BEGIN" + vbNewLine +
                               vbNewLine &
                               "DECLARE pRequete TEXT;" + vbNewLine +
                               "DECLARE pChampsDefault TEXT;" + vbNewLine +
                               "DROP TABLE IF EXISTS tempMoisAnnee;" + vbNewLine +
                               "SET @pTempTable = CONCAT(""CREATE TEMPORARY TABLE tempMoisAnnee" + vbNewLine +
                                              vbTab & vbTab & vbTab & "SELECT" + vbNewLine +
                                              vbTab & vbTab & vbTab & "YEAR(O.DatePeriode) AS Annee,YEAR(O.DatePeriode)+1 AS AnneePour," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(O.MontantBrut) AS TotalPrime, " + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(O.MontantComiComp) AS TotalCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AnneeContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AnneeAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantBrut,0)) AS JanvierPrime, " + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantComiComp,0)) AS JanvierCommisison," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JanvierContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JanvierAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantBrut,0)) AS FevrierPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantComiComp,0)) AS FevrierCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS FevrierContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS FevrierAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantBrut,0)) AS MarsPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantComiComp,0)) AS MarsCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MarsContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MarsAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantBrut,0)) AS AvrilPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantComiComp,0)) AS AvrilCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AvrilContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AvrilAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantBrut,0)) AS MaiPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantComiComp,0)) AS MaiCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MaiContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MaiAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantBrut,0)) AS JuinPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantComiComp,0)) AS JuinCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuinContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuinAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantBrut,0)) AS JuilletPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantComiComp,0)) AS JuilletCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuilletContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuilletAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantBrut,0)) AS AoutPrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantComiComp,0)) AS AoutCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AoutContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AoutAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantBrut,0)) AS SeptembrePrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantComiComp,0)) AS SeptembreCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantBrut,0)) AS OctobrePrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantComiComp,0)) AS OctobreCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS OctobreContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS OctobreAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantBrut,0)) AS NovembrePrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantComiComp,0)) AS NovembreCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS NovembreContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS NovembreAnnulContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantBrut,0)) AS DecembrePrime," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantComiComp,0)) AS DecembreCommission," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS DecembreContract," + vbNewLine +
                                              vbTab & vbTab & vbTab & "SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS DecembreAnnulContract" + vbNewLine +
                                              vbTab & vbTab & vbTab & "FROM" + vbNewLine +
                                              vbTab & vbTab & vbTab & "Operation AS O " + vbNewLine +
                                              vbTab & vbTab & vbTab & "LEFT JOIN LstCodeSousCodes AS LCSC " + vbNewLine +
                                              vbTab & vbTab & vbTab & "  ON LCSC.PKCodeSousCode = O.FKCodeSousCode " + vbNewLine +
                                              vbTab & vbTab & vbTab & "LEFT JOIN FicheClient AS FC " + vbNewLine +
                                              vbTab & vbTab & vbTab & "  ON FC.PKFicheClient = O.FKClient" + vbNewLine +
                                              vbTab & vbTab & vbTab & """, pWhere ,"" " + vbNewLine +
                                              vbTab & vbTab & vbTab & "GROUP BY YEAR(O.DatePeriode);"");" + vbNewLine +
                               vbTab & "PREPARE stmt FROM @pTempTable;" + vbNewLine +
                               vbTab & "EXECUTE stmt;" & vbTab & vbTab & vbTab & vbTab + vbNewLine +
                               "DROP TABLE IF EXISTS tempMoisAnnee2;" & vbNewLine &
                                "CREATE TEMPORARY TABLE tempMoisAnnee2 AS SELECT * FROM tempMoisAnnee;" & vbNewLine &
                               "" + vbNewLine +
                               "SET pChampsDefault = """ & "N.Annee," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.TotalPrime, " + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.TotalCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AnneeContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AnneeAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.TotalPrime/B.TotalPrime*100,2)-100,0) AS PourTotalPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.TotalCommission/B.TotalCommission*100,2)-100,0) AS PourTotalCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JanvierPrime, " + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JanvierCommisison," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JanvierContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JanvierAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JanvierPrime/B.JanvierPrime*100,2)-100,0) AS PourJanvierPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JanvierCommisison/B.JanvierCommisison*100,2)-100,0) AS PourJanvierCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.FevrierPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.FevrierCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.FevrierContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.FevrierAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.FevrierPrime/B.FevrierPrime*100,2)-100,0) AS PourFevrierPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.FevrierCommission/B.FevrierCommission*100,2)-100,0) AS PourFevrierCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MarsPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MarsCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MarsContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MarsAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.MarsPrime/B.MarsPrime*100,2)-100,0) AS PourMarsPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.MarsCommission/B.MarsCommission*100,2)-100,0) AS PourMarsCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AvrilPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AvrilCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AvrilContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AvrilAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.AvrilPrime/B.AvrilPrime*100,2)-100,0) AS PourAvrilPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.AvrilCommission/B.AvrilCommission*100,2)-100,0) AS PourAvrilCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MaiPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MaiCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MaiContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.MaiAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.MaiPrime/B.MaiPrime*100,2)-100,0) AS PourMaiPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.MaiCommission/B.MaiCommission*100,2)-100,0) AS PourMaiCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuinPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuinCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuinContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuinAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JuinPrime/B.JuinPrime*100,2)-100,0) AS PourJuinPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JuinCommission/B.JuinCommission*100,2)-100,0) AS PourJuinCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuilletPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuilletCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuilletContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.JuilletAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JuilletPrime/B.JuilletPrime*100,2)-100,0) AS PourJuilletPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.JuilletCommission/B.JuilletCommission*100,2)-100,0) AS PourJuilletCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AoutPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AoutCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AoutContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.AoutAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.AoutPrime/B.AoutPrime*100,2)-100,0) AS PourAoutPrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.AoutCommission/B.AoutCommission*100,2)-100,0) AS PourAoutCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.SeptembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.SeptembreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.SeptembreContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.SeptembreAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.SeptembrePrime/B.SeptembrePrime*100,2)-100,0) AS PourSeptembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.SeptembreCommission/B.SeptembreCommission*100,2)-100,0) AS PourSeptembreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.OctobrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.OctobreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.OctobreContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.OctobreAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.OctobrePrime/B.OctobrePrime*100,2)-100,0) AS PourOctobrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.OctobreCommission/B.OctobreCommission*100,2)-100,0) AS PourOctobreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.NovembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.NovembreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.NovembreContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.NovembreAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.NovembrePrime/B.NovembrePrime*100,2)-100,0) AS PourNovembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.NovembreCommission/B.NovembreCommission*100,2)-100,0) AS PourNovembreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.DecembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.DecembreCommission," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.DecembreContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "N.DecembreAnnulContract," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.DecembrePrime/B.DecembrePrime*100,2)-100,0) AS PourDecembrePrime," + vbNewLine +
                                            vbTab & vbTab & vbTab & "IFNULL(ROUND(N.DecembreCommission/B.DecembreCommission*100,2)-100,0) AS PourDecembreCommission "";" + vbNewLine +
                               "" + vbNewLine +
                               vbTab & "SET pRequete = """ & "FROM tempMoisAnnee AS N" + vbNewLine +
                                            vbTab & vbTab & vbTab & "LEFT JOIN tempMoisAnnee2 AS B " + vbNewLine +
                                            vbTab & vbTab & vbTab & "  ON N.Annee=B.AnneePour " + vbNewLine +
                                            vbTab & vbTab & vbTab & "ORDER BY N.Annee""" + ";" + vbNewLine +
                               "" + vbNewLine +
                               vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);" + vbNewLine +
                               vbTab & "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete);" + vbNewLine +
                               vbTab & "END IF;" + vbNewLine +
                               "" + vbNewLine +
                               vbTab & "PREPARE stmt FROM @pRequete;" + vbNewLine +
                               "" + vbNewLine +
                               vbTab & "EXECUTE stmt;" & vbTab + vbNewLine +
                               "END"


        ' A custom pChamps replaces the whole default column list right after Select, so it must
        ' use the aliases N and B. The FROM, the join and ORDER BY N.Annee stay fixed in pRequete,
        ' so rows always come out oldest year first. The January commission column is named
        ' JanvierCommisison in both the temporary table and the default list, and the two must
        ' stay identical. pWhere is joined by CONCAT into the table-building text, so it must be a
        ' string, never NULL.
        AddToDictio("SP_V_RapportMoisAnnee", R1)


        ' DateModif takes the insert time when an insert omits it. Phone numbers hold at most 25
        ' characters and TelephoneType at most 20.
        G_DBConnection.CreateTableWhitSql("ChangementTelephoneB2B2C", "CREATE TABLE `ChangementTelephoneB2B2C` (" + vbNewLine +
                                          "  `PKChangementTelephoneB2B2C` int(11) NOT NULL AUTO_INCREMENT," + vbNewLine +
                                          "  `FKEmployer` int(11) DEFAULT NULL," + vbNewLine +
                                          "  `TelephoneType` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL," + vbNewLine +
                                          "  `NumTelOld` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL," + vbNewLine +
                                          "  `NumTelNew` varchar(25) COLLATE utf8_unicode_ci DEFAULT NULL," + vbNewLine +
                                          "  `DateModif` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," + vbNewLine +
                                          "  PRIMARY KEY (`PKChangementTelephoneB2B2C`)" + vbNewLine +
                                          ") ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' Total adds MontantBrut and MontantTaxe except when Code is DUP or D, or when TypePol is
        ' D with a Code outside E, M, J, T and ACP. It then adds Honoraire and FDMontant unless
        ' Code is PRE.
        UpdateRapportTable.UpdateTable("SommaireComptab", "'' AS Text," + vbNewLine +
                                                "SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','ACP')) OR `O`.`Code`='DUP' OR `O`.`Code`='D') ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(O.Honoraire, 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) AS Total",
                                       UpdateRapportCol.FooterSum)


    End Sub
End Module
