' Upgrades the database schema and rewrites stored report definitions as part of a versioned
' change. The step-59 routine first creates and seeds a choice table for site type, use and
' material, adds its `Fixed` flag, and creates a per-policy site table. It then calls
' `UpdateRapportTable.UpdateTable` for each report to store SQL fragments, using an
' `UpdateRapportCol` value to say which fragment is being set: select list, footer sums, default
' visible fields, available fields, FROM/JOIN body or GROUP BY. The tables and the `Fixed` column
' are set up before the report SQL that reads them is stored, and all schema work goes through the
' shared `G_DBConnection`. The step-61 routine only runs two other routines in a fixed order.
Partial Public Module Changement_1_11
    Private Sub ChangementMaxime_1_11_59()
        ' Builds the lookup table and its seed rows in one SQL script passed to
        ' `CreateTableWhitSql`. Each `Combo` group starts with a blank row, then its real choices.
        ' On a fresh table with default auto-increment settings, the keys come out as follows:
        ' `Type` gets 1 (blank), 2 and 3; `Affectation` gets 4 (blank), 5 and 6; `Materiel` gets 7
        ' (blank) through 10. `CommChantier` stores these keys in its `FK*` columns.
        G_DBConnection.CreateTableWhitSql("CommChantierChoix", "CREATE TABLE `CommChantierChoix` (" & vbCrLf &
  "  `PKCommChantierChoix` int(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
  "  `Combo` enum('Type','Affectation','Materiel') COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Display_FR` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Display_EN` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Actif` tinyint(1) DEFAULT '1'," & vbCrLf &
  "  PRIMARY KEY (`PKCommChantierChoix`)" & vbCrLf &
") ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci; " & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Type','','');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Type','Construction neuve','New construction');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Type','Travaux de rénovation','Renovations');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Affectation','','');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Affectation','Résidentiel','Residential');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Affectation','Commercial','Commercial');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Materiel','','');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Materiel','Bois','Wood');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Materiel','Bois-brique','Wood - brick');" & vbCrLf &
"insert into `CommChantierChoix` (`Combo`, `Display_FR`, `Display_EN`) values('Materiel','Autre- spécifier','Other - specify');", "0", "DATABASE()")
        ' Every existing row gets `Fixed` = 1 from the column default. Only the material row whose
        ' French text is exactly 'Autre- spécifier' is set to 0, and that is the row whose report
        ' text gets the free `MaterielText` appended. If that text were spelled differently in the
        ' data, no row would be cleared and no free text would ever show.
        G_DBConnection.AddColumnToTable("CommChantierChoix", "Fixed", "ALTER TABLE `CommChantierChoix` ADD COLUMN `Fixed` TINYINT(1) DEFAULT 1 NULL AFTER `Display_EN`; " &
"UPDATE CommChantierChoix SET Fixed = 0 WHERE Display_FR = 'Autre- spécifier' AND `Combo` = 'Materiel';", True, "DATABASE()")
        ' Holds one site record per client, policy number and `DlSequence`. `FKTypeProj`,
        ' `FKAffectation` and `FKMateriel` are plain ints with no declared constraint, so they are
        ' matched to `CommChantierChoix` keys only by the report joins further down. `Limite` and
        ' `Franchise` keep two decimals, up to 12 digits in all.
        G_DBConnection.CreateTableWhitSql("CommChantier", "CREATE TABLE `CommChantier` (" & vbCrLf &
  "  `PKCommChantier` int(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
  "  `FKFicheClient` int(11) DEFAULT NULL," & vbCrLf &
  "  `NoPolice` int(11) DEFAULT NULL," & vbCrLf &
  "  `DlSequence` int(11) DEFAULT NULL," & vbCrLf &
  "  `Rue` varchar(500) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Ville` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `App` varchar(40) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Province` varchar(30) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `CodePostal` varchar(10) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `FKTypeProj` int(11) DEFAULT NULL," & vbCrLf &
  "  `FKAffectation` int(11) DEFAULT NULL," & vbCrLf &
  "  `FKMateriel` int(11) DEFAULT NULL," & vbCrLf &
  "  `MaterielText` varchar(250) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
  "  `Limite` decimal(12,2) DEFAULT NULL," & vbCrLf &
  "  `Franchise` decimal(12,2) DEFAULT NULL," & vbCrLf &
  "  PRIMARY KEY (`PKCommChantier`)" & vbCrLf &
  ") ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        Dim NomTable As String = "PoliceAvecSource"
        ' CONCAT gives NULL if any part is NULL, which is why each address and phone part is
        ' wrapped in IFNULL. Empty parts still keep their ', ' separators. Tax example:
        ' `PrimeAnnuel` 1200, `NonTaxable` 50, `Periode` 6 gives 50/6*12 = 100.00 non-taxable, so
        ' 1100 is taxable. At `TaxeTaux` 9 that is `TaxeAnnuel` 99.00 and `PrimeTaxeAnnuel`
        ' 1299.00. At 15% commission, `CommissionMontantAnnuel` is 180.00.
        Dim ColSQL As String = "P.`FKFicheClient`   AS P_FKFicheClient," & Chr(13) & Chr(10) & "TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet," & Chr(13) & Chr(10) & "TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert," & Chr(13) & Chr(10) & "M.`CodeFR`       AS M_CodeFR," & Chr(13) & Chr(10) & "P.`NoPolice`      AS P_NoPolice," & Chr(13) & Chr(10) & "P.`PoliceNum`     AS P_PoliceNum," & Chr(13) & Chr(10) & "P.`FKStatusPolice`   AS P_FKStatusPolice," & Chr(13) & Chr(10) & "CL.`DescCourtFR`    AS CL_DescCourtFR," & Chr(13) & Chr(10) & "CL.`DescCourtEN`    AS CL_DescCourtEN," & Chr(13) & Chr(10) & "SP.`NomCourtFR`    AS SP_NomCourtFR," & Chr(13) & Chr(10) & "SP.`NomCourtEN`    AS SP_NomCourtEN," & Chr(13) & Chr(10) & "P.`DateEcheance`  AS P_DateEcheance," & Chr(13) & Chr(10) & "P.`PrimeTotal`     AS P_PrimeTotal," & Chr(13) & Chr(10) & "P.`CommissionPourcent` AS P_CommissionPourcent," & Chr(13) & Chr(10) & "P.`CommissionMontant` AS P_CommissionMontant," & Chr(13) & Chr(10) & "P.`FKEmployer`     AS P_FKEmployer," & Chr(13) & Chr(10) & "DP.`Code`       AS DP_CodeProducteur," & Chr(13) & Chr(10) & "P.`PrimeAnnuel`    AS P_PrimeAnnuel," & Chr(13) & Chr(10) & "ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)     AS CommissionMontantAnnuel," & Chr(13) & Chr(10) & "ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel," & Chr(13) & Chr(10) & "(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel," & Chr(13) & Chr(10) & "CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress," & Chr(13) & Chr(10) & "IFNULL(C.Rue, '') AS Rue," & Chr(13) & Chr(10) & "IFNULL(C.App, '') AS App," & Chr(13) & Chr(10) & "IFNULL(C.Ville,'') AS Ville," & Chr(13) & Chr(10) & "IFNULL(C.CodePostal,'') AS CodePostal," & Chr(13) & Chr(10) & "IFNULL(C.Province, '') AS Province," & Chr(13) & Chr(10) & "CI.NomMoyenFR AS CI_NomAssureur," & Chr(13) & Chr(10) & "IFNULL(C.Telephone, '') AS TelR," & Chr(13) & Chr(10) & "IFNULL(C.TelTrav, '') AS TelT," & Chr(13) & Chr(10) & "IFNULL(C.TelCell, '') AS TelA," & Chr(13) & Chr(10) & "P.RefTexte AS P_RefTexte"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.SelectColumns)

        NomTable = "PoliceAvecSource"
        ' The footer row must list the same aliases in the same order as the select list above so
        ' its cells line up with the columns. Text columns become '' and money columns are summed.
        ' Commission and tax totals are sums of values already rounded per row, so they can differ
        ' by cents from rounding the raw total.
        ColSQL = "'' AS P_FKFicheClient," & Chr(13) & Chr(10) & "'' AS C_NomComplet," & Chr(13) & Chr(10) & "'' AS C_NomCompletInvert," & Chr(13) & Chr(10) & "'' AS M_CodeFR," & Chr(13) & Chr(10) & "'' AS P_NoPolice," & Chr(13) & Chr(10) & "'' AS P_PoliceNum," & Chr(13) & Chr(10) & "'' AS P_FKStatusPolice," & Chr(13) & Chr(10) & "'' AS CL_DescCourtFR," & Chr(13) & Chr(10) & "'' AS CL_DescCourtEN," & Chr(13) & Chr(10) & "'' AS SP_NomCourtFR," & Chr(13) & Chr(10) & "'' AS SP_NomCourtEN," & Chr(13) & Chr(10) & "'' AS P_DateEcheance," & Chr(13) & Chr(10) & "SUM(P.`PrimeTotal`) AS P_PrimeTotal," & Chr(13) & Chr(10) & "'' AS P_CommissionPourcent," & Chr(13) & Chr(10) & "SUM(P.`CommissionMontant`) AS P_CommissionMontant," & Chr(13) & Chr(10) & "'' AS P_FKEmployer," & Chr(13) & Chr(10) & "'' AS DP_CodeProducteur," & Chr(13) & Chr(10) & "SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel," & Chr(13) & Chr(10) & "SUM(ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel," & Chr(13) & Chr(10) & "SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel," & Chr(13) & Chr(10) & "SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel," & Chr(13) & Chr(10) & "'' AS Adress," & Chr(13) & Chr(10) & "'' AS Rue," & Chr(13) & Chr(10) & "'' AS App," & Chr(13) & Chr(10) & "'' AS Ville," & Chr(13) & Chr(10) & "'' AS CodePostal," & Chr(13) & Chr(10) & "'' AS Province," & Chr(13) & Chr(10) & "'' AS CI_NomAssureur," & Chr(13) & Chr(10) & "'' AS TelR," & Chr(13) & Chr(10) & "'' AS TelT," & Chr(13) & Chr(10) & "'' AS TelA," & Chr(13) & Chr(10) & "'' AS P_RefTexte"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.FooterSum)

        NomTable = "PoliceAvecSource"
        ' Every name here must match an alias produced by the select list stored for this report.
        ColSQL = "P_FKFicheClient,C_NomComplet,C_NomCompletInvert,M_CodeFR,P_NoPolice,P_PoliceNum,P_FKStatusPolice,CL_DescCourtFR,CL_DescCourtEN,SP_NomCourtFR,SP_NomCourtEN,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,DP_CodeProducteur,P_PrimeAnnuel,CommissionMontantAnnuel,TaxeAnnuel,PrimeTaxeAnnuel,Adress,Rue,App,Ville,CodePostal,Province,CI_NomAssureur,TelR,TelT,TelA,P_RefTexte"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsVisibleDefault)

        NomTable = "PoliceAvecSource"
        ' Holds the same names as the default-visible list.
        ColSQL = "P_FKFicheClient,C_NomComplet,C_NomCompletInvert,M_CodeFR,P_NoPolice,P_PoliceNum,P_FKStatusPolice,CL_DescCourtFR,CL_DescCourtEN,SP_NomCourtFR,SP_NomCourtEN,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,DP_CodeProducteur,P_PrimeAnnuel,CommissionMontantAnnuel,TaxeAnnuel,PrimeTaxeAnnuel,Adress,Rue,App,Ville,CodePostal,Province,CI_NomAssureur,TelR,TelT,TelA,P_RefTexte"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsTotalDispo)

        NomTable = "BordereauEmetteur"
        ' Inner joins drop any operation that lacks a company, issuer, code or policy. `CPM` finds
        ' the highest `CommProp` sequence for each client and policy, and `CP` and `CC` are
        ' matched on that sequence only. For example, with `CommProp` sequences 1, 2 and 3, a site
        ' row saved under sequence 2 is not shown. With no `CommProp` row at all, `MaxSequence` is
        ' NULL and every `CP`/`CC`/choice column is NULL. `CommChantierChoix` is joined three
        ' times under separate aliases, one per FK column.
        ColSQL = "Operation AS O" & Chr(13) & Chr(10) &
