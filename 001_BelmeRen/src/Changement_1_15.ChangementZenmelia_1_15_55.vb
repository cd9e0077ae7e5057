Partial Public Module Changement_1_15
    ''' <summary>
    ''' Runs a fixed sequence of database changes and registrations. It stores FROM and SELECT text
    ''' for the Activite report and adds and backfills Sinistres.SequenceAdded. It registers three
    ''' dynamic-SQL stored procedures through AddToDictio and stores table text for NoActivePolice
    ''' and select text for Payable_Ass. It alters Employers.CurrentlyLoggedIn and the QuickMessage
    ''' text columns, and adds Operation.FKStatusPolicePrevious, filled from
    ''' LstCodeSousCodes.ChangeState where that is nonzero. Last, it stores UI entries for
    ''' PoliceEnVigueur. The only local state is pValue, pCol and objR, which are overwritten
    ''' between steps, so each step depends only on the literals written at that step.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_55()

        ' This report key is used for both the FROM text and the select list stored below. The
        ' select list refers to the Data, E and C aliases that only this FROM text defines, so a
        ' change to an alias or to a Data column name in one string has to be made in the other as
        ' well.
        Dim pValue As String = "Activite"
        ' FROM fragment: a parenthesised UNION of nine activity sources (tasks, client-file
        ' openings, notes, scanned files, AutoProp, receipts, HabiProp, user log, operations).
        ' Each source is reshaped to the same ten columns: Source, FKFicheClient, FKPolice,
        ' DateEff, DateOp, TimeOp, Sujet, Texte, Actif, EmployerID. The union is wrapped as
        ' derived table Data and left-joined to Employers, FicheClient and Clients. Column names
        ' come from the first SELECT only, so the later Contenu and NoPolice aliases are ignored.
        ' Each branch keeps a literal {0} after its employer column, and nothing in this method
        ' fills it.
        Dim pCol As String = "(/* Tache */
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
        ' Stores the FROM text under the Tables slot of the Activite key. Inside it, UNION rather
        ' than UNION ALL drops rows that are identical in all ten columns. Texte has carriage
        ' returns, line feeds and tabs turned into spaces, because MySQL reads '\r', '\n' and '\t'
        ' in its literals as those characters; each entry therefore stays on one line. TimeOp uses
        ' '%T', so 14:05:09 on any date gives '14:05:09'. Actif comes from 0-or-1 comparisons in
        ' the task, scan and property branches and from the literals -1 or 1 in the others.
        UpdateRapportTable.UpdateTable(pValue, pCol, UpdateRapportCol.Tables)

        ' Reassigned to the same key so that the select list stored next goes with the FROM text
        ' stored above rather than with a different report.
        pValue = "Activite"
        ' Select list placed over the FROM text: every Data column plus two display names. IFNULL
        ' turns a missing first or last name into an empty string before concatenation, because
        ' CONCAT with a NULL argument would return NULL. The outer TRIM then removes the joining
        ' space. A row with no Employers match gives EmployerName '' instead of NULL, and a client
        ' with Prenom NULL and Nom 'B' gives ClientName 'B' rather than ' B'.
        pCol = "Data.*, 
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ',TRIM(IFNULL(E.Nom,'')))) AS EmployerName,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ',TRIM(IFNULL(C.Nom,'')))) AS ClientName"
        ' Stored under the SelectColumns slot of the same key. The list has no FROM of its own and
        ' depends on the Data, E and C aliases from the Tables entry.
        UpdateRapportTable.UpdateTable(pValue, pCol, UpdateRapportCol.SelectColumns)

        ' Adds Sinistres.SequenceAdded and fills it in four ordered passes. First it copies
        ' DlSequence where that is zero or more. For rows still NULL it takes the largest AutoProp
        ' DlSequence with the same FKFicheClient and NoPolice, then the same from HabiProp, then
        ' falls back to DlSequence whatever its value. A claim with DlSequence -1 and AutoProp
        ' sequences 2 and 5 on its file and policy gets 5. With neither AutoProp nor HabiProp
        ' rows, it keeps -1. Each later pass only touches NULL rows, so AutoProp wins over
        ' HabiProp when both match.
        G_DBConnection.AddColumnToTable("Sinistres", "SequenceAdded", "ALTER TABLE `Sinistres` ADD COLUMN `SequenceAdded` INT(11) NULL AFTER `DlSequence`;
UPDATE `Sinistres`
SET SequenceAdded = DlSequence
WHERE DlSequence >= 0;

UPDATE Sinistres AS S
JOIN (SELECT S.PKSinistre, MAX(AP.DlSequence) AS NewSeq
FROM Sinistres AS S
JOIN AutoProp AS AP
  ON AP.FKFicheClient = S.FKFicheClient
  AND AP.NoPolice = S.NoPolice
WHERE S.SequenceAdded IS NULL
GROUP BY S.PKSinistre) AS STM
  ON S.`PKSinistre` = STM.PKSinistre
SET S.SequenceAdded = STM.NewSeq;

UPDATE Sinistres AS S
JOIN (SELECT S.PKSinistre, MAX(AP.DlSequence) AS NewSeq
FROM Sinistres AS S
JOIN HabiProp AS AP
  ON AP.FKFicheClient = S.FKFicheClient
  AND AP.NoPolice = S.NoPolice
WHERE S.SequenceAdded IS NULL
GROUP BY S.PKSinistre) AS STM
  ON S.`PKSinistre` = STM.PKSinistre
SET S.SequenceAdded = STM.NewSeq;

UPDATE `Sinistres`
SET SequenceAdded = DlSequence
WHERE SequenceAdded IS NULL;", True, "DATABASE()")

        ' One variable serves all three routines. Each New Routine creates a separate object
        ' before it is filled, so reassigning objR does not change an object already handed to
        ' AddToDictio.
        Dim objR As Routine
        'Changement pour le 15 Juin 2022

        objR = New Routine
        objR.ChangeTab = False
        ' Marked as a stored procedure because the body relies on DECLARE, IF and PREPARE/EXECUTE,
        ' which MySQL allows only inside a stored program.
        objR.RoutineType = e_RoutineType.StoredProc
        ' The parameters are positional, in the order pWhere, pOrder, pChamps, pGroup. The body
        ' appends them as fields, then pWhere, pGroup, pOrder. A caller must therefore pass the
        ' WHERE text first and the ORDER BY text second, even though ORDER BY ends up last in the
        ' statement.
        objR.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body uses pChamps when it has any non-blank text and the built-in column list
        ' otherwise. It joins 'Select', the fields, the FROM clause, pWhere, pGroup and pOrder
        ' with single spaces, then prepares and runs the result. Clause arguments must carry their
        ' own keywords, such as 'WHERE O.FKClient = 5', and unused ones must be empty strings.
        ' CONCAT returns NULL when any argument is NULL, and a NULL pChamps also fails the blank
        ' test. Doubled quotes in this VB literal become single double quotes in the SQL.
        objR.RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;  

SET pChampsDefault =""`O`.`PkOperation`              AS `O_PkOperation`,
		     `O`.`FKSuccursale`                      AS `O_FKSuccursale`,
		     `O`.`FKCabinet`                         AS `O_FKCabinet`,
		     `O`.`FKClient`                          AS `O_FKClient`,
		     `O`.`FKClasse`                          AS `O_FKClasse`,
		     `O`.`FKGenre`                           AS `O_FKGenre`,
		     `O`.`FKCie`                             AS `O_FKCie`,
		     `O`.`FkPolice`                          AS `O_FkPolice`,
		     `O`.`NumOperation`                      AS `O_NumOperation`,
		     `O`.`FKModule`                          AS `O_FKModule`,
		     `O`.`TypePol`                           AS `O_TypePol`,
		     `O`.`NoIARD`                            AS `O_NoIARD`,
		     `O`.`NoFacture`                         AS `O_NoFacture`,
		     `O`.`DateOp`                            AS `O_DateOp`,
		     `O`.`DateEff`                           AS `O_DateEff`,
		     `O`.`DatePeriode`                       AS `O_DatePeriode`,
		     `O`.`Code`                              AS `O_Code`,
		     `O`.`SousCode`                          AS `O_SousCode`,
		     `O`.`MontantBrut`                       AS `O_MontantBrut`,
		     `O`.`MontantComiComp`                   AS `O_MontantComiComp`,
		     `O`.`TauxComiComp`                      AS `O_TauxComiComp`,
		     `O`.`NonTaxable`                        AS `O_NonTaxable`,
		     `O`.`MontantTaxe`                       AS `O_MontantTaxe`,
		     `O`.`TauxTaxe`                          AS `O_TauxTaxe`,
		     `O`.`PkProducteur`                      AS `O_PkProducteur`,
		     `O`.`TauxComiProd`                      AS `O_TauxComiProd`,
		     `O`.`MontantComiProd`                   AS `O_MontantComiProd`,
		     `O`.`PKUser`                            AS `O_PKUser`,
		     `O`.`TauxComiUser`                      AS `O_TauxComiUser`,
		     `O`.`MontantComiUser`                   AS `O_MontantComiUser`,
		     `O`.`RaisonCode`                        AS `O_RaisonCode`,
		     `O`.`RaisonDesc`                        AS `O_RaisonDesc`,
		     `O`.`Honoraire`                         AS `O_Honoraire`,
		     `O`.`Hon1Type`                          AS `O_Hon1Type`,
		     `O`.`Hon1TauxTaxe`                      AS `O_Hon1TauxTaxe`,
		     `O`.`Hon1Montant`                       AS `O_Hon1Montant`,
		     `O`.`Hon2Type`                          AS `O_Hon2Type`,
		     `O`.`Hon2TauxTaxe`                      AS `O_Hon2TauxTaxe`,
		     `O`.`Hon2Montant`                       AS `O_Hon2Montant`,
		     `O`.`FDMontant`                         AS `O_FDMontant`,
		     `O`.`FDMontantTaxe`                     AS `O_FDMontantTaxe`,
		     `O`.`Reference`                         AS `O_Reference`,
		     `O`.`FkDownload`                        AS `O_FkDownload`,
		     `O`.`UpdateDate`                        AS `O_UpdateDate`,
		     `C`.`NomCourtFR`                        AS `C_NomCourtFR`,
		     `C`.`NomCourtEN`                        AS `C_NomCourtEN`,
		     `C`.`NomLongFR`                         AS `C_NomLongFR`,
		     `C`.`NomLongEN`                         AS `C_NomLongEN`,
		     `C`.`Adresse1`                          AS `C_Adresse1`,
		     `C`.`Adresse2`                          AS `C_Adresse2`,
		     `C`.`MsgEnTeteFR`                       AS `C_MsgEnTeteFR`,
		     `C`.`MsgEnTeteEN`                       AS `C_MsgEnTeteEN`,
		     `C`.`TelBurreau`                        AS `C_TelBurreau`,
		     `C`.`TelFax`                            AS `C_TelFax`,
		     `C`.`TelSansFrais`                      AS `C_TelSansFrais`,
		     `C`.`Courriel`                          AS `C_Courriel`,
		     `C`.`Website`                           AS `C_Website`,
		     `S`.`NomCourtFR`                        AS `S_NomCourtFR`,
		     `S`.`NomCourtEN`                        AS `S_NomCourtEN`,
		     `S`.`NomLongFR`                         AS `S_NomLongFR`,
		     `S`.`NomLongEN`                         AS `S_NomLongEN`,
		     `S`.`Adresse1`                          AS `S_Adresse1`,
		     `S`.`Adresse2`                          AS `S_Adresse2`,
		     `S`.`MsgEnTeteFR`                       AS `S_MsgEnTeteFR`,
		     `S`.`MsgEnTeteEN`                       AS `S_MsgEnTeteEN`,
		     `S`.`TelBurreau`                        AS `S_TelBurreau`,
		     `S`.`TelFax`                            AS `S_TelFax`,
		     `S`.`TelSansFrais`                      AS `S_TelSansFrais`,
		     `S`.`Courriel`                          AS `S_Courriel`,
		     `S`.`Website`                           AS `S_Website`,
		     `S`.`Code`                              AS `S_Code`,
		     `S`.`CodeGL`                            AS `S_CodeGL`,
		     `S`.`Proprietaire`                      AS `S_Proprietaire`,
		     `S`.`TauxInteret`                       AS `S_TauxInteret`,
		     `Cli`.`FKCategorie`                     AS `Cli_FKCategorie`,
		     `Cli`.`TypeClient`                      AS `Cli_TypeClient`,
		     `Cli`.`CodeSalut`                       AS `Cli_CodeSalut`,
		     `Cli`.`CodeStatut`                      AS `Cli_CodeStatut`,
		     `Cli`.`NomSalut`                        AS `Cli_NomSalut`,
		     `Cli`.`Nom`                             AS `Cli_Nom`,
		     `Cli`.`Prenom`                          AS `Cli_Prenom`,
		     CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)AS `Cli_NomComplet`,
		     `Cli`.`TelCell`                         AS `Cli_TelCell`,
		     `Cli`.`TelTrav`                         AS `Cli_TelTrav`,
		     `Cli`.`Telephone`                       AS `Cli_Telephone`,
		     `Cli`.`Sexe`                            AS `Cli_Sexe`,
		     `Cli`.`PermisConduire`                  AS `Cli_PermisConduire`,
		     `Cli`.`DateNaissance`                   AS `Cli_DateNaissance`,
		     `Cli`.`Occupation`                      AS `Cli_Occupation`,
		     `Cli`.`Employeur`                       AS `Cli_Employeur`,
		     `Cli`.`Adresse`                         AS `Cli_Adresse`,
		     `Cli`.`Rue`                             AS `Cli_Rue`,
		     `Cli`.`App`                             AS `Cli_App`,
		     `Cli`.`Ville`                           AS `Cli_Ville`,
		     `Cli`.`CodePostal`                      AS `Cli_CodePostal`,
		     `Cli`.`Province`                        AS `Cli_Province`,
		     `Cli`.`Pays`                            AS `Cli_Pays`,
		     `Cli`.`Courriel`                        AS `Cli_Courriel`,
		     `Cli`.`Antecedents`                     AS `Cli_Antecedents`,
		     `Cli`.`AntecedentsNote`                 AS `Cli_AntecedentsNote`,
		     `Cli`.`Contrat`                         AS `Cli_Contrat`,
		     `Cli`.`ContratNote`                     AS `Cli_ContratNote`,
		     `Cli`.`Annule`                          AS `Cli_Annule`,
		     `Cli`.`AnnuleNote`                      AS `Cli_AnnuleNote`,
		     `Cli`.`Consentement`                    AS `Cli_Consentement`,
		     `Cli`.`ConsentementNote`                AS `Cli_ConsentementNote`,
		     `Cli`.`AttDe`                           AS `Cli_AttDe`,
		     `Ass`.`FKCategorie`                     AS `Ass_FKCategorie`,
		     `Ass`.`TypeClient`                      AS `Ass_TypeClient`,
		     `Ass`.`CodeSalut`                       AS `Ass_CodeSalut`,
		     `Ass`.`CodeStatut`                      AS `Ass_CodeStatut`,
		     `Ass`.`NomSalut`                        AS `Ass_NomSalut`,
		     `Ass`.`Nom`                             AS `Ass_Nom`,
		     `Ass`.`Prenom`                          AS `Ass_Prenom`,
		     CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`,
		     `Ass`.`TelCell`                         AS `Ass_TelCell`,
		     `Ass`.`TelTrav`                         AS `Ass_TelTrav`,
		     `Ass`.`Telephone`                       AS `Ass_Telephone`,
		     `Ass`.`Sexe`                            AS `Ass_Sexe`,
		     `Ass`.`PermisConduire`                  AS `Ass_PermisConduire`,
		     `Ass`.`DateNaissance`                   AS `Ass_DateNaissance`,
		     `Ass`.`Occupation`                      AS `Ass_Occupation`,
		     `Ass`.`Employeur`                       AS `Ass_Employeur`,
		     `Ass`.`Adresse`                         AS `Ass_Adresse`,
		     `Ass`.`Rue`                             AS `Ass_Rue`,
		     `Ass`.`App`                             AS `Ass_App`,
		     `Ass`.`Ville`                           AS `Ass_Ville`,
		     `Ass`.`CodePostal`                      AS `Ass_CodePostal`,
		     `Ass`.`Province`                        AS `Ass_Province`,
		     `Ass`.`Pays`                            AS `Ass_Pays`,
		     `Ass`.`Courriel`                        AS `Ass_Courriel`,
		     `Ass`.`Antecedents`                     AS `Ass_Antecedents`,
		     `Ass`.`AntecedentsNote`                 AS `Ass_AntecedentsNote`,
		     `Ass`.`Contrat`                         AS `Ass_Contrat`,
		     `Ass`.`ContratNote`                     AS `Ass_ContratNote`,
		     `Ass`.`Annule`                          AS `Ass_Annule`,
		     `Ass`.`AnnuleNote`                      AS `Ass_AnnuleNote`,
		     `Ass`.`Consentement`                    AS `Ass_Consentement`,
		     `Ass`.`ConsentementNote`                AS `Ass_ConsentementNote`,
			 `Ass`.`AttDe`                           AS `Ass_AttDe`,
			 `Cl`.`Classe`                           AS `Cl_Classe`,
			 `Cl`.`DescCourtFR`                      AS `Cl_DescCourtFR`,
			 `Cl`.`DescCourtEN`                      AS `Cl_DescCourtEN`,
			 `Cl`.`DescLongFR`                       AS `Cl_DescLongFR`,
			 `Cl`.`DescLongEN`                       AS `Cl_DescLongEN`,
			 `Cl`.`TauxTaxe`                         AS `Cl_TauxTaxe`,
			 `Cl`.`NomChampTaxeCieDetail`            AS `Cl_NomChampTaxeCieDetail`,
			 `G`.`Classe`                            AS `G_Classe`,
			 `G`.`Genre`                             AS `G_Genre`,
			 `G`.`DescCourtFR`                       AS `G_DescCourtFR`,
			 `G`.`DescCourtEN`                       AS `G_DescCourtEN`,
			 `G`.`DescLongFR`                        AS `G_DescLongFR`,
			 `G`.`DescLongEN`                        AS `G_DescLongEN`,
			 `G`.`Orphelin`                          AS `G_Orphelin`,
			 `G`.`CodeCSIO`                          AS `G_CodeCSIO`,
			 `G`.`CustomOrder`                       AS `G_CustomOrder`,
			 `G`.`TauxTaxe`                          AS `G_TauxTaxe`,
			 `G`.`TauxTaxeHon`                       AS `G_TauxTaxeHon`,
			 `Ci`.`FKCie` 					         AS `Ci_FKCie`,
			 `Ci`.`FKMode` 							 AS `Ci_FKMode`,
			 `Ci`.`FKLangue` 						 AS `Ci_FKLangue`,
			 `Ci`.`FKRegroupementDeCies` 			 AS `Ci_FKRegroupementDeCies`,
			 `Ci`.`NomCourtFR`    					 AS `Ci_NomCourtFR`,
			 `Ci`.`NomCourtEN`   					 AS `Ci_NomCourtEN`,
			 `Ci`.`NomMoyenFR`   					 AS `Ci_NomMoyenFR`,
			 `Ci`.`NomMoyenEN`   					 AS `Ci_NomMoyenEN`,
			 `Ci`.`NomLongFR` 						 AS `Ci_NomLongFR`,
			 `Ci`.`NomLongEN` 						 AS `Ci_NomLongEN`,
			 `Ci`.`Code` 							 AS `Ci_Code`,
			 `Ci`.`CodeAgent`    					 AS `Ci_CodeAgent`,
			 `Ci`.`Rue` 							 AS `Ci_Rue`,
			 `Ci`.`Ville`                			 AS `Ci_Ville`,
			 `Ci`.`CPPostal`                 		 AS `Ci_CPPostal`,
			 `Ci`.`App` 							 AS `Ci_App`,
			 `Ci`.`Province`               			 AS `Ci_Province`,
			 `Ci`.`RueSec` 							 AS `Ci_RueSec`,
			 `Ci`.`VilleSec`              			 AS `Ci_VilleSec`,
			 `Ci`.`CPPostalSec`               		 AS `Ci_CPPostalSec`,
			 `Ci`.`AppSec` 							 AS `Ci_AppSec`,
			 `Ci`.`ProvinceSec`           			 AS `Ci_ProvinceSec`,
			 `Ci`.`BrovadaNexCenter`     			 AS `Ci_BrovadaNexCenter`,
			 `Ci`.`AddSecondEmail` 					 AS `Ci_AddSecondEmail`,
			 `Ci`.`AddSecondFax` 					 AS `Ci_AddSecondFax`,
			 `Ci`.`AddSecondTel`          			 AS `Ci_AddSecondTel`,
			 `Ci`.`SinEmail`     					 AS `Ci_SinEmail`,
			 `Ci`.`SinFax`                  		 AS `Ci_SinFax`,
			 `Ci`.`SinTel`       					 AS `Ci_SinTel`,
			 `Ci`.`SousEmail`             			 AS `Ci_SousEmail`,
			 `Ci`.`SousFax` 						 AS `Ci_SousFax`,
			 `Ci`.`SousTel` 						 AS `Ci_SousTel`,
			 `Ci`.`AdminEmail`                 		 AS `Ci_AdminEmail`,
			 `Ci`.`AdminFax`              			 AS `Ci_AdminFax`,
			 `Ci`.`AdminTel`                 		 AS `Ci_AdminTel`,
			 `Ci`.`CodeGL` 							 AS `Ci_CodeGL`,
			 `Ci`.`PersAutSAAQ` 					 AS `Ci_PersAutSAAQ`,
			 `Ci`.`Tax` 							 AS `Ci_Tax`,
			 `M`.`CodeModule`                        AS `M_CodeModule`,
			 `M`.`ModuleStart`                       AS `M_ModuleStart`,
			 `M`.`ModuleEnd`                         AS `M_ModuleEnd`,
			 `DP`.`NoPermi`                          AS `DP_NoPermi`,
			 `DP`.`Code`                             AS `DP_Code`,
			 `DP`.`Nom`                              AS `DP_Nom`,
			 `E`.`PKEmployer`                        AS `E_PKEmployer`,
			 `E`.`Prenom`                            AS `E_Prenom`,
			 `E`.`Nom`                               AS `E_Nom`,
			 CONCAT(TRIM(IFNULL(`E`.`Prenom`,'')), ' ', TRIM(IFNULL(`E`.`Nom`,''))) AS `E_NomComplet`,
			 `E`.`EstActif`                          AS `E_EstActif`,
			 `E`.`DroitAdmin`                        AS `E_DroitAdmin`,
			 `E`.`DroitProd`                         AS `E_DroitProd`,
			 `E`.`DroitUtil`                         AS `E_DroitUtil`,
			 `E`.`CodeUtil`                          AS `E_CodeUtil`,
			 `E`.`Password`                          AS `E_Password`,
			 `E`.`Image`                             AS `E_Image`,
			 `E`.`Langue`                            AS `E_Langue`,
			 `E`.`FKCabinet`                         AS `E_FKCabinet`,
			 `E`.`CurrentlyLoggedIn`                 AS `E_CurrentlyLoggedIn`,
			 `E`.`Email`                             AS `E_Email`,
			 `E`.`Telephone`                         AS `E_Telephone`,
			 `E`.`TelBur`                            AS `E_TelBur`,
			 `E`.`TypeEmployer`                      AS `E_TypeEmployer`,
			 `E`.`UpdateDate`                        AS `E_UpdateDate`,
			 `P`.`PKPolice`                          AS `P_PKPolice`,
			 `P`.`PoliceNum`                         AS `P_PoliceNum`,
			 `P`.`FKCabinet`                         AS `P_FKCabinet`,
			 `P`.`FKSuccursales`                     AS `P_FKSuccursales`,
			 `P`.`FKStatusPolice`                    AS `P_FKStatusPolice`,
			 `P`.`FKFicheClient`                     AS `P_FKFicheClient`,
			 `P`.`FKClasse`                          AS `P_FKClasse`,
			 `P`.`FKGenre`                           AS `P_FKGenre`,
			 `P`.`FKModule`                          AS `P_FKModule`,
			 `P`.`FKClient`                          AS `P_FKClient`,
			 `P`.`FKAssure`                          AS `P_FKAssure`,
			 `P`.`FKEmployer`                        AS `P_FKEmployer`,
			 `P`.`FKCie`                             AS `P_FKCie`,
			 `P`.`DateEffective`                     AS `P_DateEffective`,
			 `P`.`DateEcheance`                      AS `P_DateEcheance`,
			 `P`.`DateCreation`                      AS `P_DateCreation`,
			 `P`.`FKMode`                            AS `P_FKMode`,
			 `P`.`Montant`                           AS `P_Montant`,
			 `P`.`PrimeTotal`                        AS `P_PrimeTotal`,
			 `P`.`NonTaxable`                        AS `P_NonTaxable`,
			 `P`.`PrimeAnnuel`                       AS `P_PrimeAnnuel`,
			 `P`.`Solde`                             AS `P_Solde`,
			 `P`.`Taxe`                              AS `P_Taxe`,
			 `P`.`TaxeTaux`                          AS `P_TaxeTaux`,
			 `P`.`Honoraire`                         AS `P_Honoraire`,
			 `P`.`CommissionPourcent`                AS `P_CommissionPourcent`,
			 `P`.`CommissionMontant`                 AS `P_CommissionMontant`,
			 `P`.`Notes`                             AS `P_Notes`,
			 `P`.`Groupe`                            AS `P_Groupe`,
			 `P`.`NoPolice`                          AS `P_NoPolice`,
			 `P`.`SoldeTax`                          AS `P_SoldeTax`,
			 `P`.`SoldeHon`                          AS `P_SoldeHon`,
			 `P`.`SoldePrime`                        AS `P_SoldePrime`,
			 `P`.`SoldeFraisDivers`                  AS `P_SoldeFraisDivers`,
			 `P`.`SoldeNonTax`                       AS `P_SoldeNonTax`,
			 `P`.`UpdateDate`                        AS `P_UpdateDate`,
			 `P`.`Hon1Type`                          AS `P_Hon1Type`,
			 `P`.`Hon1TauxTaxe`                      AS `P_Hon1TauxTaxe`,
			 `P`.`Hon1Pourcent`                      AS `P_Hon1Pourcent`,
			 `P`.`Hon1Montant`                       AS `P_Hon1Montant`,
			 `P`.`Hon2Type`                          AS `P_Hon2Type`,
			 `P`.`Hon2TauxTaxe`                      AS `P_Hon2TauxTaxe`,
			 `P`.`Hon2Pourcent`                      AS `P_Hon2Pourcent`,
			 `P`.`Hon2Montant`                       AS `P_Hon2Montant`,
			 `LCSC`.`PKCodeSousCode`                 AS `LCSC_PKCodeSousCode`,
			 `LCSC`.`Code`                           AS `LCSC_Code`,
			 `LCSC`.`SousCode`                       AS `LCSC_SousCode`,
			 `LCSC`.`DescFR`                         AS `LCSC_DescFR`,
			 `LCSC`.`DescEN`                         AS `LCSC_DescEN`,
			 `LCSC`.`NotesEN`                        AS `LCSC_NotesEN`,
			 `LCSC`.`NotesFR`                        AS `LCSC_NotesFR`,
			 `LCSC`.`Actif`                          AS `LCSC_Actif`,
			 `LCSC`.`CodeRemplace`                   AS `LCSC_CodeRemplace`,
			 `LCSC`.`SousCodeRemplace`               AS `LCSC_SousCodeRemplace`,
			 `LCSC`.`GroupeDescFR`					 AS `LCSC_GroupeDescFR`,
			 `LCSC`.`GroupeDescEN`					 AS `LCSC_GroupeDescEN`,
			 `LCSC`.`UpdateDate`                     AS `LCSC_UpdateDate`,
			 `F`.`PKFrais` 							 AS `F_PKFrais`,
			 `F`.`FKCabinet`						 AS `F_FKCabinet`,
			 `F`.`FKFicheClient`					 AS `F_FKFicheClient`,
			 `F`.`FKPolice`							 AS `F_FKPolice`,
			 `F`.`FKOper`							 AS `F_FKOper`,
			 `F`.`FKFacture`						 AS `F_FKFacture`,
			 `F`.`FKTypeFrais`						 AS `F_FKTypeFrais`,
			 `F`.`Montant`							 AS `F_Montant`,
			 `F`.`Pourcent`							 AS `F_Pourcent`,
			 `F`.`Taxe`								 AS `F_Taxe`,
			 `F`.`DateEff`							 AS `F_DateEff`"";  

SET pRequete =""FROM `Operation` `O`
			   LEFT JOIN `Succursales` `S`
                 ON `S`.`ID` = `O`.`FKSuccursale`
               LEFT JOIN `Cabinets` `C`
                 ON `O`.`FKCabinet` = `C`.`ID`
               JOIN `Polices` `P`
			     ON `P`.`PoliceNum` = `O`.`FkPolice`
			     AND `P`.`FKFicheClient` = `O`.`FKClient`
               JOIN `Clients` `Cli`
                 ON `Cli`.`PKClient` = `P`.`FKClient`
               JOIN `Clients` `Ass`
                 ON `Ass`.`PKClient` = `P`.`FKAssure`
               JOIN `Classes` `Cl`
                 ON `O`.`FKClasse` = `Cl`.`PKClasse`
               JOIN `Genres` `G`
                 ON `O`.`FKGenre` = `G`.`PKGenre`
			   JOIN `CieDetails` `Ci`
				 ON `Ci`.`PKCieDetail` = `O`.`FKCie`
			   JOIN `Modules` `M`
				 ON `O`.`FKModule` = `M`.`PkModule`
			   LEFT JOIN `DroitProducteurs` `DP`
				 ON `DP`.`FKEmployer` = `O`.`PkProducteur`
                 AND `DP`.`FKCabinet` = `O`.`FKCabinet`
                 AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`
                 AND `DP`.`FKModule` = `O`.`FKModule`
			   JOIN `Employers` `E`
				 ON `E`.`PKEmployer` = `O`.`PKUser`
			   JOIN `LstCodeSousCodes` `LCSC`
			     ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`
			   LEFT JOIN (SELECT F.*,
                    SUM(IF(IFNULL(FKType,0)=0,Montant,0)) AS MtFDAutre,
                    SUM(IF(FKType=1,Montant,0)) AS MtFDCabinet,
                    SUM(IF(FKType=2,Montant,0)) AS MtFDProd,
                    SUM(IF(FKType=3,Montant,0)) AS MtFDUtil,
                    SUM(IF(FKType=4,Montant,0)) AS MtFDCie,
                    SUM(IF(FKType=5,Montant,0)) AS MtFDSucc,
                    SUM(Montant) AS MtFDTotal
                    FROM `Frais` F 
                    LEFT JOIN `FraisDivers` FD ON (F.FKTypeFrais = FD.PKFraisDivers)
                    WHERE Montant <> 0
                    GROUP BY FKFicheClient,FKOper) AS F 
				 ON F.FKOper = O.PKOperation"";

IF TRIM(pChamps) = """" THEN 
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
ELSE 
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
END IF;
        
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"
        ' Registers the procedure under this name. Its FROM clause inner-joins Polices, both
        ' Clients aliases, Classes, Genres, CieDetails, Modules, Employers and LstCodeSousCodes,
        ' so an operation missing any of those rows is absent. The fee subquery drops zero amounts
        ' and sums per FKFicheClient and FKOper by FKType. Fees of 10 with type 1 and 5 with type
        ' 2 give MtFDCabinet 10, MtFDProd 5 and MtFDTotal 15, and a NULL type counts under
        ' MtFDAutre. Those sums appear only when pChamps names them, because the default list
        ' exposes only F_ columns.
        AddToDictio("SP_V_OperationDetailSiFraisDiver", objR)


        objR = New Routine
        objR.ChangeTab = False
        objR.RoutineType = e_RoutineType.StoredProc
        ' Same four positional TEXT parameters as the previous procedure, so the same argument
        ' strings can be sent to either name.
        objR.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Same assembly logic as the previous body, with a different join set. Cli and Ass are
        ' left joins, so an operation whose policy points to no client or insured row is kept with
        ' NULL Cli_ and Ass_ columns. DroitProducteurs is an inner join on producer, cabinet,
        ' succursale and module, so an operation needs a matching rights row on all four. There is
        ' no fee subquery. Prod, OperR and FC are joined, but none of their columns is in the
        ' default list, so they are reachable only through pChamps, pWhere, pGroup or pOrder.
        objR.RoutineDefinition = "BEGIN  
  
DECLARE pRequete TEXT;  
DECLARE pChampsDefault TEXT;  
  
SET pChampsDefault = ""`O`.`PkOperation`                      AS `O_PkOperation`,  
					`O`.`FKSuccursale`                       AS `O_FKSuccursale`,  
					`O`.`FKCabinet`                          AS `O_FKCabinet`,  
					`O`.`FKClient`                           AS `O_FKClient`,  
					`O`.`FKClasse`                           AS `O_FKClasse`,  
					`O`.`FKGenre`                            AS `O_FKGenre`,  
					`O`.`FKCie`                              AS `O_FKCie`,  
					`O`.`FkPolice`                           AS `O_FkPolice`,  
					`O`.`NumOperation`                       AS `O_NumOperation`,  
					`O`.`FKModule`                           AS `O_FKModule`,  
					`O`.`TypePol`                            AS `O_TypePol`,  
					`O`.`NoIARD`                             AS `O_NoIARD`,  
					`O`.`NoFacture`                          AS `O_NoFacture`,  
					`O`.`DateOp`                             AS `O_DateOp`,  
					`O`.`DateEff`                            AS `O_DateEff`,  
					`O`.`DatePeriode`                        AS `O_DatePeriode`,  
					`O`.`Code`                               AS `O_Code`,  
					`O`.`SousCode`                           AS `O_SousCode`,  
					`O`.`MontantBrut`                        AS `O_MontantBrut`,  
					`O`.`MontantComiComp`                    AS `O_MontantComiComp`,  
					`O`.`TauxComiComp`                       AS `O_TauxComiComp`,  
					`O`.`NonTaxable`                         AS `O_NonTaxable`,  
					`O`.`MontantTaxe`                        AS `O_MontantTaxe`,  
					`O`.`TauxTaxe`                           AS `O_TauxTaxe`,  
					`O`.`PkProducteur`                       AS `O_PkProducteur`,  
					`O`.`TauxComiProd`                       AS `O_TauxComiProd`,  
					`O`.`MontantComiProd`                    AS `O_MontantComiProd`,  
					`O`.`PKUser`                             AS `O_PKUser`,  
					`O`.`TauxComiUser`                       AS `O_TauxComiUser`,  
					`O`.`MontantComiUser`                    AS `O_MontantComiUser`,  
					`O`.`RaisonCode`                         AS `O_RaisonCode`,  
					`O`.`RaisonDesc`                         AS `O_RaisonDesc`,  
					`O`.`Honoraire`                          AS `O_Honoraire`,  
					`O`.`Hon1Type`                           AS `O_Hon1Type`,  
					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`,  
					`O`.`Hon1Montant`                        AS `O_Hon1Montant`,  
					`O`.`Hon2Type`                           AS `O_Hon2Type`,  
					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`,  
					`O`.`Hon2Montant`                        AS `O_Hon2Montant`,  
					`O`.`FDMontant`                          AS `O_FDMontant`,  
					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`,  
					`O`.`Reference`                          AS `O_Reference`,  
					`O`.`FkDownload`                         AS `O_FkDownload`,  
					`O`.`UpdateDate`                         AS `O_UpdateDate`,  
					`C`.`NomCourtFR`                         AS `C_NomCourtFR`,  
					`C`.`NomCourtEN`                         AS `C_NomCourtEN`,  
					`C`.`NomLongFR`                          AS `C_NomLongFR`,  
					`C`.`NomLongEN`                          AS `C_NomLongEN`,  
					`C`.`Adresse1`                           AS `C_Adresse1`,  
					`C`.`Adresse2`                           AS `C_Adresse2`,  
					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`,  
					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`,  
					`C`.`TelBurreau`                         AS `C_TelBurreau`,  
					`C`.`TelFax`                             AS `C_TelFax`,  
					`C`.`TelSansFrais`                       AS `C_TelSansFrais`,  
					`C`.`Courriel`                           AS `C_Courriel`,  
					`C`.`Website`                            AS `C_Website`,  
					`S`.`NomCourtFR`                         AS `S_NomCourtFR`,  
					`S`.`NomCourtEN`                         AS `S_NomCourtEN`,  
					`S`.`NomLongFR`                          AS `S_NomLongFR`,  
					`S`.`NomLongEN`                          AS `S_NomLongEN`,  
					`S`.`Adresse1`                           AS `S_Adresse1`,  
					`S`.`Adresse2`                           AS `S_Adresse2`,  
					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`,  
					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`,  
					`S`.`TelBurreau`                         AS `S_TelBurreau`,  
					`S`.`TelFax`                             AS `S_TelFax`,  
					`S`.`TelSansFrais`                       AS `S_TelSansFrais`,  
					`S`.`Courriel`                           AS `S_Courriel`,  
					`S`.`Website`                            AS `S_Website`,  
					`S`.`Code`                               AS `S_Code`,  
					`S`.`CodeGL`                             AS `S_CodeGL`,  
					`S`.`Proprietaire`                       AS `S_Proprietaire`,  
					`S`.`TauxInteret`                        AS `S_TauxInteret`,  
					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`,  
					`Cli`.`TypeClient`                       AS `Cli_TypeClient`,  
					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`,  
					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`,  
					`Cli`.`NomSalut`                         AS `Cli_NomSalut`,  
					`Cli`.`Nom`                              AS `Cli_Nom`,  
					`Cli`.`Prenom`                           AS `Cli_Prenom`,  
					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`,  
					`Cli`.`TelCell`                          AS `Cli_TelCell`,  
					`Cli`.`TelTrav`                          AS `Cli_TelTrav`,  
					`Cli`.`Telephone`                        AS `Cli_Telephone`,  
					`Cli`.`Sexe`                             AS `Cli_Sexe`,  
					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`,  
					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`,  
					`Cli`.`Occupation`                       AS `Cli_Occupation`,  
					`Cli`.`Employeur`                        AS `Cli_Employeur`,  
					`Cli`.`Adresse`                          AS `Cli_Adresse`,  
					`Cli`.`Rue`                              AS `Cli_Rue`,  
					`Cli`.`App`                              AS `Cli_App`,  
					`Cli`.`Ville`                            AS `Cli_Ville`,  
					`Cli`.`CodePostal`                       AS `Cli_CodePostal`,  
					`Cli`.`Province`                         AS `Cli_Province`,  
					`Cli`.`Pays`                             AS `Cli_Pays`,  
					`Cli`.`Courriel`                         AS `Cli_Courriel`,  
					`Cli`.`Antecedents`                      AS `Cli_Antecedents`,  
					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`,  
					`Cli`.`Contrat`                          AS `Cli_Contrat`,  
					`Cli`.`ContratNote`                      AS `Cli_ContratNote`,  
					`Cli`.`Annule`                           AS `Cli_Annule`,  
					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`,  
					`Cli`.`Consentement`                     AS `Cli_Consentement`,  
					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`,  
					`Cli`.`AttDe`                            AS `Cli_AttDe`,  
					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`,  
					`Ass`.`TypeClient`                       AS `Ass_TypeClient`,  
					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`,  
					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`,  
					`Ass`.`NomSalut`                         AS `Ass_NomSalut`,  
					`Ass`.`Nom`                              AS `Ass_Nom`,  
					`Ass`.`Prenom`                           AS `Ass_Prenom`,  
					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`,  
					`Ass`.`TelCell`                          AS `Ass_TelCell`,  
					`Ass`.`TelTrav`                          AS `Ass_TelTrav`,  
					`Ass`.`Telephone`                        AS `Ass_Telephone`,  
					`Ass`.`Sexe`                             AS `Ass_Sexe`,  
					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`,  
					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`,  
					`Ass`.`Occupation`                       AS `Ass_Occupation`,  
					`Ass`.`Employeur`                        AS `Ass_Employeur`,  
					`Ass`.`Adresse`                          AS `Ass_Adresse`,  
					`Ass`.`Rue`                              AS `Ass_Rue`,  
					`Ass`.`App`                              AS `Ass_App`,  
					`Ass`.`Ville`                            AS `Ass_Ville`,  
					`Ass`.`CodePostal`                       AS `Ass_CodePostal`,  
					`Ass`.`Province`                         AS `Ass_Province`,  
					`Ass`.`Pays`                             AS `Ass_Pays`,  
					`Ass`.`Courriel`                         AS `Ass_Courriel`,  
					`Ass`.`Antecedents`                      AS `Ass_Antecedents`,  
					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`,  
					`Ass`.`Contrat`                          AS `Ass_Contrat`,  
					`Ass`.`ContratNote`                      AS `Ass_ContratNote`,  
					`Ass`.`Annule`                           AS `Ass_Annule`,  
					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`,  
					`Ass`.`Consentement`                     AS `Ass_Consentement`,  
					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`,  
					`Ass`.`AttDe`                            AS `Ass_AttDe`,  
					`Cl`.`Classe`                            AS `Cl_Classe`,  
					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`,  
					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`,  
					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`,  
					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`,  
					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`,  
					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`,  
					`G`.`Classe`                             AS `G_Classe`,  
					`G`.`Genre`                              AS `G_Genre`,  
					`G`.`DescCourtFR`                        AS `G_DescCourtFR`,  
					`G`.`DescCourtEN`                        AS `G_DescCourtEN`,  
					`G`.`DescLongFR`                         AS `G_DescLongFR`,  
					`G`.`DescLongEN`                         AS `G_DescLongEN`,  
					`G`.`Orphelin`                           AS `G_Orphelin`,  
					`G`.`CodeCSIO`                           AS `G_CodeCSIO`,  
					`G`.`CustomOrder`                        AS `G_CustomOrder`,  
					`G`.`TauxTaxe`                           AS `G_TauxTaxe`,  
					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`,  
					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`,  
					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`,  
					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`,  
					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`,  
					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`,  
					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`,  
					`Ci`.`Code`                              AS `Ci_Code`,  
					`Ci`.`Rue`                               AS `Ci_Rue`,  
					`Ci`.`Ville`                             AS `Ci_Ville`,  
					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`,  
					`M`.`CodeModule`                         AS `M_CodeModule`,  
					`M`.`ModuleStart`                        AS `M_ModuleStart`,  
					`M`.`ModuleEnd`                          AS `M_ModuleEnd`,  
					`DP`.`NoPermi`                           AS `DP_NoPermi`,  
					`DP`.`Code`                              AS `DP_Code`,  
					`DP`.`Nom`                               AS `DP_Nom`,  
					`E`.`PKEmployer`                         AS `E_PKEmployer`,  
					`E`.`Prenom`                             AS `E_Prenom`,  
					`E`.`Nom`                                AS `E_Nom`,  
					CONCAT(TRIM(IFNULL(`E`.`Prenom`,'')), ' ', TRIM(IFNULL(`E`.`Nom`,'')))     AS `E_NomComplet`,  
					`E`.`EstActif`                           AS `E_EstActif`,  
					`E`.`DroitAdmin`                         AS `E_DroitAdmin`,  
					`E`.`DroitProd`                          AS `E_DroitProd`,  
					`E`.`DroitUtil`                          AS `E_DroitUtil`,  
					`E`.`CodeUtil`                           AS `E_CodeUtil`,  
					`E`.`Password`                           AS `E_Password`,  
					`E`.`Image`                              AS `E_Image`,  
					`E`.`Langue`                             AS `E_Langue`,  
					`E`.`FKCabinet`                          AS `E_FKCabinet`,  
					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`,  
					`E`.`Email`                              AS `E_Email`,  
					`E`.`Telephone`                          AS `E_Telephone`,  
					`E`.`TelBur`                             AS `E_TelBur`,  
					`E`.`TypeEmployer`                       AS `E_TypeEmployer`,  
					`E`.`UpdateDate`                         AS `E_UpdateDate`,  
					`P`.`PKPolice`                           AS `P_PKPolice`,  
					`P`.`PoliceNum`                          AS `P_PoliceNum`,  
					`P`.`FKCabinet`                          AS `P_FKCabinet`,  
					`P`.`FKSuccursales`                      AS `P_FKSuccursales`,  
					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`,  
					`P`.`FKFicheClient`                      AS `P_FKFicheClient`,  
					`P`.`FKClasse`                           AS `P_FKClasse`,  
					`P`.`FKGenre`                            AS `P_FKGenre`,  
					`P`.`FKModule`                           AS `P_FKModule`,  
					`P`.`FKClient`                           AS `P_FKClient`,  
					`P`.`FKAssure`                           AS `P_FKAssure`,  
					`P`.`FKEmployer`                         AS `P_FKEmployer`,  
					`P`.`FKCie`                              AS `P_FKCie`,  
					`P`.`DateEffective`                      AS `P_DateEffective`,  
					`P`.`DateEcheance`                       AS `P_DateEcheance`,  
					`P`.`DateCreation`                       AS `P_DateCreation`,  
					`P`.`FKMode`                             AS `P_FKMode`,  
					`P`.`Montant`                            AS `P_Montant`,  
					`P`.`PrimeTotal`                         AS `P_PrimeTotal`,  
					`P`.`NonTaxable`                         AS `P_NonTaxable`,  
					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`,  
					`P`.`Solde`                              AS `P_Solde`,  
					`P`.`Taxe`                               AS `P_Taxe`,  
					`P`.`TaxeTaux`                           AS `P_TaxeTaux`,  
					`P`.`Honoraire`                          AS `P_Honoraire`,  
					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`,  
					`P`.`CommissionMontant`                  AS `P_CommissionMontant`,  
					`P`.`Notes`                              AS `P_Notes`,  
					`P`.`Groupe`                             AS `P_Groupe`,  
					`P`.`NoPolice`                           AS `P_NoPolice`,  
					`P`.`SoldeTax`                           AS `P_SoldeTax`,  
					`P`.`SoldeHon`                           AS `P_SoldeHon`,  
					`P`.`SoldePrime`                         AS `P_SoldePrime`,  
					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`,  
					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`,  
					`P`.`UpdateDate`                         AS `P_UpdateDate`,  
					`P`.`Hon1Type`                           AS `P_Hon1Type`,  
					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`,  
					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`,  
					`P`.`Hon1Montant`                        AS `P_Hon1Montant`,  
					`P`.`Hon2Type`                           AS `P_Hon2Type`,  
					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`,  
					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`,  
					`P`.`Hon2Montant`                        AS `P_Hon2Montant`,  
					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`,  
					`LCSC`.`Code`                            AS `LCSC_Code`,  
					`LCSC`.`SousCode`                        AS `LCSC_SousCode`,  
					`LCSC`.`DescFR`                          AS `LCSC_DescFR`,  
					`LCSC`.`DescEN`                          AS `LCSC_DescEN`,  
					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`,  
					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`,  
					`LCSC`.`Actif`                           AS `LCSC_Actif`,  
					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`,  
					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`,  
					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,         
					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`,  
					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";  
  
	SET pRequete = ""FROM  `Operation` `O`  
					LEFT JOIN `Succursales` `S`  
					  ON `S`.`ID` = `O`.`FKSuccursale`  
					LEFT JOIN `Cabinets` `C`  
					  ON `O`.`FKCabinet` = `C`.`ID`  
					JOIN `Polices` `P`  
					  ON `P`.`PoliceNum` = `O`.`FkPolice`  
					  AND `P`.`FKFicheClient` = `O`.`FKClient`  
					LEFT JOIN `Clients` `Cli`  
					  ON `Cli`.`PKClient` = `P`.`FKClient`  
					LEFT JOIN `Clients` `Ass`  
					  ON `Ass`.`PKClient` = `P`.`FKAssure`  
					JOIN `Classes` `Cl`  
					  ON `O`.`FKClasse` = `Cl`.`PKClasse`  
					JOIN `Genres` `G`  
					  ON `O`.`FKGenre` = `G`.`PKGenre`  
					JOIN `CieDetails` `Ci`  
					  ON `Ci`.`PKCieDetail` = `O`.`FKCie`  
					JOIN `Modules` `M`  
					  ON `O`.`FKModule` = `M`.`PkModule`  
					JOIN `DroitProducteurs` `DP`  
					  ON `DP`.`FKEmployer` = `O`.`PkProducteur`  
					  AND `DP`.`FKCabinet` = `O`.`FKCabinet`  
					  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`  
					  AND `DP`.`FKModule` = `O`.`FKModule`  
					JOIN `Employers` `E`  
					  ON `E`.`PKEmployer` = `O`.`PKUser`  
					left JOIN `Employers` `Prod`  
					  ON Prod.`PKEmployer` = `O`.`PkProducteur`  
					JOIN `LstCodeSousCodes` `LCSC`  
					  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`  
					LEFT JOIN OperRaisons AS OperR   
					  ON O.RaisonCode = OperR.PKOperRaison 
				        LEFT JOIN FicheClient AS FC   
					  ON O.FKClient = FC.PKFicheClient"";  
  
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
	END IF;  
  
	PREPARE stmt FROM @pRequete;  
  
	EXECUTE stmt;  
END"
        ' Registers the second body under its own name. Its default list carries fewer CieDetails
        ' columns than the first procedure and adds Ci_UpdateDate. Code reading Ci_ or F_ columns
        ' by name must therefore match the procedure it calls.
        AddToDictio("SP_V_OperationDetail", objR)

        ' Next report key; only its table text is set in this method.
        pValue = "NoActivePolice"
        ' Table text for the report. The left join to Polices keeps a client file with no policy
        ' as one row whose P columns are NULL. A file with three policies produces three rows. The
        ' inner joins to Clients, to Employers on FKEmploye and to Profils drop any file lacking
        ' one of those rows.
        pCol = "FicheClient AS FC
LEFT JOIN Polices AS P
  ON P.`FKFicheClient` = FC.`PKFicheClient`
JOIN Clients AS C
  ON C.`PKClient` = FC.`FKClient`
JOIN Employers AS E
  ON E.PKEmployer = FC.`FKEmploye`
JOIN Profils AS Pr
  on Pr.PKProfil = FC.FKProfil"
        ' Stored under the Tables slot only; this method sets no select list for this key.
        UpdateRapportTable.UpdateTable(pValue, pCol, UpdateRapportCol.Tables)

        ' Redefines Employers.CurrentlyLoggedIn as a nullable TINYINT(1) with default 0, so
        ' employer rows inserted without that column get 0 rather than NULL.
        G_DBConnection.AlterColumnToTable("Employers", "CurrentlyLoggedIn", "TINYINT(1)", "ALTER TABLE `Employers` CHANGE `CurrentlyLoggedIn` `CurrentlyLoggedIn` TINYINT(1) DEFAULT 0 NULL;", False)

        'DIA-65
        objR = New Routine
        objR.ChangeTab = False
        ' Stored procedure type, needed because the body uses DECLARE, temporary tables and
        ' PREPARE/EXECUTE. In its FROM clause the CodeCSIOXML join matches the part of CCV.Code
        ' before the first hyphen, so a code 'X-Y' looks up 'X'. That table is read from the
        ' EvrorenPublic schema, not the current one.
        objR.RoutineType = e_RoutineType.StoredProc
        ' Same positional signature as the two operation procedures. A non-blank pChamps replaces
        ' the whole default list, including the derived and pivoted columns, but the temporary
        ' tables are still rebuilt on every call.
        objR.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each call first drops and rebuilds two temporary tables. They hold, per FKFicheClient
        ' and NoPolice, the highest DlSequence in CommProp and in HabiEmplacements, indexed on
        ' that pair for the joins. CommProp, CommChantier and CommCouvertures are then joined only
        ' at the CommProp maximum, and HabiEmplacements only at its own maximum; sequences 1, 2
        ' and 4 read only sequence 4. CommChantier uses IFNULL(...,0), so with no CommProp row it
        ' matches sequence 0. The inner join on EmetteurGroupe keeps a policy only if FIND_IN_SET
        ' finds its FKGenre in LstFKGenre, such as 7 in '3,7,9'.
        objR.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT; 
	DECLARE pChampsDefault TEXT; 
	
	DROP TEMPORARY TABLE IF EXISTS  CommPropMax;  
	CREATE TEMPORARY TABLE CommPropMax (`FKFicheClient` INT(11),  
	`NoPolice` INT(11),  
	`MaxSequence` INT(11),  
	INDEX (`FKFicheClient`, `NoPolice`));  
   
	INSERT INTO CommPropMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   
                      FROM `CommProp`
                      GROUP BY `FKFicheClient`,`NoPolice`);
                      
	DROP TEMPORARY TABLE IF EXISTS  HabiEmplacementMax;  
	CREATE TEMPORARY TABLE HabiEmplacementMax (`FKFicheClient` INT(11),  
	`NoPolice` INT(11),  
	`MaxSequence` INT(11),  
	INDEX (`FKFicheClient`, `NoPolice`));  
   
	INSERT INTO HabiEmplacementMax (FKFicheClient,NoPolice,MaxSequence) (SELECT `FKFicheClient`, `NoPolice`, MAX(`DlSequence`) AS `NbSin`   
                      FROM `HabiEmplacements`
                      GROUP BY `FKFicheClient`,`NoPolice`);
	
	SET pChampsDefault = ""C.`Rue`,
				REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
				TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
				TRIM(IFNULL(CC.App,'')) AS AppChantier,
				TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
				TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
				IFNULL(CA.`Display_EN`,'') AS AffectationEN,
				IFNULL(CA.`Display_FR`,'') AS AffectationFR,
				IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
				IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
				CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,
				CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,
				P.`NoPolice`, 
				TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
				C.`Ville`,
				C.`Province`,
				C.`CodePostal`,
               MIN(O.DateEff) AS DateEffOper,
               LCSC.CodeBordereaux,
               LCSC.DescMoyenFR,
               LCSC.DescMoyenEN,
               CP.Recette,
               GROUP_CONCAT(IF(CCV.`Code` IN (SELECT CodesXML FROM `CommCouvOrdre` WHERE Categ LIKE 'Responsabilité%'), CCV.Description, NULL)) AS DescOp,
				CP.`LimParSin`,
				CP.`LimParYear`,
				CP.`Franchise`,
				CP.`NbRepresentant`,
				CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
				CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
				(ROUND(CP.`PrimeAvantFlex`/((100 + CP.Flex)/100),0)) AS Prime,
				CP.`Flex`,
				CP.`PrimeAnnuel`,
				P.PrimeAnnuel AS AnnuelPolice,
				SUM(O.`MontantBrut`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantBrut,
				SUM(O.`FDMontant` + O.Honoraire) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Frais`,
				SUM(O.`MontantTaxe`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantTaxe,
				SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `Total`,
				SUM(O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS MontantComiComp,
				SUM(O.`MontantBrut` - O.`MontantComiComp`) * COUNT(DISTINCT O.`PkOperation`) / COUNT(*) AS `PrimeNette`,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Rue,NULL)) AS RueEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Ville,NULL)) AS VilleEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.Province,NULL)) AS ProvEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.CPostal, NULL)) AS CPEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrAffectation, NULL)) AS DescAffectEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.DescrRevetement, NULL)) AS DescRevEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.AnneeConst, NULL)) AS AnnConstEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.NbEtage, NULL)) AS NbEtageEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.MontantGlobal, NULL)) AS MntGlobalEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 1,HE.RegleProportionnel, NULL)) AS ReglePropEmp1,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Rue,NULL)) AS RueEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Ville,NULL)) AS VilleEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.Province,NULL)) AS ProvEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.CPostal, NULL)) AS CPEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrAffectation, NULL)) AS DescAffectEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.DescrRevetement, NULL)) AS DescRevEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.AnneeConst, NULL)) AS AnnConstEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.NbEtage, NULL)) AS NbEtageEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.MontantGlobal, NULL)) AS MntGlobalEmp2,
				GROUP_CONCAT(DISTINCT IF(HE.NoEmplacement = 2,HE.RegleProportionnel, NULL)) AS ReglePropEmp2,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`LimitGarantie`,NULL)) AS PropDmgLim,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2840-PersonalAdvertising',CCV.`LimitGarantie`,NULL)) AS PersLiability,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2841-MedicalPayments',CCV.`LimitGarantie`,NULL)) AS MedPaym,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`LimitGarantie`,NULL)) AS TTLLim,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2842-TenantsLegal',CCV.`Franchise`,NULL)) TTLFranch,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Franchise`,NULL)) AS Deductible,
				5000000 AS LimABC,
				2000000 AS ProdOper,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2867-QPF6',CCV.`LimitGarantie`,NULL)) AS FPQ6,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2837-BIPD',CCV.`Prime`,NULL)) AS CGLPrime,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Pourcent`,NULL)) AS PourEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`LimitGarantie`,NULL)) AS LimEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescEN`,NULL))  AS DescEquipEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`DescFR`,NULL)) AS DescEquipFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Franchise`,NULL)) AS FranchEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2688-ContEquipment',CCV.`Prime`,NULL)) AS PrimeEquip,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Pourcent`,NULL)) AS PourTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`LimitGarantie`,NULL)) AS LimTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescEN`,NULL)) AS DescToolEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`DescFR`,NULL)) AS DescToolFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Franchise`,NULL)) AS FranchTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2689-CET',CCV.`Prime`,NULL)) AS PrimeTool,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Pourcent`,NULL)) AS PourContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`LimitGarantie`,NULL)) AS LimContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescEN`,NULL)) AS DescContentEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`DescFR`,NULL)) AS DescContentFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Franchise`,NULL)) AS FranchContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2686-Contents',CCV.`Prime`,NULL)) AS PrimeContent,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Pourcent`,NULL)) AS PourRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`LimitGarantie`,NULL)) AS LimRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescEN`,NULL)) AS DescRentalEN,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`DescFR`,NULL)) AS DescRentalFR,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Franchise`,NULL)) AS FranchRental,
				GROUP_CONCAT(DISTINCT IF(CCV.`Code` = '2765-RentalIncome',CCV.`Prime`,NULL)) AS PrimeRental"";

	SET pRequete = ""FROM Operation AS O
			JOIN CieDetails AS CD
			  ON CD.PKCieDetail = O.FKCie
			JOIN Emetteur AS E
			  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies
			JOIN LstCodeSousCodes AS LCSC
			  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`
			JOIN Polices AS P
			  ON P.`FKFicheClient` = O.`FKClient`
			  AND P.`PoliceNum` = O.`FkPolice`
			JOIN Clients AS C
			  ON C.`PKClient` = P.`FKAssure`
			LEFT JOIN CommPropMax AS CPM
			  ON CPM.FKFicheClient = P.`FKFicheClient`
			  AND CPM.NoPolice = P.`PoliceNum`
			LEFT JOIN HabiEmplacementMax AS HEM
			  ON HEM.FKFicheClient = P.`FKFicheClient`
			  AND HEM.NoPolice = P.`PoliceNum`
			LEFT JOIN CommProp AS CP
			  ON CP.`FKFicheClient` = P.`FKFicheClient`
			  AND CP.`NoPolice` = P.`PoliceNum`
			  AND CP.`DlSequence` = CPM.MaxSequence
			LEFT JOIN CommChantier AS CC
			  ON CC.`FKFicheClient` = P.`FKFicheClient`
			  AND CC.`NoPolice` = P.`PoliceNum`
			  AND CC.`DlSequence` = IFNULL(CPM.MaxSequence,0)
			LEFT JOIN HabiEmplacements AS HE
			  ON HE.FKFicheClient = P.FKFicheClient
			  AND HE.NoPolice = P.PoliceNum
			  AND HE.DlSequence = HEM.MaxSequence
			LEFT JOIN `CommChantierChoix` AS CA
			  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`
			LEFT JOIN `CommChantierChoix` AS CT
			  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`
			LEFT JOIN `CommChantierChoix` AS CM
			  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`
			LEFT JOIN Employers AS EP
			  ON EP.`PKEmployer` = P.`FKEmployer`
			LEFT JOIN Classes AS CL
			  ON CL.`PKClasse` = P.`FKClasse`
			LEFT JOIN CommCouvertures AS CCV
			  ON CCV.`FKFicheClient` = P.`FKFicheClient`
			  AND CCV.`NoPolice` = P.`PoliceNum`
			  AND CCV.`DlSequence` = CPM.MaxSequence
			LEFT JOIN EvrorenPublic.CodeCSIOXML AS CSIO
			  ON CSIO.PKCodeCSIOXML = SUBSTRING(CCV.`Code`,1,INSTR(CCV.`Code`,'-') -1)
			JOIN `EmetteurGroupe` AS EG 
			  ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)"";
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
	END IF; 
   
	PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"
        ' Registers the procedure. Its default list mixes plain columns with MIN, SUM and
        ' GROUP_CONCAT, so with an empty pGroup the whole result folds into one row. The coverage
        ' and location joins repeat each operation, so sums are scaled by COUNT(DISTINCT
        ' PkOperation)/COUNT(*). Two operations of 100 and 50, each repeated four times, give 600
        ' × 2 / 8 = 150, which holds when every operation repeats equally. GROUP_CONCAT(DISTINCT
        ' IF(test, value, NULL)) turns one coverage code or location number into one column,
        ' skipping NULLs and duplicates. Prime divides PrimeAvantFlex by (100 + Flex)/100 and
        ' rounds, so 1100 with Flex 10 gives 1000.
        AddToDictio("SP_V_BordereauCombineComm", objR)

        ' Adds LstCodeSousCodes.CodeBordereaux and seeds it by Code: A gets 'END', R gets 'REN', N
        ' gets 'NEW' and X gets 'CXL'; every other code stays NULL. The procedure registered just
        ' above selects LCSC.CodeBordereaux. It prepares its query text only when called, so the
        ' column needs to exist by call time rather than at registration.
        G_DBConnection.AddColumnToTable("LstCodeSousCodes", "CodeBordereaux", "ALTER TABLE `LstCodeSousCodes` ADD COLUMN `CodeBordereaux` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NotesFR`;
UPDATE LstCodeSousCodes
SET CodeBordereaux = 'END'
WHERE `Code` = 'A';
UPDATE LstCodeSousCodes
SET CodeBordereaux = 'REN'
WHERE `Code` = 'R';
UPDATE LstCodeSousCodes
SET CodeBordereaux = 'NEW'
WHERE `Code` = 'N';
UPDATE LstCodeSousCodes
SET CodeBordereaux = 'CXL'
WHERE `Code` = 'X';", True, "DATABASE()")

        ' Report key for the select list below.
        pValue = "Payable_Ass"
        ' Select list naming aliases such as VMTF, Ci and Ass without declaring them, so it works
        ' only over a FROM clause that defines them. Payable is filled only when Ci.FKMode is 1,
        ' and Recevable only when it is 2; otherwise each is 0. FKMode 1, Tax 'Assureur', tax 9,
        ' gross 100, commission 15, IncCommissionPayable false and fees 5 give 5 + 9 + 100 − 15 =
        ' 99. FKMode 2, Tax 'Cabinet', tax 9, commission 15, Honoraire 20 and
        ' cabinet-plus-producer fees 4 give 48. Cli_NomComplet is built from the Ass columns.
        pCol = "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`), 0) AS Payable,
IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0) + `MontantComiComp` + O.Honoraire, 0) AS Recevable,
O.Honoraire AS Honoraire,
IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0) AS HonoraireCie,
Ci.NomCourtFR, 
Ci.NomCourtEN,
Ci.FKRegroupementDeCies"
        ' Stored under SelectColumns for Payable_Ass. In that list, HonoraireCie returns the fee
        ' only when HonPayedByCie is true, with NULL treated as false, and TPA carries the tax
        ' only when Ci.Tax is 'Assureur'.
        UpdateRapportTable.UpdateTable(pValue, pCol, UpdateRapportCol.SelectColumns)

        'Changment pour DIA-91
        G_DBConnection.AlterColumnToTable("QuickMessage", "MessageFR", "TEXT", "ALTER TABLE `QuickMessage`
  CHANGE `MessageFR` `MessageFR` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `MessageEN` `MessageEN` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        ' Repeats the last Sinistres backfill statement as a separate call, outside the
        ' column-adding step. Rows that still have a NULL SequenceAdded get DlSequence copied each
        ' time this method runs, including rows inserted after the column was first added.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `Sinistres`
SET SequenceAdded = DlSequence
WHERE SequenceAdded IS NULL;")

        'Changement pour DIA-72
        G_DBConnection.AddColumnToTable("Operation", "FKStatusPolicePrevious", "ALTER TABLE `Operation` ADD COLUMN `FKStatusPolicePrevious` INT(11) NULL AFTER `SousCode`;
UPDATE Operation AS O
JOIN LstCodeSousCodes AS LCSC
  ON LCSC.PKCodeSousCode = O.FkCodeSousCode
SET FKStatusPolicePrevious = LCSC.ChangeState
WHERE LCSC.`ChangeState` <> 0
  AND O.FKStatusPolicePrevious IS NULL;", True, "DATABASE()")


        ' Report key whose UI entry is set below.
        pValue = "PoliceEnVigueur"
        ' Seven comma-separated entries, written without spaces after the commas; one of them,
        ' Sous-Agent, contains a hyphen.
        pCol = "Producteur,Sous-Agent,User,TypePol,Assureur,Module,Succursale"
        ' Stored under the UI slot, the third kind of entry used in this method besides Tables and
        ' SelectColumns.
        UpdateRapportTable.UpdateTable(pValue, pCol, UpdateRapportCol.UI)

    End Sub

End Module
