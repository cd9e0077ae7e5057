Partial Public Module Changement_1_12

    ''' <summary>
    ''' Builds the policy-detail procedure for one client file, then adds the Couleur column to
    ''' CieDetails. The default field list reads CI.Couleur, so a call with blank pChamps fails with
    ''' an unknown-column error on any database that still lacks that column.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_73()

        ' Fields are set without New, which relies on Routine being a structure.
        Dim RoutineToAdd As Routine
        RoutineToAdd.ChangeTab = False
        RoutineToAdd.RoutineType = e_RoutineType.StoredProc
        ' pWhere and pGroup are pasted raw after the last join condition, which ends with the
        ' NS.NoPolice match. So pWhere must be empty or begin with WHERE, because a leading AND
        ' would only narrow that LEFT JOIN. pFicheClient is written into the default field list as
        ' a literal, so 42 yields "42 AS SubRequestFicheClient". A NULL pFicheClient makes that
        ' CONCAT return NULL, and PREPARE then fails.
        RoutineToAdd.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT, pFicheClient INT)"
        ' Both temporary tables are dropped and rebuilt on every call, so repeated calls in one
        ' session start clean, and the prepared statement sees them because it runs in the same
        ' session. SinistreTemp counts claims per policy number for pFicheClient only. FaceTemp
        ' uses UNION, which removes duplicate (client, policy) pairs before counting, so two
        ' AutoProp rows plus one HabiProp row give NbProp 1. Unmatched policies get NULL counts,
        ' so the second colour string is chosen. Financiers joins on FKFinancier only when FKMode
        ' is 1, otherwise on PaymentMethod.
        RoutineToAdd.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;  
DECLARE pChampsDefault TEXT;  
  
DROP TEMPORARY TABLE IF EXISTS  SinistreTemp; 
CREATE TEMPORARY TABLE SinistreTemp (`FKFicheClient` INT(11), 
  `NoPolice` INT(11), 
  `NbSin` INT(11), 
  INDEX (`FKFicheClient`, `NoPolice`)); 
  
INSERT INTO SinistreTemp (FKFicheClient,NoPolice,NbSin) (SELECT `FKFicheClient`, `NoPolice`, COUNT(`FKFicheClient`) AS `NbSin`  
                      FROM `Sinistres` WHERE Sinistres.FKFicheClient = pFicheClient 
                      GROUP BY `FKFicheClient`,`NoPolice`); 
  
DROP TEMPORARY TABLE IF EXISTS  FaceTemp; 
CREATE TEMPORARY TABLE FaceTemp (`FKFicheClient` INT(11), 
  `NoPolice` INT(11), 
  `NbProp` INT(11), 
  INDEX (`FKFicheClient`, `NoPolice`)); 
   
INSERT INTO FaceTemp (FKFicheClient, NoPolice, NbProp)  (SELECT AHCP.`FKFicheClient` AS `FKFicheClient`, 
                      AHCP.`NoPolice` AS `NoPolice`, 
                      COUNT(AHCP.`FKFicheClient`) AS `NbProp` 
                      FROM ((SELECT AP.`FKFicheClient` AS `FKFicheClient`,AP.`NoPolice` AS `NoPolice` FROM `AutoProp` AS AP WHERE AP.FKFicheClient = pFicheClient) UNION  
                            (SELECT HP.`FKFicheClient` AS `FKFicheClient`,HP.`NoPolice` AS `NoPolice` FROM `HabiProp` AS HP WHERE HP.FKFicheClient = pFicheClient) UNION  
                            (SELECT CP.`FKFicheClient` AS `FKFicheClient`,CP.`NoPolice` AS `NoPolice` FROM `CommProp` AS CP WHERE CP.FKFicheClient = pFicheClient)) AS AHCP 
                      GROUP BY AHCP.`FKFicheClient`,AHCP.`NoPolice`); 
   
