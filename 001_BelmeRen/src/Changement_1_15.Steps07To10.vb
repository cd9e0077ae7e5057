' Applies a batch of database changes. It widens money columns to DECIMAL(12,2), adds a composite
' primary key, defines two stored procedures that build their SQL at call time, inserts a report
' row, rewrites one report's footer sums and stamps a licence counter. Every statement goes
' through the shared G_DBConnection or the AddToDictio and UpdateRapportTable helpers, so the
' module keeps no state of its own. ChangementZenmelia_1_15_07 does not depend on the step-10
' methods. Changement_1_15_10 runs its two sub-steps first and writes SubUpdate = 18 last.
Partial Public Module Changement_1_15

    ''' <summary>
    ''' Changes the CommCouvertures amounts, then the FilesSansPapierHasScan keys, then the two
    ''' history procedures and the PromoComm report; no step reads the result of an earlier one.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_07()
        ' Passes the table, the column and the target type DECIMAL(12,2), plus one ALTER that
        ' converts Franchise, LimitGarantie and Prime together and leaves all three NULL-able; the
        ' trailing False is forwarded as is.
        G_DBConnection.AlterColumnToTable("CommCouvertures", "Franchise", "DECIMAL(12,2)", "ALTER TABLE `CommCouvertures`   " & vbCrLf & _
                                                                                            "  CHANGE `Franchise` `Franchise` DECIMAL(12,2) NULL," & vbCrLf & _
                                                                                            "  CHANGE `LimitGarantie` `LimitGarantie` DECIMAL(12,2) NULL," & vbCrLf & _
                                                                                            "  CHANGE `Prime` `Prime` DECIMAL(12,2) NULL;", False)

        ' SHOW INDEX filtered on Key_name 'PRIMARY' returns one row per key column, so zero rows
        ' means no primary key exists yet; this guard lets the step run again without MySQL
        ' rejecting a second PRIMARY KEY.
        If G_DBConnection.GetDataTable("SHOW INDEX FROM FilesSansPapierHasScan WHERE Key_name = 'PRIMARY';", False).Rows.Count = 0 Then
            ' Both columns must be NOT NULL before they can form the primary key, so the CHANGE
            ' clauses precede ADD PRIMARY KEY; the same statement drops the Secondary index and
            ' switches the table to utf8 with utf8_unicode_ci.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `FilesSansPapierHasScan`   " & vbCrLf & _
                                                  "  CHANGE `FKFicheClient` `FKFicheClient` INT(11) NOT NULL," & vbCrLf & _
                                                  "  CHANGE `FKPolice` `FKPolice` INT(11) NOT NULL, " & vbCrLf & _
                                                  "  ADD PRIMARY KEY (`FKFicheClient`, `FKPolice`)," & vbCrLf & _
                                                  "  DROP INDEX `Secondary`," & vbCrLf & _
                                                  "  CHARSET=utf8, COLLATE=utf8_unicode_ci;")
        End If

        ' SP_V_Historique returns one row per operation. It joins "Select ", a field list, the
        ' fixed FROM and joins, then pWhere, pGroup and pOrder with single spaces, so callers
        ' supply the WHERE, GROUP BY and ORDER BY keywords themselves and pass an empty string to
        ' omit a clause.
        Dim SP As New Routine
        With SP
            .ChangeTab = False
            .RoutineType = e_RoutineType.StoredProc
            ' Pass empty strings, not NULL: MySQL CONCAT yields NULL when any argument is NULL,
            ' leaving nothing to PREPARE. A blank or all-space pChamps selects the default field
            ' list below.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' The default net is MontantBrut + MontantTaxe + Honoraire + FDMontant, with brut and
            ' tax counted as 0 for TypePol 'D' with code N, P, Q, R, X or A. A positive net fills
            ' Debit and a negative one fills Credit as its absolute value; values within
            ' 0.00000001 of zero leave both NULL, code DUP blanks both and code D blanks Debit.
            ' Example: brut 100, tax 15, honoraire 10, FD 0 gives Debit 125.00; a net of -50 gives
            ' Credit 50.00. '#' marks rows with a FkDownload.
            .RoutineDefinition = "BEGIN " & vbCrLf & _
"DECLARE pRequete TEXT; " & vbCrLf & _
"DECLARE pChampsDefault TEXT; " & vbCrLf & _
" " & vbCrLf & _
"SET pChampsDefault = """ & _
"`O`.`PkOperation` AS `PkOperation`, " & vbCrLf & _
"						`O`.`FKClient` AS `FKClient`, " & vbCrLf & _
"						`O`.`Reference` AS `Reference`, " & vbCrLf & _
"						`O`.`MontantBrut` AS `MontantBrut`, " & vbCrLf & _
"						`O`.`MontantTaxe` AS `MontantTaxe`, " & vbCrLf & _
"						`O`.`NumOperation` AS `NumOperation`, " & vbCrLf & _
"						`O`.`RenversementNumOper` AS `RenversementNumOper`, " & vbCrLf & _
"						`O`.`Renverse` AS `Renverse`, " & vbCrLf & _
"						`O`.`Code` AS `Code`, " & vbCrLf & _
"						`O`.`SousCode` AS `SousCode`, " & vbCrLf & _
"						`O`.`FKSuccursale` AS `Succursale`, " & vbCrLf & _
"						`O`.`FKModule` AS `Module`, " & vbCrLf & _
"						`O`.`RaisonCode` AS `RaisonCode`, " & vbCrLf & _
"						`O`.`RaisonDesc` AS `RaisonDesc`, " & vbCrLf & _
"						`LCS`.`DescFR` AS `DescFR`, " & vbCrLf & _
"						`LCS`.`DescEN` AS `DescEN`, " & vbCrLf & _
"						CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & vbCrLf & _
"						`O`.`NoFacture` AS `Fact/Ojc`, " & vbCrLf & _
"						CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & vbCrLf & _
"						`O`.`NoIARD` AS `Police`, " & vbCrLf & _
"						`O`.`FkPolice` AS `Num`, " & vbCrLf & _
"						CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & vbCrLf & _
"						CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & vbCrLf & _
"						CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & vbCrLf & _
"						CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & vbCrLf & _
"						`O`.`NonTaxable` AS `NonTaxable`, " & vbCrLf & _
"						`O`.`Honoraire` AS `Honoraire`, " & vbCrLf & _
"						`O`.`FDMontant` AS `FDMontant`, " & vbCrLf & _
"						IF(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + `O`.`Honoraire`)))) + `O`.`FDMontant`) < 0.00000001) OR `O`.`Code`='DUP' OR `O`.`Code`='D',NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + `O`.`Honoraire`)))) + `O`.`FDMontant`) AS DECIMAL(12,2))) AS `Debit`, " & vbCrLf & _
"						IF(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + `O`.`Honoraire`)))) + `O`.`FDMontant`) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`Code`='D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),NULL,CAST(((((((IF((`O`.`TypePol` = 'D' AND LCS.Code IN ('N', 'P', 'Q', 'R', 'X', 'A')),0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + `O`.`Honoraire`)))) + `O`.`FDMontant`) * -(1)) AS DECIMAL(12,2))) AS `Credit`, " & vbCrLf & _
"						`O`.`TypePol` AS `TypePol`, " & vbCrLf & _
"						IF(ISNULL(`O`.`FkDownload`),'','#') AS `#` ""; " & vbCrLf & _
"						SET pRequete = ""FROM `Operation` `O` " & vbCrLf & _
"						LEFT JOIN `Genres` `G` " & vbCrLf & _
"						  ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"						LEFT JOIN `Classes` `C` " & vbCrLf & _
"						  ON `O`.`FKClasse` = `C`.`PKClasse`" & vbCrLf & _
"						LEFT JOIN `LstCodeSousCodes` `LCS` " & vbCrLf & _
"						  ON `O`.`Code` = `LCS`.`Code`" & vbCrLf & _
"						  AND `O`.`SousCode` = `LCS`.`SousCode`"";"
            ' The text goes into the user variable @pRequete because PREPARE accepts only a string
            ' literal or a user variable, not a DECLAREd local; the result set of EXECUTE is what
            ' the procedure returns to its caller.
            .RoutineDefinition = .RoutineDefinition & vbCrLf & _
                "	IF TRIM(pChamps) = """" THEN " & vbCrLf & _
                "		SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);         " & vbCrLf & _
                "	ELSE " & vbCrLf & _
                "		SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
                "	END IF;" & vbCrLf & _
                "	PREPARE stmt FROM @pRequete; " & vbCrLf & _
                "	EXECUTE stmt; " & vbCrLf & _
                "END"
        End With
        ' The routine is handed over under the name SP_V_Historique before SP is pointed at a new
        ' Routine, so the second definition is built on a separate object.
        AddToDictio("SP_V_Historique", SP)

        SP = New Routine
        With SP
            ' SP_V_HistoriqueSomme assembles its query like SP_V_Historique, but its default list
            ' sums the amount columns and adds the creating user (E via PKUser), the producer (P
            ' via PkProducteur) and NoPolice from Polices matched on client and policy number.
            ' GROUP_CONCAT DISTINCT lists every commission rate in the group, taking
            ' NewTauxComiComp when set and TauxComiComp otherwise.
            .ChangeTab = False
            .RoutineType = e_RoutineType.StoredProc
            ' Example: pGroup merges two TypePol 'A' operations whose code is not in the excluded
            ' lists, with brut 100 and 40, tax 15 and 6, honoraire and FD 0. The summed net is
            ' 161, so Debit is 161.00 and Credit NULL. Here '#' is set when FkDownload or
            ' FKFinancementTransfertDetails is non-NULL.
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
            ' The default list mixes SUM with plain columns, so pGroup decides the row grain. With
            ' an empty pGroup every matching operation collapses into one row. Debit and Credit
            ' are both NULL for codes ACP, PRE and DUP, and for TypePol 'D' with codes N, P, Q, R,
            ' X, A or DEP.
            .RoutineDefinition = "BEGIN " & vbCrLf & _
"DECLARE pRequete TEXT; " & vbCrLf & _
"DECLARE pChampsDefault TEXT; " & vbCrLf & _
" " & vbCrLf & _
"SET pChampsDefault = ""  " & vbCrLf & _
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
 "`O`.`RaisonDesc`        AS `RaisonDesc`," & vbCrLf & _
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
 "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; " & vbCrLf & _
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
        End With
        ' Registered under the name SP_V_HistoriqueSomme, distinct from the per-row procedure
        ' above.
        AddToDictio("SP_V_HistoriqueSomme", SP)

        ' Per operation, Total = MontantFixe + ROUND(PourcentDePrime% of MontantBrut, 2) +
        ' ROUND(PourcentDePrime% of MontantComiComp, 2); e.g. fixe 25, percent 2, brut 1000,
        ' comiComp 150 gives 25 + 20.00 + 3.00 = 48.00. The Tables text repeats the query through
        ' FKPromoteurPolice2 after a UNION, so an operation linked to two promoters yields a row
        ' for each. {0} sits in both WHERE clauses so one filter covers both halves, and UNION
        ' merges rows that come out identical. Each \r\n is a MySQL string escape stored as a line
        ' break.
        G_DBConnection.addRapport("PromoComm", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
                                                                                "values('0','PromoComm','Commission promoteur','Commission promoteur','Commission promoteur','Commission promoteur','Commission promoteur','Commission promoteur','O.`FKClient`,\r\nO.`FkPolice`,\r\nPP.`DescFR`,\r\nPP.`DescEN`,\r\nO.`MontantBrut`,\r\nO.`MontantComiComp`,\r\nPP.`MontantFixe`,\r\nROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,\r\nROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS PrimePourcent,\r\n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nWHERE {0}\r\nUNION\r\nSELECT O.`FKClient`, O.`FkPolice`, PP.`DescFR`, PP.`DescEN`, O.`MontantBrut`, O.`MontantComiComp`, PP.`MontantFixe`, \r\nROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,\r\nROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS PrimePourcent,\r\n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total\r\nFROM Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nWHERE {0}','LCSC.`GroupFacture`',NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DatePer','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-10-31 14:54:53');")
    End Sub

    ''' <summary>
    ''' Runs both sub-steps, then sets SubUpdate to 18 on every Licences row, since the UPDATE has
    ''' no WHERE; if either sub-step throws, the counter is not written.
    ''' </summary>
    Private Sub Changement_1_15_10()
        ChangementMaxime_1_15_10()
        ChangementIxmelix_1_15_10()
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 18;")
    End Sub

    ''' <summary>
    ''' Replaces the FooterSum text of report somprodProducteur. The expressions use the aliases O,
    ''' F and PP, so the report's table list must define them. Amounts split by TypePol: Agence for
    ''' 'A', Direct for any other non-NULL value (a NULL TypePol fails both tests and adds 0), and
    ''' the AD pair for 'A' or 'D', overlapping the other two.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_10()
        ' Honoraire is IFNULL(F.Montant,0) plus the first of Hon1, Hon2 and Hon3 whose type is 2,
        ' so at most one fee counts. Commission is MontantBrut × ROUND(rate × TauxComiProd/100 ×
        ' PartPaye/100, 3) / 100, where rate is NewTauxComiComp when set, else TauxComiComp; e.g.
        ' brut 1000, rate 15, TauxComiProd 60, PartPaye 50 gives 4.500 and 45.00. The total
        ' columns add commission and honoraire before the DECIMAL(12,2) cast, and Nom is always an
        ' empty string.
        UpdateRapportTable.UpdateTable("somprodProducteur", "'' as Nom,	 " & vbCrLf & _
                            "SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence, " & vbCrLf & _
                            "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence, " & vbCrLf & _
                            "SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commission_Agence, " & vbCrLf & _
                            "SUM(IF(O.TypePol = 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence, " & vbCrLf & _
                            "SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct, " & vbCrLf & _
                            "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct, " & vbCrLf & _
                            "SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_Direct, " & vbCrLf & _
                            "SUM(IF(O.TypePol <> 'A', CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct, " & vbCrLf & _
                            "SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD, " & vbCrLf & _
                            "SUM(IF(O.TypePol IN ('A','D'), CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.FooterSum)
    End Sub

End Module
