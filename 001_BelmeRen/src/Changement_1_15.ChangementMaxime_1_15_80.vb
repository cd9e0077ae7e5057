Partial Public Module Changement_1_15

    ''' <summary>
    ''' Schema step 1.15.80. It installs SP_V_InfoChequeGL, rewrites the DetailsEmp and
    ''' BordereauPolice report texts, installs SP_V_HistoriqueSomme and adds two columns. Each
    ''' UpdateTable call replaces only the report part named by its UpdateRapportCol argument.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_80()

        ' Cheque printing routine. It returns the amount spelled out in French and English, the
        ' cheque date split into single digits, and pay totals summed from the ledger operations
        ' behind the cheque.
        Dim rtSPInfoChequeGL As New mEvroren.Routine
        ' The routine joins each GLCheque row to every GLOperation whose transaction key is in the
        ' cheque's comma-separated FKGLTransaction (FIND_IN_SET), so a cheque listing '12,15'
        ' gathers the operations of transactions 12 and 15. Each operation's account is
        ' FKCodeDestination, or FKCodeSource when that is 0. The inner join to GLConfiguration
        ' through that code's FKGLGestion drops operations without a configuration. The totals
        ' match the account against configured accounts: 1000 on ComptePayeClientRegulier and 750
        ' on CodeSourcePaye give MontantNet 750 and Retenu 1000 - 750 = 250. AE, RQAP and RRQ
        ' subtract the employer account from the total account.
        With rtSPInfoChequeGL
            ' For the words, the amount 1234.5 gives thousands key FLOOR(1234.5 % 1000000 / 1000)
            ' = 1, which yields 'mille' alone, and hundreds key FLOOR(1234.5 % 1000) = 234. The
            ' French and English texts are padded with '-' by RPAD to GREATEST(55, width). Each
            ' IFNULL(LENGTH(group),-k)+k term adds 0 for a missing group, or the word length plus
            ' k for a present one; k counts the suffix and the space after it (11 for '
            ' milliards', 10 for ' millions', 7 for ' mille'). A 20-character text gets 35 dashes,
            ' and the Cent variants append the cents digits right after them.
            .ChangeTab = False
            ' A stored procedure is needed because the body runs dynamic SQL: MySQL allows PREPARE
            ' and EXECUTE in procedures but not in stored functions, and PREPARE reads only a
            ' literal or a user variable, hence @pRequete. FORMAT(Amount,2) groups thousands with
            ' commas, so 1234.5 gives Montant '$1,234.50', MontantApr '1,234.50$', Cents '50' and
            ' Chiffre 1234. InfoFacture joins one 'number @ total' entry per distinct pair with
            ' ';'. The total is the transaction's Montant + TPS + TVQ, or '0.00' when NULL. Any
            ' '@' or ';' inside an invoice number becomes '#' or ',', so 'A;1' turns into 'A,1'
            ' and the list splits cleanly on both marks.
            .RoutineType = e_RoutineType.StoredProc
            ' pWhere is appended verbatim after the last join, so it must carry its own WHERE
            ' keyword and any GROUP BY. With no GROUP BY, the SUM and GROUP_CONCAT columns fold
            ' every matched row into one result row.
            .RoutineVariables = "(pWhere TEXT)"
            ' The amount is cut into groups by modulo and division. For 2345678901.25: CELBil = 2,
            ' CELMil = 345, CELTho = 678, CELCent = 901, and CELSous = '25', taken from the text
            ' after the point in FORMAT(Amount,2). The modulo by 10^12 drops anything above 999
            ' 999 999 999. A group with no matching ChiffreEnLettre row yields NULL and is left
            ' out of the words.
            .RoutineDefinition = "BEGIN " & vbNewLine &
                                "DECLARE pRequete TEXT; " & vbNewLine &
                                "    DECLARE pChampsDefault TEXT; " & vbNewLine &
                                "     " & vbNewLine &
                                "    SET pChampsDefault = ""RPAD(TRIM(CONCAT( " & vbNewLine &
                                "			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', " & vbNewLine &
                                "			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   " & vbNewLine &
                                "			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   " & vbNewLine &
                                "			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) " & vbNewLine &
                                "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR , " & vbNewLine &
                                "			  RPAD(TRIM(CONCAT( " & vbNewLine &
                                "  			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   " & vbNewLine &
                                "			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   " & vbNewLine &
                                "			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   " & vbNewLine &
                                "			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  " & vbNewLine &
                                "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN, " & vbNewLine &
                                "			  CONCAT(RPAD(TRIM(CONCAT( " & vbNewLine &
                                "			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', " & vbNewLine &
                                "			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   " & vbNewLine &
                                "			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   " & vbNewLine &
                                "			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))  " & vbNewLine &
                                "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1))AS ValeurCentFR , " & vbNewLine &
                                "			  CONCAT(RPAD(TRIM(CONCAT( " & vbNewLine &
                                " 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   " & vbNewLine &
                                "			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   " & vbNewLine &
                                "			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   " & vbNewLine &
                                "			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  " & vbNewLine &
                                " 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1)) AS ValeurCentEN, " & vbNewLine &
                                "			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,  " & vbNewLine &
                                "			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,  " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,  " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,  " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,  " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,  " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`, " & vbNewLine &
                                "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`, " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1, " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2, " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3, " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4, " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,  " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,  " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,  " & vbNewLine &
                                "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2, " & vbNewLine &
                                "			  FLOOR(GH.Amount) AS Chiffre,  " & vbNewLine &
                                "			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, " & vbNewLine &
                                "			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, " & vbNewLine &
                                "			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents, " & vbNewLine &
                                "			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,  " & vbNewLine &
                                "			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr, " & vbNewLine &
                                "			  GH.`NoCheque`, " & vbNewLine &
                                "			  GH.`OrderTo`, " & vbNewLine &
                                "			  GH.`Amount`, " & vbNewLine &
                                "			  GH.`Rue`, " & vbNewLine &
                                "			  GH.`App`, " & vbNewLine &
                                "			  GH.`Ville`, " & vbNewLine &
                                "			  GH.`Province`, " & vbNewLine &
                                "			  GH.`CodePostal`, " & vbNewLine &
                                "  			  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut, " & vbNewLine &
                                "			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, " & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission," & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, " & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, " & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, " & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, " & vbNewLine &
                                " 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, " & vbNewLine &
                                "			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			   " & vbNewLine &
                                "			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure, " & vbNewLine &
                                "			GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture""; " & vbNewLine &
                                "			   " & vbNewLine &
                                "	SET pRequete = ""FROM GLCheque AS GH " & vbNewLine &
                                "			JOIN GLOperation AS GO " & vbNewLine &
                                "			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`) " & vbNewLine &
                                "			JOIN GLTransaction AS GT " & vbNewLine &
                                "			  ON GO.`FKGLTransaction` = GT.PKGLTransaction " & vbNewLine &
                                "			JOIN GLCode AS GC " & vbNewLine &
                                "			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination) " & vbNewLine &
                                "			JOIN GLConfiguration AS GCF " & vbNewLine &
                                "			  ON GCF.FKGLGestion = GC.FKGLGestion " & vbNewLine &
                                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil " & vbNewLine &
                                "			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000) " & vbNewLine &
                                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil " & vbNewLine &
                                "			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000) " & vbNewLine &
                                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho " & vbNewLine &
                                "			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000) " & vbNewLine &
                                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent " & vbNewLine &
                                "			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000)) " & vbNewLine &
                                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous  " & vbNewLine &
                                "			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) " & vbNewLine &
                                "           LEFT JOIN GLInvoice AS GI " & vbNewLine &
                                "             ON GI.PKGLInvoice = GT.FKGLInvoice""; " & vbNewLine &
                                "			   " & vbNewLine &
                                "	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);" & vbNewLine &
                                "                     " & vbNewLine &
                                "        PREPARE stmt FROM @pRequete; " & vbNewLine &
                                "	EXECUTE stmt; " & vbNewLine &
                                "END"
        End With
        ' Registers the routine under the name it is created with in the database.
        AddToDictio("SP_V_InfoChequeGL", rtSPInfoChequeGL)

        ' Header row of each employee in DetailsEmp. It carries the employee name where detail
        ' rows carry a date, and leaves every amount NULL. Its DateEffective is set 50 years back
        ' so an ascending sort on that column puts it ahead of the employee's detail rows.
        ' NeeToBeBold = 1 marks it for bold display.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                                "GO.FKPourEntity,