SET pChampsDefault = CONCAT("" 
`P`.`PKPolice`           AS `PKPolice`,    
`P`.`PoliceNum`          AS `PoliceNumOrder`,    
CAST(`P`.`PoliceNum` AS CHAR CHARSET utf8) AS `PoliceNum`,    
`P`.`FKMode`             AS `FKMode`,    
`P`.`FKCabinet`          AS `FKCabinet`,    
`P`.`FKSuccursales`      AS `FKSuccursales`,    
`P`.`FKFicheClient`      AS `FKFicheClient`,    
`P`.`FKAssure`           AS `FKAssure`,    
`P`.`FKEmployer`         AS `FKEmployer`,    
`P`.`FKCie`              AS `FKCie`,    
`P`.`FKFinancier`        AS `FKFinancier`,    
`P`.`FKClasse`           AS `FKClasse`, 
`P`.`IsMaster`           AS `IsMaster`, 
IFNULL(`P`.`NoContractFinancement`,'') AS `F_NoContract`, 
CAST(`P`.`DateEffective` AS DATE) AS `DateEffective`,    
CAST(`P`.`DateEcheance` AS DATE) AS `DateEcheance`,    
DateDlk(CAST(`P`.`DateEcheance` AS DATE), 1) AS `DateEcheanceDlkEn`,    
DateDlk(CAST(`P`.`DateEcheance` AS DATE), 0) AS `DateEcheanceDlkFR`,    
CAST(`P`.`DateCreation` AS DATE) AS `DateCreation`,    
`P`.`Montant`            AS `Montant`,    
`P`.`PrimeTotal`         AS `PrimeTotal`,    
`P`.`PrimeAnnuel`        AS `PrimeAnnuel`,    
`P`.`SoldePrime`         AS `SoldePrime`,    
`P`.`SoldeNonTax`        AS `SoldeNonTax`,    
`P`.`SoldeTax`           AS `SoldeTax`,    
`P`.`SoldeHon`           AS `SoldeHon`,    
`P`.`Solde`              AS `Solde`,    
`P`.`SoldeAcompte`       AS `SoldeAcompte`, 
`P`.`Taxe`               AS `Taxe`,    
`P`.`Honoraire`          AS `Honoraire`,    
`P`.`CommissionPourcent` AS `CommissionPourcent`,    
`P`.`CommissionMontant`  AS `CommissionMontant`,    
`P`.`Notes`              AS `Notes`,    
`P`.`Groupe`             AS `Groupe`,    
`P`.`NoPolice`           AS `NoPolice`,    
`P`.`TaskDate`           AS `TaskDate`,    
`SP`.`NomCourtFR`        AS `SP_NomCourtFR`,    
`SP`.`NomCourtEN`        AS `SP_NomCourtEN`,    
`SP`.`NomLongFR`         AS `SP_NomLongFR`,    
`SP`.`NomLongEN`         AS `SP_NomLongEN`,    
`SP`.`Code`              AS `SP_Code`,    
`CL`.`DescCourtFR`       AS `CL_DescCourtFR`,   
`CL`.`DescCourtEN`       AS `CL_DescCourtEN`,    
`CL`.`DescLongFR`        AS `CL_DescLongFR`,   
`CL`.`DescLongEN`        AS `CL_DescLongEN`,   
`CL`.`Classe`            AS `CL_Classe`,    
`CI`.`NomCourtFR`        AS `CI_NomCourtFR`,    
`CI`.`NomCourtEN`        AS `CI_NomCourtEN`,    
`CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,    
`CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,    
`CI`.`NomLongFR`         AS `CI_NomLongFR`,    
`CI`.`NomLongEN`         AS `CI_NomLongEN`,    
`CI`.`Couleur`           AS `CI_Couleur`,    
`G`.`DescCourtFR`        AS `G_DescCourtFR`,   
`G`.`DescCourtEN`        AS `G_DescCourtEN`,   
`G`.`DescLongFR`         AS `G_DescLongFR`,    
`G`.`DescLongEN`         AS `G_DescLongEN`,    
`M`.`TextFR`             AS `M_TextFR`,    
`M`.`TextEN`             AS `M_TextEN`,    
`M`.`CodeFR`             AS `M_CodeFR`,    
`M`.`CodeEN`             AS `M_CodeEN`,   
IFNULL(`F`.`ShortCode`,'')  AS `F_ShortCode`,    
IF((`NP`.`NbProp` > 0) OR (`P`.`PWLien` IS NOT NULL AND `P`.`PWLien` <> ''),_utf8'0,0,200,0,1',_utf8'0,0,0,0,0') AS `GenreForeColor`,    
IF((`NS`.`NbSin` > 0),_utf8'0,180,0,0,1',_utf8'0,0,0,0,0') AS `LigneForeColor`,    
`P`.`PWLien`, 
  IF(P.HasScans,_utf8'255,255,255,0',_utf8'0') AS `ImageBackColor`, 
    "", pFicheClient, "" AS SubRequestFicheClient""); 
