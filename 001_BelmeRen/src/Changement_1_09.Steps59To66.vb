' Schema and data migration steps for versions 1.9.59 to 1.9.66, each run against the shared
' `G_DBConnection`. Most steps read the current value first and only write when it differs, so
' running them again changes nothing. The 1.9.59 steps create the two work tables
' `TempDuplicataPossible` and `TempNbNouvNRen`, whose columns must match the INSERT lists in the
' `SP_V_DeplacePossible` procedure built in the 1.9.66 step. The `Rapports` rows `AnnulSure` and
' `DeplacePossible` are edited in several steps, and their `Where`, `GroupBy`, `Order` and
' `SelectColumns` values are the pieces that procedure pastes into its query.
Partial Public Module Changement_1_09

    Private Sub ChangementMaxime_1_9_59()
        ' Only the `AnnulSure` value is compared, so the `DeplacePossible` row is rewritten only
        ' when `AnnulSure` differs. The two filters are identical apart from `OO.FKClient IS NULL`
        ' versus `IS NOT NULL`. That splits cancellations into those with no matching new
        ' operation and those with one.
        If G_DBConnection.GetDataScalar("SELECT `Where` FROM Rapports WHERE Ident = 'AnnulSure'") <> "(O.`Code` = 'X' OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode = 'X')) AND OO.FKClient IS NULL AND NOT O.Renverse AND IFNULL(TNR.NBNouvNRen,0) <> 0" Then
            Dim pListInfo As New Dictionary(Of String, String)
            pListInfo.Add("Where", "(O.`Code` = 'X' OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode = 'X')) AND OO.FKClient IS NULL AND NOT O.Renverse AND IFNULL(TNR.NBNouvNRen,0) <> 0")
            G_DBConnection.Update("Rapports", pListInfo, "Ident = 'AnnulSure'", False)

            ' The same dictionary is reused, and only the "Where" entry is overwritten before the
            ' second update.
            pListInfo("Where") = "(O.`Code` = 'X' OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode = 'X')) AND OO.FKClient IS NOT NULL AND NOT O.Renverse AND IFNULL(TNR.NBNouvNRen,0) <> 0"
            G_DBConnection.Update("Rapports", pListInfo, "Ident = 'DeplacePossible'", False)
        End If

        ' The column order here must match the INSERT column list in `SP_V_DeplacePossible`. The
        ' index columns are the ones the procedure joins on: client, policy, class and effective
        ' date.
        G_DBConnection.CreateTableWhitSql("TempDuplicataPossible", "CREATE TABLE `TempDuplicataPossible`(`AssureurNouv` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci, `DateEff` DATE, `DateOp` DATETIME, `FKClient` INT(11), `NoIARD` VARCHAR(20), `FKClasse` INT(11), `FkPolice` INT(11), `Total` DECIMAL(12,2), `PKUser` INT(11), `PKProducteur` INT(11), `NomClientNouv` VARCHAR(400), `NomEmployerNouv` VARCHAR(400), `NomProdNouv` VARCHAR(400), INDEX `temp_index` (`DateEff`, `FKClient`, `FKClasse`, `FKPolice`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' The table keeps one count per client and policy. The index covers the
        ' `FKFicheClient`/`FKPolice` pair used by every join in the procedure.
        G_DBConnection.CreateTableWhitSql("TempNbNouvNRen", "CREATE TABLE `TempNbNouvNRen`(`FKFicheClient` INT(11), `FKPolice` INT(11), `NBNouvNRen` SMALLINT(5), INDEX (`FKFicheClient`, `FKPolice`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' The call names only `FactNotifFR`, but the SQL it passes changes both `FactNotifFR` and
        ' `FactNotifEN` to nullable VARCHAR(100) with comments.
        G_DBConnection.AlterColumnToTable("Cabinets", "FactNotifFR", "VARCHAR(100)", "ALTER TABLE `Cabinets` CHANGE `FactNotifFR` `FactNotifFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Texte francais du label notification dans la facture', CHANGE `FactNotifEN` `FactNotifEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Texte anglais du label notification dans la facture';", False)
    End Sub

    Private Sub ChangementKevin_1_9_59()
        ' The count is the guard: once a row with this French description exists, a rerun skips
        ' the update.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM `LstCodeSousCodes` WHERE `Code` = 'X' AND SousCode = 'R-T' AND DescFR = 'Annul-plein';", 0) = 0 Then
            Dim plistinfo As New Dictionary(Of String, String)
            plistinfo.Add("DescFR", "Annul-plein")
            plistinfo.Add("DescEN", "Cancel-full term")
            G_DBConnection.Update("LstCodeSousCodes", plistinfo, "`Code` = 'X' AND SousCode = 'R-T'", False)
        End If
    End Sub

    Private Sub ChangementDavid_1_9_59()
        ' This is the same guarded description update, applied to the `N-T` sub-code of code `X`
        ' instead of `R-T`.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM `LstCodeSousCodes` WHERE `Code` = 'X' AND SousCode = 'N-T' AND DescFR = 'Annul-plein';", 0) = 0 Then
            Dim plistinfo As New Dictionary(Of String, String)
            plistinfo.Add("DescFR", "Annul-plein")
            plistinfo.Add("DescEN", "Cancel-full term")
            G_DBConnection.Update("LstCodeSousCodes", plistinfo, "`Code` = 'X' AND SousCode = 'N-T'", False)
        End If
    End Sub

    Private Sub Changement_1_9_60()
        ChangementMaxime_1_9_60()
    End Sub
    Private Sub ChangementMaxime_1_9_60()
        ' This makes `Ferme` a non-null flag with default 0.
        G_DBConnection.AlterColumnToTable("Sinistres", "Ferme", "TINYINT(1)", "ALTER TABLE `Sinistres` CHANGE `Ferme` `Ferme` TINYINT(1) DEFAULT 0 NOT NULL;", False)
    End Sub
    Private Sub Changements_1_9_64()
        ChangementDavid_1_9_64()
    End Sub
    Private Sub ChangementDavid_1_9_64()
        ' These are raw SQL statements with no guard, so they simply rewrite the same values on
        ' every run.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET DescFR = 'Frais divers détaillés', DescEN = 'Late fees, details' WHERE Ident = 'FraisDetaillie';")
        ' Inside these MySQL literals, `\'` is an escaped quote that MySQL reads, not VB.
        ' `TauxResultant` is the company rate times the producer share times the paid part,
        ' rounded to 3 places. For example, rates of 15, 50 and 100 give 15 × 0.5 × 1 = 7.5, so a
        ' `MontantBrut` of 1000 gives a `Commission` of 75.00. `Hon` takes the first of `Hon1` to
        ' `Hon3` whose type is 2. `Payable` adds commission, `FD` and `Hon`.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET SelectColumns = 'O.FKClient AS FKFicheClient,	TRIM(CONCAT(Cli.Prenom, \' \', Cli.Nom)) AS Cli_NomComplet,	TRIM(CONCAT(Cli.Nom, \' \', Cli.Prenom)) AS Cli_NomCompletInvert,	CONCAT(Prod.Prenom, \' \', Prod.Nom) AS Prod_NomComplet,	Ci.NomCourtFR AS Ci_NomCourtFR,	Ci.NomCourtEN AS Ci_NomCourtEN,	O.NoIARD,	O.FkPolice,	O.NumOperation,	Cl.DescCourtFR AS Cl_DescCourtFR,	Cl.DescCourtEN AS Cl_DescCourtEN,	LCSC.GroupeDescFR AS LCSC_GroupeDescFR,	LCSC.GroupeDescEN AS LCSC_GroupeDescEN,	O.DateOp,	O.DateEff,	O.MontantBrut,	IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,	O.TauxComiProd,	PP.PartPaye,	ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,	CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)) AS Commission,	SUM(IFNULL(F.Montant, 0)) AS FD,	IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,	CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable' WHERE Ident = 'payable_producteur';")
        ' The footer row lists the same aliases in the same order as `SelectColumns`, so each
        ' total lines up under its column. Text columns are blank, while `MontantBrut`, `FD`,
        ' `Commission`, `Hon` and `Payable` are summed.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET FooterSum=' \'\' AS FKFicheClient,	\'\' AS Cli_NomComplet,	\'\' AS Cli_NomCompletInvert,	\'\' AS Prod_NomComplet,	\'\' AS Ci_NomCourtFR,	\'\' AS Ci_NomCourtEN,	\'\' AS NoIARD,	\'\' AS FkPolice,	\'\' AS NumOperation,	\'\' AS Cl_DescCourtFR,	\'\' AS Cl_DescCourtEN,	\'\' AS LCSC_GroupeDescFR,	\'\' AS LCSC_GroupeDescEN,	\'\' AS DateOp,	\'\' AS DateEff,	SUM(O.MontantBrut) AS MontantBrut,	\'\' AS TauxComiComp,	\'\' AS TauxComiProd,	\'\' AS PartPaye,	\'\' AS TauxResultant,	SUM(IFNULL(F.Montant, 0)) AS FD,	SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2))) AS Commission,	SUM(IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,	SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF (O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF (O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF (O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable ' WHERE Ident='payable_producteur';")
    End Sub

    ''' <summary>
    ''' The procedure definition is registered first, then the report rows are edited, then
    ''' `ChangementStoreProc_1_9_66` is called.
    ''' </summary>
    Private Sub Changements_1_9_66()
        ChangemenStoredProc_1_9_66()
        ChangementMaxime_1_9_66()
        ChangementStoreProc_1_9_66()
    End Sub
    Private Sub ChangemenStoredProc_1_9_66()
        Dim pStoreProc As New Routine
        pStoreProc.RoutineType = e_RoutineType.StoredProc
        pStoreProc.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The procedure first adds to `TempDuplicataPossible` every new, renewal or non-X/Y
        ' DEP/DUP operation not already stored. It does this with a left join on the table itself,
        ' keeping only rows with `HAVING tesFK IS NULL`. It then inserts per-client/policy counts
        ' that are missing and refreshes counts stored as 0. Finally it builds a SELECT that joins
        ' each client/policy's highest cancelling `NumOperation` to candidate new operations on
        ' the same client, class and effective date with an equal or higher policy number. It uses
        ' `pChampsDefault` when `pChamps` is blank after trimming. `pWhere`, `pGroup` and `pOrder`
        ' are appended verbatim in that order, so each must carry its own keyword.
        pStoreProc.RoutineDefinition = "BEGIN		DECLARE pRequete TEXT;	DECLARE pChampsDefault TEXT;		INSERT INTO `TempDuplicataPossible`	(SELECT AssureurNouv, DateEff, DateOp, FKClient, NoIARD, FKClasse, FkPolice, Total, PKUser, PKProducteur, NomClientNouv, NomEmployerNouv, NomProdNouv FROM 	(SELECT 	      TDP.FKClient AS tesFK,	      CD.NomMoyenFR AS AssureurNouv,	      DATE(O.DateEff) AS DateEff,	      O.DateOp, 	      O.FKClient, 	      O.NoIARD, 	      O.FKClasse, 	      O.FkPolice, 	      SUM(O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS Total, 	      O.PKUser, 	      O.PKProducteur, 	      TRIM(CONCAT(IFNULL(Cl.Nom, ''),' ',IFNULL(Cl.Prenom, ''))) AS NomClientNouv, 	      TRIM(CONCAT(IFNULL(E.Nom, ''),' ',IFNULL(E.Prenom, ''))) AS NomEmployerNouv, 	      TRIM(CONCAT(IFNULL(P.Nom, ''),' ',IFNULL(P.Prenom, ''))) AS NomProdNouv 	    FROM	      Operation AS O	      LEFT JOIN Employers AS E 	        ON E.PKEmployer = O.PKUser 	      LEFT JOIN Employers AS P 	        ON P.PKEmployer = O.PKProducteur	      LEFT JOIN CieDetails AS CD	        ON CD.PKCieDetail = O.FKCie	      LEFT JOIN Polices AS Pol	        ON Pol.FKFicheClient = O.FKClient	        AND Pol.PoliceNum = O.FkPolice	      LEFT JOIN Clients AS Cl	        ON Cl.PKClient = Pol.FKAssure	      LEFT JOIN TempDuplicataPossible AS TDP	        ON TDP.FKClient = O.FKClient	        AND TDP.FkPolice = O.FkPolice	        AND TDP.FKClasse = O.FKClasse	        AND TDP.DateEff = DATE(O.DateEff)	    WHERE (O.`Code` IN ('N', 'R') 	      OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode NOT IN ('X', 'Y'))) 	      GROUP BY O.FKClient, O.FkPolice, O.NumOperation	      HAVING tesFK IS NULL) AS O);	   	   INSERT INTO TempNbNouvNRen (SELECT FKClient,FkPolice, NBCopy FROM (SELECT TNR.`NBNouvNRen`, O.FKClient, O.FkPolice, COUNT(*) AS NBCopy FROM Operation AS O LEFT JOIN TempNbNouvNRen AS TNR ON TNR.FKFicheClient = O.FKClient AND TNR.FKPolice = O.FkPolice WHERE `Code` IN ('R','N') OR (`Code` IN ('DUP','DEP') AND SousCode = 'N') GROUP BY O.FKClient, O.FkPolice HAVING TNR.`NBNouvNRen` IS NULL) AS O);	   UPDATE TempNbNouvNRen AS TNR JOIN (SELECT TNR.`NBNouvNRen`, O.FKClient, O.FkPolice, COUNT(*) AS NBCopy FROM Operation AS O LEFT JOIN TempNbNouvNRen AS TNR ON TNR.FKFicheClient = O.FKClient AND TNR.FKPolice = O.FkPolice WHERE `Code` IN ('R','N') OR (`Code` IN ('DUP','DEP') AND SousCode = 'N') GROUP BY O.FKClient, O.FkPolice HAVING TNR.`NBNouvNRen` = 0) AS O ON TNR.FKFicheClient = O.FkClient AND TNR.FKPolice = O.FkPolice SET TNR.NBNouvNRen = O.NBCopy;		SET pChampsDefault = ""O.`RaisonDesc`,	  C.DescCourtFR AS Classe,	  CD.NomMoyenFR AS AssureurAnnul,	  TRIM(CONCAT(IFNULL(Cl.Nom, ''),' ',IFNULL(Cl.Prenom, ''))) AS NomAssureAnnul,	  TRIM(CONCAT(IFNULL(E.Nom, ''),' ',IFNULL(E.Prenom, ''))) AS NomEmployerAnnul,	  TRIM(CONCAT(IFNULL(P.Nom, ''),' ',IFNULL(P.Prenom, ''))) AS NomProdAnnule,	  O.FKClient AS FCAnnule,	  O.FkPolice AS PoliceAnnule,	  O.NoIARD AS NoContratAnnule,	  O.DateOp AS DateOpAnnule,	  O.DateEff AS DateEffAnnule,	  (O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS MontantAnnule,	  OO.AssureurNouv,  	  OO.NomClientNouv,	  OO.NomEmployerNouv,	  OO.NomProdNouv,  	  OO.FKClient AS FCNouveau,	  OO.FkPolice AS PoliceNouveau,	  OO.NoIARD AS NoContratNouveau,	  OO.DateOp AS DateOpNouveau,	  OO.DateEff AS DateEffNouveau,	  OO.Total AS MontantNouveau "";		SET pRequete = ""FROM	  Operation AS O 	  LEFT JOIN TempDuplicataPossible AS OO	    ON OO.FKClient = O.FKClient 	    AND OO.DateEff = DATE(O.DateEff) 	    AND OO.FKClasse = O.FKClasse 	    AND OO.FkPolice >= O.FkPolice 	  LEFT JOIN Employers AS E 	    ON E.PKEmployer = O.PKUser 	  LEFT JOIN Employers AS P 	    ON P.PKEmployer = O.PKProducteur 	  LEFT JOIN Classes AS C 	    ON C.PKClasse = O.FKClasse	  LEFT JOIN CieDetails AS CD	    ON CD.PKCieDetail = O.FKCie	  LEFT JOIN Polices AS Pol	    ON Pol.FKFicheClient = O.FKClient	    AND Pol.PoliceNum = O.FkPolice	  LEFT JOIN Clients AS Cl	    ON Cl.PKClient = Pol.FKAssure	  LEFT JOIN TempNbNouvNRen AS TNR	    ON TNR.FKFicheClient = O.FKClient	    AND TNR.FKPolice = O.FkPolice	  JOIN (SELECT O.`FKClient`, O.`FkPolice`, MAX(O.NumOperation) AS PkOperation FROM Operation AS O WHERE (O.`Code` = 'X' OR (O.`Code` IN ('DEP', 'DUP') AND O.SousCode = 'X')) GROUP BY O.FKClient, O.FkPolice HAVING PkOperation <> 0) AS AN	    ON AN.PkOperation = O.`NumOperation`	    AND AN.FKClient = O.FKClient	    AND AN.FkPolice = O.`FkPolice`"";		  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	         ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	  END IF;	          	  PREPARE stmt FROM @pRequete;		  EXECUTE stmt;	END"
        pStoreProc.ChangeTab = True
        ' The routine is registered under this name rather than being created here.
        AddToDictio("SP_V_DeplacePossible", pStoreProc)
    End Sub

    Private Sub ChangementMaxime_1_9_66()
        ' This runs only when the stored code matches the hash without `ID` or is null. The
        ' rewrite then hashes `ID` together with the three fields, so the check no longer matches
        ' on a later run.
        If CBool(G_DBConnection.GetDataScalar("SELECT SHA2(CONCAT(Expiration, `LicOuverture`, `DateAcquisition`),224) = `VerificationCode` OR VerificationCode IS NULL FROM Licences;")) Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET VerificationCode = SHA2(CONCAT(ID,Expiration, `LicOuverture`, `DateAcquisition`),224)")
        End If

        ' `GroupBy` is the guard for all three report fields written in this block.
        If G_DBConnection.GetDataScalar("SELECT IFNULL(`GroupBy`,'') FROM Rapports WHERE Ident = 'DeplacePossible'") <> "GROUP BY O.`FKClient`, O.`FkPolice`" Then
            Dim pListInfo As New Dictionary(Of String, String)
            pListInfo.Add("GroupBy", "GROUP BY O.`FKClient`, O.`FkPolice`")
            pListInfo.Add("Order", "ORDER BY  O.`FKClient`, O.`FkPolice` LIMIT 18446744073709551515")
            ' Grouping by client and policy can merge several matched new operations into one row.
            ' `GROUP_CONCAT` keeps them as comma lists: two matches on client 12 with policies 3
            ' and 4 give `FCNouveau` "12,12" and `PoliceNouveau` "3,4". The cancelled-side fields
            ' stay single values.
            pListInfo.Add("SelectColumns", "O.`RaisonDesc`," & vbCrLf &
                                       "C.DescCourtFR AS Classe," & vbCrLf &
                                       "CD.NomMoyenFR AS AssureurAnnul," & vbCrLf &
                                       "TRIM(CONCAT(IFNULL(Cl.Nom, ''),' ',IFNULL(Cl.Prenom, ''))) AS NomAssureAnnul," & vbCrLf &
                                       "TRIM(CONCAT(IFNULL(E.Nom, ''),' ',IFNULL(E.Prenom, ''))) AS NomEmployerAnnul," & vbCrLf &
                                       "TRIM(CONCAT(IFNULL(P.Nom, ''),' ',IFNULL(P.Prenom, ''))) AS NomProdAnnule," & vbCrLf &
                                       "O.FKClient AS FCAnnule," & vbCrLf &
                                       "O.FkPolice AS PoliceAnnule," & vbCrLf &
                                       "O.NoIARD AS NoContratAnnule," & vbCrLf &
                                       "O.DateOp AS DateOpAnnule," & vbCrLf &
                                       "O.DateEff AS DateEffAnnule," & vbCrLf &
                                       "(O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS MontantAnnule," & vbCrLf &
                                       "GROUP_CONCAT(OO.AssureurNouv) AS AssureurNouv," & vbCrLf &
                                       "GROUP_CONCAT(OO.NomClientNouv) AS NomClientNouv," & vbCrLf &
                                       "GROUP_CONCAT(OO.NomEmployerNouv) AS NomEmployerNouv," & vbCrLf &
                                       "GROUP_CONCAT(OO.NomProdNouv) AS NomProdNouv,  " & vbCrLf &
                                       "GROUP_CONCAT(OO.FKClient) AS FCNouveau," & vbCrLf &
                                       "GROUP_CONCAT(OO.FkPolice) AS PoliceNouveau," & vbCrLf &
                                       "GROUP_CONCAT(OO.NoIARD) AS NoContratNouveau," & vbCrLf &
                                       "GROUP_CONCAT(OO.DateOp) AS DateOpNouveau," & vbCrLf &
                                       "GROUP_CONCAT(OO.DateEff) AS DateEffNouveau," & vbCrLf &
                                       "GROUP_CONCAT(OO.Total) AS MontantNouveau")

            G_DBConnection.Update("Rapports", pListInfo, "Ident = 'DeplacePossible'", False)


            ' A fresh dictionary is used so that only "Order" is applied to `AnnulSure`, leaving
            ' its `GroupBy` and `SelectColumns` untouched.
            pListInfo = New Dictionary(Of String, String)
            pListInfo.Add("Order", "ORDER BY  O.`FKClient`, O.`FkPolice` LIMIT 18446744073709551515")
            G_DBConnection.Update("Rapports", pListInfo, "Ident = 'AnnulSure'", False)
        End If

        ' `Pol` is the `Polices` alias defined in the procedure's FROM clause, so this column name
        ' is valid inside that query. The guard trims and null-defaults the stored value before
        ' comparing.
        If G_DBConnection.GetDataScalar("SELECT TRIM(IFNULL(`ChampDateEchName`,'')) FROM Rapports WHERE Ident = 'DeplacePossible'") <> "Pol.DateEcheance" Then
            Dim pListInfo As New Dictionary(Of String, String)
            pListInfo.Add("ChampDateEchName", "Pol.DateEcheance")
            pListInfo.Add("UI", "Date,DateEch,DateEff,DateOp,DatePer,Producteur,Assureur,Module,Succursale")

            G_DBConnection.Update("Rapports", pListInfo, "Ident = 'DeplacePossible'", False)
        End If

    End Sub

End Module