"JOIN CieDetails AS CD" & Chr(13) & Chr(10) &
"  ON CD.PKCieDetail = O.FKCie" & Chr(13) & Chr(10) &
"JOIN Emetteur AS E" & Chr(13) & Chr(10) &
"  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies" & Chr(13) & Chr(10) &
"JOIN LstCodeSousCodes AS LCSC" & Chr(13) & Chr(10) &
"  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & Chr(13) & Chr(10) &
"JOIN Polices AS P" & Chr(13) & Chr(10) &
"  ON P.`FKFicheClient` = O.`FKClient`" & Chr(13) & Chr(10) &
"  AND P.`PoliceNum` = O.`FkPolice`" & Chr(13) & Chr(10) &
"JOIN Clients AS C" & Chr(13) & Chr(10) &
"  ON C.`PKClient` = P.`FKAssure`" & Chr(13) & Chr(10) &
"LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM" & Chr(13) & Chr(10) &
"  ON CPM.FKFicheClient = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CPM.NoPolice = P.`PoliceNum`" & Chr(13) & Chr(10) &
"LEFT JOIN CommProp AS CP" & Chr(13) & Chr(10) &
"  ON CP.`FKFicheClient` = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CP.`NoPolice` = P.`PoliceNum`" & Chr(13) & Chr(10) &
"  AND CP.`DlSequence` = CPM.MaxSequence" & Chr(13) & Chr(10) &
"LEfT JOIN CommChantier AS CC" & Chr(13) & Chr(10) &
"  ON CC.`FKFicheClient` = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CC.`NoPolice` = P.`PoliceNum`" & Chr(13) & Chr(10) &
"  AND CC.`DlSequence` = CPM.MaxSequence" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CA" & Chr(13) & Chr(10) &
"  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CT" & Chr(13) & Chr(10) &
"  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CM" & Chr(13) & Chr(10) &
"  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`" & Chr(13) & Chr(10) &
"LEFT JOIN Employers AS EP" & Chr(13) & Chr(10) &
"  ON EP.`PKEmployer` = P.`FKEmployer`" & Chr(13) & Chr(10) &
"LEFT JOIN Classes AS CL" & Chr(13) & Chr(10) &
"  ON CL.`PKClasse` = P.`FKClasse`"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.Tables)
        NomTable = "BordereauPolice"
        ' This body is identical to the one for the other report, so any join change has to be
        ' made in both to keep the two reports matching.
        ColSQL = "Operation AS O" & Chr(13) & Chr(10) &