SET pRequete = CONCAT(""FROM `Polices` `P`         
          LEFT JOIN `lstStatusPolice` `SP`           
            ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`  
          LEFT JOIN `Classes` `CL`  
            ON `P`.`FKClasse` = `CL`.`PKClasse`  
          LEFT JOIN `CieDetails` `CI`         
            ON `P`.`FKCie` = `CI`.`PKCieDetail`  
          LEFT JOIN `Genres` `G`  
            ON `P`.`FKGenre` = `G`.`PKGenre`  
          LEFT JOIN Financiers AS F  
            ON F.PKFInancier = IF(P.FKMode = 1,P.FKFinancier,P.PaymentMethod)     
          LEFT JOIN `LstMode` `M`  
            ON `P`.`FKMode` = `M`.`PKMode`  
          LEFT JOIN FaceTemp AS `NP`  
            ON  `P`.`FKFicheClient` = `NP`.`FKFicheClient` AND  `P`.`PoliceNum` = `NP`.`NoPolice`       
          LEFT JOIN SinistreTemp AS `NS`  
            ON `P`.`FKFicheClient` = `NS`.`FKFicheClient`  
            AND `P`.`PoliceNum` = `NS`.`NoPolice`"");                         
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere, ""  "",pGroup);         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere, ""  "",pGroup);        END IF;                     
PREPARE stmt FROM @pRequete;  
  EXECUTE stmt;      

  END"

        ' The routine is only described above; AddToDictio receives it keyed by the procedure
        ' name, and the Couleur column is added afterwards in the same step.
        AddToDictio("SP_V_DetailsPolicesAvecCouleurs", RoutineToAdd)

        ' The ALTER is passed with the table and column it creates, in the same form as the other
        ' AddColumnToTable calls, and CI_Couleur in the default field list depends on it.
        G_DBConnection.AddColumnToTable("CieDetails", "Couleur", "ALTER TABLE `CieDetails` ADD COLUMN `Couleur` VARCHAR(15) NULL;", True, "DATABASE()")


    End Sub
    ''' <summary>
    ''' Zenmelia's part runs first because it inserts the SommaireAPGAMF report row, and Ixmelix's
    ''' part then passes that Ident to UpdateTable for its four description columns.
    ''' </summary>
    Private Sub Changement_1_12_78()
        ChangementZenmelia_1_12_78()
        ChangementIxmelix_1_12_78()
    End Sub
    ''' <summary>
    ''' Defines the simple-search procedure over clients, their files and their policies, and seeds
    ''' the SommaireAPGAMF report row when it is missing.
    ''' </summary>
    Private Sub ChangementZenmelia_1_12_78()

        Dim RoutineToAdd As Routine
        ' For a structure, assigning Nothing resets every field to its default before the ones
        ' below are set.
        RoutineToAdd = Nothing
        RoutineToAdd.ChangeTab = False
        RoutineToAdd.RoutineType = e_RoutineType.StoredProc
        ' Unlike the step-73 procedure, this one uses pOrder: the statement ends with pWhere,
        ' pGroup and pOrder in that order. pOrder must therefore carry its own ORDER BY. pWhere
        ' must be empty or begin with WHERE, since the text before it ends inside the Factures
        ' join condition.
        RoutineToAdd.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Rows are clients, not files. Each client repeats once per matching policy, active e-mail
        ' and invoice, and a client without a policy still appears once with NULL policy columns.
        ' Clients missing their file or relation row are dropped by the inner joins. With Nom 'B'
        ' and Prenom 'A', Nom_Complet_Client gives 'B, A' and Prenom_Complet_Client gives 'A B';
        ' with Nom blank, both give 'A'. Addresse_Complete is NULL if any address part is NULL.
        RoutineToAdd.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
SET pChampsDefault = "" `C`.`PKClient`       AS `PKClient`,
			  Trim(`C`.`Prenom`)         AS `Prenom_Client`,
			  Trim(`C`.`Nom`)            AS `Nom_Client`,
			  TRIM(IF(TRIM(`C`.`Nom`) <> '' AND TRIM(`C`.`Prenom`) <> '', CONCAT(`C`.`Nom`,_utf8', ',`C`.`Prenom`), IF(TRIM(`C`.`Nom`) <> '',`C`.`Nom`, `C`.`Prenom`))) AS `Nom_Complet_Client`,
			  TRIM(IF(TRIM(`C`.`Prenom`) <> '' AND TRIM(`C`.`Nom`) <> '',CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`), IF(TRIM(`C`.`Prenom`) <> '',`C`.`Prenom`, `C`.`Nom`))) AS `Prenom_Complet_Client`,
			  `C`.`Telephone`      AS `Telephone`,
			  `C`.`Rue`            AS `Rue`,
			  `C`.`App`            AS `App`,
			  `C`.`Ville`          AS `Ville`,
			  `C`.`CodePostal`     AS `CodePostal`,
			  `C`.`Province`       AS `Province`,
			  `C`.`TelCell`        As `TelCell`,
			  `C`.`TelTrav`        AS `TelTrav`,
			  CONCAT(`C`.`Rue`,_utf8' ',`C`.`App`,_utf8', ',`C`.`Ville`,_utf8', ',`C`.`CodePostal`,_utf8', ',`C`.`Province`) AS `Addresse_Complete`,
			  (EM.`eMail`)         AS `Courriel`,
			  `FC`.`FKCabinet`     AS `Cabinet`,
			  `FC`.`FKCabinet`     AS `FkCabinet`,
			  `RI`.`DescFR`        AS `Ri_DescFR`,
			  `RI`.`DescEN`        AS `Ri_DescEN`,
			  `FC`.`PKFicheClient` AS `No_Fiche_Client`,
			  `P`.`PoliceNum`      AS `PoliceNum`,
			  `P`.`NoPolice`       AS `NoPolice`,
			  `Statut`.`DescFR`    AS `Statut_DescFR`,
			  `Statut`.`DescEN`    AS `Statut_DescEN`,
			  `S1`.`NomLongFR`     AS `S1_NomLongFR`,
			  `S1`.`NomLongEN`     AS `S1_NomLongEN`,
			  `S1`.`ID`            AS `S1_ID`,
			  `S2`.`NomLongFR`     AS `S2_NomLongFR`,
			  `S2`.`NomLongEN`     AS `S2_NomLongEN`,
			  `S2`.`ID`            AS `S2_ID`,
			  `M1`.`CodeModule`    AS `M1_CodeModule`,
			  `M2`.`CodeModule`    AS `M2_CodeModule`,
			  `M1`.`PkModule`      AS `M1_PkModule`,
			  `M2`.`PkModule`      AS `M2_PkModule`,
			  `E1`.`PKEmployer`    AS `E1_PkProd`,
			  `E2`.`PKEmployer`    AS `E2_PkProd`,
			  CONCAT(`E1`.`Prenom`,_utf8' ',`E1`.`Nom`) AS `E1_Producteur`,
			  CONCAT(`E2`.`Prenom`,_utf8' ',`E2`.`Nom`) AS `E2_Producteur`,
			  PR.`Code` AS CodeProfil,
			  PR.DescFR AS ProfilFR,
			  PR.DescEN AS ProfilEN,
			  FC.`Reference` AS FC_Reference"";
