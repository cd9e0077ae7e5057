Imports BelmeRen.mEvroren
Imports FonctionCSharp

Partial Module Changement_1_19

    ''' <summary>
    ''' One upgrade step, run as a single sequence. Only the LogType entry and the premium-finance
    ''' codes are guarded by count checks. Those checks keep a second run from adding duplicate rows
    ''' for them. The other statements always run.
    ''' </summary>
    Private Sub ChangementIxmelix_1_19_40()

        ' Key 75 acts as the marker. Once it exists, neither the insert nor the delete below runs
        ' again. So a row 74 that still carries the conversion text after that point is never
        ' removed by this step.
        If G_DBConnection.GetDataScalar("SELECT COUNT(PKLogType) FROM LogType WHERE PKLogType = 75", 1) = 0 Then
            ' The new row is inserted before the old one is deleted, so the conversion entry is
            ' present in LogType between the two statements. The French text must stay identical
            ' to the one matched by the DELETE below, or the old row survives.
            G_DBConnection.ExecuteNonQueryDistant("insert into `LogType` (`PKLogType`, `DescFR`, `DescEN`) values('75','Convertion oper Avenant en Nouvelle','Convert op from Policy change to new');")
            ' The delete matches on both key and French text, so a row 74 holding any other
            ' description is left untouched.
            G_DBConnection.ExecuteNonQueryDistant("DELETE FROM LogType WHERE PKLogType=74 AND DescFR='Convertion oper Avenant en Nouvelle';")
        End If

        ' AjouterQuand is filled by the server at insert time. FaitQuand has no default and stays
        ' NULL until a later update sets it. DECIMAL(12,2) holds at most 10 digits before the
        ' point, so amounts are capped at 9999999999.99. A DATETIME column with a
        ' CURRENT_TIMESTAMP default needs a MySQL server that accepts that default on DATETIME.
        G_DBConnection.CreateTableWhitSql("DistributionVolume",
                                      "CREATE TABLE `DistributionVolume` (   
  `PKDistributionVolume` INT(11) NOT NULL AUTO_INCREMENT, 
  `FKFicheClient` INT(11), 
  `NomClient` VARCHAR(200), 
  `PoliceNum` INT(11), 
  `AvecOper` TINYINT(1), 
  `DateOper` DATE, 
  `PKProdOld` INT(11), 
  `PKProdNew` INT(11), 
  `MontantPrime` DECIMAL(12,2), 
  `MontantComiComp` DECIMAL(12,2), 
  `PKFaitPar` INT(11), 
  `AjouterQuand` DATETIME DEFAULT CURRENT_TIMESTAMP, 
  `FaitQuand` DATETIME, 
  PRIMARY KEY (`PKDistributionVolume`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;",
                                  "0", "DATABASE()")

        ' One row records an operation, a producer and a time. No unique key covers FKOperation
        ' with FKProducteur, so the table itself does not stop the same pair from being recorded
        ' more than once.
        G_DBConnection.CreateTableWhitSql("DistributionVolumeOperFait",
                                      "CREATE TABLE `DistributionVolumeOperFait` (   
  `PKDistributionVolumeOperFait` INT(11) NOT NULL AUTO_INCREMENT, 
  `FKOperation` INT(11), 
  `FKProducteur` INT(11), 
  `FaitQuand` DATETIME, 
  PRIMARY KEY (`PKDistributionVolumeOperFait`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;",
                                  "0", "DATABASE()")

        ' Three stages build the report. tmpRapport sums gross premium and commission per genre
        ' and keeps only genres whose premium total is not zero. tmpRapportT folds those rows into
        ' one row of grand and per-class totals. The final SELECT attaches that single row to each
        ' genre row through LEFT JOIN ON TRUE. Example: two class A genres at 300 and 100, and
        ' nothing else, give 75.00 and 25.00 for both PourcentPrime and PourcentPrimeClasse. A
        ' class other than A, C or P divides by 0, which MySQL returns as NULL. The {0} slot
        ' follows LCSC.GroupFacture, so the text filling it supplies both the operator and the
        ' value.
        UpdateRapportTable.UpdateTable("SommaireLignePol",
                           "-- Creer la table de base 
CREATE TEMPORARY TABLE tmpRapport AS 
SELECT  
	Cl.Classe AS Cl_Classe, 
	Cl.DescCourtFR AS Cl_DescCourtFR, 
	Cl.DescCourtEN AS Cl_DescCourtEN, 
	Cl.DescLongFR AS Cl_DescLongFR, 
	Cl.DescLongEN AS Cl_DescLongEN, 
	G.Genre AS G_Genre, 
	G.DescCourtFR AS G_DescCourtFR, 
	G.DescCourtEN AS G_DescCourtEN, 
	G.DescLongFR AS G_DescLongFR, 
	G.DescLongEN AS G_DescLongEN, 
	SUM(O.MontantBrut) AS MontantPrime, 
	SUM(O.MontantComiComp) AS MontantComm 
 
FROM  `Operation` `O`   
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
	LEFT JOIN `Employers` `Prod`   
	  ON Prod.`PKEmployer` = `O`.`PkProducteur`   
	JOIN `LstCodeSousCodes` `LCSC`   
	  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`   
	LEFT JOIN OperRaisons AS OperR    
	  ON O.RaisonCode = OperR.PKOperRaison  
	LEFT JOIN FicheClient AS FC    
	  ON O.FKClient = FC.PKFicheClient 
WHERE LCSC.GroupFacture {0}  
GROUP BY G.PKGenre 
HAVING MontantPrime<>0; 
 
-- Creer caculer les totaux 
CREATE TEMPORARY TABLE tmpRapportT AS 
SELECT  
	SUM(MontantPrime) AS TotalPrime, SUM(MontantComm) AS TotalComm, 
	SUM(IF(Cl_Classe='A',MontantPrime,0)) AS TotalPrimeAuto, SUM(IF(Cl_Classe='A',MontantComm,0)) AS TotalCommAuto, 
	SUM(IF(Cl_Classe='C',MontantPrime,0)) AS TotalPrimeComm, SUM(IF(Cl_Classe='C',MontantComm,0)) AS TotalCommComm, 
	SUM(IF(Cl_Classe='P',MontantPrime,0)) AS TotalPrimeHabi, SUM(IF(Cl_Classe='P',MontantComm,0)) AS TotalCommHabi 
FROM tmpRapport; 
 
-- Ajouter les Pourcentage 
SELECT  
	R.*, 
	ROUND(MontantPrime/TotalPrime*100.0,2) AS PourcentPrime, 
	ROUND(MontantPrime/IF(Cl_Classe='A',TotalPrimeAuto,IF(Cl_Classe='C',TotalPrimeComm,IF(Cl_Classe='P',TotalPrimeHabi,0)))*100.0,2) AS PourcentPrimeClasse, 
	ROUND(MontantComm/TotalComm*100.0,2) AS PourcentComm, 
	ROUND(MontantComm/IF(Cl_Classe='A',TotalCommAuto,IF(Cl_Classe='C',TotalCommComm,IF(Cl_Classe='P',TotalCommHabi,0)))*100.0,2) AS PourcentCommClasse 
FROM tmpRapport AS R  
LEFT JOIN tmpRapportT AS T ON TRUE; 
 
DROP TEMPORARY TABLE tmpRapport; 
DROP TEMPORARY TABLE tmpRapportT;", UpdateRapportCol.Tables)

        ' SelectColumns and FooterSum are cleared. The Tables value above is a complete script
        ' with its own final SELECT and its own percentages.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "", UpdateRapportCol.SelectColumns)
        ' Sets the SpecialVisualize column of the same SommaireLignePol entry to the literal
        ' WhereFormatAnd. Each call in this group passes the report name, a value and the column
        ' to write. The five calls after the Tables one each name a different column, and none
        ' uses another's result, so their order among themselves carries no dependency. The report
        ' name must be spelled exactly as in the Tables call, or the call addresses a different
        ' name. Within the Tables script, the only placeholder is {0} after LCSC.GroupFacture, and
        ' nothing in the script text reads this setting directly.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "WhereFormatAnd", UpdateRapportCol.SpecialVisualize)
        ' The totals come from tmpRapportT inside the Tables script. It sums the genre rows only
        ' after the HAVING filter has run, so a genre whose premium sums to zero adds nothing to
        ' TotalPrime or TotalComm, even when it carries commission. Example: a genre with premium
        ' 0 and commission 40 is dropped from tmpRapport, so its 40 is missing from TotalComm, and
        ' every PourcentComm is computed against the smaller total. A genre with a premium of -50
        ' and 50 across two operations also nets to zero and is dropped the same way.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "", UpdateRapportCol.FooterSum)
        ' French title for the report. The English one is written by the next call, and each title
        ' is set in its own call, so a change to one does not change the other. Both must be
        ' edited together to keep the two languages describing the same output. Neither title
        ' holds a {n} slot, unlike the Tables text, whose single slot carries the GroupFacture
        ' filter. Each output row of the script is one genre, keyed by G.PKGenre, with the class
        ' code and descriptions carried beside it.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "Sommaire des facture par Ligne police", UpdateRapportCol.DescTxtFR)
        ' English counterpart of the French title above, stored under DescTxtEN for the same
        ' SommaireLignePol entry. Like the French text, it is a fixed literal with no
        ' placeholders. Whatever language a reader sees, the figures under it come from the same
        ' Tables script and the same genre grouping. The wording names invoices, matching the
        ' script's only filter slot, which follows LCSC.GroupFacture. If that filter or grouping
        ' changes, both titles need to be reviewed together.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "Summary of the invoice by policy line", UpdateRapportCol.DescTxtEN)

        ' This text follows the FROM of the generated query. The first branch, grouped per
        ' FKPourEntity, is joined by UNION ALL to a detail select, and both branches take the same
        ' {0} filter. CodeGL prefers FKCodeSource and falls back to FKCodeDestination only when
        ' the source is 0. The cheque procedure below uses the opposite preference. So an
        ' operation with both codes set is classed under different accounts in the two places.
        ' Amounts on codes {4}, {6} and {8} are negated. Each pair then sums as the first code
        ' minus the second. Example: {3} at 50 and {4} at 20 give MontantAE 30. A NoReference
        ' starting with REV- flips the sign again, so a reversal of 100 cancels an original of
        ' 100. A reversal on {4} is flipped twice and ends up positive. MontantRetenu is gross
        ' ({1} plus {11}) less net ({2}). Example: gross 1000 and net 700 give 300. A row with no
        ' pay-type configuration has a NULL SectionPaye. It is treated as RetenuesEtDroits, so it
        ' adds to MontantBrut only through codes {1} or {11}.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                           "GLOperation AS GO 
JOIN GLTransaction AS GT  
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction` 
JOIN GLEmployer AS GE 
  ON GE.`PKGLEmployer` = GO.`FKPourEntity` 
WHERE {0} 
GROUP BY GO.`FKPourEntity` 
UNION ALL 
SELECT  
GO.FKPourEntity, 
GO.DateEffective, 
DateDlk(GO.DateEffective,0) AS DisplayDateFR, 
DateDlk(GO.DateEffective,1) AS DisplayDateEN, 
GO.NoCheque, 
SUM(IF(GO.CodeGL = {1} OR IFNULL(GO.SectionPaye,'RetenuesEtDroits') <> 'RetenuesEtDroits' OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut, 
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission, 
SUM(IF(GO.CodeGL = {1} OR GO.CodeGL = {11}, GO.Amount, IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu, 
SUM(IF(GO.SectionPaye = 'RetenuesEtDroits', GO.Amount, 0)) AS MontantRetenuSupp, 
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet, 
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE, 
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ, 
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP, 
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed, 
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv, 
0 AS NeeToBeBold 
FROM 
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte, 
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL, 
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount, 
       `DatePeriode`, 
       `DateEffective`, 
       FKPourEntity, 
       FKGLTransaction, 
       GPTC.SectionPaye 
FROM GLOperation 
LEFT JOIN `GLConfigurationPayeTypeCompte` AS GPTC 
  ON GPTC.PKGLConfigurationPayeTypeCompte = FKGLConfigurationPayeTypeCompte) AS GO 
JOIN GLTransaction AS GT 
  ON GT.`PKGLTransaction` = GO.FKGLTransaction 
WHERE {0}", UpdateRapportCol.Tables)

        ' This is the footer row. Its DateEffective is one day after the latest detail date, so a
        ' sort on that column places the total after the details. NeeToBeBold is 1 here and 0 on
        ' the detail rows. The amount expressions must stay identical to those in the Tables text
        ' above, or the footer stops matching the rows. Unlike the detail branch, this select also
        ' joins GLCode. Operations whose code has no GLCode row are therefore left out of the
        ' total but still appear as details.
        UpdateRapportTable.UpdateTable("DetailsEmp",
           "SELECT  
GO.FKPourEntity, 
ADDDATE(MAX(GO.DateEffective),1) AS DateEffective, 
'Total' AS DisplayDateFR, 
'Total' AS DisplayDateEN, 
'' AS NoCheque, 
SUM(IF(GO.CodeGL = {1} OR IFNULL(GO.SectionPaye,'RetenuesEtDroits') <> 'RetenuesEtDroits' OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut, 
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission, 
SUM(IF(GO.CodeGL = {1} OR GO.CodeGL = {11}, GO.Amount, IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu, 
SUM(IF(GO.SectionPaye = 'RetenuesEtDroits', GO.Amount, 0)) AS MontantRetenuSupp, 
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet, 
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE, 
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ, 
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP, 
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed, 
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv, 
1 AS NeeToBeBold 
FROM 
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte, 
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL, 
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount, 
       `DatePeriode`, 
       `DateEffective`, 
       FKPourEntity, 
       FKGLTransaction, 
       GPTC.SectionPaye 
FROM GLOperation 
LEFT JOIN `GLConfigurationPayeTypeCompte` AS GPTC 
  ON GPTC.PKGLConfigurationPayeTypeCompte = FKGLConfigurationPayeTypeCompte) AS GO 
JOIN GLTransaction AS GT 
  ON GT.`PKGLTransaction` = GO.FKGLTransaction 
JOIN GLCode AS GC 
  ON GC.PKGLCode = GO.CodeGL 
WHERE {0}", UpdateRapportCol.FooterSum)

        ' Registers SP_V_InfoChequeGL. The procedure joins SELECT, the column list, the joins and
        ' pWhere into @pRequete, then runs it with PREPARE, so pWhere is pasted in as is and must
        ' carry the WHERE clause and any grouping. FIND_IN_SET links a cheque to the operations of
        ' each transaction key in its comma list. The amount is spelled out through FLOOR and
        ' modulo lookups in ChiffreEnLettre. Example: 1234567.89 gives millions 1, thousands 234,
        ' hundreds 567 and cents 89, and a part with no matching key is left out. RPAD pads the
        ' words with dashes to at least 55 characters. AE, RRQ and RQAP each take the total
        ' account less the employer account.
        AddToDictio("SP_V_InfoChequeGL", New Routine() With {
                    .ChangeTab = False,
                    .RoutineType = e_RoutineType.StoredProc,
                    .RoutineVariables = "(pWhere TEXT)",
                    .RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;  
    DECLARE pChampsDefault TEXT;  
      
    SET pChampsDefault = ""RPAD(TRIM(CONCAT(  
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',  
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',    
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',    
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))  
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,  
			  RPAD(TRIM(CONCAT(  
  			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',    
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',    
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',    
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))   
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,  
			  CONCAT(RPAD(TRIM(CONCAT(  
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',  
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',    
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',    
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))   
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR ,  
			  CONCAT(RPAD(TRIM(CONCAT(  
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',    
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',    
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',    
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))   
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN,  
			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,   
			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,   
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,   
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,   
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,   
			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,   
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`,  
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4,  
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,   
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,   
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,   
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2,  
			  FLOOR(GH.Amount) AS Chiffre,   
			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR,  
			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN,  
			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents,  
			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,   
			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr,  
			  GH.`NoCheque`,  
			  GH.`OrderTo`,  
			  GH.`Amount`,  
			  GH.`Rue`,  
			  GH.`App`,  
			  GH.`Ville`,  
			  GH.`Province`,  
			  GH.`CodePostal`,  
  			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut,  
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet,  
			  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission, 
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode AND GPTC.DescFR = 'Vacance', GO.Amount,0)) AS MontantVacance, 
			  SUM(IF(IFNULL(GPTC.`SectionPaye`,'') = 'RetenuesEtDroits', GO.Amount,0)) AS RetenuSupp, 
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE,  
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP,  
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ,  
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed,  
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv,  
			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			    
			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure,  
			GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture,  
			  IF(`PourEntityType`='Employer',CONCAT(GE.`Salaire`,''),'') AS TauxHoraire"";  
			    
	SET pRequete = ""FROM GLCheque AS GH  
			JOIN GLOperation AS GO  
			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`)  
			JOIN GLTransaction AS GT  
			  ON GO.`FKGLTransaction` = GT.PKGLTransaction  
			JOIN GLCode AS GC  
			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination)  
			JOIN GLConfiguration AS GCF  
			  ON GCF.FKGLGestion = GC.FKGLGestion 
			LEFT JOIN GLConfigurationPayeTypeCompte AS GPTC 
			  ON GPTC.PKGLConfigurationPayeTypeCompte = GO.FKGLConfigurationPayeTypeCompte 
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil  
			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000)  
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil  
			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000)  
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho  
			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000)  
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent  
			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000))  
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous   
			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1)  
           LEFT JOIN GLInvoice AS GI  
             ON GI.PKGLInvoice = GT.FKGLInvoice  
			LEFT JOIN `GLEmployer` AS GE ON GH.`FKPourEntity` = GE.`PKGLEmployer`"";  
			    
	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere); 
                      
        PREPARE stmt FROM @pRequete;  
	EXECUTE stmt;  
END"
})

        ' Stores the UI list for SommaireLignePol as one comma-separated string with no spaces
        ' around the commas. None of the six names appears as a placeholder in the Tables script.
        ' That script's only slot is {0}, right after LCSC.GroupFacture, so within the script text
        ' a condition can only enter there. The script already joins Succursales, Modules,
        ' CieDetails and the producer's Employers row as Prod, so columns of those tables can be
        ' used in such a condition. Prod is a LEFT JOIN, but the inner DroitProducteurs join on
        ' O.PkProducteur already drops any operation without a matching producer right.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "Date,DatePer,Producteur,Assureur,Module,Succursale", UpdateRapportCol.UI)

        ' The seed rows go in with the same SQL text as the CREATE. Keys are given explicitly and
        ' skip a few values. AUTO_INCREMENT starts at 264, right after the highest seeded key, so
        ' new rows never collide with the seeded ones. Apostrophes in the data are escaped with a
        ' backslash, which MySQL reads as an escape unless NO_BACKSLASH_ESCAPES is set.
        G_DBConnection.CreateTableWhitSql("CommCouvOrdre",
"CREATE TABLE `CommCouvOrdre` ( 
  `PKCommCouvOrdre` INT(11) NOT NULL AUTO_INCREMENT, 
  `Groupe` VARCHAR(255) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL, 
  `Codes` VARCHAR(255) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL, 
  `Categ` VARCHAR(255) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL, 
  `CodesXML` VARCHAR(255) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL, 
  PRIMARY KEY (`PKCommCouvOrdre`) 
) ENGINE=INNODB AUTO_INCREMENT=264 DEFAULT CHARSET=utf8; 
/*Data for the table `CommCouvOrdre` */ 
INSERT  INTO `CommCouvOrdre`(`PKCommCouvOrdre`,`Groupe`,`Codes`,`Categ`,`CodesXML`) VALUES  
(1,'Commercial - Crime Coverage and Endorsement Codes','Dommage au bâtiment','Biens','2796-DmgToBuilding'), 
(2,'Commercial - Liability Coverage and Endorsement Codes','Dommage aux biens - formule étendue','Biens','2833-BFPropertyDamage'), 
(3,'Commercial - Property Coverage and Endorsement Codes','Comptes clients','Biens','2664-AcctsReceivable'), 
(4,'Commercial - Property Coverage and Endorsement Codes','Bâtiment','Biens','2670-Building'), 
(5,'Commercial - Property Coverage and Endorsement Codes','Contenu','Biens','2686-Contents'), 
(6,'Commercial - Property Coverage and Endorsement Codes','Tremblement de terre','Biens','2706-Earthquake'), 
(7,'Commercial - Property Coverage and Endorsement Codes','Inondation','Biens','2716-Flood'), 
(8,'Commercial - Property Coverage and Endorsement Codes','Emplacements nouvellement acquis','Biens','2741-NAL'), 
(9,'Commercial - Property Coverage and Endorsement Codes','Biens nouvellement acquis','Biens','2742-NAP'), 
(10,'Commercial - Property Coverage and Endorsement Codes','Contenu de bureau','Biens','2743-OfficeContents'), 
(11,'Commercial - Property Coverage and Endorsement Codes','Biens hors des lieux assurés','Biens','2757-PAF'), 
(12,'Commercial - Property Coverage and Endorsement Codes','Valeur à neuf','Biens','2766-REP'), 
(13,'Commercial - Property Coverage and Endorsement Codes','Valeur locative','Biens','2762-RRV'), 
(14,'Commercial - Property Coverage and Endorsement Codes','Assurance contre les refoulements d\'égout','Biens','2770-SewerBackup'), 
(15,'Commercial - Property Coverage and Endorsement Codes','Vitres/glaces','Biens','2719-Glass'), 
(16,'Commercial - Property Coverage and Endorsement Codes','Biens divers','Biens','2730-MiscProperty'), 
(17,'Commercial - Property Coverage and Endorsement Codes','Biens situés sur des emplacements temporaires','Biens','2756-PTL'), 
(18,'Commercial - Property Coverage and Endorsement Codes','Marchandises','Biens','2775-Stock'), 
(19,'Commercial - Property Coverage and Endorsement Codes','Dépollution','Biens','2703-DEN'), 
(20,'Commercial - Property Coverage and Endorsement Codes','Déblaiement','Biens','2704-DRL'), 
(21,'Commercial - Property Coverage and Endorsement Codes','Archives et documents de valeur','Biens','2782-ValuablePapers'), 
(22,'Commercial - Property Coverage and Endorsement Codes','Panne','Biens','2668-Breakdown'), 
(23,'Commercial - Property Coverage and Endorsement Codes','Avenant - Franchise Dommages causés par l\'eau','Biens','2783-WaterDmgDed'), 
(24,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','Assurance contre le bris des machines','Équipement','2786-Boiler'), 
(25,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','Assurance contre les pertes d\'exploitation','Équipement','2790-CBN'), 
(26,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','Assurance contre le bris d\'équipements','Équipement','2787-EquipmentBreakdown'), 
(27,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Autre','Équipement','2694-CEO'), 
(28,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Outils d\'entrepreneurs','Équipement','2689-CET'), 
(29,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Machinerie lourde','Équipement','2690-CHE'), 
(30,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Équipement léger','Équipement','2691-CLE'), 
(31,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Équipement divers','Équipement','2692-CME'), 
(32,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs','Équipement','2688-ContEquipment'), 
(33,'Commercial - Property Coverage and Endorsement Codes','Équipement','Équipement','2709-Equipment'), 
(34,'Commercial - Property Coverage and Endorsement Codes','Perte réelle encourue','Pertes d\'exploitations','2665-ALS'), 
(35,'Commercial - Property Coverage and Endorsement Codes','Pertes de bénéfices bruts éventuelles','Pertes d\'exploitations','2687-CBI'), 
(36,'Commercial - Property Coverage and Endorsement Codes','Pertes indirectes','Pertes d\'exploitations','2685-ConsequentialLoss'), 
(37,'Commercial - Property Coverage and Endorsement Codes','Frais supplémentaires','Pertes d\'exploitations','2713-ExExpense'), 
(38,'Commercial - Property Coverage and Endorsement Codes','Garantie contre les pertes d\'exploitation - Formule manuscrite','Pertes d\'exploitations','2727-MBI'), 
(39,'Commercial - Property Coverage and Endorsement Codes','Revenus de location','Pertes d\'exploitations','2765-RentalIncome'), 
(40,'Commercial - Property Coverage and Endorsement Codes','Protection contre l\'inflation','Pertes d\'exploitations','2724-Inflation'), 
(41,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie I - Détournements (employés)','Crime (Vol)','2805-AgreementI'), 
(42,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie IV - Contrefaçon de mandats d\'argent et de billets de banque','Crime (Vol)','2811-AgreementIV'), 
(43,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie V - Contrefaçon préjudiciable aux déposants','Crime (Vol)','2812-AgreementV'), 
(44,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie VI - Garantie contre la contrefaçon de cartes de crédit','Crime (Vol)','2813-AgreementVI'), 
(45,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie VII - Coffret de sûreté - Biens dans des coffrets de sûreté','Crime (Vol)','2814-AgreementVII'), 
(46,'Commercial - Crime Coverage and Endorsement Codes','Argent et valeurs','Crime (Vol)','2817-BFMS'), 
(47,'Commercial - Crime Coverage and Endorsement Codes','Contrefaçon de cartes de crédit','Crime (Vol)','2792-CCF'), 
(48,'Commercial - Crime Coverage and Endorsement Codes','Avenant - Vol et détournement - Formule libre','Crime (Vol)','2800-FFC'), 
(49,'Commercial - Crime Coverage and Endorsement Codes','Vol avec effraction de coffres-forts','Crime (Vol)','2825-SafeBurglary'), 
(50,'Commercial - Crime Coverage and Endorsement Codes','Formulaire de garantie - Vols et détournements divers','Crime (Vol)','2816-MiscCrimeForm'), 
(51,'Commercial - Property Coverage and Endorsement Codes','Dommage aux bâtiments causé par le vol','Crime (Vol)','2777-TDB'), 
(52,'Commercial - Liability Coverage and Endorsement Codes','Assuré additionnel','Responsabilité civile','2828-AdditionalInsured'), 
(53,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile Pollution Accidentelle','Responsabilité civile','2830-APL'), 
(54,'Commercial - Liability Coverage and Endorsement Codes','Couverture A - Responsabilité civile dommages corporels et dommages matériels','Responsabilité civile','2837-BIPD'), 
(55,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile des avantages sociaux','Responsabilité civile','2848-EmpBenefits'), 
(56,'Commercial - Liability Coverage and Endorsement Codes','Couverture C - Frais médicaux','Responsabilité civile','2841-MedicalPayments'), 
(57,'Commercial - Liability Coverage and Endorsement Codes','Couverture B - Responsabilité civile préjudices personnels et préjudices découlant de la publicité','Responsabilité civile','2840-PersonalAdvertising'), 
(58,'Commercial - Liability Coverage and Endorsement Codes','FAQ6 - Responsabilité civile automobile - formule des non-propriétaires du Québec','Responsabilité civile','2867-QPF6'), 
(59,'Commercial - Liability Coverage and Endorsement Codes','Couverture D - Responsabilité civile locative','Responsabilité civile','2842-TenantsLegal'), 
(60,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Compensation Volontaire ($100 d\'indemnité hebdomadaire)','Responsabilité civile','2883-VoluntaryComp'), 
(61,'Commercial - Professional Liability Coverage and Endorsement Codes','Salon de beauté/coiffure','Responsabilité civile profesionnelle','2893-BeautyParlours'), 
(62,'Commercial - Professional Liability Coverage and Endorsement Codes','Administrateurs d\'habitations en copropriété','Responsabilité civile profesionnelle','2890-CondoDirectorsOfficers'), 
(63,'Commercial - Professional Liability Coverage and Endorsement Codes','Administrateurs et dirigeants','Responsabilité civile profesionnelle','2891-DirectorsOfficers'), 
(64,'Commercial - Professional Liability Coverage and Endorsement Codes','Pharmaciens','Responsabilité civile profesionnelle','2892-Druggists'), 
(65,'Commercial - Professional Liability Coverage and Endorsement Codes','Directeurs de funérailles','Responsabilité civile profesionnelle','2894-FuneralDirectors'), 
(66,'Commercial - Professional Liability Coverage and Endorsement Codes','Avenant de responsabilité professionnel divers','Responsabilité civile profesionnelle','2896-MiscProfessional'), 
(67,'Commercial - Professional Liability Coverage and Endorsement Codes','Avenant responsabilité professionnelles -  Entrepreneurs de pompes funèbres','Responsabilité civile profesionnelle','2895-Morticians'), 
(68,'Commercial - Professional Liability Coverage and Endorsement Codes','Institutions religieuses - Counselling ','Responsabilité civile profesionnelle','2897-ReligiousConselling'), 
(69,'Commercial - Professional Liability Coverage and Endorsement Codes','Vétérinaires','Responsabilité civile profesionnelle','2898-Veterinarians'), 
(70,'Commercial - Liability Coverage and Endorsement Codes','Exclusion Abus et Molestation','Responsabilité civile (Autres)','2827-AbuseMolestExcl'), 
(71,'Commercial - Liability Coverage and Endorsement Codes','Avenant Extension Préjudice imputable à la publicité','Responsabilité civile (Autres)','2829-AdvertisingEnd'), 
(72,'Commercial - Liability Coverage and Endorsement Codes','Exclusion amiante, moisissure et champignons ','Responsabilité civile (Autres)','2831-Asbestos'), 
(73,'Commercial - Liability Coverage and Endorsement Codes','Assurance contractuelle globale','Responsabilité civile (Autres)','2832-BlanketContractual'), 
(74,'Commercial - Liability Coverage and Endorsement Codes','Assuré additionnel - Fournisseur Assurance globale Formule étendue','Responsabilité civile (Autres)','2886-BVAI'), 
(75,'Commercial - Liability Coverage and Endorsement Codes','Clause d\'annulation - 60 jours','Responsabilité civile (Autres)','2834-Cancellation60'), 
(76,'Commercial - Liability Coverage and Endorsement Codes','Clause d\'annulation - 90 jours','Responsabilité civile (Autres)','2835-Cancellation90'), 
(77,'Commercial - Liability Coverage and Endorsement Codes',' Exclusion erreurs et omissions logiciels','Responsabilité civile (Autres)','2838-CompSoftEOExcl'), 
(78,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité patronale éventuelle','Responsabilité civile (Autres)','2836-ContingentEL'), 
(79,'Commercial - Liability Coverage and Endorsement Codes','Exclusion cyber terrorisme','Responsabilité civile (Autres)','2843-CyberTerrorism'), 
(80,'Commercial - Liability Coverage and Endorsement Codes','Employés comme assurés additionnels','Responsabilité civile (Autres)','2849-EmpAdditionalInsured'), 
(81,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile des employeurs relatives aux dommages corporels','Responsabilité civile (Autres)','2850-EmployersBI'), 
(82,'Commercial - Liability Coverage and Endorsement Codes','Assurance supplémentaire erreurs et omissions','Responsabilité civile (Autres)','2856-ErrorsAndOmissions'), 
(83,'Commercial - Liability Coverage and Endorsement Codes','Avenant sur la responsabilité civile - Formule libre','Responsabilité civile (Autres)','2852-FFL'), 
(84,'Commercial - Liability Coverage and Endorsement Codes','Extension - Dépenses relatives à la lutte contre les incendies de forêt','Responsabilité civile (Autres)','2851-FireFighting'), 
(85,'Commercial - Liability Coverage and Endorsement Codes','Sous-limite champignons','Responsabilité civile (Autres)','2853-Fungi'), 
(86,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Extension de la responsabilité pour les garages','Responsabilité civile (Autres)','2854-GarageExt'), 
(87,'Commercial - Liability Coverage and Endorsement Codes','Entrepreneurs indépendants','Responsabilité civile (Autres)','2858-IndContractors'), 
(88,'Commercial - Liability Coverage and Endorsement Codes','Assuré additionnel - Bailleur','Responsabilité civile (Autres)','2888-LEAI'), 
(89,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile environnementale limitée','Responsabilité civile (Autres)','2859-LimitedEnvironmental'), 
(90,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile de l\'hôte - (boissons alcoolisées','Responsabilité civile (Autres)','2855-LiquorLiability'), 
(91,'Commercial - Liability Coverage and Endorsement Codes','Assuré additionnel - Lieux assurés loués','Responsabilité civile (Autres)','2887-LPAI'), 
(92,'Commercial - Liability Coverage and Endorsement Codes','Assurance supplémentaire fautes professionnelles','Responsabilité civile (Autres)','2857-Malpractice'), 
(93,'Commercial - Liability Coverage and Endorsement Codes','Formule de garantie des responsabilités civiles diverses','Responsabilité civile (Autres)','2860-MiscLiabilityForm'), 
(94,'Commercial - Liability Coverage and Endorsement Codes','F.A.O.. No 98A Avenant conducteur exclu','Responsabilité civile (Autres)','2861-OEF98A'), 
(95,'Commercial - Liability Coverage and Endorsement Codes','F.A.O. No 98B Avenant -  Réduction de la garante pour les locataires ou conducteurs véhicules loués à bail','Responsabilité civile (Autres)','2862-OEF98B'), 
(96,'Commercial - Liability Coverage and Endorsement Codes','Assuré additionnel - Propriétaires, Locataires ou Entrepreneur','Responsabilité civile (Autres)','2889-OLCAI'), 
(97,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile pollution','Responsabilité civile (Autres)','2863-Pollution'), 
(98,'Commercial - Liability Coverage and Endorsement Codes','Responsabilité civile des lieux assurés','Responsabilité civile (Autres)','2864-Premises'), 
(99,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Exclusion Erreurs et Omissions Services d\'Imprimerie','Responsabilité civile (Autres)','2865-PrintEOExcl'), 
(100,'Commercial - Liability Coverage and Endorsement Codes','Couverture A - Produits-Total des opérations effectuées','Responsabilité civile (Autres)','2839-ProductsCompletedOps'), 
(101,'Commercial - Liability Coverage and Endorsement Codes','FAQ99 - Excluant véhicule loué à long terme','Responsabilité civile (Autres)','2866-QEF99'), 
(102,'Commercial - Liability Coverage and Endorsement Codes','Clause sur la responsabilité réciproque','Responsabilité civile (Autres)','2868-Reciprocol'), 
(103,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Extension Destruction & Démolition (Rip & Tear)','Responsabilité civile (Autres)','2869-RipTear'), 
(104,'Commercial - Liability Coverage and Endorsement Codes','FAS94 - Dommages aux véhicules loués - Tous risques','Responsabilité civile (Autres)','2870-SEF94'), 
(105,'Commercial - Liability Coverage and Endorsement Codes','FAS94 - Dommages aux véhicules loués - Collision ou versement','Responsabilité civile (Autres)','2871-SEF94B'), 
(106,'Commercial - Liability Coverage and Endorsement Codes','FAS94 - Dommages aux véhicules loués - Accidents sans collision ni versement','Responsabilité civile (Autres)','2872-SEF94C'), 
(107,'Commercial - Liability Coverage and Endorsement Codes','FAS94 - Dommages aux véhicules loués - Risques spécifiés','Responsabilité civile (Autres)','2873-SEF94D'), 
(108,'Commercial - Liability Coverage and Endorsement Codes','FAS96 - Responsabilité civile assumée par contrat - formule des non-propriétaires','Responsabilité civile (Autres)','2874-SEF96'), 
(109,'Commercial - Liability Coverage and Endorsement Codes','FAS97 - Opération par un assuré désigné - formule des non-propriétaires','Responsabilité civile (Autres)','2875-SEF97'), 
(110,'Commercial - Liability Coverage and Endorsement Codes','FAS99 - Excluant véhicule loué à long terme','Responsabilité civile (Autres)','2876-SEF99'), 
(111,'Commercial - Liability Coverage and Endorsement Codes','FPS6 - Responsabilité civile automobile - formule des non-propriétaires','Responsabilité civile (Autres)','2877-SPF6'), 
(112,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Résiliation','Responsabilité civile (Autres)','2879-Termination'), 
(113,'Commercial - Liability Coverage and Endorsement Codes','Exclusion terrorisme','Responsabilité civile (Autres)','2880-Terrorism'), 
(114,'Commercial - Liability Coverage and Endorsement Codes','Exclusion Totale - Pollution ','Responsabilité civile (Autres)','2881-TotalPollutionExcl'), 
(115,'Commercial - Liability Coverage and Endorsement Codes','Volontaires comme assurés additionnels','Responsabilité civile (Autres)','2882-VolAdditionalInsured'), 
(116,'Commercial - Liability Coverage and Endorsement Codes','Avenant - Garantie Soudage, découpage et flamme à découvert','Responsabilité civile (Autres)','2884-WeldingEnd'), 
(117,'Commercial - Liability Coverage and Endorsement Codes','Garantie mondiale','Responsabilité civile (Autres)','2885-WorldWideCoverage'), 
(118,'Commercial - Property Coverage and Endorsement Codes','Honoraires des comptables','Biens (Autres)','2663-ACF'), 
(119,'Commercial - Property Coverage and Endorsement Codes','Règlements - Augmentation du coût de construction','Biens (Autres)','2674-BCC'), 
(120,'Commercial - Property Coverage and Endorsement Codes','Règlements - Démolition et frais de déblaiement - Partie intacte du bâtiment','Biens (Autres)','2673-BDD'), 
(121,'Commercial - Property Coverage and Endorsement Codes','Règlements - Valeur de la partie intacte du bâtiment','Biens (Autres)','2675-BUP'), 
(122,'Commercial - Property Coverage and Endorsement Codes','Règlements - Formule globale','Biens (Autres)','2672-ByLaws'), 
(123,'Commercial - Property Coverage and Endorsement Codes','Copropriétaires - Partie privative','Biens (Autres)','2677-CCU'), 
(124,'Commercial - Property Coverage and Endorsement Codes','Équipements d\'entrepreneurs - Avenant Garantie Location d\'Équipement','Biens (Autres)','2680-CERC'), 
(125,'Commercial - Property Coverage and Endorsement Codes','Avenant Valeur à neuf applicable à l\'équipement de l\'entrepreneur','Biens (Autres)','2681-CERE'), 
(126,'Commercial - Property Coverage and Endorsement Codes','Équipement de l\'entrepreneur - Remboursement de location','Biens (Autres)','2682-CERR'), 
(127,'Commercial - Property Coverage and Endorsement Codes','Marchandises - Réparation d\'appareils ménagers','Biens (Autres)','2698-CGA'), 
(128,'Commercial - Property Coverage and Endorsement Codes','Marchandises - Nettoyeurs et buanderies','Biens (Autres)','2699-CGD'), 
(129,'Commercial - Property Coverage and Endorsement Codes','Marchandises - Façonniers','Biens (Autres)','2700-CGG'), 
(130,'Commercial - Property Coverage and Endorsement Codes','Marchandises - Autre','Biens (Autres)','2701-CGO'), 
(131,'Commercial - Property Coverage and Endorsement Codes','Marchandises - Nettoyage de tapis et moquette','Biens (Autres)','2702-CGR'), 
(132,'Commercial - Property Coverage and Endorsement Codes','Copropriétaires - Améliorations de la partie privative','Biens (Autres)','2678-CIB'), 
(133,'Commercial - Property Coverage and Endorsement Codes','Limitation du montant d\'assurance cigarettes et tabac','Biens (Autres)','2683-CigarettesEnd'), 
(135,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Équipement d\'entrepreneurs municipaux','Biens (Autres)','2693-CMC'), 
(136,'Commercial - Property Coverage and Endorsement Codes','Les billets de banque, la monnaie et les timbres','Biens (Autres)','2697-CMS'), 
(137,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Équipement portatif','Biens (Autres)','2695-CPE'), 
(138,'Commercial - Property Coverage and Endorsement Codes','Copropriétaires','Biens (Autres)','2676-CUO'), 
(139,'Commercial - Property Coverage and Endorsement Codes','Équipement d\'entrepreneurs - Compacteur de déchets','Biens (Autres)','2696-CWC'), 
(140,'Commercial - Property Coverage and Endorsement Codes','Perte de bénéfices bruts - Formule étendue - Salaires ordinaires','Biens (Autres)','2712-EBO'), 
(141,'Commercial - Property Coverage and Endorsement Codes','Outils des employés','Biens (Autres)','2708-EMT'), 
(143,'Commercial - Property Coverage and Endorsement Codes','Assurance flottante des risques d\'exposition','Biens (Autres)','2710-Exhibition'), 
(144,'Commercial - Property Coverage and Endorsement Codes','Pertes de bénéfices bruts - Formule étendue','Biens (Autres)','2711-ExtendedForm'), 
(145,'Commercial - Property Coverage and Endorsement Codes','Frais de service d\'incendie','Biens (Autres)','2715-FDC'), 
(146,'Commercial - Property Coverage and Endorsement Codes','Avenant des pertes d\'exploitation - Formule libre','Biens (Autres)','2717-FFB'), 
(147,'Commercial - Property Coverage and Endorsement Codes','Avenant des biens - Formule libre','Biens (Autres)','2718-FFP'), 
(148,'Commercial - Property Coverage and Endorsement Codes','Assurance flottante des objets d\'art','Biens (Autres)','2714-FineArts'), 
(149,'Commercial - Property Coverage and Endorsement Codes','Gains bruts','Biens (Autres)','2720-GEA'), 
(150,'Commercial - Property Coverage and Endorsement Codes','Gains bruts - Salaires ordinaires','Biens (Autres)','2721-GOP'), 
(151,'Commercial - Property Coverage and Endorsement Codes','Revenus de location bruts','Biens (Autres)','2722-GRE'), 
(152,'Commercial - Property Coverage and Endorsement Codes','Améliorations ','Biens (Autres)','2723-IMP'), 
(153,'Commercial - Property Coverage and Endorsement Codes','Frais juridiques','Biens (Autres)','2726-LEFEE'), 
(155,'Commercial - Property Coverage and Endorsement Codes','Média','Biens (Autres)','2729-Media'), 
(156,'Commercial - Property Coverage and Endorsement Codes','Transport des biens par camion - Propriétaires','Biens (Autres)','2739-MotorTruckCargo'), 
(157,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Caméras','Biens (Autres)','2731-MPC'), 
(158,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Distributeurs d\'essence','Biens (Autres)','2733-MPG'), 
(159,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Ordinateurs portatifs','Biens (Autres)','2734-MPL'), 
(160,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Tracteur de pelouse','Biens (Autres)','2735-MPL'), 
(161,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Instruments de musique','Biens (Autres)','2736-MPM'), 
(162,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Autre','Biens (Autres)','2737-MPO'), 
(163,'Commercial - Property Coverage and Endorsement Codes','Biens divers - Téléphones cellulaires','Biens (Autres)','2732-MPP'), 
(164,'Commercial - Property Coverage and Endorsement Codes','Transport des biens par camion - agents de la voie','Biens (Autres)','2740-MTT'), 
(165,'Commercial - Property Coverage and Endorsement Codes','Courant électrique généré hors des lieux','Biens (Autres)','2744-OffPremisesPower'), 
(166,'Commercial - Property Coverage and Endorsement Codes','Colis postaux','Biens (Autres)','2746-PAP'), 
(167,'Commercial - Property Coverage and Endorsement Codes','Haute saison','Biens (Autres)','2747-PeakSeason'), 
(168,'Commercial - Property Coverage and Endorsement Codes','Effets personnels','Biens (Autres)','2748-PEF'), 
(169,'Commercial - Property Coverage and Endorsement Codes','Biens en transit','Biens (Autres)','2758-PIT'), 
(170,'Commercial - Property Coverage and Endorsement Codes','Site du projet','Biens (Autres)','2753-PJS'), 
(171,'Commercial - Property Coverage and Endorsement Codes','Biens en transit - Ordinateurs portatifs','Biens (Autres)','2759-PLC'), 
(172,'Commercial - Property Coverage and Endorsement Codes','Biens en transit - Équipements divers','Biens (Autres)','2760-PME'), 
(173,'Commercial - Property Coverage and Endorsement Codes','Biens situés sur des emplacements nouvellement acquis','Biens (Autres)','2755-PNA'), 
(174,'Commercial - Property Coverage and Endorsement Codes','Biens situés sur n\'importe lequel emplacement','Biens (Autres)','2754-POL'), 
(175,'Commercial - Property Coverage and Endorsement Codes','Bénéfices - Salaires ordinaires','Biens (Autres)','2751-POP'), 
(176,'Commercial - Property Coverage and Endorsement Codes','Biens mobiliers des dirigeants et des employés','Biens (Autres)','2749-PPO'), 
(177,'Commercial - Property Coverage and Endorsement Codes','Bénéfices','Biens (Autres)','2705-ENG'), 
(178,'Commercial - Property Coverage and Endorsement Codes','Bénéfices - Frais généraux permanents','Biens (Autres)','2752-PSC'), 
(179,'Commercial - Property Coverage and Endorsement Codes','Biens temporairement enlevés','Biens (Autres)','2761-PTR'), 
(180,'Commercial - Property Coverage and Endorsement Codes','Avenant Société de Condominium Résidentiel Formule Étendue','Biens (Autres)','2764-RCCBF'), 
(181,'Commercial - Property Coverage and Endorsement Codes','Revenu d\'entreprise normal - salaires ordinaires','Biens (Autres)','2773-SBO'), 
(182,'Commercial - Property Coverage and Endorsement Codes','Clause pour biens de seconde main','Biens (Autres)','2769-SecHandGoods'), 
(183,'Commercial - Property Coverage and Endorsement Codes','Assurance flottante des enseignes','Biens (Autres)','2771-Sign'), 
(184,'Commercial - Property Coverage and Endorsement Codes','Prix de vente','Biens (Autres)','2768-SPR'), 
(185,'Commercial - Property Coverage and Endorsement Codes','Représentant commercial','Biens (Autres)','2767-SRE'), 
(186,'Commercial - Property Coverage and Endorsement Codes','Revenu d\'entreprise normal','Biens (Autres)','2772-StandardForm'), 
(187,'Commercial - Property Coverage and Endorsement Codes','Montant stipulé','Biens (Autres)','2774-StatedAmount'), 
(188,'Commercial - Property Coverage and Endorsement Codes','Emplacements temporaires','Biens (Autres)','2776-TLO'), 
(189,'Commercial - Property Coverage and Endorsement Codes','Transit','Biens (Autres)','2778-Transit'), 
(190,'Commercial - Property Coverage and Endorsement Codes','Police flottante de transport','Biens (Autres)','2779-Transportation'), 
(191,'Commercial - Property Coverage and Endorsement Codes','Emplacements non désignés','Biens (Autres)','2780-UnnamedLocations'), 
(192,'Commercial - Property Coverage and Endorsement Codes','Permis d\'inoccupation','Biens (Autres)','2781-VPE'), 
(193,'Commercial - Property Coverage and Endorsement Codes','Responsabilité civile des magasiniers/manutentionnaires','Biens (Autres)','2784-WLL'), 
(194,'Commercial - Property Coverage and Endorsement Codes','Valeur des débris','Biens (Autres)','2785-WVA'), 
(195,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','Revenus bruts','Pertes (Autres)','2789-GEA'), 
(196,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','Bénéfices de non-coassurance','Pertes (Autres)','2788-NCE'), 
(197,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie I - Détournements (employés) - Formulaire B','Pertes (Autres)','2806-AgreementIB'), 
(198,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie II - Sinistres à l\'intérieur des lieux assurés - Formule étendue','Pertes (Autres)','2807-AgreementII'), 
(199,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie II - Sinistres à l\'intérieur des lieux assurés - Formule abrégée','Pertes (Autres)','2808-AgreementIIB'), 
(200,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie III - Sinistres hors des lieux assurés - Formule étendue','Pertes (Autres)','2809-AgreementIII'), 
(201,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie III - Sinistres hors des lieux assurés - Formule abrégée','Pertes (Autres)','2810-AgreementIIIB'), 
(202,'Commercial - Crime Coverage and Endorsement Codes','Nature et étendue de la garantie VII - Coffret de sûreté - Titres de placement dans des coffrets de sûreté','Pertes (Autres)','2815-AgreementVIIB'), 
(203,'Commercial - Crime Coverage and Endorsement Codes','Avenant - Entrepreneurs en entretien ','Pertes (Autres)','2794-ContractedCleaners'), 
(204,'Commercial - Crime Coverage and Endorsement Codes','Cautionnement supplémentaire service à la clientèle','Pertes (Autres)','2795-CSB'), 
(205,'Commercial - Crime Coverage and Endorsement Codes','Garantie pour Dirigeants élus ou nommés','Pertes (Autres)','2798-ElectedOfficers'), 
(206,'Commercial - Crime Coverage and Endorsement Codes','Détournements (employés) - Formulaire A','Pertes (Autres)','2801-FormA'), 
(207,'Commercial - Crime Coverage and Endorsement Codes','Détournements (employés) - Formulaire B','Pertes (Autres)','2802-FormB'), 
(208,'Commercial - Crime Coverage and Endorsement Codes','Pertes à l\'intérieur','Pertes (Autres)','2804-LossInside'), 
(209,'Commercial - Crime Coverage and Endorsement Codes','Pertes à l\'extérieur ','Pertes (Autres)','2820-LossOutside'), 
(210,'Commercial - Crime Coverage and Endorsement Codes','Avenant pour les directeurs ou fiduciaires nommément désignés non rémunérés','Pertes (Autres)','2819-NamedDirectors'), 
(211,'Commercial - Crime Coverage and Endorsement Codes','Pertes à l\'extérieur - Résidence en garde','Pertes (Autres)','2821-OLC'), 
(212,'Commercial - Crime Coverage and Endorsement Codes','Pertes à l\'extérieur - paie-maître','Pertes (Autres)','2822-OLP'), 
(213,'Commercial - Crime Coverage and Endorsement Codes','Avenant Société de personnes','Pertes (Autres)','2823-Partnership'), 
(214,'Commercial - Crime Coverage and Endorsement Codes','Avenant Extension de la responsabilité civile des propriétaires et des partenaires d\'affaire','Pertes (Autres)','2824-ProprietorPartner'), 
(215,'Commercial - Crime Coverage and Endorsement Codes','Avenant vis-à-vis des tiers','Pertes (Autres)','2826-ThirdParty'), 
(216,'Commercial Property & Liability','Formule étendue','Autres','2252-BF'), 
(217,'Commercial Property & Liability','Date d\'expiration de la garantie','Autres','2253-CE'), 
(218,'Commercial Property & Liability','Assurance du contenu de toutes natures','Autres','2254-COED'), 
(219,'Commercial Property & Liability','Marchands de lubrifiants','Autres','2255-DOL'), 
(220,'Commercial Property & Liability','Exclus','Autres','2256-EXCL'), 
(221,'Commercial Property & Liability','Inclus','Autres','2257-INCL'), 
(222,'Commercial Property & Liability','Limites additionnelles','Autres','2258-INL'), 
(223,'Commercial Property & Liability','Période d\'indemnisation','Autres','2259-IP'), 
(224,'Commercial Property & Liability','Garantie limitée','Autres','2260-LC'), 
(225,'Commercial Property & Liability','Formule abrégée','Autres','2261-LF'), 
(226,'Commercial Property & Liability','Pourcentage du montant de garantie','Autres','2262-LLP'), 
(227,'Commercial Property & Liability','Restriction du montant de garantie - premier mois','Autres','2263-LLR1'), 
(228,'Commercial Property & Liability','Restriction du montant de garantie - deux premiers mois','Autres','2264-LLR2'), 
(229,'Commercial Property & Liability','Restriction du montant de garantie - trois premiers mois','Autres','2265-LLR3'), 
(230,'Commercial Property & Liability','Période d\'indemnisation maximale','Autres','2266-MIP'), 
(231,'Commercial Property & Liability','Carte de crédit personnelle','Autres','2267-PCC'), 
(232,'Commercial Property & Liability','Assurance des biens de toutes descriptions','Autres','2268-POED'), 
(233,'Commercial Property & Liability','Détaillants de produits pétroliers ','Autres','2269-PPR'), 
(234,'Commercial Property & Liability','Ajustement annuel','Autres','2270-QQ'), 
(235,'Commercial Property & Liability','Basé sur les rapports','Autres','2271-RB'), 
(236,'Commercial Property & Liability','Pourcentage - Responsabilité réduite','Autres','2272-RLP'), 
(237,'Commercial Property & Liability','Inventaire - Rajustement annuel','Autres','2273-SAR'), 
(238,'Commercial Property & Liability','Inventaire - Rajustement mensuel','Autres','2274-SMR'), 
(239,'Commercial Property & Liability','Période d\'évaluation','Autres','2275-VP'), 
(240,'Commercial Property & Liability','Salaires tenant lieu de préavis','Autres','2276-WLN'), 
(241,'Commercial Property & Liability','Matériel informatique','Autres','2-ZInfo'), 
(242,'Commercial Property & Liability','Matériel d’entrepreneur','Autres','1-ZMate'), 
(243,'Commercial - Boiler and Machinery Coverage and Endorsement Codes','DÉSUET Formulaire de garantie contre le bris de machines diverses','Désuet','2791-MiscBoilerForm'), 
(244,'Commercial - Crime Coverage and Endorsement Codes','DÉSUET Assurance 3 D (contre les détournements, la disparition et la destruction)','Désuet','2793-CDDD'), 
(245,'Commercial - Crime Coverage and Endorsement Codes','DÉSUET Contrefaçon préjudiciable aux déposants','Désuet','2797-DepositorsForgery'), 
(246,'Commercial - Crime Coverage and Endorsement Codes','DÉSUET Détournements (employés)','Désuet','2799-EmpDishonesty'), 
(247,'Commercial - Crime Coverage and Endorsement Codes','DÉSUET Assurance contre le vol avec violence à l\'intérieur et à l\'extérieur','Désuet','2803-InAndOut'), 
(248,'Commercial - Crime Coverage and Endorsement Codes','DÉSUET  Contrefaçon de mandats d\'argent et de billets de banque','Désuet','2818-MoneyOrders'), 
(249,'Commercial - Liability Coverage and Endorsement Codes','DÉSUET Franchise','Désuet','2845-Deductible'), 
(250,'Commercial - Liability Coverage and Endorsement Codes','DÉSUET Par sinistre','Désuet','2846-EachOccurrence'), 
(251,'Commercial - Liability Coverage and Endorsement Codes','DÉSUET Par période d\'assurance','Désuet','2847-GenAggregate'), 
(252,'Commercial - Liability Coverage and Endorsement Codes','DÉSUET Proposition d\'assurance de la responsabilité civile des entreprises','Désuet','2844-GeneralLiability'), 
(253,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Honoraires des vérificateurs','Désuet','2666-AuditorsFees'), 
(254,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance des clients des dépositaires','Désuet','2667-Bailees'), 
(255,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance des chantiers','Désuet','2669-BuildersRisk'), 
(256,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Pertes de bénéfices bruts','Désuet','2671-BusinessIncome'), 
(257,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance des camionneurs','Désuet','2679-Carriers'), 
(258,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance du contenu de toutes natures','Désuet','2684-COED'), 
(259,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Garantie du matériel électronique et traitement du matériel informatique','Désuet','2707-EDP'), 
(260,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Formulaire - Installation','Désuet','2725-Installation'), 
(261,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance flottante des outils hors lieux','Désuet','2738-MobileTools'), 
(262,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Propriétaire','Désuet','2745-Owners'), 
(263,'Commercial - Property Coverage and Endorsement Codes','DÉSUET Assurance des biens de toutes descriptions','Désuet','2763-POED');",
    "0", "DATABASE()")

        ' LstFKGenre is wrapped in commas before the LIKE, so a whole item must match. Example:
        ' with list 3,12, genre 1 does not match but genre 12 does. Items with spaces around the
        ' commas never match. A policy whose genre appears in no issuer group is dropped by the
        ' inner join. A genre listed in several groups repeats the row. CommProp and CommChantier
        ' are read only at the highest DLSequence per client and policy. CommChantier is matched
        ' through that maximum, so it stays NULL whenever the policy has no CommProp row. Each
        ' active phone number of the insured yields its own row. A client with none still appears,
        ' with NULL phone columns. A NULL Actif counts as inactive.
        UpdateRapportTable.UpdateTable("BordereauPolice",
"Operation AS O   
JOIN CieDetails AS CD   
  ON CD.PKCieDetail = O.FKCie   
JOIN LstCodeSousCodes AS LCSC   
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`   
JOIN Polices AS P   
  ON P.`FKFicheClient` = O.`FKClient`   
  AND P.`PoliceNum` = O.`FkPolice`   
JOIN Emetteur AS E   
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies   
JOIN `EmetteurGroupe` AS EG  
  ON E.PKEmetteur = EG.FKEmetteur AND CONCAT(',', EG.LstFKGenre,',') LIKE CONCAT('%,',P.FKGenre,',%') 
JOIN Clients AS C   
  ON C.`PKClient` = P.`FKAssure`   
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM   
  ON CPM.FKFicheClient = P.`FKFicheClient`   
  AND CPM.NoPolice = P.`PoliceNum`   
LEFT JOIN CommProp AS CP   
  ON CP.`FKFicheClient` = P.`FKFicheClient`   
  AND CP.`NoPolice` = P.`PoliceNum`   
  AND CP.`DlSequence` = CPM.MaxSequence  
LEFT JOIN CommRepresentant AS CRP  
  ON CRP.PKCommRepresentant = CP.FKRepresentant  
LEfT JOIN CommChantier AS CC   
  ON CC.`FKFicheClient` = P.`FKFicheClient`   
  AND CC.`NoPolice` = P.`PoliceNum`   
  AND CC.`DlSequence` = CPM.MaxSequence   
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
LEFT JOIN `Financiers` AS FI    
  ON FI.`PKFinancier` = P.`FKFinancier`  
LEFT JOIN Succursales AS S  
  ON S.ID = O.FKSuccursale  
LEFT JOIN FicheClient AS FC  
  ON FC.PKFicheClient = O.FKClient  
LEFT JOIN Langues AS L  
  ON L.PKLangue = FC.FKLangue  
LEFT JOIN Genres as G  
  ON G.PKGenre = O.FKGenre  
LEFT JOIN lstStatusPolice AS lSP  
  ON lSP.PKStatusPolice=P.FKStatusPolice
LEFT JOIN PhoneNumber AS PN
  ON PN.`FKClient` = C.`PKClient`
  AND PN.`Actif`
LEFT JOIN PhoneNumberType AS PNT
  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`", UpdateRapportCol.Tables)

        ' A blank employee name falls back to E2 with an (N/A) suffix. If both names are blank,
        ' the result is just (N/A). A call is Sortant when Calling equals CalledExtension or
        ' Called. Numereau then takes the other party's number. CallerID is cleared only when
        ' Calling equals CalledExtension. So an outgoing call where Calling equals Called keeps
        ' its CallerID. StartTime and EndTime come back as text, so any sort on them is by string.
        ' DISTINCT applies to the whole row, including PKB2B2C.
        UpdateRapportTable.UpdateTable("PlacementAppel", "DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) <> '',    
	TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))),     
	TRIM(CONCAT(TRIM(IFNULL(E2.`Prenom`,'')),' ',TRIM(IFNULL(E2.`Nom`,'')),'(N/A)'))) AS NomEmployer,      
CAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,      
CAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime,     
B2.`UniqueID`,      
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel,      
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,      
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID,     
B2.FKFicheClient,     
B2.FKPolice,     
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere,     
B2.Raison,    
B2.Duration,    
B2.`PKB2B2C`,  
B2.CalledExtension, 
B2.isPersonnel", UpdateRapportCol.SelectColumns)

        ' Only the new_balance row is checked. Its presence is taken to mean all four codes exist.
        ' These rows go to the EvrorenPublic schema, not the current database used by the tables
        ' above.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='IntVellatix' AND CODE='new_balance';", 1) = 0 Then
            ' The four INSERTs are sent as one batch with explicit keys 834 to 837. This needs the
            ' connection to accept several statements in one command. Apostrophes in the French
            ' text are backslash-escaped.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('834','IntVellatix','new_balance','Nouveau solde','New Balance',NULL,NULL,NULL,'A vérifier',NULL,'2021-05-03'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('835','IntVellatix','endorsement_fees','Frais d\'avenant','Endorsement Fees',NULL,NULL,NULL,'A vérifier',NULL,'2021-05-03'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('836','IntVellatix','interest_rebate','Rabais d\'intéret','Interest Rebate',NULL,NULL,NULL,'A vérifier',NULL,'2021-05-03'); 
INSERT INTO EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('837','IntVellatix','instalment','Paiement','Instalment',NULL,NULL,NULL,'A vérifier',NULL,'2021-05-03');")
        End If
    End Sub

End Module