"JOIN CieDetails AS CD" & Chr(13) & Chr(10) &
"  ON CD.PKCieDetail = O.FKCie" & Chr(13) & Chr(10) &
"JOIN Emetteur AS E" & Chr(13) & Chr(10) &
"  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies" & Chr(13) & Chr(10) &
"JOIN LstCodeSousCodes AS LCSC" & Chr(13) & Chr(10) &
"  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & Chr(13) & Chr(10) &
"JOIN Polices AS P" & Chr(13) & Chr(10) &
"  ON P.`FKFicheClient` = O.`FKClient`" & Chr(13) & Chr(10) &
"  AND P.`PoliceNum` = O.`FkPolice`" & Chr(13) & Chr(10) &
"JOIN Clients AS C" & Chr(13) & Chr(10) &
"  ON C.`PKClient` = P.`FKAssure`" & Chr(13) & Chr(10) &
"LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM" & Chr(13) & Chr(10) &
"  ON CPM.FKFicheClient = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CPM.NoPolice = P.`PoliceNum`" & Chr(13) & Chr(10) &
"LEFT JOIN CommProp AS CP" & Chr(13) & Chr(10) &
"  ON CP.`FKFicheClient` = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CP.`NoPolice` = P.`PoliceNum`" & Chr(13) & Chr(10) &
"  AND CP.`DlSequence` = CPM.MaxSequence" & Chr(13) & Chr(10) &
"LEfT JOIN CommChantier AS CC" & Chr(13) & Chr(10) &
"  ON CC.`FKFicheClient` = P.`FKFicheClient`" & Chr(13) & Chr(10) &
"  AND CC.`NoPolice` = P.`PoliceNum`" & Chr(13) & Chr(10) &
"  AND CC.`DlSequence` = CPM.MaxSequence" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CA" & Chr(13) & Chr(10) &
"  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CT" & Chr(13) & Chr(10) &
"  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`" & Chr(13) & Chr(10) &
"LEFT JOIN `CommChantierChoix` AS CM" & Chr(13) & Chr(10) &
"  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`" & Chr(13) & Chr(10) &
"LEFT JOIN Employers AS EP" & Chr(13) & Chr(10) &
"  ON EP.`PKEmployer` = P.`FKEmployer`" & Chr(13) & Chr(10) &
"LEFT JOIN Classes AS CL" & Chr(13) & Chr(10) &
"  ON CL.`PKClasse` = P.`FKClasse`"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.Tables)

        NomTable = "BordereauEmetteur"
        ' When no material is linked, CM.Fixed is NULL and counts as fixed, so no text is
        ' appended. A NULL CC.MaterielText counts as empty text.
        ColSQL = "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.App,'')) AS AppChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & Chr(13) & Chr(10) &