SET pRequete = ""FROM  `Clients` `C`
		LEFT JOIN eMail AS EM
		  ON EM.FKClient = C.PKClient and EM.Actif AND EM.FaceType = 0 AND EM.FKProp = 0
		JOIN `FicheClient` `FC`
		  ON `C`.`FKFicheClient` = `FC`.`PKFicheClient`
		JOIN `LstRelationIndividu` `RI`
		  ON `C`.`FKRelIndividu` = `RI`.`PKRelIndividu`
		LEFT JOIN `Polices` `P`
		  ON `FC`.`PKFicheClient` = `P`.`FKFicheClient`
		LEFT JOIN `LstStatut` `Statut`
		  ON `Statut`.`PKStatut` = `P`.`FKStatusPolice`
		LEFT JOIN `Succursales` `S1`
		  ON `S1`.`ID` = `P`.`FKSuccursales`
		LEFT JOIN `Succursales` `S2`
		  ON `S2`.`ID` = `FC`.`FKSucc`
		LEFT JOIN `Modules` `M1`
		  ON `M1`.`PkModule` = `P`.`FKModule`
		LEFT JOIN `Modules` `M2`
		  ON `M2`.`PkModule` = `FC`.`FKModule`
		LEFT JOIN `Employers` `E1`
		  ON `E1`.`PKEmployer` = `FC`.`FKEmploye`
		LEFT JOIN `Employers` `E2`
		  ON `E2`.`PKEmployer` = `P`.`FKEmployer`
		LEFT JOIN Profils AS PR
		  ON FC.FKProfil = PR.PKProfil
		LEFT JOIN Factures AS F
		  ON F.FkFicheClient = P.FKFicheClient
		  AND F.PKPolice = P.PoliceNum"";
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
END IF;
  
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
  
