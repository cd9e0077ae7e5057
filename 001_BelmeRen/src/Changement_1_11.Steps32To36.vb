' Upgrades the database schema and its report definitions in two batches. Changement_1_11_32 runs
' three subs in order. The first builds two stored procedures as Routine objects and registers
' them by name with AddToDictio. The second inserts a report row that reads from one of those
' procedures, moves a column from FicheClient to Clients, and rewrites filters on existing
' reports. The third rewrites another report's columns and adds a city. Changement_1_11_36 adds
' indexes, points one report at a new column, then runs a further stored-procedure step. Every
' database call goes through the shared G_DBConnection. Most inserts and column moves are guarded
' by a count query, so running them again does nothing.
Partial Public Module Changement_1_11
    Private Sub Changement_1_11_32()
        ' The procedures are registered first, before the report rows that read from them are
        ' inserted or updated.
        ChangemenStoredProc_1_11_32()
        Changementmaxime_1_11_32()
        ChangementDavid_1_11_32()
    End Sub

    Private Sub ChangemenStoredProc_1_11_32()
        Dim Rt As Routine = Nothing

        Rt = New Routine
        Rt.ChangeTab = False

        Rt.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are spliced into dynamic SQL as text. When pChamps, pGroup or pOrder
        ' trims to an empty string, its default is used. pWhere has no default and is inserted
        ' exactly as given, so the caller must either pass an empty string or include the WHERE
        ' keyword itself.
        Rt.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each operation has three fee slots (Hon1 to Hon3). The UNION ALL turns every non-zero slot
        ' of a billed code (GroupFacture = 1) into its own row. For example, Hon1Montant 50,
        ' Hon2Montant 0 and Hon3Montant 20 give two rows. UNION ALL keeps identical rows, so two
        ' slots of one operation with the same type and amount still give two rows.
        Rt.RoutineDefinition =
            "BEGIN 
  DECLARE pRequete TEXT; 
  DECLARE pChampsDefault TEXT; 
  DECLARE pGroupDefault TEXT;
  DECLARE pOrderDefault TEXT;

  SET pChampsDefault =""PKFicheClient, 
						PoliceNum, 
						P.NoPolice, 
						PkOperation, 
						PKClient, 
						P.FKFicheClient, 
						CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName, 
						OperationSplited.DatePeriode, 
						OperationSplited.DateEff, 
						OperationSplited.DateOp, 
						OperationSplited.Montant, 
						OperationSplited.DescFR, 
						OperationSplited.DescEN, 
						Type"";
  
  SET pRequete = ""FROM (
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon1Montant AS Montant, Hon1Type AS Type, Honoraire, H.DescFR, H.DescEN 
	FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon1Type 
	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon1Montant <> 0
    UNION ALL
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon2Montant AS Montant, Hon2Type AS Type, Honoraire, H.DescFR, H.DescEN 
	FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon2Type 
	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon2Montant <> 0
    UNION ALL
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon3Montant AS Montant, Hon3Type AS Type, Honoraire, H.DescFR, H.DescEN 
	FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon3Type 
	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon3Montant <> 0) AS OperationSplited
  JOIN Polices AS P 
	ON P.PoliceNum = OperationSplited.FkPolice 
	AND P.FKFicheClient = OperationSplited.FKClient
  LEFT JOIN Clients 
	ON Clients.PKClient = P.FKClient
  JOIN FicheClient 
	ON FicheClient.PKFicheClient = P.FKFicheClient"";
  
  IF(TRIM(pChamps) = """") THEN SET pChamps = pChampsDefault; END IF;
  
  SET pGroupDefault = """";
  IF(TRIM(pGroup) = """") THEN SET pGroup = pGroupDefault; END IF;
  
  SET pOrderDefault = ""ORDER BY PkOperation"";
  IF(TRIM(pOrder) = """") THEN SET pOrder = pOrderDefault; END IF;
  
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
  
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' The HonParPol report inserted in Changementmaxime_1_11_32 names this procedure in its
        ' Tables column. That report supplies its own SUM columns, GROUP BY and HAVING through
        ' pChamps and pGroup, so the default field list here applies only when no fields are
        ' passed.
        AddToDictio("SP_V_SommaireHonoraire", Rt)

        Rt = New Routine
        Rt.ChangeTab = False

        ' This procedure matches SP_V_SommaireHonoraire except for one condition: each of the
        ' three fee-slot branches filters on LstCodeSousCodes.GroupEncaisser = 1 instead of
        ' GroupFacture = 1. Any change to the splitting logic must be made in both definitions.
        Rt.RoutineType = e_RoutineType.StoredProc
        Rt.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        Rt.RoutineDefinition =
            "BEGIN 
  DECLARE pRequete TEXT; 
  DECLARE pChampsDefault TEXT; 
  DECLARE pGroupDefault TEXT;
  DECLARE pOrderDefault TEXT;

  SET pChampsDefault =""PKFicheClient, 
						PoliceNum, 
						P.NoPolice, 
						PkOperation, 
						PKClient, 
						P.FKFicheClient, 
						CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName, 
						OperationSplited.DatePeriode, 
						OperationSplited.DateEff, 
						OperationSplited.DateOp, 
						OperationSplited.Montant, 
						OperationSplited.DescFR, 
						OperationSplited.DescEN, 
						Type"";
  
  SET pRequete = ""   FROM (
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon1Montant AS Montant, Hon1Type AS TYPE, Honoraire, H.DescFR, H.DescEN FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PKTypeHon = Hon1Type 
	WHERE LstCodeSousCodes.GroupEncaisser = 1 AND Hon1Montant <> 0
    UNION ALL
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon2Montant AS Montant, Hon2Type AS TYPE, Honoraire, H.DescFR, H.DescEN FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PKTypeHon = Hon2Type 
	WHERE LstCodeSousCodes.GroupEncaisser = 1 AND Hon2Montant <> 0
    UNION ALL
    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, 
	DateEff, DateOp, Hon3Montant AS Montant, Hon3Type AS TYPE, Honoraire, H.DescFR, H.DescEN FROM Operation 
	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode 
	JOIN HonoraireTypes AS H ON H.PKTypeHon = Hon3Type 
	WHERE LstCodeSousCodes.GroupEncaisser = 1 AND Hon3Montant <> 0) AS OperationSplited
  JOIN Polices AS P ON P.PoliceNum = OperationSplited.FkPolice AND P.FKFicheClient = OperationSplited.FKClient
  LEFT JOIN Clients ON Clients.PKClient = P.FKClient
  JOIN FicheClient ON FicheClient.PKFicheClient = P.FKFicheClient"";
  
  IF(TRIM(pChamps) = """") THEN SET pChamps = pChampsDefault; END IF;
  
  SET pGroupDefault = """";
  IF(TRIM(pGroup) = """") THEN SET pGroup = pGroupDefault; END IF;
  
  SET pOrderDefault = ""ORDER BY PkOperation"";
  IF(TRIM(pOrder) = """") THEN SET pOrder = pOrderDefault; END IF;
  
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
  
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' Both procedures accept the same parameters and return the same default columns, so
        ' callers can switch between billed and collected fees by changing only the procedure
        ' name.
        AddToDictio("SP_V_SommaireHonoraireEncaisse", Rt)
    End Sub

    Private Sub Changementmaxime_1_11_32()
        ' The count check makes the insert run only once. On a rerun the HonParPol row already
        ' exists and is left as it is, even if its stored definition has since been edited.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'HonParPol';") = 0 Then
            ' The report groups the split fee rows by PKFicheClient, PoliceNum and Type and sums
            ' Montant. HAVING Montant <> 0 then drops any group whose fees cancel out, for example
            ' +30 and -30 on the same policy and type. The footer query builds one total line for
            ' each row of HonoraireTypes.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','HonParPol','Honoraires par police',' ','Honoraires par police',NULL,'FKFicheClient,PoliceNum,NoPolice,ClientName,NumOperation,Montant,DescFR,DescEN','Montant,\'Total\' AS DescFR,\'Total\' AS DescEN','PKFicheClient,\r\nPoliceNum,\r\nNoPolice,\r\nPkOperation,\r\nPKClient,\r\nP.FKFicheClient,\r\nCONCAT(Clients.Prenom, \' \', Clients.Nom) AS ClientName,\r\nOperationSplited.NumOperation,\r\nOperationSplited.DatePeriode,\r\nOperationSplited.DateEff,\r\nOperationSplited.DateOp,\r\nSUM(OperationSplited.Montant) AS Montant,\r\nDescFR,\r\nDescEN,\r\nType','SP_V_SommaireHonoraire',NULL,'GROUP BY PKFicheClient, PoliceNum, `Type`',NULL,'HAVING Montant <> 0','\'\' AS PKFicheClient, \r\n\'\' AS PoliceNum, \r\n\'\' AS NoPolice, \r\n\'\' AS PkOperation,\r\n\'\' AS PKClient, \r\n\'\' AS FKFicheClient, \r\n\'\' AS NumOperation, \r\n\'\' AS  ClientName, \r\n\'\' AS DatePeriode, \r\n\'\' AS DateEff, \r\n\'\' AS DateOp, \r\nSUM(OperationSplited.Montant) AS Montant, \r\n\'Total\' AS DescFR, \r\n\'Total\' AS DescEN, \r\n\'\' AS Type','Groupe\r\nTexte|Execute\r\n SELECT CAST(CONCAT(\'Total \',DescFR,\':\') AS CHAR) AS C0, \'SUM(Montant)\' AS C2, CONCAT(PKTypeHon,\'= Type\')  AS C3 FROM HonoraireTypes;','Groupe\r\nTexte|Execute\r\n SELECT CAST(CONCAT(\'Total \',DescEN,\':\') AS CHAR) AS C0, \'SUM(Montant)\' AS C2, CONCAT(PKTypeHon,\'= Type\')  AS C3 FROM HonoraireTypes;','Date,DateEff,DateOp,DatePer,Producteur,Sous-Agent,User,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'FKSuccursales','OperationSplited.FKModule','OperationSplited.DateEff','OperationSplited.DateEcheance','OperationSplited.DateOp','OperationSplited.DatePeriode','P.FKEmployer','OperationSplited.PKUser',NULL,'P.FKCie','OperationSplited.FKGenre',NULL,NULL,NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-10-26 10:53:02');")
        End If

        ' A single ALTER adds both SiteWeb and FKClientCommunicationList to Clients. It must run
        ' before the copy below, because that UPDATE writes into
        ' Clients.FKClientCommunicationList.
        G_DBConnection.AddColumnToTable("Clients", "SiteWeb", "ALTER TABLE `Clients` ADD COLUMN `SiteWeb` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Courriel`, ADD COLUMN `FKClientCommunicationList` INT(11) NULL AFTER `SiteWeb`;", True, "DATABASE()")

        ' The move runs only while FicheClient still has the column in the current database. Since
        ' the same call drops the column after copying, a second run finds nothing and skips.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `information_schema`.`COLUMNS` AS T WHERE T.`TABLE_NAME` = 'FicheClient' AND T.`TABLE_SCHEMA` = DATABASE() AND T.`COLUMN_NAME` = 'FKClientCommunicationList';") > 0 Then
            ' The value is copied only to the client whose FKRelIndividu is 1 on each client file;
            ' other clients on that file keep NULL. Files with a NULL value are skipped. The
            ' UPDATE comes before the DROP in the same string, so the data is read before the
            ' column is removed.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE FicheClient AS FC JOIN Clients AS C ON C.`FKFicheClient` = FC.`PKFicheClient` AND C.`FKRelIndividu` = 1 SET C.FKClientCommunicationList = FC.`FKClientCommunicationList` WHERE FC.FKClientCommunicationList IS NOT NULL;ALTER TABLE `FicheClient` DROP COLUMN `FKClientCommunicationList`;")
        End If

        ' Existing rows keep their stored values. Only rows inserted later without a value get the
        ' default of 1.
        G_DBConnection.AlterColumnToTable("LstRelationIndividu", "Active", "TINYINT(1)", "ALTER TABLE `LstRelationIndividu` CHANGE `Active` `Active` TINYINT(1) DEFAULT 1 NULL;", False)


        ' All three conciliation reports exclude operations with code DIV and keep only billed
        ' codes. Their HAVING clauses then drop rows whose Payable total is zero.
        UpdateRapportTable.UpdateTable("conciliation", "LCSC.`GroupFacture` = 1 and O.Code <> 'DIV'", UpdateRapportCol.Where)
        UpdateRapportTable.UpdateTable("conciliation", "HAVING Payable <> 0", UpdateRapportCol.Having)

        ' This report covers unpaid entries (commission code other than P) whose period falls no
        ' later than one month after the moment the query runs. For example, run on the 10th of a
        ' month, it includes periods up to the 10th of the next month.
        UpdateRapportTable.UpdateTable("conciliationAPaye", "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code <> 'P' AND O.DatePeriode <= ADDDATE(NOW(), INTERVAL 1 MONTH)", UpdateRapportCol.Where)
        UpdateRapportTable.UpdateTable("conciliationAPaye", "HAVING Payable <> 0", UpdateRapportCol.Having)

        ' This report is the paid counterpart of conciliationAPaye. It filters on code P and has
        ' no date limit.
        UpdateRapportTable.UpdateTable("conciliationPaye", "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code = 'P'", UpdateRapportCol.Where)
        UpdateRapportTable.UpdateTable("conciliationPaye", "HAVING Payable <> 0", UpdateRapportCol.Having)

        ' All three fee reports read from the split-fee procedures, so OperationSplited.TypePol is
        ' available to each of them. HonParPol is the row inserted above, so this update runs
        ' after that insert.
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "OperationSplited.TypePol", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_encaisse", "OperationSplited.TypePol", UpdateRapportCol.ChampChoixAgenceDirect)
        UpdateRapportTable.UpdateTable("HonParPol", "OperationSplited.TypePol", UpdateRapportCol.ChampChoixAgenceDirect)
    End Sub

    Private Sub ChangementDavid_1_11_32()

        ' OI_Interest falls back to O.FDMontant when no interest value is stored. OI_Total adds
        ' OI.Montant and treats a missing amount as 0. For example, with Interest NULL, FDMontant
        ' 12 and Montant NULL, both OI_Interest and OI_Total are 12; with Interest 5 and Montant
        ' 100, OI_Total is 105.
        UpdateRapportTable.UpdateTable("Interet", "O.FKClient,
 TRIM(CONCAT(Cli.Prenom,' ', Cli.Nom)) AS Cli_NomComplet,
 TRIM(CONCAT(Cli.Nom, ', ', Cli.Prenom)) AS Cli_NomCompletInvert,
 Ci.NomCourtFR AS Ci_NomCourtFR,
 Ci.NomCourtEN AS Ci_NomCourtEN,
 O.NoIARD,
 O.FkPolice,
 O.NumOperation,
 Cl.DescCourtFR AS Cl_DescCourtFR,
 Cl.DescCourtEN AS Cl_DescCourtEN,
 OI.Montant AS OI_Montant,
 OI.TauxInterest AS OI_TauxInterest,
 IF(OI.Interest IS NULL, O.FDMontant, OI.Interest) AS OI_Interest,
IF(OI.Interest IS NULL, O.FDMontant, OI.Interest) + IF(OI.Montant IS NULL, 0, OI.Montant) AS OI_Total,
 O.Renverse,
 O.RenversementNumOper", UpdateRapportCol.SelectColumns)

        ' LIKE without wildcards matches the whole value, so this check acts as an equality test.
        ' The city is inserted only when no row already has that French description.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstVille WHERE DescFR LIKE 'Laval';", 1) = 0 Then
            ' Utilisation and ForeColor start at 0 for the new city.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LstVille` (`DescFR`, `DescEN`, `SansAccentFR`, `SansAccentEN`, `Utilisation`, `ForeColor`)VALUES('Laval', 'Laval', 'Laval', 'Laval', 0, 0 );")
        End If
    End Sub

    Private Sub Changement_1_11_36()
        ' Indexes and the report change run before the stored-procedure step of this batch.
        ChangementMaxime_1_11_36()

        ChangementStoredProc_1_11_36()
    End Sub

    Private Sub ChangementMaxime_1_11_36()
        ' Each call adds a single-column index on a column these tables are looked up or joined
        ' by.
        G_DBConnection.AddIndexToTable("Employers", "CodeUtil", "CodeUtil")
        G_DBConnection.AddIndexToTable("FicheClient", "FKClient", "FKClient")
        G_DBConnection.AddIndexToTable("Polices", "FKClient", "FKClient")
        G_DBConnection.AddIndexToTable("Polices", "FKStatusPolice", "FKStatusPolice")
        G_DBConnection.AddIndexToTable("DroitProducteurs", "FKSuccursale", "FKSuccursale")

        ' The Tache report's branch field becomes FC.FKSucc, so its branch filter reads the client
        ' file's branch column.
        UpdateRapportTable.UpdateTable("Tache", "FC.FKSucc", UpdateRapportCol.ChampSuccName)
    End Sub

End Module