"IFNULL(CA.`Display_EN`,'') AS AffectationEN," & Chr(13) & Chr(10) &
"IFNULL(CA.`Display_FR`,'') AS AffectationFR," & Chr(13) & Chr(10) &
"IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & Chr(13) & Chr(10) &
"IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & Chr(13) & Chr(10) &
"CONCAT(IFNULL(CM.`Display_EN`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextEN," & Chr(13) & Chr(10) &
"CONCAT(IFNULL(CM.`Display_FR`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextFR," & Chr(13) & Chr(10) &
"P.`NoPolice`, " & Chr(13) & Chr(10) &
"TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & Chr(13) & Chr(10) &
"C.`Rue`," & Chr(13) & Chr(10) &
"C.`Ville`," & Chr(13) & Chr(10) &
"C.`Province`," & Chr(13) & Chr(10) &
"C.`CodePostal`," & Chr(13) & Chr(10) &
"CP.`LimParSin`," & Chr(13) & Chr(10) &
"CP.`LimParYear`," & Chr(13) & Chr(10) &
"CP.`Franchise`," & Chr(13) & Chr(10) &
"CP.`NbRepresentant`," & Chr(13) & Chr(10) &
"CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & Chr(13) & Chr(10) &
"CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & Chr(13) & Chr(10) &
"ROUND(CP.`Prime`/((100 + CP.Flex)/100),0) AS Prime," & Chr(13) & Chr(10) &
"CP.`Flex`," & Chr(13) & Chr(10) &
"CP.`PrimeAnnuel`," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut`) AS MontantBrut," & Chr(13) & Chr(10) &
"SUM(O.`FDMontant` + O.Honoraire) AS `Frais`," & Chr(13) & Chr(10) &
"SUM(O.`MontantTaxe`) AS MontantTaxe," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`," & Chr(13) & Chr(10) &
"SUM(O.`MontantComiComp`) AS MontantComiComp," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.SelectColumns)

        NomTable = "BordereauEmetteur"
        ' Bare names such as `Rue` or `LimParSin` match the column names returned by the select
        ' list, because those columns carry no alias.
        ColSQL = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsVisibleDefault)

        NomTable = "BordereauEmetteur"
        ' Holds the same names as the default-visible list for this report.
        ColSQL = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsTotalDispo)

        NomTable = "BordereauEmetteur"
        ' The SUM columns add up all operations of one client and policy only because of this
        ' grouping. The non-summed policy, client and site columns come from that same pair.
        ColSQL = "GROUP BY O.FKClient,O.FkPolice"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.GroupBy)

        NomTable = "BordereauPolice"
        ' Keeps every column of the issuer report and adds company names, class, producer, balance
        ' and policy fields. `TypePol` is 'A' only when `FKMode` is 1; any other value, including
        ' NULL, gives 'D' because NULL = 1 is not true. With no matching employer, `NomProd` trims
        ' ' ' down to ''.
        ColSQL = "CD.`NomMoyenFR`," & Chr(13) & Chr(10) &