END"

        AddToDictio("SP_V_SimpleSearch", RoutineToAdd)

        ' Checking the Ident first keeps reruns to a single SommaireAPGAMF row.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'SommaireAPGAMF'") = 0 Then
            ' The \r\n and \' sequences are MySQL string escapes, and VB passes the backslashes
            ' through unchanged. The report groups by insurer grouping, producer and genre. It
            ' sums MontantBrut as MontantPrime and MontantComiComp as MontantComm, and its HAVING
            ' drops any group whose premium sum is 0. Its four descriptions are rewritten
            ' afterwards by the Ixmelix step-78 UpdateTable calls.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
values('0','SommaireAPGAMF','Sommaire par Assureur,Producteur & ligne police','Sommaire par Assureur,Producteur & ligne police','Sommaire par Assureur,Producteur & ligne police','Sommaire par Assureur,Producteur & ligne police','Ci_NomLongFR,Ci_NomLongEN,Ci_NomMoyenFR,Ci_NomMoyenEN,Ci_NomCourtFR,Ci_NomCourtEN,E_PKEmployer,E_Prenom,E_Nom,E_NomCompletCl_Classe,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,MontantPrime,MontantComm,DP_NoPermi,DP_Code,DP_Nom','Ci_NomLongFR,Ci_NomLongEN,Ci_NomMoyenFR,Ci_NomMoyenEN,Ci_NomCourtFR,Ci_NomCourtEN,E_PKEmployer,E_Prenom,E_Nom,E_NomCompletCl_Classe,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,MontantPrime,MontantComm,DP_NoPermi,DP_Code,DP_Nom','Ci.NomLongFR                         AS Ci_NomLongFR, \r\nCi.NomLongEN                         AS Ci_NomLongEN, \r\nCi.NomMoyenFR                        AS Ci_NomMoyenFR, \r\nCi.NomMoyenEN                        AS Ci_NomMoyenEN, \r\nCi.NomCourtFR                        AS Ci_NomCourtFR, \r\nCi.NomCourtEN                        AS Ci_NomCourtEN, \r\nProd.PKEmployer                         AS E_PKEmployer, \r\nProd.Prenom                             AS E_Prenom, \r\nProd.Nom                                AS E_Nom, \r\nCONCAT(Prod.Prenom, \' \', Prod.Nom)     AS E_NomComplet,\r\nCl.Classe                            AS Cl_Classe, \r\nCl.DescCourtFR                       AS Cl_DescCourtFR, \r\nCl.DescCourtEN                       AS Cl_DescCourtEN, \r\nCl.DescLongFR                        AS Cl_DescLongFR, \r\nCl.DescLongEN                        AS Cl_DescLongEN, \r\nG.Genre                              AS G_Genre, \r\nG.DescCourtFR                        AS G_DescCourtFR, \r\nG.DescCourtEN                        AS G_DescCourtEN, \r\nG.DescLongFR                         AS G_DescLongFR, \r\nG.DescLongEN                         AS G_DescLongEN, \r\nSUM(O.MontantBrut) 			 AS MontantPrime, \r\nSUM(O.MontantComiComp) 		 AS MontantComm, \r\nDP.NoPermi                           AS DP_NoPermi, \r\nDP.Code                              AS DP_Code, \r\nDP.Nom                               AS DP_Nom','SP_V_OperationDetail','LCSC.GroupFacture','GROUP BY Ci.FKRegroupementDeCies,O.PkProducteur,G.Genre','HAVING MontantPrime<>0',NULL,NULL,NULL,NULL,NULL,'Date,DatePer,Producteur,Assureur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-08-25 16:34:13');")
        End If

    End Sub

    ''' <summary>
    ''' Seeds the call-summary report and a UNITE code only when they are missing, then rewrites
    ''' report descriptions; those UpdateTable calls run on every pass.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_78()

        ' The guard on Ident keeps reruns to one SommairePlacementAppel row.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'SommairePlacementAppel'") = 0 Then
            ' Etat and the TD lookup read FKFicheClient the same way: NULL is not placed (-1), 0
            ' is ignored, and any positive value is placed, so 57 maps to cd 1. A call is outgoing
            ' when Calling equals CalledExtension or Called. The employee is FKEmployer, else
            ' whoever had a log session on the called extension covering StartTime. A session with
            ' no LogFermeture counts until the midnight that ends its opening day. Durations are
            ' summed in seconds, so 3725 seconds shows as 01h 02m.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
VALUES('0','SommairePlacementAppel','Sommaire des appels placés et non placés','Summary of calls placed and unplaced','Sommaire des appels placés et non placés','Summary of calls placed and unplaced',NULL,NULL,'DISTINCT \r\nTRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')),\' \',TRIM(IFNULL(E.`Nom`,\'\')))) AS NomEmployer, \r\nIF(B2.Calling = B2.CalledExtension OR Calling = Called, \'Sortant\', \'Entrant\') AS TypeDappel, \r\nIF(ISNULL(B2.FKFicheClient),\'NonPlace\',IF(B2.FKFicheClient=0,\'Ignore\',\'Place\')) AS Etat,\r\nTIME_FORMAT(SEC_TO_TIME(SUM(B2.Duration)),\'%Hh %im\') AS TempDAppelStr,\r\nCOUNT(*) AS nbAppel,\r\nTD.DescFR,\r\nTD.DescEN','B2B2C AS B2\r\n	LEFT JOIN EmployerLog AS EL\r\n	  ON EL.`B2B2CPoste` = B2.`CalledExtension`\r\n	  AND B2.`StartTime` BETWEEN EL.`LogOuverture` AND IFNULL(EL.`LogFermeture`,DATE_FORMAT(ADDDATE(EL.`LogOuverture`, 1),\'%Y-%m-%d 00:00:00\'))\r\n	LEFT JOIN Employers AS E\r\n	  ON E.`PKEmployer` = IFNULL(B2.FKEmployer, EL.`FKEmploye`)\r\n	LEFT JOIN Employers AS ET\r\n	  ON ET.`PKEmployer` = B2.`FKEmployerTransferer`\r\n	LEFT JOIN ( SELECT -1 AS cd, \'Non placé\' AS DescFr, \'Not placed\' AS DescEn UNION SELECT 0 AS cd, \'Ignoré\' AS DescFr, \'Ignored\' AS DescEn UNION SELECT 1 AS cd, \'Placé\' AS DescFr, \'Placed\' AS DescEn ) AS TD ON  TD.cd=IF(B2.FKFicheClient>0,1,IFNULL(B2.FKFicheClient,-1))\r\n','TYPE = \'CDR\'','GROUP BY NomEmployer, TypeDappel,Etat',NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,User','ChampDateEffName','User',NULL,NULL,NULL,'B2.StartTime',NULL,NULL,NULL,NULL,'IFNULL(B2.FKEmployer, EL.`FKEmploye`)',NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-08-19 14:12:27');")

        End If

        ' CodeNonCSIO is read and written in the EvrorenPublic schema rather than the current one,
        ' and the guard keeps a single ADD/UNITE row there.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = 'ADD' AND CODE='UNITE';", 0) = 0 Then
            ' \' is MySQL's escape for the apostrophe, and VB leaves the backslash in place.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeNonCSIO` (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`) 
VALUES('ADD','UNITE','Unité','Unit',NULL,NULL,NULL,'A vérifier',NULL);")
        End If


        ' Each call names a report Ident, the new text and the column it goes into. SommaireAPGAMF
        ' receives matching French and English text in both its Desc and DescTxt columns.
        UpdateRapportTable.UpdateTable("SansPapier", "Documents qui sont placés dans les clients", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("SansPapier", "Documents that are placed in the customers", UpdateRapportCol.DescTxtEN)
        UpdateRapportTable.UpdateTable("SommaireAPGAMF", "Sommaire par Assureur, Producteur, Ligne police", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("SommaireAPGAMF", "Summary by Insurer, Producer, Line policy", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("SommaireAPGAMF", "Sommaire par Assureur, Producteur, Ligne police", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("SommaireAPGAMF", "Summary by Insurer, Producer, Line policy", UpdateRapportCol.DescTxtEN)
        ' For SommairePlacementAppel only DescTxtEN changes, so its DescEN keeps the text from the
        ' insert above.
        UpdateRapportTable.UpdateTable("SommairePlacementAppel", "Summary of calls places and unplaced", UpdateRapportCol.DescTxtEN)

    End Sub

    ''' <summary>
    ''' Step 80 consists only of Maxime's changes.
    ''' </summary>
    Private Sub changement_1_12_80()

        ChangementMaxime_1_12_80()

    End Sub

End Module
