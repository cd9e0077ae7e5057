Imports BelmeRen.mEvroren


Partial Public Module Changement_1_14

    ''' <summary>
    ''' Registers three stored procedures, adds the pay-period start column to GLTransaction, and
    ''' redefines the columns of the somprodProducteur report.
    ''' </summary>
    Private Sub ChangementZenmelia_1_14_30()

        ' Reassigned to a New Routine before each procedure, so settings from one procedure never
        ' carry into the next.
        Dim lRoutine As mEvroren.Routine

        'Rapoort
        lRoutine = New mEvroren.Routine
        ' ChangeTab and RoutineType are set to the same values on all three routines in this
        ' method; only the name, the parameter list and the body differ between them.
        lRoutine.ChangeTab = False
        ' The body builds its query text at run time, runs it with PREPARE and EXECUTE, and hands
        ' the rows back as a result set. MySQL allows that in a stored procedure but not in a
        ' stored function, so this type must stay StoredProc while the body uses dynamic SQL.
        lRoutine.RoutineType = e_RoutineType.StoredProc
        ' Every parameter is spliced into the SQL as is. pWhere, pGroup and pOrder must bring
        ' their own WHERE, GROUP BY and ORDER BY keywords or be empty strings. A NULL in any of
        ' them, pChamps included, makes CONCAT return NULL and PREPARE fail. A blank pChamps
        ' selects the default field list.
        lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Debit and Credit share one net amount. It is the summed MontantBrut plus MontantTaxe,
        ' then summed Honoraire and FDMontant. When TypePol is 'D' and Code is N, P, Q, R, X, A or
        ' DEP, gross and tax count as 0, and Debit and Credit are both left NULL.
        lRoutine.RoutineDefinition = "BEGIN " & vbCrLf & _
                "DECLARE pRequete TEXT; " & vbCrLf & _
                "DECLARE pChampsDefault TEXT; " & vbCrLf & _
                " " & vbCrLf & _
                "SET pChampsDefault = """ & "  " & vbCrLf & _
                "`O`.`PkOperation`       AS `PkOperation`, " & vbCrLf & _
                "`O`.`FKClient`          AS `FKClient`, " & vbCrLf & _
                "`O`.`Reference`         AS `Reference`, " & vbCrLf & _
                "`O`.`FKCabinet`		  	AS `FKCabinet`," & vbCrLf & _
                "`O`.`FKClasse`		  	AS `FKClasse`," & vbCrLf & _
                "`O`.`FKGenre`		  	AS `FKGenre`," & vbCrLf & _
                "`O`.`FKCie`		  		AS `FKCie`," & vbCrLf & _
                "`O`.`FKFinancier`	  	AS `FKFinancier`," & vbCrLf & _
                "`O`.`Periode`		  	AS `Periode`," & vbCrLf & _
                "SUM(`O`.`MontantBrut`)  AS `MontantBrut`, " & vbCrLf & _
                "SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`, " & vbCrLf & _
                "`O`.`NumOperation`      AS `NumOperation`, " & vbCrLf & _
                "`O`.`PkProducteur`      AS `PkProducteur`, " & vbCrLf & _
                "`O`.`RenversementNumOper` AS `RenversementNumOper`, " & vbCrLf & _
                "`O`.`Renverse`          AS `Renverse`, " & vbCrLf & _
                "`O`.`Code`              AS `Code`, " & vbCrLf & _
                "`O`.`SousCode`          AS `SousCode`, " & vbCrLf & _
                "`O`.`FKTAF`             AS `FKTAF`, " & vbCrLf & _
                "`O`.`FKSuccursale`      AS `Succursale`, " & vbCrLf & _
                "`O`.`FKModule`          AS `Module`, " & vbCrLf & _
                "`O`.`RaisonCode`        AS `RaisonCode`," & vbCrLf & _
                "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, " & vbCrLf & _
                "`LCS`.`DescFR`          AS `DescFR`, " & vbCrLf & _
                "`LCS`.`DescEN`          AS `DescEN`, " & vbCrLf & _
                "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & vbCrLf & _
                "`O`.`NoFacture`         AS `Fact/Ojc`, " & vbCrLf & _
                "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & vbCrLf & _
                "Pol.NoPolice			AS NoPolice," & vbCrLf & _
                "`O`.`NoIARD`            AS `Police`, " & vbCrLf & _
                "`O`.`FkPolice`          AS `Num`, " & vbCrLf & _
                "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & vbCrLf & _
                "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & vbCrLf & _
                "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & vbCrLf & _
                "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & vbCrLf & _
                "SUM(`O`.`NonTaxable`)   AS `NonTaxable`, " & vbCrLf & _
                "SUM(`O`.`Honoraire`)    AS `Honoraire`, " & vbCrLf & _
                "SUM(`O`.`FDMontant`)    AS `FDMontant`, " & vbCrLf & _
                "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, " & vbCrLf & _
                "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`," & vbCrLf & _
                "`O`.`TypePol`           AS `TypePol`, " & vbCrLf & _
                "E.CodeUtil  AS E_Code," & vbCrLf & _
                "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom," & vbCrLf & _
                "P.CodeUtil  AS P_Code," & vbCrLf & _
                "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom," & vbCrLf & _
                "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` " & """; " & vbCrLf & _
                "" & vbCrLf & _
                "SET pRequete = "" " & vbCrLf & _
                "FROM `Operation` `O` " & vbCrLf & _
                "LEFT JOIN `Genres` `G` " & vbCrLf & _
                "  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbCrLf & _
                "LEFT JOIN `Classes` `C` " & vbCrLf & _
                "  ON `O`.`FKClasse` = `C`.`PKClasse`" & vbCrLf & _
                "LEFT JOIN `LstCodeSousCodes` `LCS` " & vbCrLf & _
                "  ON `O`.`Code` = `LCS`.`Code` " & vbCrLf & _
                "  AND `O`.`SousCode` = `LCS`.`SousCode`" & vbCrLf & _
                "LEFT JOIN Employers AS E " & vbCrLf & _
                "  ON E.PKEmployer = O.PKUser" & vbCrLf & _
                "LEFT JOIN Employers AS P " & vbCrLf & _
                "  ON P.PKEmployer = O.PkProducteur" & vbCrLf & _
                "LEFT JOIN Polices AS Pol" & vbCrLf & _
                "  ON Pol.FKFicheClient = O.FKClient" & vbCrLf & _
                "  AND Pol.Policenum = O.FkPolice"";" & vbCrLf & _
                "" & vbCrLf & _
                " IF TRIM(pChamps) = """" THEN " & vbCrLf & _
                "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
                " ELSE " & vbCrLf & _
                "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
                " END IF;                     " & vbCrLf & _
                " " & vbCrLf & _
                " PREPARE stmt FROM @pRequete; " & vbCrLf & _
                " EXECUTE stmt; " & vbCrLf & _
                " END"

        ' Registers the history routine under SP_V_HistoriqueSomme. The default fields mix SUM and
        ' GROUP_CONCAT with plain columns, so pGroup decides how operations collapse; an empty
        ' pGroup aggregates every row pWhere keeps. Debit shows the net when it is at least
        ' 0.00000001, and Credit shows the negated net when it is at most -0.00000001. Net 125.50
        ' gives Debit 125.50 and Credit NULL, net -40 gives Debit NULL and Credit 40.00, and net 0
        ' leaves both NULL. Codes DUP, ACP and PRE also leave both NULL. TransactionFR pads
        ' NumOperation to four digits, so 7 becomes '0007'.
        AddToDictio("SP_V_HistoriqueSomme", lRoutine)
        ' Nullable, so existing GLTransaction rows need no value, and their DateDebutPaye columns
        ' come out NULL from DATE_FORMAT. SP_V_InfoChequeGL, registered next, reads this column.
        G_DBConnection.AddColumnToTable("GLTransaction", "DatePeriodePayeFrom", "ALTER TABLE `GLTransaction` " &
                           "ADD COLUMN `DatePeriodePayeFrom` DATE NULL AFTER `FKGLTransactionType`;", True, "DATABASE()")

        'Etats financiers
        lRoutine = New mEvroren.Routine
        lRoutine.ChangeTab = False
        ' As in the history routine, pWhere is joined into @pRequete and run through PREPARE and
        ' EXECUTE, with the rows returned to the caller, which needs the stored-procedure type.
        lRoutine.RoutineType = e_RoutineType.StoredProc
        ' Only a filter is accepted, so callers cannot replace the fields, grouping or ordering of
        ' this procedure.
        lRoutine.RoutineVariables = "(pWhere TEXT)"
        ' The cheque amount is split into groups of three digits, and each group is looked up in
        ' EvrorenPublic.ChiffreEnLettre by its integer value. Example: 1234567.89 gives billions
        ' key 0, millions key 1, thousands key 234 and units key 567 after FLOOR, with cents from
        ' the formatted text. A group whose key has no row contributes nothing. Amounts of 10^12
        ' or more lose everything above the billions group to the modulo.
        lRoutine.RoutineDefinition = "BEGIN" & vbCrLf &
        "DECLARE pRequete TEXT;" & vbCrLf &
        "    DECLARE pChampsDefault TEXT;" & vbCrLf &
        "    " & vbCrLf &
        "    SET pChampsDefault = ""RPAD(TRIM(CONCAT(" & vbCrLf &
     "			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' '," & vbCrLf &
     "			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  " & vbCrLf &
     "			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  " & vbCrLf &
     "			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))" & vbCrLf &
     "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ," & vbCrLf &
     "			  RPAD(TRIM(CONCAT(" & vbCrLf &
     "  			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  " & vbCrLf &
     "			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  " & vbCrLf &
     "			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  " & vbCrLf &
     "			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) " & vbCrLf &
     "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN," & vbCrLf &
     "			  CONCAT(RPAD(TRIM(CONCAT(" & vbCrLf &
     "			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' '," & vbCrLf &
     "			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  " & vbCrLf &
     "			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  " & vbCrLf &
     "			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) " & vbCrLf &
     "			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR ," & vbCrLf &
     "			  CONCAT(RPAD(TRIM(CONCAT(" & vbCrLf &
     " 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  " & vbCrLf &
     "			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  " & vbCrLf &
     "			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  " & vbCrLf &
     "			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) " & vbCrLf &
     " 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN," & vbCrLf &
     "			  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ, " & vbCrLf &
     "			  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA, " & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA, " & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ, " & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA, " & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ, " & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`," & vbCrLf &
     "			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`," & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1," & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2," & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3," & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4," & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1, " & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2, " & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1, " & vbCrLf &
     "			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2," & vbCrLf &
     "			  FLOOR(GH.Amount) AS Chiffre, " & vbCrLf &
     "			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR," & vbCrLf &
     "			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN," & vbCrLf &
     "			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents," & vbCrLf &
     "			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant, " & vbCrLf &
     "			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr," & vbCrLf &
     "			  GH.`NoCheque`," & vbCrLf &
     "			  GH.`OrderTo`," & vbCrLf &
     "			  GH.`Amount`," & vbCrLf &
     "			  GH.`Rue`," & vbCrLf &
     "			  GH.`App`," & vbCrLf &
     "			  GH.`Ville`," & vbCrLf &
     "			  GH.`Province`," & vbCrLf &
     "			  GH.`CodePostal`," & vbCrLf &
     "  			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,0)) AS MontantBrut," & vbCrLf &
     "			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet," & vbCrLf &
     "			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE," & vbCrLf &
     "			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP," & vbCrLf &
     "			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ," & vbCrLf &
     "			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed," & vbCrLf &
     " 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv," & vbCrLf &
     "			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,			  " & vbCrLf &
     "			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure," & vbCrLf &
     "             GROUP_CONCAT(DISTINCT CONCAT(IFNULL(GI.Numero,''),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture"";" & vbCrLf &
     "			  " & vbCrLf &
                "	SET pRequete = ""FROM GLCheque AS GH" & vbCrLf &
                "			JOIN GLOperation AS GO" & vbCrLf &
                "			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`)" & vbCrLf &
                "			JOIN GLTransaction AS GT" & vbCrLf &
                "			  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
                "			JOIN GLCode AS GC" & vbCrLf &
                "			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination)" & vbCrLf &
                "			JOIN GLConfiguration AS GCF" & vbCrLf & _
                "			  ON GCF.FKGLGestion = GC.FKGLGestion" & vbCrLf & _
                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil" & vbCrLf & _
                "			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000)" & vbCrLf & _
                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil" & vbCrLf & _
                "			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000)" & vbCrLf & _
                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho" & vbCrLf & _
                "			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000)" & vbCrLf & _
                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent" & vbCrLf & _
                "			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000))" & vbCrLf & _
                "			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous " & vbCrLf & _
                "			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1)" & vbCrLf &
                "           LEFT JOIN GLInvoice AS GI" & vbCrLf &
                "             ON GI.PKGLInvoice = GT.FKGLInvoice"";" & vbCrLf &
                "			  " & vbCrLf &
                "	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);" & vbCrLf &
     "                    " & vbCrLf &
     "        PREPARE stmt FROM @pRequete;" & vbCrLf &
     "	EXECUTE stmt;" & vbCrLf &
     "END"

        ' Registers the cheque routine under SP_V_InfoChequeGL. An operation joins when its
        ' transaction id appears in the cheque's comma-separated FKGLTransaction, so '12,15' pulls
        ' transactions 12 and 15. The account is FKCodeDestination, or FKCodeSource when that is
        ' 0. Without GROUP BY, the sums cover all rows pWhere keeps and come back as one row. AE,
        ' RQAP and RRQ add the total account and subtract the employer one, and Retenu is gross
        ' minus net, so 1000 and 780 give 220. Text amounts get dash padding to at least 55
        ' characters, and GREATEST widens past 55 so RPAD never cuts longer text.
        AddToDictio("SP_V_InfoChequeGL", lRoutine)

        ' Ajout de l'adresse postal au rapports de details de polices vie
        lRoutine = New mEvroren.Routine
        lRoutine.ChangeTab = False
        ' This body also assembles and executes dynamic SQL and returns its rows, so it keeps the
        ' stored-procedure type.
        lRoutine.RoutineType = e_RoutineType.StoredProc
        ' Same parameter rules as SP_V_HistoriqueSomme: clauses carry their own keywords, no NULLs
        ' are allowed, and a blank pChamps means the default fields.
        lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' PoliceVie has no taxes, fees or balances, so those columns are constant 0 or ''.
        ' Removing one drops that column name from the result set.
        lRoutine.RoutineDefinition = "BEGIN" & vbCrLf &
      "   DECLARE pRequete TEXT;" & vbCrLf &
      "   DECLARE pChampsDefault TEXT;" & vbCrLf &
      "SET pChampsDefault =""`P`.`PKPoliceVie`       AS `P_PKPolice`," & vbCrLf &
                     "                     `P`.`PoliceNum`          AS `PoliceNumOrder`," & vbCrLf &
                     "                     `P`.`PoliceNum`          AS `P_PoliceNum`," & vbCrLf &
                     "                     `P`.`FKCabinet`          AS `P_FKCabinet`," & vbCrLf &
                     "                     `P`.`FKSuccursales`      AS `P_FKSuccursales`," & vbCrLf &
                     "                     `P`.`FKStatusPolice`     AS `P_FKStatusPolice`," & vbCrLf &
                     "                     `P`.`FKFicheClient`      AS `P_FKFicheClient`," & vbCrLf &
                     "                     `P`.`FKClasse`           AS `P_FKClasse`," & vbCrLf &
                     "                     `P`.`FKGenre`            AS `P_FKGenre`," & vbCrLf &
                     "                     `P`.`FKModule`           AS `P_FKModule`," & vbCrLf &
                     "                     `P`.`FKClient`           AS `P_FKClient`," & vbCrLf &
                     "                     `P`.`FKClient`           AS `P_FKAssure`," & vbCrLf &
                     "                     `P`.`FKProducteur`       AS `P_FKEmployer`," & vbCrLf &
                     "                     `P`.`FKCieDetailVie`     AS `P_FKCie`," & vbCrLf &
                     "                     `P`.`DateEff`            AS `P_DateEffective`," & vbCrLf &
                     "                     CONCAT(DATE_FORMAT(P.DateEff,'%d'),' ',`MoisTexte`(P.DateEff,0),' ',DATE_FORMAT(P.DateEff, '%Y')) AS `P_DateEffectiveF`," & vbCrLf &
                     "                     CONCAT(`MoisTexte`(P.DateEff,1),' ',DATE_FORMAT(P.DateEff,'%d'),', ',DATE_FORMAT(P.DateEff, '%Y')) AS `P_DateEffectiveA`," & vbCrLf &
                     "                     LOWER(CONCAT(DATE_FORMAT(P.DateEff,'%d'),' ',`MoisTexte`(P.DateEff,0),' ',DATE_FORMAT(P.DateEff, '%Y'))) AS `P_DateEffectiveMinF`," & vbCrLf &
                     "                     LOWER(CONCAT(`MoisTexte`(P.DateEff,1),' ',DATE_FORMAT(P.DateEff,'%d'),', ',DATE_FORMAT(P.DateEff, '%Y'))) AS `P_DateEffectiveMinA`," & vbCrLf &
                     "                     DAYOFMONTH(`P`.`DateEff`) AS `P_DateEffectiveJour`," & vbCrLf &
                     "                     CAST(`MoisTexte`(`P`.`DateEff`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`," & vbCrLf &
                     "                     `MoisTexte`(`P`.`DateEff`,1)  AS `P_DateEffectiveMoisEN`," & vbCrLf &
                     "                     YEAR(`P`.`DateEff`) AS `P_DateEffectiveAnnee`," & vbCrLf &
                     "                     `DateSelberix`(`P`.`DateEff`,0)  AS `P_DateEffectiveFR`," & vbCrLf &
                     "                     `DateSelberix`(`P`.`DateEff`,1)  AS `P_DateEffectiveEN`," & vbCrLf &
                     "                     LOWER(`DateSelberix`(`P`.`DateEff`,0))  AS `P_DateEffectiveMinFR`," & vbCrLf &
                     "                     LOWER(`DateSelberix`(`P`.`DateEff`,1))  AS `P_DateEffectiveMinEN`," & vbCrLf &
                     "                     `P`.`DateEch`       AS `P_DateEcheance`," & vbCrLf &
                     "                     CONCAT(DATE_FORMAT(P.DateEch,'%d'),' ',`MoisTexte`(P.DateEch,0),' ',DATE_FORMAT(P.DateEch, '%Y')) AS `P_DateEcheanceF`," & vbCrLf &
                     "                     CONCAT(`MoisTexte`(P.DateEch,1),' ',DATE_FORMAT(P.DateEch,'%d'),', ',DATE_FORMAT(P.DateEch, '%Y')) AS `P_DateEcheanceA`," & vbCrLf &
                     "                     LOWER(CONCAT(DATE_FORMAT(P.DateEch,'%d'),' ',`MoisTexte`(P.DateEch,0),' ',DATE_FORMAT(P.DateEch, '%Y'))) AS `P_DateEcheanceMinF`," & vbCrLf &
                     "                     LOWER(CONCAT(`MoisTexte`(P.DateEch,1),' ',DATE_FORMAT(P.DateEch,'%d'),', ',DATE_FORMAT(P.DateEch, '%Y'))) AS `P_DateEcheanceMinA`," & vbCrLf &
                     "                     `DateSelberix`(`P`.`DateEch`,0)  AS `P_DateEcheanceFR`," & vbCrLf &
                     "                     `DateSelberix`(`P`.`DateEch`,1)  AS `P_DateEcheanceEN`," & vbCrLf &
                     "                     LOWER(`DateSelberix`(`P`.`DateEch`,0))  AS `P_DateEcheanceMinFR`," & vbCrLf &
                     "                     LOWER(`DateSelberix`(`P`.`DateEch`,1))  AS `P_DateEcheanceMinEN`," & vbCrLf &
                     "                     `P`.`DateCreation`       AS `P_DateCreation`," & vbCrLf &
                     "                     2                        AS `P_FKMode`," & vbCrLf &
                     "                     `P`.`MtPrime`            AS `P_Montant`," & vbCrLf &
                     "                     ROUND(`P`.`MtPrime`,2)         AS `P_PrimeTotal`," & vbCrLf &
                     "                     0         AS `P_NonTaxable`," & vbCrLf &
                     "                     `P`.`MtPrime`        AS `P_PrimeAnnuel`," & vbCrLf &
                     "                     0                    AS `P_Solde`," & vbCrLf &
                     "                     0                    AS `P_Taxe`," & vbCrLf &
                     "                     0                    AS `P_TaxeTaux`," & vbCrLf &
                     "                     0                    AS `P_Honoraire`," & vbCrLf &
                     "                     0                    AS `P_FraisDivers`," & vbCrLf &
                     "                     `P`.`PourCom`        AS `P_CommissionPourcent`," & vbCrLf &
                     "                     `P`.`MtCom`          AS `P_CommissionMontant`," & vbCrLf &
                     "                     `P`.`Note`           AS `P_Notes`," & vbCrLf &
                     "                     0                    AS `P_Groupe`," & vbCrLf &
                     "                     `P`.`NoPolice`       AS `P_NoPolice`," & vbCrLf &
                     "                     0                    AS `P_SoldeTax`," & vbCrLf &
                     "                     0                    AS `P_SoldeHon`," & vbCrLf &
                     "                     0                    AS `P_SoldePrime`," & vbCrLf &
                     "                     0                    AS `P_SoldeNonTax`," & vbCrLf &
                     "                     0                    AS `P_PrimeTotHonoraire`," & vbCrLf &
                     "                     0                    AS `P_PrimeTotHonoraireTaxe`," & vbCrLf &
                     "                     P.MontantCumule      AS `P_PrimeTotHonoraireFDTaxe`," & vbCrLf &
                     "                     0                    AS `P_Taxable`," & vbCrLf &
                     "                     `SP`.`NomCourtFR`    AS `SP_NomCourtFR`," & vbCrLf &
                     "                     `SP`.`NomCourtEN`    AS `SP_NomCourtEN`," & vbCrLf &
                     "                     `SP`.`NomLongFR`     AS `SP_NomLongFR`," & vbCrLf &
                     "                     `SP`.`NomLongEN`     AS `SP_NomLongEN`," & vbCrLf &
                     "                     `SP`.`Code`          AS `SP_Code`," & vbCrLf &
                     "                     `CL`.`Classe`        AS `CL_Classe`," & vbCrLf &
                     "                     `CL`.`DescCourtFR`   AS `CL_DescCourtFR`," & vbCrLf &
                     "                     `CL`.`DescCourtEN`   AS `CL_DescCourtEN`," & vbCrLf &
                     "                     `CL`.`DescLongFR`    AS `CL_DescLongFR`," & vbCrLf &
                     "                     `CL`.`DescLongEN`    AS `CL_DescLongEN`," & vbCrLf &
                     "                     `CI`.`PKCieDetailVie`   AS `CI_PKCieDetail`," & vbCrLf &
                     "                     `CI`.`NomCourtFR`    AS `CI_NomCourtFR`," & vbCrLf &
                     "                     `CI`.`NomCourtEN`    AS `CI_NomCourtEN`," & vbCrLf &
                     "                     `CI`.`NomMoyenFR`    AS `CI_NomMoyenFR`," & vbCrLf &
                     "                     `CI`.`NomMoyenEN`    AS `CI_NomMoyenEN`," & vbCrLf &
                     "                     `CI`.`NomLongFR`     AS `CI_NomLongFR`," & vbCrLf &
                     "                     `CI`.`CodeAgent`     AS `CI_CodeAgent`," & vbCrLf &
                     "                     ''                   AS CI_AdminTel," & vbCrLf &
                     "					  ''                   AS CI_AdminSansFraisTel," & vbCrLf &
                     "					  CI.Fax 	           AS CI_AdminFax," & vbCrLf &
                     "					  CI.InterCom 	       AS CI_AdminEmail," & vbCrLf &
                     "					  CI.TelSouscription   AS CI_SousTel," & vbCrLf &
                     "					  ''                   AS CI_SousSansFraisTel," & vbCrLf &
                     "					  '' 	               AS CI_SousFax," & vbCrLf &
                     "					  ''         	       AS CI_SousEmail," & vbCrLf &
                     "					  CI.TelSinistre 	   AS CI_SinTel," & vbCrLf &
                     "					  ''                   AS CI_SinSansFraisTel," & vbCrLf &
                     "					  ''     		       AS CI_SinFax," & vbCrLf &
                     "					  '' 	               AS CI_SinEmail," & vbCrLf &
                     "					  ''         	       AS CI_AddSecondTel," & vbCrLf &
                     "					  ''                   AS CI_AddSecondSansFraisTel," & vbCrLf &
                     "					  '' 	               AS CI_AddSecondFax," & vbCrLf &
                     "					  '' 	               AS CI_AddSecondEmail," & vbCrLf &
                     "                     IFNULL(`CI`.`Rue`,'')  AS `CI_RueApp`," & vbCrLf &
                     "                     IFNULL(`CI`.`VilleCp`,'')  AS `CI_VilleProvCP`," & vbCrLf &
                     "					  ''                   AS `CI_RueAppSec`," & vbCrLf &
                     "                     ''                   AS `CI_VilleProvCPSec`," & vbCrLf &
                     "                     `G`.`DescFR`         AS `G_DescCourtFR`," & vbCrLf &
                     "                     `G`.`DescEN`         AS `G_DescCourtEN`," & vbCrLf &
                     "                     `G`.`DescCompletFR`  AS `G_DescLongFR`," & vbCrLf &
                     "                     `G`.`DescCompletEN`  AS `G_DescLongEN`," & vbCrLf &
                     "                     `M`.`TextFR`             AS `M_TextFR`," & vbCrLf &
                     "                     `M`.`TextEN`             AS `M_TextEN`," & vbCrLf &
                     "                     `M`.`CodeFR`             AS `M_CodeFR`," & vbCrLf &
                     "                     `M`.`CodeEN`             AS `M_CodeEN`," & vbCrLf &
                     "                     `C`.`PKClient`           AS `C_PKClient`," & vbCrLf &
                     "                     `C`.`FKFicheClient`      AS `C_FKFicheClient`," & vbCrLf &
                     "                     `C`.`FKRelIndividu`      AS `C_FKRelIndividu`," & vbCrLf &
                     "                     `C`.`Nom`                AS `C_Nom`," & vbCrLf &
                     "                     `C`.`Prenom`             AS `C_Prenom`," & vbCrLf &
                     "                     CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`," & vbCrLf &
                     "                     `C`.`Telephone`          AS `C_Telephone`," & vbCrLf &
                     "                     `C`.`TelTrav`            AS `C_TelTrav`," & vbCrLf &
                     "                     `C`.`TelCell`            AS `C_TelCell`," & vbCrLf &
                     "                     `C`.`Sexe`               AS `C_Sexe`," & vbCrLf &
                     "                     `C`.`PermisConduire`     AS `C_PermisConduire`," & vbCrLf &
                     "                     `C`.`DateNaissance`      AS `C_DateNaissance`," & vbCrLf &
                     "                     `C`.`Occupation`         AS `C_Occupation`," & vbCrLf &
                     "                     `C`.`Employeur`          AS `C_Employeur`," & vbCrLf &
                     "                     `C`.`Adresse`            AS `C_Adresse`," & vbCrLf &
                     "                     `C`.`Ville`              AS `C_Ville`," & vbCrLf &
                     "                     `C`.`CodePostal`         AS `C_CodePostal`," & vbCrLf &
                     "                     `C`.`Rue`                AS `C_Rue`," & vbCrLf &
                     "                     `C`.`App`                AS `C_App`," & vbCrLf &
                     "                     `C`.`Province`           AS `C_Province`," & vbCrLf &
                     "                     GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`," & vbCrLf &
                     "                     `C`.`Antecedents`        AS `C_Antecedents`," & vbCrLf &
                     "                     `C`.`AntecedentsNote`    AS `C_AntecedentsNote`," & vbCrLf &
                     "                     `C`.`Contrat`            AS `C_Contrat`," & vbCrLf &
                     "                     `C`.`ContratNote`        AS `C_ContratNote`," & vbCrLf &
                     "                     `C`.`Annule`             AS `C_Annule`," & vbCrLf &
                     "                     `C`.`AnnuleNote`         AS `C_AnnuleNote`," & vbCrLf &
                     "                     `C`.`Consentement`       AS `C_Consentement`," & vbCrLf &
                     "                     `C`.`ConsentementNote`   AS `C_ConsentementNote`," & vbCrLf &
                     "                     `C`.`AttDe`              AS `C_AttDe`," & vbCrLf &
                     "                     `C`.`CodeStatut`         AS `C_CodeStatut`," & vbCrLf &
                     "                     `C`.`PermisConduire`     AS `C_PermisConduire`," & vbCrLf &
                     "                     `C`.`NomSalut`           AS `C_NomSalut`," & vbCrLf &
                     "					 `Sa_Cli`.`DescFR`         AS `Sa_Cli_DescFR`," & vbCrLf &
                     "					 `Sa_Cli`.`DescEN`         AS `Sa_Cli_DescEN`," & vbCrLf &
                     "                     `FC`.`PKFicheClient`     AS `FC_PKFicheClient`," & vbCrLf &
                     "                     `FC`.`FKLangue`          AS `FC_FKLangue`," & vbCrLf &
                     "                     `FC`.`FKCabinet`         AS `FC_FKCabinet`," & vbCrLf &
                     "                     `FC`.`FKSucc`            AS `FC_FKSucc`," & vbCrLf &
                     "                     `FC`.`FKModule`          AS `FC_FKModule`," & vbCrLf &
                     "                     `FC`.`FKEmploye`         AS `FC_FKEmploye`," & vbCrLf &
                     "                     `FC`.`FKClient`          AS `FC_FKClient`," & vbCrLf &
                     "                     `FC`.`FKAssure`          AS `FC_FKAssure`," & vbCrLf &
                     "                     `FC`.`Reference`         AS `FC_Reference`," & vbCrLf &
                     "                     `FC`.`Solicitation`      AS `FC_Solicitation`," & vbCrLf &
                     "                     `FC`.`LienNoClient`      AS `FC_LienNoClient`," & vbCrLf &
                     "                     `FC`.`Interet`           AS `FC_Interet`," & vbCrLf &
                     "                     `FC`.`HonProf`           AS `FC_HonProf`," & vbCrLf &
                     "                     `FC`.`TPA`               AS `FC_TPA`," & vbCrLf &
                     "                     `S`.`ID`                 AS `S_ID`," & vbCrLf &
                     "                     `S`.`NomCourtFR`         AS `S_NomCourtFR`," & vbCrLf &
                     "                     `S`.`FKCabinet`          AS `S_FKCabinet`," & vbCrLf &
                     "                     `S`.`NomCourtEN`         AS `S_NomCourtEN`," & vbCrLf &
                     "                     `S`.`NomLongFR`          AS `S_NomLongFR`," & vbCrLf &
                     "                     `S`.`NomLongEN`          AS `S_NomLongEN`," & vbCrLf &
                     "                     IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`," & vbCrLf &
                     "                     IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`," & vbCrLf &
                     "                     `S`.`TauxInteret`        AS `S_TauxInteret`," & vbCrLf &
                     "                     `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`," & vbCrLf &
                     "                     `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`," & vbCrLf &
                     "                     `S`.`TelBurreau`         AS `S_TelBurreau`," & vbCrLf &
                     "                     `S`.`TelFax`             AS `S_TelFax`," & vbCrLf &
                     "                     `S`.`TelSansFrais`       AS `S_TelSansFrais`," & vbCrLf &
                     "                     `S`.`Courriel`           AS `S_Courriel`," & vbCrLf &
                     "                     `S`.`Website`            AS `S_Website`," & vbCrLf &
                     "                     `S`.`Code`               AS `S_Code`," & vbCrLf &
                     "                     `S`.`CodeGL`             AS `S_CodeGL`," & vbCrLf &
                     "                     `S`.`Proprietaire`       AS `S_Proprietaire`," & vbCrLf &
                     "                     `DP`.`Code`              AS `DP_CodeProducteur`," & vbCrLf &
                     "                     `DP`.`Nom`               AS `DP_Nom`," & vbCrLf &
                     "                     IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)) + SUM(IFNULL(`Operation`.`FDMontant`,0)),2) AS `Total`" & vbCrLf &
                     "                             FROM `Operation`" & vbCrLf &
                     "                             WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`))" & vbCrLf &
                     "                             GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp`" & vbCrLf &
                     "                             ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC" & vbCrLf &
                     "                     LIMIT 1),'') AS `P_MontantTotal`," & vbCrLf &
                     "                     P.MtVersement AS `P_MontantTotal1`," & vbCrLf &
                     "                     CAST(NOW() AS TIME)      AS `Heure`," & vbCrLf &
                     "                     DATE_FORMAT(NOW(),'%T') AS `HeureF`," & vbCrLf &
                     "                     DATE_FORMAT(NOW(),'%r') AS `HeureA`," & vbCrLf &
                     "                     `JourTexte`(NOW(),0)   AS `JourFR`," & vbCrLf &
                     "                     `JourTexte`(NOW(),1)   AS `JourEN`," & vbCrLf &
                     "                     UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`," & vbCrLf &
                     "                     UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`," & vbCrLf &
                     "                     LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`," & vbCrLf &
                     "                     LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`," & vbCrLf &
                     "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`," & vbCrLf &
                     "                     CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`," & vbCrLf &
                     "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`," & vbCrLf &
                     "                     CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`," & vbCrLf &
                     "                     `DateSelberix`(NOW(),0)     AS `DateFR`," & vbCrLf &
                     "                     `DateSelberix`(NOW(),1)     AS `DateEN`," & vbCrLf &
                     "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`," & vbCrLf &
                     "                     CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`"";" & vbCrLf &
                     "" & vbCrLf &
                "SET pRequete = ""FROM `PoliceVie` `P`" & vbCrLf &
                "                LEFT JOIN `lstStatusPolice` `SP`" & vbCrLf &
                "                    ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`" & vbCrLf &
                "                LEFT JOIN `Classes` `CL`" & vbCrLf &
                "                    ON `P`.`FKClasse` = `CL`.`PKClasse`" & vbCrLf &
                "                LEFT JOIN `CieDetailVie` `CI`" & vbCrLf &
                "                    ON `P`.`FKCieDetailVie` = `CI`.`PKCieDetailVie`" & vbCrLf &
                "                LEFT JOIN `GenreVie` `G`" & vbCrLf &
                "                    ON `P`.`FKGenre` = `G`.`PKGenreVie`" & vbCrLf &
                "                LEFT JOIN `LstMode` `M`" & vbCrLf &
                "                    ON `M`.`PKMode` = 2" & vbCrLf &
                "                LEFT JOIN `Clients` `C`" & vbCrLf &
                "                    ON `P`.`FKClient` = `C`.`PKClient`" & vbCrLf &
                "				 LEFT JOIN `LstSalutation` `Sa_Cli`" & vbCrLf &
                "				     ON `Sa_Cli`.`Code` = `C`.`CodeSalut`" & vbCrLf &
                "                LEFT JOIN `FicheClient` `FC`" & vbCrLf &
                "                    ON `P`.`FKFicheClient` = `FC`.`PKFicheClient`" & vbCrLf &
                "                LEFT JOIN `Succursales` `S`" & vbCrLf &
                "                    ON `P`.`FKSuccursales` = `S`.`ID`" & vbCrLf &
                "                LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf &
                "                    ON `P`.`FKProducteur` = `DP`.`FKEmployer`" & vbCrLf &
                "                    AND `P`.`FKCabinet` = `DP`.`FKCabinet`" & vbCrLf &
                "                    AND `P`.`FKSuccursales` = `DP`.`FKSuccursale`" & vbCrLf &
                "                    AND `P`.`FKModule` = `DP`.`FKModule`"";" & vbCrLf &
                "" & vbCrLf &
                "IF TRIM(pChamps) = """" THEN" & vbCrLf &
                "    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
                "ELSE" & vbCrLf &
                "    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
                "END IF;" & vbCrLf &
                "" & vbCrLf &
                "PREPARE stmt FROM @pRequete;" & vbCrLf &
                "EXECUTE stmt;" & vbCrLf &
                "END"

        ' Registers the life-policy routine under SP_V_DetailsPoliceVieAvecAssure. LstMode is
        ' joined on the fixed key 2, which matches the constant P_FKMode. DroitProducteurs must
        ' match on producer, FKCabinet, branch and module together, otherwise the DP columns are
        ' NULL. S_Adresse1 and S_Adresse2 join the separate address parts and fall back to
        ' Adresse1 and Adresse2 only when those parts are all blank. P_MontantTotal sums the
        ' latest 'R' operation group, ordered by DateOp then NumOperation: gross 100, fees 10, tax
        ' 15 and FD 5 give 130.00. It is '' when there is none. The NOW() columns show when the
        ' query runs.
        AddToDictio("SP_V_DetailsPoliceVieAvecAssure", lRoutine)

        ' Commission is MontantBrut times ROUND(TauxComiComp × TauxComiProd/100 × PartPaye/100,
        ' 3), divided by 100. Example: 1000 at rates 15, 60 and 50 gives 4.500 and then 45.00.
        UpdateRapportTable.UpdateTable("somprodProducteur", "DP.Nom,	" & vbCrLf & _
         "SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence," & vbCrLf & _
         "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence," & vbCrLf & _
         "SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((O.TauxComiComp * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence," & vbCrLf & _
         "SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((O.TauxComiComp * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence," & vbCrLf & _
         "SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct," & vbCrLf & _
         "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct," & vbCrLf & _
         "SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((O.TauxComiComp * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct," & vbCrLf & _
         "SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((O.TauxComiComp * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct," & vbCrLf & _
         "SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD," & vbCrLf & _
         "SUM(IF(O.TypePol IN ('A','D'), CAST(O.MontantBrut * ROUND(((O.TauxComiComp * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_AD", _
                                           UpdateRapportCol.FooterSum)

    End Sub

End Module