ADDDATE(NOW(),INTERVAL -50 YEAR) AS DateEffective,
TRIM(CONCAT(TRIM(IFNULL(GE.Prenom,'')),' ',TRIM(IFNULL(GE.Nom,'')))) AS DisplayDateFR,
TRIM(CONCAT(TRIM(IFNULL(GE.Prenom,'')),' ',TRIM(IFNULL(GE.Nom,'')))) AS DisplayDateEN,
NULL AS NoCheque,
NULL AS MontantBrut,
NULL AS MontantCommission,
NULL AS MontantRetenu,
NULL AS MontantNet,
NULL AS MontantAE,
NULL AS MontantRRQ,
NULL AS MontantRQAP,
NULL AS MontantImpotFed,
NULL AS MontantImpotProv,
1 AS NeeToBeBold",
                                UpdateRapportCol.SelectColumns)

        ' This text finishes the header query (filter {0}, one row per employee), then appends the
        ' detail rows with UNION ALL. The column order of the detail SELECT must match the header
        ' columns one for one.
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
SUM(IF(GO.CodeGL IN ({1},{11}), GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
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
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}",
                                UpdateRapportCol.Tables)

        ' Footer total per employee, using the same signed amounts as the detail rows. Its
        ' DateEffective is one day after the latest detail, so it sorts after them; NeeToBeBold =
        ' 1 marks it for bold display.
        UpdateRapportTable.UpdateTable("DetailsEmp",
                                "SELECT 
GO.FKPourEntity,
ADDDATE(MAX(GO.DateEffective),1) AS DateEffective,
'Total' AS DisplayDateFR,
'Total' AS DisplayDateEN,
'' AS NoCheque,
SUM(IF(GO.CodeGL IN ({1},{11}), GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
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
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
JOIN GLCode AS GC
  ON GC.PKGLCode = GO.CodeGL
WHERE {0}",
                                UpdateRapportCol.FooterSum)

        ' History routine that sums operation amounts and splits the total into Debit and Credit
        ' columns.
        Dim rtHistoriqueSomme As New mEvroren.Routine
        ' The routine reads Operation rows and LEFT JOINs the genre, the class, the code and
        ' sub-code description, the user (O.PKUser) and the producer (O.PkProducteur) from
        ' Employers, and the policy matched on both client and policy number. Because every join
        ' is a LEFT JOIN, an operation with no match in any of them still returns, with NULL in
        ' the joined columns. The query itself holds no WHERE, so pWhere alone decides which
        ' operations are counted.
        With rtHistoriqueSomme
            ' In the default list, TransactionFR and TransactionEN pad NumOperation to four
            ' digits, so 12 becomes '0012' before the code description, while LPAD cuts a longer
            ' number to its first four digits. GenreFR and GenreEN join the class and genre short
            ' names with '-', and become NULL when either LEFT JOIN finds no row. E_NomPrenom and
            ' P_NomPrenom read 'Nom, Prenom' and fall back to ', ' when no employer matches.
            ' TauxComiUsed lists each distinct rate in the group, taking NewTauxComiComp over
            ' TauxComiComp when set. The '#' column marks operations that have a FkDownload or
            ' FKFinancementTransfertDetails value.
            .ChangeTab = False
            ' Dynamic SQL again requires a stored procedure rather than a function. The default
            ' list mixes SUM and GROUP_CONCAT with plain columns, so pGroup normally carries a
            ' GROUP BY; with it empty, the aggregates fold every matched row into a single result
            ' row, as in SP_V_InfoChequeGL.
            .RoutineType = e_RoutineType.StoredProc
            ' pChamps blank or spaces selects the default field list; otherwise pChamps is used as
            ' the select list. pWhere, pGroup and pOrder are appended in that order, verbatim, so
            ' each carries its own keyword. A NULL argument makes CONCAT return NULL, so unused
            ' parts are passed as empty text.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' Debit and Credit come from one total: premium plus tax, plus the fee when it is not
            ' paid by the company, plus FDMontant. Premium and tax count as 0 for codes ACP and
            ' PRE, and for TypePol 'D' with codes N, P, Q, R, X, A or DEP. Example: 100 + 9 + 5 +
            ' 0 gives Debit 114.00 and Credit NULL; a total of -50 gives Debit NULL and Credit
            ' 50.00. Within 0.00000001 of zero, for codes DUP, ACP and PRE, and for TypePol 'D' with
            ' those codes, both are NULL.
            .RoutineDefinition = "BEGIN " & vbNewLine &
                    "DECLARE pRequete TEXT; " & vbNewLine &
                    "DECLARE pChampsDefault TEXT; " & vbNewLine &
                    " " & vbNewLine &
                    "SET pChampsDefault = ""  " & vbNewLine &
                    "`O`.`PkOperation`       AS `PkOperation`, " & vbNewLine &
                    "`O`.`FKClient`          AS `FKClient`, " & vbNewLine &
                    "`O`.`Reference`         AS `Reference`, " & vbNewLine &
                    "`O`.`FKCabinet`		  	AS `FKCabinet`," & vbNewLine &
                    "`O`.`FKClasse`		  	AS `FKClasse`," & vbNewLine &
                    "`O`.`FKGenre`		  	AS `FKGenre`," & vbNewLine &
                    "`O`.`FKCie`		  		AS `FKCie`," & vbNewLine &
                    "`O`.`FKFinancier`	  	AS `FKFinancier`," & vbNewLine &
                    "`O`.`Periode`		  	AS `Periode`," & vbNewLine &
                    "SUM(`O`.`MontantBrut`)  AS `MontantBrut`, " & vbNewLine &
                    "SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`, " & vbNewLine &
                    "`O`.`NumOperation`      AS `NumOperation`, " & vbNewLine &
                    "`O`.`PkProducteur`      AS `PkProducteur`, " & vbNewLine &
                    "`O`.`RenversementNumOper` AS `RenversementNumOper`, " & vbNewLine &
                    "`O`.`Renverse`          AS `Renverse`, " & vbNewLine &
                    "`O`.`Code`              AS `Code`, " & vbNewLine &
                    "`O`.`SousCode`          AS `SousCode`, " & vbNewLine &
                    "`O`.`FKTAF`             AS `FKTAF`, " & vbNewLine &
                    "`O`.`FKSuccursale`      AS `Succursale`, " & vbNewLine &
                    "`O`.`FKModule`          AS `Module`, " & vbNewLine &
                    "`O`.`RaisonCode`        AS `RaisonCode`," & vbNewLine &
                    "`O`.`RaisonDesc`        AS `RaisonDesc`," & vbNewLine &
                    "O.FKVersement			AS FKVersement," & vbNewLine &
                    "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, " & vbNewLine &
                    "`LCS`.`DescFR`          AS `DescFR`, " & vbNewLine &
                    "`LCS`.`DescEN`          AS `DescEN`, " & vbNewLine &
                    "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & vbNewLine &
                    "`O`.`NoFacture`         AS `Fact/Ojc`, " & vbNewLine &
                    "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & vbNewLine &
                    "Pol.NoPolice			AS NoPolice," & vbNewLine &
                    "`O`.`NoIARD`            AS `Police`, " & vbNewLine &
                    "`O`.`FkPolice`          AS `Num`, " & vbNewLine &
                    "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & vbNewLine &
                    "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & vbNewLine &
                    "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & vbNewLine &
                    "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & vbNewLine &
                    "SUM(`O`.`NonTaxable`)   AS `NonTaxable`, " & vbNewLine &
                    "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`, " & vbNewLine &
                    "SUM(`O`.`FDMontant`)    AS `FDMontant`, " & vbNewLine &
                    "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, " & vbNewLine &
                    "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`," & vbNewLine &
                    "`O`.`TypePol`           AS `TypePol`, " & vbNewLine &
                    "E.CodeUtil  AS E_Code," & vbNewLine &
                    "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom," & vbNewLine &
                    "P.CodeUtil  AS P_Code," & vbNewLine &
                    "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom," & vbNewLine &
                    "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; " & vbNewLine &
                    vbNewLine &
                    "SET pRequete = "" " & vbNewLine &
                    "FROM `Operation` `O` " & vbNewLine &
                    "LEFT JOIN `Genres` `G` " & vbNewLine &
                    "  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbNewLine &
                    "LEFT JOIN `Classes` `C` " & vbNewLine &
                    "  ON `O`.`FKClasse` = `C`.`PKClasse`" & vbNewLine &
                    "LEFT JOIN `LstCodeSousCodes` `LCS` " & vbNewLine &
                    "  ON `O`.`Code` = `LCS`.`Code` " & vbNewLine &
                    "  AND `O`.`SousCode` = `LCS`.`SousCode`" & vbNewLine &
                    "LEFT JOIN Employers AS E " & vbNewLine &
                    "  ON E.PKEmployer = O.PKUser" & vbNewLine &
                    "LEFT JOIN Employers AS P " & vbNewLine &
                    "  ON P.PKEmployer = O.PkProducteur" & vbNewLine &
                    "LEFT JOIN Polices AS Pol" & vbNewLine &
                    "  ON Pol.FKFicheClient = O.FKClient" & vbNewLine &
                    "  AND Pol.Policenum = O.FkPolice"";" & vbNewLine &
                    vbNewLine &
                    " IF TRIM(pChamps) = """" THEN " & vbNewLine &
                    "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                    " ELSE " & vbNewLine &
                    "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                    " END IF;" & vbNewLine &
                    " " & vbNewLine &
                    " PREPARE stmt FROM @pRequete; " & vbNewLine &
                    " EXECUTE stmt; " & vbNewLine &
                    " END"
        End With
        ' Installs the routine as SP_V_HistoriqueSomme; the same key is given again to
        ' rtHistoriqueSommeBeta below.
        AddToDictio("SP_V_HistoriqueSomme", rtHistoriqueSomme)

        ' Policy slip select list. Prime removes the Flex percentage: Prime 1100 with Flex 10
        ' gives ROUND(1100 / 1.10) = 1000. Flex 0 leaves Prime unchanged, and Flex -100 divides by
        ' zero, which MySQL returns as NULL.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                               "CD.`NomMoyenFR`, 
CD.`NomMoyenEN`, 
IF(P.`FKMode` = 1,'A','D') AS TypePol, 
CL.`DescCourtFR`, 
CL.`DescCourtEN`, 
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd, 
P.`FKFicheClient`, 
P.`Solde`, 
P.`PoliceNum`, 
L.`NomFR` AS LangueFR, 
L.`NomEN` AS LangueEN, 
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
C.`Rue`, 
C.`Ville`, 
C.`Province`, 
C.`CodePostal`, 
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`FranchiseOriginal`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`, 
IFNULL(FI.ShortCode,'') AS Financement, 
CP.`CDPSF`, 
CP.NoteInfoSup, 
GetEmailsFormated(C.Courriel) AS Internet, 
S.NomLongFR AS NomSucc,
G.DescCourtFR AS GenreFR,
G.DescCourtEN AS GenreEN",
                               UpdateRapportCol.SelectColumns)

        ' Columns shown by default. Every name here must exist as an alias in the select list
        ' above.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                               "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,GenreFR,GenreEN,LangueFR,LangueEN,FranchiseOriginal",
                               UpdateRapportCol.ChampsVisibleDefault)
        ' Same list as the default columns, so every column available for totals is also shown by
        ' default.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                               "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,GenreFR,GenreEN,LangueFR,LangueEN,FranchiseOriginal",
                               UpdateRapportCol.ChampsTotalDispo)

        ' Renverse is nullable and defaults to 0 for existing cheques.
        mEvroren.G_DBConnection.AddColumnToTable("GLCheque", "Renverse", "ALTER TABLE `GLCheque` ADD COLUMN `Renverse` TINYINT(1) DEFAULT 0 NULL AFTER `TypeCheque`;",
                                        True, "DATABASE()")

        ' The column name contains a hyphen, so any SQL that names it must keep it in backquotes.
        mEvroren.G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_ChangerComment-Factures", "ALTER TABLE `DroitUtilisateurs`
  ADD COLUMN `D_ChangerComment-Factures` TINYINT(1) DEFAULT 0 NULL;",
                                        True, "DATABASE()")

        ' Same routine as rtHistoriqueSomme plus a HonoraireCie column. HonoraireCie is summed
        ' and, like Honoraire, treats a NULL HonPayedByCie as not paid by the company, so each
        ' fee shows in one column only.
        Dim rtHistoriqueSommeBeta As New mEvroren.Routine
        ' Same joins, parameters and branches as rtHistoriqueSomme; the added HonoraireCie column
        ' sums only the fees whose HonPayedByCie is true. Debit and Credit still add only the
        ' Honoraire part, so a 20.00 fee paid by the company gives Honoraire 0 and HonoraireCie
        ' 20.00, and leaves Debit and Credit unchanged.
        With rtHistoriqueSommeBeta
            .ChangeTab = False
            .RoutineType = e_RoutineType.StoredProc
            ' The declared order is pWhere, pOrder, pChamps, pGroup, while the body appends
            ' pWhere, pGroup, pOrder, so callers must pass arguments in this declared order. A
            ' NULL pChamps does not pick the default list: TRIM(NULL) = '' is NULL, not true, so
            ' the ELSE branch runs. CONCAT with the NULL pChamps then leaves @pRequete NULL, which
            ' PREPARE cannot run. The same holds for rtHistoriqueSomme.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' This text repeats rtHistoriqueSomme's definition line for line apart from the
            ' HonoraireCie column. In each routine the total behind Debit and Credit is written
            ' out four times, as the test and the value of both columns. A change to the premium,
            ' tax, fee or code rules has to be made in all four copies here and in the same places
            ' of rtHistoriqueSomme. Otherwise Debit and Credit, or the two routines, stop
            ' agreeing.
            .RoutineDefinition = "BEGIN " & vbNewLine &
                    "DECLARE pRequete TEXT; " & vbNewLine &
                    "DECLARE pChampsDefault TEXT; " & vbNewLine &
                    " " & vbNewLine &
                    "SET pChampsDefault = ""  " & vbNewLine &
                    "`O`.`PkOperation`       AS `PkOperation`, " & vbNewLine &
                    "`O`.`FKClient`          AS `FKClient`, " & vbNewLine &
                    "`O`.`Reference`         AS `Reference`, " & vbNewLine &
                    "`O`.`FKCabinet`		  	AS `FKCabinet`," & vbNewLine &
                    "`O`.`FKClasse`		  	AS `FKClasse`," & vbNewLine &
                    "`O`.`FKGenre`		  	AS `FKGenre`," & vbNewLine &
                    "`O`.`FKCie`		  		AS `FKCie`," & vbNewLine &
                    "`O`.`FKFinancier`	  	AS `FKFinancier`," & vbNewLine &
                    "`O`.`Periode`		  	AS `Periode`," & vbNewLine &
                    "SUM(`O`.`MontantBrut`)  AS `MontantBrut`, " & vbNewLine &
                    "SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`, " & vbNewLine &
                    "`O`.`NumOperation`      AS `NumOperation`, " & vbNewLine &
                    "`O`.`PkProducteur`      AS `PkProducteur`, " & vbNewLine &
                    "`O`.`RenversementNumOper` AS `RenversementNumOper`, " & vbNewLine &
                    "`O`.`Renverse`          AS `Renverse`, " & vbNewLine &
                    "`O`.`Code`              AS `Code`, " & vbNewLine &
                    "`O`.`SousCode`          AS `SousCode`, " & vbNewLine &
                    "`O`.`FKTAF`             AS `FKTAF`, " & vbNewLine &
                    "`O`.`FKSuccursale`      AS `Succursale`, " & vbNewLine &
                    "`O`.`FKModule`          AS `Module`, " & vbNewLine &
                    "`O`.`RaisonCode`        AS `RaisonCode`," & vbNewLine &
                    "`O`.`RaisonDesc`        AS `RaisonDesc`," & vbNewLine &
                    "O.FKVersement			AS FKVersement," & vbNewLine &
                    "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, " & vbNewLine &
                    "`LCS`.`DescFR`          AS `DescFR`, " & vbNewLine &
                    "`LCS`.`DescEN`          AS `DescEN`, " & vbNewLine &
                    "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & vbNewLine &
                    "`O`.`NoFacture`         AS `Fact/Ojc`, " & vbNewLine &
                    "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & vbNewLine &
                    "Pol.NoPolice			AS NoPolice," & vbNewLine &
                    "`O`.`NoIARD`            AS `Police`, " & vbNewLine &
                    "`O`.`FkPolice`          AS `Num`," & vbNewLine &
                    "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & vbNewLine &
                    "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & vbNewLine &
                    "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & vbNewLine &
                    "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & vbNewLine &
                    "SUM(`O`.`NonTaxable`)   AS `NonTaxable`, " & vbNewLine &
                    "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`, " & vbNewLine &
                    "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie," & vbNewLine &
                    "SUM(`O`.`FDMontant`)    AS `FDMontant`, " & vbNewLine &
                    "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, " & vbNewLine &
                    "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`," & vbNewLine &
                    "`O`.`TypePol`           AS `TypePol`, " & vbNewLine &
                    "E.CodeUtil  AS E_Code," & vbNewLine &
                    "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom," & vbNewLine &
                    "P.CodeUtil  AS P_Code," & vbNewLine &
                    "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom," & vbNewLine &
                    "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; " & vbNewLine &
                    vbNewLine &
                    "SET pRequete = "" " & vbNewLine &
                    "FROM `Operation` `O` " & vbNewLine &
                    "LEFT JOIN `Genres` `G` " & vbNewLine &
                    "  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbNewLine &
                    "LEFT JOIN `Classes` `C` " & vbNewLine &
                    "  ON `O`.`FKClasse` = `C`.`PKClasse`" & vbNewLine &
                    "LEFT JOIN `LstCodeSousCodes` `LCS` " & vbNewLine &
                    "  ON `O`.`Code` = `LCS`.`Code` " & vbNewLine &
                    "  AND `O`.`SousCode` = `LCS`.`SousCode`" & vbNewLine &
                    "LEFT JOIN Employers AS E " & vbNewLine &
                    "  ON E.PKEmployer = O.PKUser" & vbNewLine &
                    "LEFT JOIN Employers AS P " & vbNewLine &
                    "  ON P.PKEmployer = O.PkProducteur" & vbNewLine &
                    "LEFT JOIN Polices AS Pol" & vbNewLine &
                    "  ON Pol.FKFicheClient = O.FKClient" & vbNewLine &
                    "  AND Pol.Policenum = O.FkPolice"";" & vbNewLine &
                    vbNewLine &
                    " IF TRIM(pChamps) = """" THEN " & vbNewLine &
                    "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                    " ELSE " & vbNewLine &
                    "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
                    " END IF;" & vbNewLine &
                    " " & vbNewLine &
                    " PREPARE stmt FROM @pRequete; " & vbNewLine &
                    " EXECUTE stmt; " & vbNewLine &
                    " END"
        End With
        ' Registered under the same key, SP_V_HistoriqueSomme, as rtHistoriqueSomme above.
        AddToDictio("SP_V_HistoriqueSomme", rtHistoriqueSommeBeta)
    End Sub

End Module