"CD.`NomMoyenEN`," & Chr(13) & Chr(10) &
"IF(P.`FKMode` = 1,'A','D') AS TypePol," & Chr(13) & Chr(10) &
"CL.`DescCourtFR`," & Chr(13) & Chr(10) &
"CL.`DescCourtEN`," & Chr(13) & Chr(10) &
"TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd," & Chr(13) & Chr(10) &
"P.`FKFicheClient`," & Chr(13) & Chr(10) &
"P.`Solde`," & Chr(13) & Chr(10) &
"P.`PoliceNum`," & Chr(13) & Chr(10) &
"REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.App,'')) AS AppChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & Chr(13) & Chr(10) &
"TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & Chr(13) & Chr(10) &
"IFNULL(CA.`Display_EN`,'') AS AffectationEN," & Chr(13) & Chr(10) &
"IFNULL(CA.`Display_FR`,'') AS AffectationFR," & Chr(13) & Chr(10) &
"IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & Chr(13) & Chr(10) &
"IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & Chr(13) & Chr(10) &
"CONCAT(IFNULL(CM.`Display_EN`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextEN," & Chr(13) & Chr(10) &
"CONCAT(IFNULL(CM.`Display_FR`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextFR," & Chr(13) & Chr(10) &
"P.`NoPolice`, " & Chr(13) & Chr(10) &
"TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & Chr(13) & Chr(10) &
"C.`Rue`," & Chr(13) & Chr(10) &
"C.`Ville`," & Chr(13) & Chr(10) &
"C.`Province`," & Chr(13) & Chr(10) &
"C.`CodePostal`," & Chr(13) & Chr(10) &
"CP.`LimParSin`," & Chr(13) & Chr(10) &
"CP.`LimParYear`," & Chr(13) & Chr(10) &
"CP.`Franchise`," & Chr(13) & Chr(10) &
"CP.`NbRepresentant`," & Chr(13) & Chr(10) &
"CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & Chr(13) & Chr(10) &
"CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & Chr(13) & Chr(10) &
"ROUND(CP.`Prime`/((100 + CP.Flex)/100),0) AS Prime," & Chr(13) & Chr(10) &
"CP.`Flex`," & Chr(13) & Chr(10) &
"CP.`PrimeAnnuel`," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut`) AS MontantBrut," & Chr(13) & Chr(10) &
"SUM(O.`FDMontant` + O.Honoraire) AS `Frais`," & Chr(13) & Chr(10) &
"SUM(O.`MontantTaxe`) AS MontantTaxe," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`," & Chr(13) & Chr(10) &
"SUM(O.`MontantComiComp`) AS MontantComiComp," & Chr(13) & Chr(10) &
"SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.SelectColumns)

        NomTable = "BordereauPolice"
        ' Every name here must match a column or alias in the select list just stored for this
        ' report.
        ColSQL = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsVisibleDefault)

        NomTable = "BordereauPolice"
        ' Holds the same set of names as the default-visible list for this report.
        ColSQL = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,AffectationEN,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.ChampsTotalDispo)

        NomTable = "BordereauPolice"
        ' Same grouping as the issuer report, which the SUM columns of this report's select list
        ' also depend on.
        ColSQL = "GROUP BY O.FKClient,O.FkPolice"
        UpdateRapportTable.UpdateTable(NomTable, ColSQL, UpdateRapportCol.GroupBy)

        ' Adds both columns in one ALTER statement, while only `NomEmployeur` is passed to the
        ' helper as the column name. Both columns allow NULL and have no default, so existing rows
        ' start with NULL in each.
        G_DBConnection.AddColumnToTable("GLGestion", "NomEmployeur", "ALTER TABLE `GLGestion` " &
"ADD COLUMN `NomEmployeur` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `DateFiscalFin`, " &
"ADD COLUMN `NoEmployeur` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NomEmployeur`;", True, "DATABASE()")
    End Sub

    ''' <summary>
    ''' Runs two routines one after the other. The second starts only once the first has returned,
    ''' so whatever it relies on from the first is already in place.
    ''' </summary>
    Private Sub Changement_1_11_61()
        ChangementMaxime_1_11_61()
        ChangementDavid_1_11_61()
    End Sub
End Module
