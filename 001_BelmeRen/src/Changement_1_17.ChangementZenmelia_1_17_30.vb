Partial Module Changement_1_17
  ''' <summary>
  ''' Defines several stored procedures and hands each to AddToDictio under its name, passes three
  ''' report definitions to UpdateRapportTable, and runs direct updates that add missing producer
  ''' rows and resync producer names and codes. SoldeZero, which SP_V_LatePayment fills and reads,
  ''' is created at the end. That order works because MySQL only looks up the tables in a routine
  ''' body when the routine runs.
  ''' </summary>
  Private Sub ChangementZenmelia_1_17_30()
    Dim vRoutine As mEvroren.Routine
    ' A New Routine is built before each definition, so setting properties for the next routine
    ' cannot change an object that was already passed to AddToDictio.
    vRoutine = New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
    ' vNom is written as is into DroitProducteurs.Nom. The producer code is looked up from
    ' Employers instead of being passed in.
    vRoutine.RoutineVariables = "(vFKCabinet INT,vFKEmployer INT,vNom VARCHAR(200))"
    ' The nine DELETEs run before any INSERT, so calling the procedure again for the same employee
    ' rebuilds their rows instead of duplicating them. In MySQL, INNER JOIN with no ON clause is a
    ' cross join. With 3 branch/module rows for the cabinet in V_P_ListcabinetSuccModule and 2
    ' CommissionTypes, Commissions gets 3 × 2 = 6 rows with Taux 0, and DroitAdministrateurs gets
    ' 3. Every distinct negative FKEmployer already in DroitProducteurs for the cabinet becomes an
    ' inactive parent of the new employee. DroitRapportModule gets one row per report. @vCode is
    ' NULL when the employee is missing.
    vRoutine.RoutineDefinition = "BEGIN

DELETE FROM `Commissions` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionsHistory` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionPayableProducteurs` WHERE FKProducteur = vFKEmployer;
DELETE FROM `DroitAdministrateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitUserRapport` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitUtilisateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteursRegroupement` WHERE `FkEnfant` = vFKEmployer;
DELETE FROM `DroitRapportModule` WHERE `FKEmployer` = vFKEmployer;

INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`, `TypeProd`, `FKTypeCommission`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,vFKEmployer,100,'Producteur', 1, CT.PKTypeCommission FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitAdministrateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);

SET @vCode = (SELECT `CodeUtil` FROM Employers WHERE PKEmployer = vFKEmployer);
INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`,`Nom`,`Code`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,1,vNom,@vCode  FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitUserRapport` (`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitUtilisateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitProducteursRegroupement` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitProducteursRegroupementHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitRapportModule` (`FKRapport`,`FKEmployer`) (SELECT `PKRapport`, vFKEmployer FROM Rapports);
END"
    ' The string passed here is the name the stored procedure is registered under. Callers refer
    ' to the routine by this name.
    AddToDictio("SP_NewUserInserted", vRoutine)

    vRoutine = New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
    ' The parameter list is empty: the procedure rebuilds the fee tables for every branch, not for
    ' one cabinet or branch.
    vRoutine.RoutineVariables = "()"
    ' Both TRUNCATEs discard all existing rows, including any edits made to them.
    ' FraisDiversDefaultValues is rebuilt last because it needs the PKFraisDivers values created
    ' by the inserts above. Each insert adds one row per branch whose ID is not 0, so 4 such
    ' branches give 5 × 4 = 20 fees. 'Insurer Fee' uses FKType 4 and DisplayOrder 1, and
    ' 'Interest' is the only fee with ShowInEditor 0. The JOIN then pairs every fee with every
    ' 'Facture' category: 20 fees and 3 categories give 60 default rows.
    vRoutine.RoutineDefinition = "BEGIN
	TRUNCATE `FraisDivers`;
	INSERT INTO `FraisDivers` (`DescEN`,`DescFR`,`FKCabinet`,`FKSuccursale`,`FKType`,`ShowInEditor`, `DisplayOrder`) (SELECT 'Interest', 'Intérêt', '1', S.ID, '1','0',2 FROM Succursales AS S WHERE S.ID <> 0);
	INSERT INTO `FraisDivers` (`DescEN`,`DescFR`,`FKCabinet`,`FKSuccursale`,`FKType`,`ShowInEditor`, `DisplayOrder`) (SELECT 'Bank Fees', 'Frais Bancaire', '1', S.ID, '1','1',3 FROM Succursales AS S WHERE S.ID <> 0);
	INSERT INTO `FraisDivers` (`DescEN`,`DescFR`,`FKCabinet`,`FKSuccursale`,`FKType`,`ShowInEditor`, `DisplayOrder`) (SELECT 'Budget Fees', 'Frais Budgétaire', '1', S.ID, '1','1',4 FROM Succursales AS S WHERE S.ID <> 0);
	INSERT INTO `FraisDivers` (`DescEN`,`DescFR`,`FKCabinet`,`FKSuccursale`,`FKType`,`ShowInEditor`, `DisplayOrder`) (SELECT 'Fees', 'Frais Divers', '1', S.ID, '1','1',5 FROM Succursales AS S WHERE S.ID <> 0);
	INSERT INTO `FraisDivers` (`DescEN`,`DescFR`,`FKCabinet`,`FKSuccursale`,`FKType`,`ShowInEditor`, `DisplayOrder`) (SELECT 'Insurer Fee', 'Frais Assureur', '1', S.ID, '4','1',1 FROM Succursales AS S WHERE S.ID <> 0);
	TRUNCATE `FraisDiversDefaultValues`;
	INSERT INTO `FraisDiversDefaultValues` (`FKSuccursale`,`FKFraisDivers`,`FKCodeCategorie`,`Code`) (SELECT FD.FKSuccursale,FD.PKFraisDivers,LCC.`PkCodeCategorie`, LCC.`FKCode` FROM `FraisDivers` AS FD JOIN `LstCodeCategorie` AS LCC ON LCC.`TypeCategorie` = 'Facture');
END"
    ' Like the other registrations, this only defines the procedure. The tables are emptied and
    ' refilled each time it is called.
    AddToDictio("PutDefaultFDVal", vRoutine)

'###############################################################################################################
'###############################################################################################################
    Dim vView As String
    ' Eight sources are merged into one activity list: tasks, client file openings, notes, scanned
    ' files, auto and home proposals, receipts, user log entries and operations. Every branch
    ' returns the same ten columns in the same order. Each branch ends with a condition on its own
    ' employee column followed by {0}, so the text put in place of {0} must complete a predicate
    ' such as "= 7". Tabs and line breaks in Texte become spaces, which keeps each row on one
    ' line. UNION also removes rows that are exact duplicates across branches.
    vView = "(/* Tache */
	SELECT 'Taches' AS Source, m.FKFicheClient, CAST(m.FKPolice AS SIGNED INTEGER) AS 'FKPolice', m.DatePour AS DateEff, m.DateHeureCreation AS DateOp, DATE_FORMAT(m.DateHeureCreation,'%T') AS TimeOp, CONCAT(ms.NomTypeFR, ' - ', st.NomSousTypeFR , IFNULL(CONCAT(' - ', m.FkConcernat),'')) AS Sujet, REPLACE(REPLACE(REPLACE(m.Contenu, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, ArchiveTache <= 0 AS Actif, e.PkEmployer AS EmployerID
	FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient 
	LEFT JOIN Clients AS c 
	  ON c.PKClient = f.FKClient 
	LEFT JOIN TachesType AS ms 
	  ON ms.PkType = m.FkType 
	LEFT JOIN TachesSousType AS st 
	  ON st.PkSousType = m.FkSousType 
	LEFT JOIN Employers AS e 
	  ON e.PkEmployer = m.FkEmployerDeQui 
	LEFT JOIN TachesAQui AS ma 
	  ON ma.FkTache = m.PkTache 
	LEFT JOIN TachesPriorite AS tp 
	  ON tp.PKPriorite = m.FKPriorite 
	LEFT JOIN Polices P 
	  ON P.FKFicheClient = m.FKFicheClient 
	  AND P.PoliceNum = m.FKPolice 
	LEFT JOIN Classes C 
	  ON C.PKClasse = P.FKClasse
	WHERE ((ArchiveTache >= 0 AND CodeType <> 'log') 
	  OR (CodeType = 'log' AND ArchiveTache >= 0)) 
	  AND e.PkEmployer {0}
	UNION  
	/* Ouverture fiche client */  
	SELECT 'OuvertureFC' AS Source, FkFicheClientID AS FKFicheClient, 0 AS FKPolice, `FicheClientOpenLog`.`Date` AS DateEff,`FicheClientOpenLog`.`Date` AS DateOp, DATE_FORMAT(`FicheClientOpenLog`.`Date`,'%T') AS TimeOp, 'Ouverture fiche client' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(Prenom, ' ', Nom, ' a ouvert la fiche client')), '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, -1 AS Actif, FKEmployerID AS EmployerID 
	FROM `FicheClientOpenLog` 
	LEFT JOIN Employers 
	  ON FKEmployerID = PKEmployer 
	WHERE FKEmployerID {0}
	UNION  
	/* Note Attention */
	SELECT 'NoteAttentions' AS Source, FKFicheClient, FKPolice AS FKPolice, DateCreation AS DateEff,DateCreation AS DateOp, DATE_FORMAT(DateCreation,'%T') AS TimeOp, IF(FKTypeNoteAttention = 0, 'Note', 'Attention') AS Sujet, REPLACE(REPLACE(REPLACE(Texte, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Actif, FKEmployer AS EmployerID 
	FROM NoteAttentions 
	WHERE FKEmployer {0}
	UNION  
	/* Scan */  
	SELECT  'FilesSansPapier' AS Source, FKFicheClient, CAST(FKPolice AS SIGNED INTEGER), Created AS DateEff, Created AS DateOp, DATE_FORMAT(Created,'%T') AS TimeOp,FileName AS Sujet, REPLACE(REPLACE(REPLACE(`Desc`, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, Deleted = 0 AS Actif, Uploader AS EmployerID 
	FROM FilesSansPapier 
	WHERE Uploader {0}
	  AND Deleted = 0
	UNION  
	/* AutoProp */  
	SELECT 'Auto Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r',' '), '\n', ' '), '\t', ' ') AS Contenu,actif <> 'N' AS Actif, CreatedBy AS EmployerID 
	FROM AutoProp 
	WHERE CreatedBy {0}
	UNION  
	/* Impression de Recu */
	SELECT 'Reçu' AS Source, FKFicheClient AS FKFicheClient, 0 AS FKPolice, R.DateEffective AS DateEff, R.DateDemande AS DateOp, DATE_FORMAT(R.DateDemande,'%T') AS TimeOp, 'Demande de reçu' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(E.Prenom, ' ', E.Nom, ' à demandé le reçu ',R.FKNumOperation,' de ', FORMAT(R.Montant,2),'$' )), '\r',' '),'\n',' '),'\t', ' ') AS Texte, -1 AS Actif, R.FKEmployer AS EmployerID
	FROM Recu AS R
	LEFT JOIN Employers AS E
	  ON R.FKEmployer = E.PKEmployer
	WHERE R.FKEmployer {0}
	UNION
	/* HabiProp */
	SELECT 'Habi Prop' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,'%T') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte,actif <> 'N' AS Actif, CreatedBy AS EmployerID
	FROM HabiProp
	WHERE CreatedBy {0}
	UNION
	/*LogEmployer*/
	SELECT 'Action de l''usagé' AS Source, FKFiche AS FKFicheClient, FKPolice AS NoPolice, TimeLog AS DateEff, TimeLog AS DateOp, DATE_FORMAT(TimeLog,'%T') AS TimeOp, DescFR AS Sujet, REPLACE(REPLACE(REPLACE(Description, '\r', ' '), '\n', ' '), '\t', ' ') AS Texte, 1 AS Actif, FKUser AS EmployerID
	FROM LogUsers
	JOIN LogType
	  ON LogUsers.FKType = LogType.PKLogType
	WHERE FKUser {0}
        UNION
	/* Operation */
        SELECT 'Operation' AS Source, O.FKClient AS FKFicheClient, CAST(O.FkPolice AS SIGNED INTEGER) AS FKPolice, `O`.`DateEff`, `O`.`DateOp`, DATE_FORMAT(O.DateOp,'%T') AS TimeOp,`LCS`.`DescFR` AS Sujet,CONCAT(CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) , ' - ', `O`.`NoIARD`, ' - ', `O`.`MontantBrut`+`O`.`MontantTaxe`+`O`.`Honoraire`+`O`.`FDMontant`, ' $') AS Texte, 1 AS Actif, O.PkUser AS EmployerID
	FROM `Operation` `O` 
	LEFT JOIN `Genres` `G` 
	  ON `O`.`FKGenre` = `G`.`PKGenre` 
	LEFT JOIN `Classes` `C` 
	  ON `O`.`FKClasse` = `C`.`PKClasse`
	LEFT JOIN `LstCodeSousCodes` `LCS` 
	  ON `O`.`Code` = `LCS`.`Code` 
	  AND `O`.`SousCode` = `LCS`.`SousCode`
	WHERE O.PkUser {0}
	GROUP BY `O`.`NumOperation`,`O`.`RenversementNumOper`,`O`.`NoIARD`, `O`.`FkPolice`,DateEff, `O`.`FKCodeSousCode`
	ORDER BY DateEff DESC
        ) AS `Data`
LEFT JOIN Employers E 
  ON E.PKEmployer = Data.EmployerID
LEFT JOIN FicheClient AS FC
  ON FC.PKFicheClient = Data.FKFicheClient
LEFT JOIN Clients as C
  ON C.PKClient = FC.FKClient"
    ' The string is a derived table aliased Data followed by joins to Employers, FicheClient and
    ' Clients. It is therefore passed as the Tables part, while the two column lists below go in
    ' as FooterSum.
    UpdateRapportTable.UpdateTable("Activite", vView, UpdateRapportCol.Tables)

'###############################################################################################################
'###############################################################################################################

    vView = "'' AS PKFicheClient,
'' AS PoliceNum,
'' AS NoPolice,
'' AS PkOperation,
'' AS PKClient,
'' AS FKFicheClient,
'' AS  ClientName,
'' AS NumOperation,
'' AS DatePeriode,
'' AS DateEff,
'' AS DateOp,
SUM(OperationSplited.Montant) AS Montant,
'Total' AS DescFR,
'Total' AS DescEN,
'' AS Type,
'' AS HonPayedByCie"
    UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", vView, UpdateRapportCol.FooterSum)

'###############################################################################################################
'###############################################################################################################

    vView = "'' AS FKClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
SUM(IF(OI.Montant IS NULL, 0, OI.Montant)) AS OI_Montant,
ROUND((SUM(IF(OI.Interest IS NULL, 0, OI.Interest)) / SUM(IF(OI.Montant IS NULL, 0, OI.Montant)) * 100), 2) AS OI_TauxInterest,
SUM(IF(OI.Interest IS NULL, O.FDMontant, OI.Interest)) AS OI_Interest,
SUM(IF(OI.Interest IS NULL, O.FDMontant, OI.Interest) + IF(OI.Montant IS NULL, 0, OI.Montant)) AS OI_Total,
'' AS Renverse, 
'' AS RenversementNumOper"

    UpdateRapportTable.UpdateTable("Interet", vView, UpdateRapportCol.FooterSum)
'###############################################################################################################
'###############################################################################################################

    Dim vRqAddMod As String
    Dim vRqAddInCommissionHistory As String
    Dim vRqAddInCommissionPayableProducteurs As String
    Dim vRqAddInDroitProducteurs As String

    ' Modules is joined with no ON clause, so every active 'Normal' employee is paired with every
    ' module. The LEFT JOIN with PKDroitProducteur IS NULL keeps only the pairs that have no
    ' producer row. GROUP_CONCAT then packs the missing modules per employee. For example,
    ' employee 12 lacking modules 2 and 5 yields the row (12, "2,5"). Employees who already have
    ' every module produce no row.
    Dim vSQLProdList As String = "SELECT E.`PKEmployer`, GROUP_CONCAT(M.PkModule) AS ModuleList
FROM Employers AS E
JOIN Modules AS M
LEFT JOIN `DroitProducteurs` AS  DP
  ON DP.`FKEmployer` = E.`PKEmployer`
  AND DP.FKModule = M.`PkModule`
WHERE E.`TypeEmployer` = 'Normal'
  AND DP.`PKDroitProducteur` IS NULL
  AND E.`EstActif`
GROUP BY PKEmployer;"
    Dim vProdListData As BelmeRen.cEvrorenDataTable = G_DBConnection.GetDataTable(vSQLProdList, False)

    ' An empty result means nobody is missing a module, and the loop does nothing.
    For Each vRow As DataRow In vProdListData.Rows
        vRqAddMod = "INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)
(SELECT 1, VLCSM.Succ, VLCSM.Mod, {0}, CT.`PKTypeCommission`, 0, 'Producteur'
FROM `V_P_ListcabinetSuccModule` VLCSM
INNER JOIN `CommissionTypes` CT
WHERE VLCSM.Cab = 1
  AND VLCSM.Mod IN ({1}));"
        vRqAddInCommissionHistory = "INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)
(SELECT 1, VLCSM.Succ, VLCSM.Mod, {0}, CT.`PKTypeCommission`, 0, 'Producteur'
FROM `V_P_ListcabinetSuccModule` VLCSM
INNER JOIN `CommissionTypes` CT
WHERE VLCSM.Cab = 1
  AND VLCSM.Mod IN ({1}));"
        vRqAddInCommissionPayableProducteurs = "INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`,`TypeProd`,`FKTypeCommission`)
(SELECT 1,VLCSM.Succ,VLCSM.Mod,{0},{0},100,'Producteur',1,CT.PKTypeCommission
FROM `V_P_ListcabinetSuccModule` VLCSM
INNER JOIN `CommissionTypes` CT
WHERE VLCSM.Cab = 1
  AND VLCSM.Mod IN ({1}));"

        vRqAddInDroitProducteurs = "INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`,`Nom`,`Code`)
(SELECT 1,VLCSM.Succ,VLCSM.Mod,{0},1,TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))),E.CodeUtil
FROM `V_P_ListcabinetSuccModule` VLCSM
JOIN Employers AS E
  ON E.PKEmployer = {0}
WHERE VLCSM.Cab = 1
  AND VLCSM.Mod IN ({1}));"

        ' All four statements are joined with line breaks and formatted with the same two values,
        ' then sent in one call. They run in order: payable shares, commissions, history, then
        ' producer rights. The producer rights row takes its Nom and Code from Employers at the
        ' moment of the insert. With the row (12, "2,5"), every IN ({1}) becomes IN (2,5).
        G_DBConnection.ExecuteNonQueryDistant(String.Format(vRqAddInCommissionPayableProducteurs & vbNewLine & vRqAddMod & vbNewLine & vRqAddInCommissionHistory & vbNewLine & vRqAddInDroitProducteurs, vRow("PKEmployer"), vRow("ModuleList")))
    Next

    ' The name is rebuilt the same way as in the inserts above: the first name and last name are
    ' trimmed, NULL becomes empty, they are joined with a space, and the result is trimmed again.
    ' For example, Prenom ' X ' and Nom NULL give 'X ' and then 'X'. The WHERE clause limits the
    ' update to rows whose stored name differs.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE DroitProducteurs AS DP
JOIN Employers AS E
  ON E.`PKEmployer` = DP.`FKEmployer`
SET DP.Nom = TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.Nom,''))))
WHERE DP.`Nom` <> TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.Nom,''))));")

    ' IFNULL turns a NULL producer code into '', so NULL codes compare as different and get the
    ' employee's CodeUtil. When CodeUtil itself is NULL, the comparison is NULL and the row is
    ' left as it is.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE DroitProducteurs AS DP
JOIN Employers AS E
  ON E.`PKEmployer` = DP.`FKEmployer`
SET DP.`Code` = E.`CodeUtil`
WHERE IFNULL(DP.`Code`,'') <> E.`CodeUtil`")

'###############################################################################################################
'###############################################################################################################

    vRoutine = New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
    ' pWhere is pasted between the joins and the ORDER BY. It must be empty or begin with WHERE,
    ' and any clause it holds must use the aliases from pRequete.
    vRoutine.RoutineVariables = "(pWhere TEXT)"
    ' The doubled quotes in VB become single " characters in the procedure. The SQL fragments are
    ' stored as double-quoted MySQL strings so they can contain single-quoted literals. ForeColor
    ' is '255,96,96,96' only when both AttDe and ProprioActio are blank after dashes are removed;
    ' otherwise it is '0'. Display takes ProprioActio if it is set. If not, it takes AttDe, or
    ' '(first last)' when AttDe is blank, and adds ' Employeur: …' when an employer is set.
    ' Cli_AddFut is true when a 'ToChange' future address exists. The text is placed in @pRequete
    ' because MySQL's PREPARE accepts only a literal or a user variable.
    vRoutine.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
DECLARE pOrderBy TEXT;
SET pChampsDefault = ""ST.`DescFR` AS St_Cli_DescFR,
						ST.`DescEN` AS St_Cli_DescEN, 
						C.FKRelIndividu AS Individu, 
						SL.`DescFR` AS Sa_Cli_DescFR, 
						SL.`DescEN` AS Sa_Cli_DescEN, 
						C.`ProprioActio` AS Cli_ProActio, 
						C.`AttDe` AS Cli_AttDe, 
						EM.`eMail` AS Cli_Courriel, 
						C.`PKClient` AS FC_FKClient, 
						C.`CodePostal` AS Cli_CodePostal, 
						C.`Ville` AS Cli_Ville,
						C.`Province` AS Cli_Province,
						C.`Rue` AS Cli_RueSansApp,
						C.`App` AS Cli_App,
						IF(CCA.PKClientChangementAdresseFuture is NULL,FALSE,TRUE) AS Cli_AddFut,
						IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescFR, CCL.DescCommFR),'') AS `CCL_DescFR`,
						IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescEN, CCL.DescCommEN),'') AS `CCL_DescEN`,
						IF(TRIM(REPLACE(IFNULL(C.AttDe,''),'-','')) = '' AND TRIM(REPLACE(IFNULL(C.`ProprioActio`,''),'-','')) = '', '255,96,96,96','0') AS ForeColor,
						IF(TRIM(IFNULL(C.`ProprioActio`,'')) = '',CONCAT(IF(TRIM(REPLACE(IFNULL(C.`AttDe`,''),'-','')) = '',CONCAT('(',TRIM(CONCAT(TRIM(IFNULL(`C`.`Prenom`,'')), ' ', TRIM(IFNULL(`C`.`Nom`,'')))),')'),C.AttDe),IF(TRIM(IFNULL(C.`Employeur`,'')) = '','',CONCAT(' Employeur: ', C.`Employeur`))),TRIM(IFNULL(C.`ProprioActio`,''))) AS Display,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescFR`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescEN`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescFR`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE   `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescEN`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescFR`,
						   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
							FROM   `EvrorenPublic`.`CodeNonCSIO`
							WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
									 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescEN`,
						`C`.`Occupation` AS `Cli_Occupation`,
						`C`.`DateNaissance` AS `Cli_DateNaissance`,
						`datedlk`(`C`.`DateNaissance`, 0) AS `Cli_DateNaissanceFR`,
						`datedlk`(`C`.`DateNaissance`, 1) AS `Cli_DateNaissanceEN`,
						getage(`C`.`DateNaissance`) AS `Cli_Age`,
						`C`.`TelCell` AS `Cli_TelCell`,
						`C`.`TelTrav` AS `Cli_TelTrav`,
						`C`.`Telephone` AS `Cli_Telephone`,
						`C`.`NomSalut` AS `Cli_NomSalut`,
						CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS `Cli_NomComplet`,
						`C`.`Remarque` AS `Cli_Remarque`"";

SET pRequete = ""FROM Clients AS C
		LEFT JOIN LstSalutation AS SL
		  ON SL.`Code` = C.`CodeSalut`
		LEFT JOIN LstStatut AS ST
		  ON ST.`Code` = C.`CodeStatut`
		LEFT JOIN ClientCommunicationList AS CCL
		  ON CCL.PKClientCommunicationList = C.FKClientCommunicationList
		LEFT JOIN eMail AS EM
		  ON EM.`PKeMail` = C.`Courriel`
		LEFT JOIN ClientChangementAdresseFuture AS CCA
		  ON CCA.FKClient = C.PKClient
		  AND CCA.Statut = 'ToChange'"";

SET pOrderBy = ""ORDER BY C.`FKRelIndividu`, CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`)"";

SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pOrderBy);
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"
    ' Result rows are ordered by FKRelIndividu and then by full name. The ORDER BY is always
    ' appended after pWhere.
    AddToDictio("SP_V_InfoClientFC", vRoutine)
'###############################################################################################################
'###############################################################################################################

    vRoutine = New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
    ' Each of the four text parameters is pasted into the query as is. They go in this order:
    ' columns (or the default column list when pChamps is blank), FROM and joins, pWhere, pGroup,
    ' pOrder. The default columns mix SUM with plain columns, so callers that use them pass a
    ' matching GROUP BY in pGroup.
    vRoutine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
    ' The temporary table is dropped before it is created, so a second call in the same session
    ' works. It keeps one row per client, policy and invoice, with a CodeImp taken from that
    ' group, so the LEFT JOIN to F cannot multiply operation rows. Total = MontantBrut +
    ' MontantTaxe, except 0 when TypePol is 'D' with code N, P, Q, R, X, A or DEP, or when the
    ' code is ACP or PRE. Honoraire is added unless paid by the insurer, and FDMontant is added
    ' too. Debit shows totals of at least 1e-8 and Credit shows negated totals of at most -1e-8.
    ' Excluded codes and DUP leave both NULL. For example, 100 + 9 + 20 gives Debit 129.00, and
    ' -50 gives Credit 50.00.
    vRoutine.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

 DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;
 CREATE TEMPORARY TABLE `TempFactureUnique` (
	`FKFicheClient` INT (11),
	`PKPolice` INT (11),
	`NoFacture` VARCHAR (64) CHARSET utf8 COLLATE utf8_unicode_ci,
	`CodeImp` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,
	INDEX (`FKFicheClient`,`PKPolice`,`NoFacture`)
 ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci;

 INSERT INTO TempFactureUnique 
 (SELECT FKFicheClient, PKPolice, NoFacture, CodeImp
  FROM Factures
  GROUP BY FKFicheClient, PKPolice, NoFacture);

 SET pChampsDefault = ""
	`O`.`PkOperation`       AS `PkOperation`,
	`O`.`FKClient`          AS `FKClient`,
	CONCAT(IFNULL(`O`.RaisonDesc,''), IF(IFNULL(`O`.`Reference`,'') <> '' AND IFNULL(`O`.RaisonDesc,'')<>'',' - ',''), IFNULL(`O`.`Reference`,''))         AS `Reference`,
	`O`.`FKCabinet`		  	AS `FKCabinet`,
	`O`.`FKClasse`		  	AS `FKClasse`,
	`O`.`FKGenre`		  	AS `FKGenre`,
	`O`.`FKCie`		  		AS `FKCie`,
	`O`.`FKFinancier`	  	AS `FKFinancier`,
	`O`.`Periode`		  	AS `Periode`,
	SUM(`O`.`MontantBrut`)  AS `MontantBrut`,
	SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`,
	`O`.`NumOperation`      AS `NumOperation`,
	`O`.`PkProducteur`      AS `PkProducteur`,
	`O`.`RenversementNumOper` AS `RenversementNumOper`,
	`O`.`Renverse`          AS `Renverse`,
	`O`.`Code`              AS `Code`,
	`O`.`SousCode`          AS `SousCode`,
	`O`.`FKTAF`             AS `FKTAF`,
	`O`.`FKSuccursale`      AS `Succursale`,
	`O`.`FKModule`          AS `Module`,
	`O`.`RaisonCode`        AS `RaisonCode`,
	`O`.`RaisonDesc`        AS `RaisonDesc`,
	O.FKVersement			AS FKVersement,
	GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed,
	`LCS`.`DescFR`          AS `DescFR`,
	`LCS`.`DescEN`          AS `DescEN`,
	CAST(`O`.`DateEff` AS DATE) AS `DateEff`,
	`O`.`NoFacture`         AS `Fact/Ojc`,
	CAST(`O`.`DateOp` AS DATE) AS `DateOp`,
	Pol.NoPolice			AS NoPolice,
	`O`.`NoIARD`            AS `Police`,
	`O`.`FkPolice`          AS `Num`,
	F.CodeImp,
	CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`,
	CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`,
	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`,
	CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`,
	SUM(`O`.`NonTaxable`)   AS `NonTaxable`,
	SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`,
	SUM(IF(IFNULL(O.HonPayedByCie,TRUE),O.Honoraire,0)) AS HonoraireCie,
	SUM(`O`.`FDMontant`)    AS `FDMontant`,
	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`,
	IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,
	`O`.`TypePol`           AS `TypePol`,
	E.CodeUtil  AS E_Code,
	CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,
	P.CodeUtil  AS P_Code,
	CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,
	IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` "";

 SET pRequete = ""
	FROM `Operation` `O`
	LEFT JOIN TempFactureUnique AS F
	  ON F.FKFicheClient = O.FKClient
	  AND F.NoFacture = O.NoFacture
	  AND F.PKPolice = O.FkPolice
	LEFT JOIN `Genres` `G`
	  ON `O`.`FKGenre` = `G`.`PKGenre`
	LEFT JOIN `Classes` `C`
	  ON `O`.`FKClasse` = `C`.`PKClasse`
	LEFT JOIN `LstCodeSousCodes` `LCS`
	  ON `O`.`Code` = `LCS`.`Code`
	  AND `O`.`SousCode` = `LCS`.`SousCode`
	LEFT JOIN Employers AS E
	  ON E.PKEmployer = O.PKUser
	LEFT JOIN Employers AS P
	  ON P.PKEmployer = O.PkProducteur
	LEFT JOIN Polices AS Pol
	  ON Pol.FKFicheClient = O.FKClient
	  AND Pol.Policenum = O.FkPolice"";

 IF TRIM(pChamps) = """" THEN
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 ELSE
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 END IF;

 PREPARE stmt FROM @pRequete;
 EXECUTE stmt;
END"
    ' This name is what callers use to run the procedure with their own WHERE, ORDER BY, column
    ' and GROUP BY text.
    AddToDictio("SP_V_HistoriqueSomme", vRoutine)
'###############################################################################################################
'###############################################################################################################

    vRoutine = New mEvroren.Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc}
    ' pDays is the minimum number of days an unpaid balance must be old before the policy is
    ' listed. It is appended after "HAVING Diff >= ".
    vRoutine.RoutineVariables = "(pDays INT(11))"
    ' SoldeZero is emptied first. For each client and policy, the correlated subquery sums every
    ' operation up to each DatePeriode, giving a running balance. Brut and tax count as 0 for DUP,
    ' D and PRE, and for TypePol 'D' outside codes E, M, J, T and F. PRE also contributes no fees.
    ' The latest date where the balance is 0 or less is stored in LastDate by position. Policies
    ' with no such date get 1900-01-01. Example: Jan +100, Feb -100 (0), Mar +50, Apr +30.
    ' LastDate is Feb and LatestNonPay is Mar, so with pDays 30 the policy is listed once 30 or
    ' more days have passed since March. Operations sharing a date share one total.
    vRoutine.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

TRUNCATE SoldeZero;

 INSERT INTO SoldeZero
 (SELECT FKClient, FkPolice, MAX(DatePeriode) AS LastZeroOrUnder
 FROM
 (
 SELECT FKClient, FkPolice, DatePeriode, Total
 FROM ( 
	SELECT FKClient, FkPolice, DatePeriode, (SELECT SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2)))
						 FROM Operation AS O
						 WHERE O.DatePeriode <= O1.DatePeriode
						   AND O.FKClient = O1.FKClient
						   AND O.FkPolice = O1.FkPolice) AS Total
	FROM Operation AS O1) AS op
 WHERE Total <= 0) AS M
 GROUP BY FKClient, FkPolice);

 INSERT INTO SoldeZero
 (SELECT P.FKFicheClient, P.PoliceNum, '1900-01-01'
 FROM Polices AS P
 LEFT JOIN SoldeZero AS TNR
   ON TNR.`FKClient` = P.FKFicheClient
   AND TNR.`FkPolice` = P.PoliceNum
 WHERE TNR.`FKClient` IS NULL
   AND P.PoliceNum > 0);

 SET pChampsDefault = ""A.FKClient, 
	A.FkPolice, 
	DATEDIFF(NOW(), DATE(LatestNonPay)) AS Diff, 
	LatestNonPay,
	TRIM(CONCAT(TRIM(IFNULL(Assu.Prenom,'')),' ', TRIM(IFNULL(Assu.Nom,'')))) AS NomAssu,
	TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ', TRIM(IFNULL(C.Nom,'')))) AS NomClient,
	P.Solde"";

 SET pRequete = ""FROM(
	SELECT FKClient, FkPolice, MIN(DatePeriode) AS LatestNonPay
	FROM
	(
	SELECT FKClient, FkPolice, DatePeriode, Total
	FROM ( 
		SELECT O1.FKClient, O1.FkPolice, O1.DatePeriode, (SELECT SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','F')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2)))
							 FROM Operation AS O
							 WHERE O.DatePeriode <= O1.DatePeriode
							   AND O.FKClient = O1.FKClient
							   AND O.FkPolice = O1.FkPolice) AS Total
		FROM Operation AS O1
		JOIN SoldeZero AS SZ
		  ON SZ.FKClient = O1.FKClient
		  AND SZ.FkPolice = O1.FkPolice
		  AND O1.DatePeriode > SZ.`LastDate`) AS op
	WHERE Total > 0) AS M
	GROUP BY FKClient, FkPolice
	ORDER BY FKClient, FkPolice) AS A
	JOIN Polices AS P
	  ON P.FKFicheClient = A.FKClient
	  AND P.PoliceNum = A.FkPolice
	JOIN Clients AS Assu
	  ON Assu.PKClient = P.FKAssure
	JOIN Clients AS C
	  ON C.PKClient = P.FKClient
	HAVING Diff >= "";

 SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,pDays);
 
 PREPARE stmt FROM @pRequete;
 EXECUTE stmt;
END"
    ' The procedure fills SoldeZero, which is created below with columns matching the insert order
    ' FKClient, FkPolice, LastDate.
    AddToDictio("SP_V_LatePayment", vRoutine)
'###############################################################################################################
'###############################################################################################################

    Dim sSQL As String

    ' LastDate receives MAX(DatePeriode) or the 1900-01-01 default. The key on (FKClient,
    ' FkPolice) serves the join back to Operation.
    sSQL = "CREATE TABLE `SoldeZero` (
  `FKClient` INT(11) DEFAULT NULL,
  `FkPolice` INT(11) DEFAULT NULL,
  `LastDate` DATETIME DEFAULT NULL,
  KEY `FKClient` (`FKClient`,`FkPolice`)
) ENGINE=INNODB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;"

    ' Creating the table here is enough for SP_V_LatePayment, because the procedure only touches
    ' SoldeZero when it is called.
    G_DBConnection.CreateTableWhitSql("SoldeZero", sSQL, "0", "DATABASE()")
End Sub

End Module
