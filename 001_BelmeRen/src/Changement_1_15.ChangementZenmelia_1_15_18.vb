Partial Public Module Changement_1_15

  ''' <summary>
  ''' Adds the HonPayedByCie flag to Operation, then rebuilds four stored procedures and several
  ''' report column lists so that an operation's fee (Honoraire) drops out of client-side totals
  ''' when the flag is set. Each SQL text is one VB string. Doubled quotes inside the VB literals
  ''' become single double-quote characters in the SQL. MySQL reads those as string delimiters, so
  ''' each procedure holds its query fragments as double-quoted strings that can contain
  ''' single-quoted codes such as 'DUP'.
  ''' </summary>
  Private Sub ChangementZenmelia_1_15_18()
    ' The column is added before anything else because every routine and report text below reads
    ' O.HonPayedByCie. The dynamic queries are only assembled when the procedures run, so if the
    ' column did not exist the failure would appear at call time, not when the routine is stored.
    ' The column is nullable with default 0, so existing rows read 0 while explicit NULLs stay
    ' possible. That is why each use below wraps it as IFNULL(O.HonPayedByCie,FALSE).
    mEvroren.G_DBConnection.AddColumnToTable("Operation", "HonPayedByCie", "ALTER TABLE `Operation` ADD COLUMN `HonPayedByCie` TINYINT(1) DEFAULT 0 NULL AFTER `Honoraire`;", True, "DATABASE()")

    ' One Routine object is filled per procedure and handed to AddToDictio. A fresh instance is
    ' created before the next procedure is filled, so setting the next procedure's fields cannot
    ' alter the one already passed if AddToDictio keeps the reference.
    Dim lRoutine As New mEvroren.Routine
    ' Holds the name passed alongside each Routine. It is reassigned before every AddToDictio
    ' call, so no name carries over from one block to the next.
    Dim lRoutineName As String
    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SP_V_HistoriqueSomme
    lRoutine.ChangeTab = False
    ' Marks the definition as a stored procedure. All four procedures in this method use this type
    ' and the same four-parameter signature set on the next line, so their callers can share one
    ' calling pattern.
    lRoutine.RoutineType = e_RoutineType.StoredProc
    ' All four parameters are raw SQL fragments spliced into the statement text. pWhere, pGroup
    ' and pOrder must carry their own WHERE, GROUP BY and ORDER BY keywords, or be empty. pChamps
    ' replaces the default select list. MySQL CONCAT returns NULL when any argument is NULL, and
    ' TRIM(NULL) is NULL, so a NULL in any parameter yields a NULL statement that PREPARE cannot
    ' run; unused clauses need empty strings.
    lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' The default list sums amounts, so pGroup normally supplies GROUP BY; without it the filtered
    ' rows collapse into one. Debit and Credit split one net figure. Brut+Taxe counts unless
    ' TypePol is 'D' with a listed code or the code is ACP/PRE; the non-company fee sum and the
    ' FDMontant sum are then added. Debit shows a net of at least 0.00000001, and Credit shows the
    ' negation of a net of at most -0.00000001. Both are NULL near zero and for DUP or excluded
    ' codes. Example: Brut 100, Taxe 9, fee 20, FD 5 gives Debit 134.00, or 114.00 when the fee is
    ' company-paid.
    lRoutine.RoutineDefinition = "BEGIN " & _
                                 vbNewLine & "DECLARE pRequete TEXT; " & _
                                 vbNewLine & "DECLARE pChampsDefault TEXT; " & _
                                 vbNewLine & " " & _
                                 vbNewLine & "SET pChampsDefault = ""  " & _
                                 vbNewLine & "`O`.`PkOperation`       AS `PkOperation`, " & _
                                 vbNewLine & "`O`.`FKClient`          AS `FKClient`, " & _
                                 vbNewLine & "`O`.`Reference`         AS `Reference`, " & _
                                 vbNewLine & "`O`.`FKCabinet`		  	AS `FKCabinet`," & _
                                 vbNewLine & "`O`.`FKClasse`		  	AS `FKClasse`," & _
                                 vbNewLine & "`O`.`FKGenre`		  	AS `FKGenre`," & _
                                 vbNewLine & "`O`.`FKCie`		  		AS `FKCie`," & _
                                 vbNewLine & "`O`.`FKFinancier`	  	AS `FKFinancier`," & _
                                 vbNewLine & "`O`.`Periode`		  	AS `Periode`," & _
                                 vbNewLine & "SUM(`O`.`MontantBrut`)  AS `MontantBrut`, " & _
                                 vbNewLine & "SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`, " & _
                                 vbNewLine & "`O`.`NumOperation`      AS `NumOperation`, " & _
                                 vbNewLine & "`O`.`PkProducteur`      AS `PkProducteur`, " & _
                                 vbNewLine & "`O`.`RenversementNumOper` AS `RenversementNumOper`, " & _
                                 vbNewLine & "`O`.`Renverse`          AS `Renverse`, " & _
                                 vbNewLine & "`O`.`Code`              AS `Code`, " & _
                                 vbNewLine & "`O`.`SousCode`          AS `SousCode`, " & _
                                 vbNewLine & "`O`.`FKTAF`             AS `FKTAF`, " & _
                                 vbNewLine & "`O`.`FKSuccursale`      AS `Succursale`, " & _
                                 vbNewLine & "`O`.`FKModule`          AS `Module`, " & _
                                 vbNewLine & "`O`.`RaisonCode`        AS `RaisonCode`," & _
                                 vbNewLine & "`O`.`RaisonDesc`        AS `RaisonDesc`," & _
                                 vbNewLine & "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, " & _
                                 vbNewLine & "`LCS`.`DescFR`          AS `DescFR`, " & _
                                 vbNewLine & "`LCS`.`DescEN`          AS `DescEN`, " & _
                                 vbNewLine & "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & _
                                 vbNewLine & "`O`.`NoFacture`         AS `Fact/Ojc`, " & _
                                 vbNewLine & "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & _
                                 vbNewLine & "Pol.NoPolice			AS NoPolice," & _
                                 vbNewLine & "`O`.`NoIARD`            AS `Police`, " & _
                                 vbNewLine & "`O`.`FkPolice`          AS `Num`, " & _
                                 vbNewLine & "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & _
                                 vbNewLine & "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & _
                                 vbNewLine & "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & _
                                 vbNewLine & "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & _
                                 vbNewLine & "SUM(`O`.`NonTaxable`)   AS `NonTaxable`, " & _
                                 vbNewLine & "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`, " & _
                                 vbNewLine & "SUM(`O`.`FDMontant`)    AS `FDMontant`, " & _
                                 vbNewLine & "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, " & _
                                 vbNewLine & "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`," & _
                                 vbNewLine & "`O`.`TypePol`           AS `TypePol`, " & _
                                 vbNewLine & "E.CodeUtil  AS E_Code," & _
                                 vbNewLine & "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom," & _
                                 vbNewLine & "P.CodeUtil  AS P_Code," & _
                                 vbNewLine & "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom," & _
                                 vbNewLine & "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; " & _
                                 vbNewLine & vbNewLine & "SET pRequete = "" " & _
                                 vbNewLine & "FROM `Operation` `O` " & _
                                 vbNewLine & "LEFT JOIN `Genres` `G` " & _
                                 vbNewLine & "  ON `O`.`FKGenre` = `G`.`PKGenre` " & _
                                 vbNewLine & "LEFT JOIN `Classes` `C` " & _
                                 vbNewLine & "  ON `O`.`FKClasse` = `C`.`PKClasse`" & _
                                 vbNewLine & "LEFT JOIN `LstCodeSousCodes` `LCS` " & _
                                 vbNewLine & "  ON `O`.`Code` = `LCS`.`Code` " & _
                                 vbNewLine & "  AND `O`.`SousCode` = `LCS`.`SousCode`" & _
                                 vbNewLine & "LEFT JOIN Employers AS E " & _
                                 vbNewLine & "  ON E.PKEmployer = O.PKUser" & _
                                 vbNewLine & "LEFT JOIN Employers AS P " & _
                                 vbNewLine & "  ON P.PKEmployer = O.PkProducteur" & _
                                 vbNewLine & "LEFT JOIN Polices AS Pol" & _
                                 vbNewLine & "  ON Pol.FKFicheClient = O.FKClient" & _
                                 vbNewLine & "  AND Pol.Policenum = O.FkPolice"";" & _
                                 vbNewLine & vbNewLine & " IF TRIM(pChamps) = """" THEN " & _
                                 vbNewLine & "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & " ELSE " & _
                                 vbNewLine & "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & " END IF;                     " & _
                                 vbNewLine & " " & _
                                 vbNewLine & " PREPARE stmt FROM @pRequete; " & _
                                 vbNewLine & " EXECUTE stmt; " & _
                                 vbNewLine & " END"
    ' The # column is '#' when the operation has a FkDownload or a FKFinancementTransfertDetails
    ' link, and '' otherwise. NoPolice comes from a LEFT JOIN on both client and policy number, so
    ' an operation without a matching Polices row still appears, with NoPolice NULL. The same LEFT
    ' JOIN pattern on Employers gives NULL codes for an unknown user or producer, while the name
    ' columns become ', ' through IFNULL.
    lRoutineName = "SP_V_HistoriqueSomme"
    ' Hands the completed definition to AddToDictio under its name. All four fields must be set
    ' before this call, because the variable is pointed at a new object right after it.
    AddToDictio(lRoutineName, lRoutine)
    ' A fresh instance for SP_V_Historique. ChangeTab, type, parameters and definition are all set
    ' again below rather than inherited from the previous procedure's object.
    lRoutine = New mEvroren.Routine

    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SP_V_Historique
    lRoutine.ChangeTab = False
    ' SP_V_Historique returns one row per operation and uses no aggregate functions in its default
    ' list. pGroup is normally empty for it, and a GROUP BY passed here would merge operations
    ' without summing their amounts.
    lRoutine.RoutineType = e_RoutineType.StoredProc
    ' Same signature as SP_V_HistoriqueSomme, but this FROM joins only Genres, Classes and
    ' LstCodeSousCodes. A pWhere, pOrder or pChamps that refers to the E, P or Pol aliases of the
    ' other procedure fails here.
    lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' For each operation, Brut+Taxe counts unless TypePol is 'D' and LCS.Code is N, P, Q, R, X or
    ' A. When no LstCodeSousCodes row matches, LCS.Code is NULL, IN yields NULL, IF treats that as
    ' false, and the amounts count. The fee (0 when company-paid) and FDMontant are then added.
    ' Debit is NULL when the net is under 0.00000001 or Code is DUP or D. Credit is NULL when the
    ' net is above -0.00000001, for DUP, or for Code D with a listed LCS.Code. Example: code M
    ' with Brut -100 and Taxe -9 gives Credit 109.00.
    lRoutine.RoutineDefinition = "BEGIN " & _
                                 vbNewLine & "DECLARE pRequete TEXT; " & _
                                 vbNewLine & "DECLARE pChampsDefault TEXT; " & _
                                 vbNewLine & " " & _
                                 vbNewLine & "SET pChampsDefault = ""`O`.`PkOperation` AS `PkOperation`, " & _
                                 vbNewLine & "						`O`.`FKClient` AS `FKClient`, " & _
                                 vbNewLine & "						`O`.`Reference` AS `Reference`, " & _
                                 vbNewLine & "						`O`.`MontantBrut` AS `MontantBrut`, " & _
                                 vbNewLine & "						`O`.`MontantTaxe` AS `MontantTaxe`, " & _
                                 vbNewLine & "						`O`.`NumOperation` AS `NumOperation`, " & _
                                 vbNewLine & "						`O`.`RenversementNumOper` AS `RenversementNumOper`, " & _
                                 vbNewLine & "						`O`.`Renverse` AS `Renverse`, " & _
                                 vbNewLine & "						`O`.`Code` AS `Code`, " & _
                                 vbNewLine & "						`O`.`SousCode` AS `SousCode`, " & _
                                 vbNewLine & "						`O`.`FKSuccursale` AS `Succursale`, " & _
                                 vbNewLine & "						`O`.`FKModule` AS `Module`, " & _
                                 vbNewLine & "						`O`.`RaisonCode` AS `RaisonCode`, " & _
                                 vbNewLine & "						`O`.`RaisonDesc` AS `RaisonDesc`, " & _
                                 vbNewLine & "						`LCS`.`DescFR` AS `DescFR`, " & _
                                 vbNewLine & "						`LCS`.`DescEN` AS `DescEN`, " & _
                                 vbNewLine & "						CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & _
                                 vbNewLine & "						`O`.`NoFacture` AS `Fact/Ojc`, " & _
                                 vbNewLine & "						CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & _
                                 vbNewLine & "						`O`.`NoIARD` AS `Police`, " & _
                                 vbNewLine & "						`O`.`FkPolice` AS `Num`, " & _
                                 vbNewLine & "						CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & _
                                 vbNewLine & "						CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & _
                                 vbNewLine & "						CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & _
                                 vbNewLine & "						CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & _
                                 vbNewLine & "						`O`.`NonTaxable` AS `NonTaxable`, " & _
                                 vbNewLine & "						IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) AS `Honoraire`, " & _
                                 vbNewLine & "						`O`.`FDMontant` AS `FDMontant`, " & _
                                 vbNewLine & "						IF(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire))))) + `O`.`FDMontant`) < 0.00000001) OR `O`.`Code`='DUP' OR `O`.`Code`='D',NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire))))) + `O`.`FDMontant`) AS DECIMAL(12,2))) AS `Debit`, " & _
                                 vbNewLine & "						IF(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire))))) + `O`.`FDMontant`) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`Code`='D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),NULL,CAST(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire))))) + `O`.`FDMontant`) * -(1)) AS DECIMAL(12,2))) AS `Credit`, " & _
                                 vbNewLine & "						`O`.`TypePol` AS `TypePol`, " & _
                                 vbNewLine & "						IF(ISNULL(`O`.`FkDownload`),'','#') AS `#` ""; " & _
                                 vbNewLine & "						SET pRequete = ""FROM `Operation` `O` " & _
                                 vbNewLine & "						LEFT JOIN `Genres` `G` " & _
                                 vbNewLine & "						  ON `O`.`FKGenre` = `G`.`PKGenre`" & _
                                 vbNewLine & "						LEFT JOIN `Classes` `C` " & _
                                 vbNewLine & "						  ON `O`.`FKClasse` = `C`.`PKClasse`" & _
                                 vbNewLine & "						LEFT JOIN `LstCodeSousCodes` `LCS` " & _
                                 vbNewLine & "						  ON `O`.`Code` = `LCS`.`Code`" & _
                                 vbNewLine & "						  AND `O`.`SousCode` = `LCS`.`SousCode`"";" & _
                                 vbNewLine & vbTab & "IF TRIM(pChamps) = """" THEN " & _
                                 vbNewLine & vbTab & vbTab & "SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);         " & _
                                 vbNewLine & vbTab & "ELSE " & _
                                 vbNewLine & vbTab & vbTab & "SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & vbTab & "END IF;" & _
                                 vbNewLine & vbTab & "PREPARE stmt FROM @pRequete; " & _
                                 vbNewLine & vbTab & "EXECUTE stmt; " & _
                                 vbNewLine & "END"
    ' In the definitions above, the assembled text is stored in the session variable @pRequete
    ' because MySQL PREPARE accepts only a string literal or a user variable, not a DECLAREd
    ' local. That variable stays set in the session after the call and is overwritten by the next
    ' of these procedures. EXECUTE returns the dynamic SELECT's rows as the procedure's result
    ' set.
    lRoutineName = "SP_V_Historique"
    ' Registers SP_V_Historique. The same variable is pointed at a new Routine on the next line
    ' before any further field is set.
    AddToDictio(lRoutineName, lRoutine)
    ' New instance for SP_V_DetectionSoldeReporte, so its fields are written to an object that has
    ' not yet been passed to AddToDictio.
    lRoutine = New mEvroren.Routine

    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SP_V_DetectionSoldeReporte
    lRoutine.ChangeTab = False
    ' SP_V_DetectionSoldeReporte compares each policy's balance, rebuilt from its operations, with
    ' the balance stored in Polices.Solde. Its default columns mix plain policy columns with SUM.
    ' A GROUP BY on the policy key in pGroup gives one row per policy; without one, every matching
    ' policy collapses into a single row.
    lRoutine.RoutineType = e_RoutineType.StoredProc
    ' Same signature. pWhere filters the join that starts from Polices, so a condition on an O
    ' column also drops policies with no operation, because their O columns are NULL and the
    ' comparison is not true.
    lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' Brut+Taxe counts only when the row is not TypePol 'D' with a code outside E/M/J/T, and not
    ' DUP, D, ACP or PRE. The fee (0 when company-paid or NULL) and FDMontant (NULL as 0) are
    ' added except on PRE. SoldeReporte is OperSolde minus P.Solde: operations totalling 134
    ' against a Solde of 100 give 34. A policy with no operations gets all-NULL O columns. The
    ' condition is then NULL, so IF picks the NULL Brut+Taxe branch, the sum of only NULLs is
    ' NULL, and both OperSolde and SoldeReporte come back NULL rather than 0.
    lRoutine.RoutineDefinition = "BEGIN" & _
                                 vbNewLine & "DECLARE pRequete TEXT;" & _
                                 vbNewLine & "DECLARE pChampsDefault TEXT;" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "SET pChampsDefault = ""P.`PoliceNum`, " & _
                                 vbNewLine & "P.`FKFicheClient`," & _
                                 vbNewLine & "P.FKMode," & _
                                 vbNewLine & "SUM(" & _
                                 vbNewLine & "IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0))) AS OperSolde," & _
                                 vbNewLine & "P.`Solde` AS PoliceSolde," & _
                                 vbNewLine & "(SUM(" & _
                                 vbNewLine & "IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0))) - P.`Solde`) AS SoldeReporte"";" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "SET pRequete = """ & _
                                 vbNewLine & "FROM Polices AS P " & _
                                 vbNewLine & " LEFT JOIN Operation AS O ON O.`FKClient` = P.`FKFicheClient` AND P.`PoliceNum` = O.`FkPolice` "";" & _
                                 vbNewLine & vbNewLine & "IF TRIM(pChamps) = """" THEN " & _
                                 vbNewLine & "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & "ELSE " & _
                                 vbNewLine & "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & "END IF;" & _
                                 vbNewLine & vbNewLine & "PREPARE stmt FROM @pRequete;" & _
                                 vbNewLine & "EXECUTE stmt;" & _
                                 vbNewLine & "END"
    ' Name for the detection procedure. Its FROM starts at Polices with a LEFT JOIN to Operation
    ' on both client and policy number, so every policy passing pWhere appears even when it has no
    ' operations.
    lRoutineName = "SP_V_DetectionSoldeReporte"
    ' Last procedure registered before the report column lists. lRoutine is not renewed here; a
    ' new instance is created just before SP_V_SommaireHonoraire is filled.
    AddToDictio(lRoutineName, lRoutine)

    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SommaireComptab
    UpdateRapportTable.UpdateTable("SommaireComptab", "'' AS TEXT," & vbNewLine &
                                   "SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A',MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp," & vbNewLine &
                                   "SUM(IF(Ci.`Tax` = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya," & vbNewLine &
                                   "SUM(IF( (Ci.`Tax` <> 'Assureur' OR Ci.Tax IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA," & vbNewLine &
                                   "SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire),0)) AS Hon," & vbNewLine &
                                   "SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers," & vbNewLine &
                                   "SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets," & vbNewLine &
                                   "SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1,(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` IN ('E','F') AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'M',(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'M',(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'M', (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement," & vbNewLine &
                                   "SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF," & vbNewLine &
                                   "SUM(IF(O.`NSF` = 3, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`, 0)) AS Hon_NSF," & vbNewLine &
                                   "SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement," & vbNewLine &
                                   "SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement," & vbNewLine &
                                   "SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect," & vbNewLine &
                                   "SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission," & vbNewLine &
                                   "ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux," & vbNewLine &
                                   "SUM(IF( LCSC.`Code` IN('E','M','T','F'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA," & vbNewLine &
                                   "SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu," & vbNewLine &
                                   "SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre," & vbNewLine &
                                   "O.FKSuccursale AS ID", UpdateRapportCol.SelectColumns)

    ' SommaireComptab receives two texts: the select list just above, ending with O.FKSuccursale
    ' AS ID, and this FooterSum text, which is a blank label plus one Total. Total rebuilds the
    ' same per-operation balance as SP_V_DetectionSoldeReporte, but casts each row to
    ' DECIMAL(12,2) before summing, so rounding happens per operation. In the list above, Taux is
    ' Commission / AgenceDirect * 100 rounded to two places (150 on 1000 gives 15.00), and it is
    ' NULL when AgenceDirect sums to 0. NSF 2 rows feed NSF with every amount; NSF 3 rows feed
    ' only Hon_NSF and FD_NSF.
    UpdateRapportTable.UpdateTable("SommaireComptab", "'' AS Text," & vbNewLine &
                                   "SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T')) OR `O`.`Code`='DUP' OR `O`.`Code`='D' OR O.`Code` IN ('ACP','PRE')) ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire), 0)) + IF(O.Code = 'PRE' , 0,IFNULL(`O`.`FDMontant`, 0)) AS DECIMAL (12, 2))) AS Total", UpdateRapportCol.FooterSum)
    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE Payable_Ass
    UpdateRapportTable.UpdateTable("Payable_Ass", "Cli.FKFicheClient," & vbNewLine &
                                   "P.`NoPolice`," & vbNewLine &
                                   "TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbNewLine &
                                   "TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`," & vbNewLine &
                                   "Cl.DescCourtFR AS Cl_DescCourtFR," & vbNewLine &
                                   "Cl.DescCourtEN AS Cl_DescCourtEN," & vbNewLine &
                                   "`G`.`DescCourtFR` AS `G_DescCourtFR`," & vbNewLine &
                                   "`G`.`DescCourtEN` AS `G_DescCourtEN`," & vbNewLine &
                                   "`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`," & vbNewLine &
                                   "`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`," & vbNewLine &
                                   "`O`.`DateEff`, " & vbNewLine &
                                   "SUM(VMTF.MtFDCie) AS FraisDivers," & vbNewLine &
                                   "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA," & vbNewLine &
                                   "`MontantBrut`," & vbNewLine &
                                   "IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal," & vbNewLine &
                                   "O.`TauxComiComp` AS TauxComiComp," & vbNewLine &
                                   "`MontantComiComp`," & vbNewLine &
                                   "IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut`-`MontantComiComp`, 0) AS Payable," & vbNewLine &
                                   "IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0 ) + `MontantComiComp` + O.Honoraire, 0) AS Recevable," & vbNewLine &
                                   "O.Honoraire AS Honoraire," & vbNewLine &
                                   "IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) AS HonoraireCie," & vbNewLine &
                                   "Ci.NomCourtFR, " & vbNewLine &
                                   "Ci.NomCourtEN," & vbNewLine &
                                   "Ci.FKRegroupementDeCies", UpdateRapportCol.SelectColumns)
    ' For Payable_Ass, the call above gives the detail columns and this one the footer, which
    ' blanks text columns with '' and sums the amounts. Payable counts only when Ci.FKMode is 1:
    ' company fees + tax when Ci.Tax is 'Assureur' + MontantBrut - MontantComiComp, so 10 + 90 +
    ' 1000 - 150 = 950. Recevable counts only when FKMode is 2 and adds the full O.Honoraire
    ' whatever the flag. IFNULL(MtFDCabinet + MtFDProd,0) gives 0 when either part is NULL.
    ' HonoraireCie keeps the fee only when HonPayedByCie is false or NULL.
    UpdateRapportTable.UpdateTable("Payable_Ass", "'' AS FKFicheClient," & vbNewLine &
                                   "'' AS Cli_NomComplet," & vbNewLine &
                                   "'' AS Cli_NomCompletInvert," & vbNewLine &
                                   "'' AS NoPolice," & vbNewLine &
                                   "'' AS Cl_DescCourtFR," & vbNewLine &
                                   "'' AS Cl_DescCourtEN," & vbNewLine &
                                   "'' AS G_DescCourtFR," & vbNewLine &
                                   "'' AS G_DescCourtEN," & vbNewLine &
                                   "'' AS LCSC_GroupeDescFR," & vbNewLine &
                                   "'' AS LCSC_GroupeDescEN," & vbNewLine &
                                   "'' AS DateEff," & vbNewLine &
                                   "SUM(VMTF.MtFDCie) AS FraisDivers," & vbNewLine &
                                   "SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA," & vbNewLine &
                                   "SUM(`MontantBrut`) AS MontantBrut," & vbNewLine &
                                   "SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal," & vbNewLine &
                                   "'' AS TauxComiComp," & vbNewLine &
                                   "SUM(`MontantComiComp`) AS MontantComiComp," & vbNewLine &
                                   "SUM(IF(Ci.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable," & vbNewLine &
                                   "SUM(IF(Ci.FKMode = 2, IFNULL(VMTF.MtFDCabinet + VMTF.MtFDProd,0) + IF(Ci.`Tax` = 'Cabinet',`MontantTaxe`,0) + `MontantComiComp` + O.Honoraire,0)) AS Recevable," & vbNewLine &
                                   "SUM(O.Honoraire) AS Honoraire," & vbNewLine &
                                   "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS HonoraireCie," & vbNewLine &
                                   "'' AS NomCourtFR," & vbNewLine &
                                   "'' AS NomCourtEN", UpdateRapportCol.FooterSum)
    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE sommaire_honnoraire_facture
    UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "PKFicheClient," & vbNewLine &
                                   "PoliceNum," & vbNewLine &
                                   "NoPolice," & vbNewLine &
                                   "PkOperation," & vbNewLine &
                                   "PKClient," & vbNewLine &
                                   "P.FKFicheClient," & vbNewLine &
                                   "CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName," & vbNewLine &
                                   "OperationSplited.NumOperation," & vbNewLine &
                                   "OperationSplited.DatePeriode," & vbNewLine &
                                   "OperationSplited.DateEff," & vbNewLine &
                                   "OperationSplited.DateOp," & vbNewLine &
                                   "OperationSplited.Montant," & vbNewLine &
                                   "DescFR," & vbNewLine &
                                   "DescEN," & vbNewLine &
                                   "Type," & vbNewLine &
                                   "TF.Result AS HonPayedByCie", UpdateRapportCol.SelectColumns)

    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SP_V_SommaireHonoraire
    lRoutine = New mEvroren.Routine
    ' The sommaire_honnoraire_facture call above now also selects TF.Result AS HonPayedByCie. It
    ' uses the OperationSplited, P, Clients and TF aliases, which are the ones the FROM of
    ' SP_V_SommaireHonoraire defines below. A new Routine was created just above, so this block
    ' starts from an object not yet passed on.
    lRoutine.ChangeTab = False
    ' A stored procedure like the three above. Unlike them, it writes its defaults back into its
    ' own parameters (pChamps, pGroup, pOrder) and then builds the statement with a single CONCAT
    ' instead of an IF with two branches.
    lRoutine.RoutineType = e_RoutineType.StoredProc
    ' When pOrder is blank, rows come back ORDER BY PkOperation. A blank pGroup stays empty, so
    ' the default list, which has no aggregates, returns one row per fee slot.
    lRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' OperationSplited splits each operation's three fee slots into rows with UNION ALL. A slot is
    ' kept only when the operation's code has GroupFacture = 1 and the slot amount is nonzero; the
    ' inner JOIN to HonoraireTypes drops slots with no matching type. Hon1Montant 30, Hon2Montant
    ' 0 and Hon3Montant 15 give two rows, 30 and 15. UNION ALL keeps identical rows. Inner joins
    ' to Polices and FicheClient drop slots without a policy or file. Clients and TrueFalse are
    ' left joins, and TF.Result is matched to IFNULL(HonPayedByCie,FALSE), so a NULL flag pairs
    ' with the false row.
    lRoutine.RoutineDefinition = "BEGIN " & _
                                 vbNewLine & "  DECLARE pRequete TEXT; " & _
                                 vbNewLine & "  DECLARE pChampsDefault TEXT; " & _
                                 vbNewLine & "  DECLARE pGroupDefault TEXT;" & _
                                 vbNewLine & "  DECLARE pOrderDefault TEXT;" & _
                                 vbNewLine & vbNewLine & "  SET pChampsDefault =""PKFicheClient, " & _
                                 vbNewLine & "						PoliceNum, " & _
                                 vbNewLine & "						P.NoPolice, " & _
                                 vbNewLine & "						PkOperation, " & _
                                 vbNewLine & "						PKClient, " & _
                                 vbNewLine & "						P.FKFicheClient, " & _
                                 vbNewLine & "						CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName, " & _
                                 vbNewLine & "						OperationSplited.DatePeriode, " & _
                                 vbNewLine & "						OperationSplited.DateEff, " & _
                                 vbNewLine & "						OperationSplited.DateOp, " & _
                                 vbNewLine & "						OperationSplited.Montant, " & _
                                 vbNewLine & "						OperationSplited.DescFR, " & _
                                 vbNewLine & "						OperationSplited.DescEN, " & _
                                 vbNewLine & "						Type"";" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  SET pRequete = ""FROM (" & _
                                 vbNewLine & "    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, " & _
                                 vbNewLine & "	DateEff, DateOp, Hon1Montant AS Montant, Hon1Type AS Type, Honoraire, H.DescFR, H.DescEN, HonPayedByCie" & _
                                 vbNewLine & "	FROM Operation " & _
                                 vbNewLine & "	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode " & _
                                 vbNewLine & "	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon1Type " & _
                                 vbNewLine & "	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon1Montant <> 0" & _
                                 vbNewLine & "    UNION ALL" & _
                                 vbNewLine & "    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, " & _
                                 vbNewLine & "	DateEff, DateOp, Hon2Montant AS Montant, Hon2Type AS Type, Honoraire, H.DescFR, H.DescEN, HonPayedByCie" & _
                                 vbNewLine & "	FROM Operation " & _
                                 vbNewLine & "	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode " & _
                                 vbNewLine & "	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon2Type " & _
                                 vbNewLine & "	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon2Montant <> 0" & _
                                 vbNewLine & "    UNION ALL" & _
                                 vbNewLine & "    SELECT PKOperation, TypePol, FKClient, FkPolice, FKClasse, FKGenre, PKUser, Operation.FKCodeSousCode, FKModule, NumOperation, DatePeriode, " & _
                                 vbNewLine & "	DateEff, DateOp, Hon3Montant AS Montant, Hon3Type AS Type, Honoraire, H.DescFR, H.DescEN, HonPayedByCie" & _
                                 vbNewLine & "	FROM Operation " & _
                                 vbNewLine & "	JOIN LstCodeSousCodes ON Operation.FKCodeSousCode = LstCodeSousCodes.PKCodeSousCode " & _
                                 vbNewLine & "	JOIN HonoraireTypes AS H ON H.PkTypeHon = Hon3Type " & _
                                 vbNewLine & "	WHERE LstCodeSousCodes.GroupFacture = 1 AND Hon3Montant <> 0) AS OperationSplited" & _
                                 vbNewLine & "  JOIN Polices AS P " & _
                                 vbNewLine & "	 ON P.PoliceNum = OperationSplited.FkPolice " & _
                                 vbNewLine & "	 AND P.FKFicheClient = OperationSplited.FKClient" & _
                                 vbNewLine & "  LEFT JOIN Clients " & _
                                 vbNewLine & "	 ON Clients.PKClient = P.FKClient" & _
                                 vbNewLine & "  LEFT JOIN TrueFalse AS TF" & _
                                 vbNewLine & "    ON TF.Result = IFNULL(OperationSplited.HonPayedByCie,FALSE)" & _
                                 vbNewLine & "  JOIN FicheClient " & _
                                 vbNewLine & "	 ON FicheClient.PKFicheClient = P.FKFicheClient"";" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  IF(TRIM(pChamps) = """") THEN SET pChamps = pChampsDefault; END IF;" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  SET pGroupDefault = """";" & _
                                 vbNewLine & "  IF(TRIM(pGroup) = """") THEN SET pGroup = pGroupDefault; END IF;" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  SET pOrderDefault = ""ORDER BY PkOperation"";" & _
                                 vbNewLine & "  IF(TRIM(pOrder) = """") THEN SET pOrder = pOrderDefault; END IF;" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                                 vbNewLine & "  " & _
                                 vbNewLine & "  PREPARE stmt FROM @pRequete;" & _
                                 vbNewLine & "  EXECUTE stmt;" & _
                                 vbNewLine & "END"
    ' Each derived row takes DescFR and DescEN from HonoraireTypes for its own slot, because the
    ' inner selects list H.DescFR and H.DescEN. The description therefore follows the fee type,
    ' not the operation's code.
    lRoutineName = "SP_V_SommaireHonoraire"
    ' Registers the fee-summary procedure. lRoutine is not used after this; the remaining blocks
    ' only pass report column texts to UpdateRapportTable.UpdateTable.
    AddToDictio(lRoutineName, lRoutine)

    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE HonParPol
    UpdateRapportTable.UpdateTable("HonParPol", "PKFicheClient," & vbNewLine &
                                   "PoliceNum," & vbNewLine &
                                   "NoPolice," & vbNewLine &
                                   "PkOperation," & vbNewLine &
                                   "PKClient," & vbNewLine &
                                   "P.FKFicheClient," & vbNewLine &
                                   "CONCAT(Clients.Prenom, ' ', Clients.Nom) AS ClientName," & vbNewLine &
                                   "OperationSplited.NumOperation," & vbNewLine &
                                   "OperationSplited.DatePeriode," & vbNewLine &
                                   "OperationSplited.DateEff," & vbNewLine &
                                   "OperationSplited.DateOp," & vbNewLine &
                                   "SUM(OperationSplited.Montant) AS Montant," & vbNewLine &
                                   "SUM(IF(TF.Result,OperationSplited.Montant,0)) AS MontantCie," & vbNewLine &
                                   "DescFR," & vbNewLine &
                                   "DescEN," & vbNewLine &
                                   "`Type`", UpdateRapportCol.SelectColumns)
    ' For HonParPol, the call above gives the grouped detail columns and this one the footer row,
    ' labelled 'Total' in both languages. MontantCie sums a slot's amount only when TF.Result is
    ' true. A NULL TF.Result adds 0, because IF treats NULL as false. Example: slots of 30 with
    ' the flag set and 15 without give Montant 45 and MontantCie 30. The footer fills the other
    ' columns with '' so it has the same count of columns, sixteen, as the detail list.
    UpdateRapportTable.UpdateTable("HonParPol", "'' AS PKFicheClient, " & vbNewLine &
                                   "'' AS PoliceNum, " & vbNewLine &
                                   "'' AS NoPolice, " & vbNewLine &
                                   "'' AS PkOperation," & vbNewLine &
                                   "'' AS PKClient, " & vbNewLine &
                                   "'' AS FKFicheClient, " & vbNewLine &
                                   "'' AS NumOperation, " & vbNewLine &
                                   "'' AS  ClientName, " & vbNewLine &
                                   "'' AS DatePeriode, " & vbNewLine &
                                   "'' AS DateEff, " & vbNewLine &
                                   "'' AS DateOp, " & vbNewLine &
                                   "SUM(OperationSplited.Montant) AS Montant, " & vbNewLine &
                                   "SUM(IF(TF.Result,OperationSplited.Montant,0)) AS MontantCie," & vbNewLine &
                                   "'Total' AS DescFR, " & vbNewLine &
                                   "'Total' AS DescEN, " & vbNewLine &
                                   "'' AS TYPE" & vbNewLine & vbNewLine, UpdateRapportCol.FooterSum)
    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE somprodass
    UpdateRapportTable.UpdateTable("somprodass", "Ci.NomLongFR," & vbNewLine &
                                   "Ci.NomLongEN," & vbNewLine &
                                   "Ci.CodeAgent," & vbNewLine &
                                   "Ci.FKRegroupementDeCies," & vbNewLine &
                                   "Ci.FKSuccursale," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," &
                                   vbNewLine &
                                   "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence," &
                                   vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD," & vbNewLine &
                                   "SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.SelectColumns)

    ' For somprodass, the call above groups the detail rows and this one is the footer with the
    ' same amount expressions. Agence columns take TypePol 'A', Direct columns take any other
    ' non-NULL TypePol, and a NULL TypePol lands in neither. The _AD columns take only 'A' and
    ' 'D'. ComiMoyenne is 0 when the commission sum is NULL or 0; otherwise it is commission /
    ' MontantBrut * 100 rounded to two places, so 150 on 1000 gives 15.00. HonPayedByCie here sums
    ' the fee only when the flag is set, the reverse of the fee columns above.
    UpdateRapportTable.UpdateTable("somprodass", "'' AS NomLongFR," & vbNewLine &
                                   "'' AS NomLongEN," & vbNewLine &
                                   "'' AS CodeAgent," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," & _
                                   vbNewLine &
                                   "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence," &
                                   vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD," & vbNewLine &
                                   "SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.FooterSum)
    '------------------------------------------------------------------------------------------------
    '****************************************UPDATE SomProdModule
    UpdateRapportTable.UpdateTable("SomProdModule", "M.CodeModule," & vbNewLine &
                                   "M.FkSuccursale," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," &
                                   vbNewLine &
                                   "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence," &
                                   vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct", UpdateRapportCol.SelectColumns)

    ' SomProdModule repeats the somprodass amount columns, keyed by M.CodeModule and
    ' M.FkSuccursale instead of company columns and without the _AD pair; this footer blanks both
    ' keys. Each side's Payable is company fees (0 when MtFDCie is NULL) + tax when Ci.Tax is
    ' 'Assureur' + MontantBrut - MontantComiComp, summed per row: 10 + 90 + 1000 - 150 = 950.
    ' MontantFraisBrut adds only MontantBrut and MtFDCie. If MontantBrut sums to 0 while
    ' commission does not, the ComiMoyenne division yields NULL in MySQL.
    UpdateRapportTable.UpdateTable("SomProdModule", "'' AS CodeModule," & vbNewLine &
                                   "'' AS FkSuccursale," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence," & vbNewLine &
                                   "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence," &
                                   vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct," & vbNewLine &
                                   "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct," &
                                   vbNewLine &
                                   "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie," & vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence," &
                                   vbNewLine &
                                   "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct", UpdateRapportCol.FooterSum)
  End Sub

End Module
