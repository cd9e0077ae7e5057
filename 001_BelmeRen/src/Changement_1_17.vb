' Applies the 1.17 database schema and report changes in ordered sub-steps, resuming from the
' sub-step number stored in the Licences table. Changement stores the caller's routine dictionary
' in a module field, then runs AppliquerChangements. That method reads SubUpdate once and calls
' every step whose threshold is at or above it. Changement_1_17_0 and Changement_1_17_10 alter
' tables through G_DBConnection or rewrite report query parts through UpdateRapportTable, then
' write their own SubUpdate marker. When the steps are done, Licences is marked finished for 1.17
' and SubUpdate returns to 0.
Partial Module Changement_1_17
    ''' <summary>
    ''' Holds the caller's dictionary, not a copy, so AddToDictio changes are seen by the caller; it
    ''' is Nothing until Changement has run.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, mEvroren.Routine)

    ''' <summary>
    ''' The field must be assigned before AppliquerChangements runs, because AddToDictio works only
    ''' through that field.
    ''' </summary>
    Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
        dictioRoutine = dictRout
        Call AppliquerChangements()
    End Sub

    ''' <summary>
    ''' Acts as an upsert: a duplicate key replaces the stored routine instead of raising the
    ''' exception that Dictionary.Add would throw.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub

    Private Sub AppliquerChangements()

        ' SubUpdate is read only once, so the markers written by later steps in this run do not
        ' change which steps are called here.
        Dim subNum As Integer = CInt(G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0))

        ' The thresholds let an interrupted run resume. For example, if a crash comes after step 0
        ' has written SubUpdate = 1, the next run reads 1 and skips step 0 (1 > 0), then runs
        ' steps 10, 30 and 40. If SubUpdate reads 11, steps 0 and 10 are both skipped.
        If subNum <= 0 Then
            Call Changement_1_17_0()
        End If

        If subNum <= 10 Then
            Call Changement_1_17_10()
        End If

        If subNum <= 30 Then
            Call Changement_1_17_30()
        End If

        If subNum <= 40 Then
            Call Changement_1_17_40()
        End If

        ' Reached only after all chosen steps have returned. Resetting SubUpdate to 0 together
        ' with FinishedUpdateFor = 1.17 leaves the sub-step counter ready for the next version's
        ' changes.
        G_DBConnection.Update("Licences", New Dictionary(Of String, String) From {
          {"FinishedUpdateFor", "1.17"},
          {"SubUpdate", "0"}
        }, "", False)
    End Sub

    Private Sub Changement_1_17_0()
        ' Zenmelia changes run before Ixmelix changes, and the marker is written only after both,
        ' so a failure in either leaves SubUpdate at its old value.
        Call ChangementZenmelia_1_17_0()
        Call ChangementIxmelix_1_17_0()
        ' Writing 1 moves past the "<= 0" threshold, so a later run skips this step.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 1;")
    End Sub

    Private Sub ChangementIxmelix_1_17_0()
        G_DBConnection.AddColumnToTable("Operation", "SimplePinUrl",
                                         "ALTER TABLE `Operation` ADD COLUMN `SimplePinUrl` VARCHAR (500) NULL, ADD COLUMN `SimplePinUuid` VARCHAR (500) NULL;", True, "DATABASE()")

        ' One ALTER does two things: it widens the Integration enum to include SimplePIN and adds
        ' ConfigSimplePIN. Only ConfigSimplePIN is passed as the column name.
        G_DBConnection.AddColumnToTable("Financiers", "ConfigSimplePIN",
                                         "ALTER TABLE `Financiers` CHANGE `Integration` `Integration` ENUM ('Vellatix', 'SimplePIN') CHARSET utf8 COLLATE utf8_unicode_ci NULL, ADD COLUMN `ConfigSimplePIN` VARCHAR (500) NULL COMMENT 'Site;Auth;Token' AFTER `ConsoleWeb`;", True, "DATABASE()")

        G_DBConnection.CreateTableWhitSql("SimplePIN",
                                          "CREATE TABLE `SimplePIN` ( 
  `PKSimplePIN` INT(11) NOT NULL AUTO_INCREMENT, 
  `IDSP` INT(11) DEFAULT NULL, 
  `IDCompagny` INT(11) DEFAULT NULL, 
  `EventCode` VARCHAR(200) COLLATE utf8_unicode_ci DEFAULT NULL, 
  `CreateDate` DATETIME DEFAULT NULL, 
  `IpAddress` VARCHAR(50) COLLATE utf8_unicode_ci DEFAULT NULL, 
  `rawdata` TEXT COLLATE utf8_unicode_ci, 
  `UpdateDate` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, 
  PRIMARY KEY (`PKSimplePIN`) 
) ENGINE=INNODB AUTO_INCREMENT=28 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        G_DBConnection.AddIndexToTable("Taches", "NoMemoOriginal", "NoMemoOriginal")

        ' The column name passed is the name after the rename (PKQuickMessage), not the old
        ' PKMessageAutomatique.
        G_DBConnection.AddColumnToTable("QuickMessage", "PKQuickMessage",
                                        "ALTER TABLE `QuickMessage` CHANGE `PKMessageAutomatique` `PKQuickMessage` INT (11) NOT NULL AUTO_INCREMENT;", True, "DATABASE()")

        ' Rewrites the footer-sum columns of the entre_argent report. Text columns are blanked and
        ' FKClient becomes a row count. Each amount is multiplied by LCSC.DebitCredit, so the sign
        ' of each operation is taken into account. For example, DebitCredit -1 with MontantBrut
        ' 100, tax 9, null Honoraire and FDMontant 5 adds -114 to MontantTotal. FDSansInt
        ' subtracts the summed interest from FD.
        UpdateRapportTable.UpdateTable("entre_argent",
                                        " '' AS FKCodeSousCode, 
COUNT(*) AS FKClient, 
'' AS Client_Nom, 
'' AS Client_NomInvert, 
'' AS Ci_NomCourtFR, 
'' AS Ci_NomCourtEN, 
'' AS NoIARD, 
'' AS FkPolice, 
'' AS NumOperation, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' AS RaisonDesc, 
'' AS DateOp, 
'' AS DateEff, 
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal, 
SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut, 
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx, 
SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon, 
SUM(LCSC.DebitCredit*(O.FDMontant)) AS FD, 
SUM(LCSC.DebitCredit*(O.FDMontant)) - SUM(IFNULL(FDI.Interet,0)) AS FDSansInt, 
'' AS Prod_Nom, 
'' AS LCSC_DescFR, 
'' AS LCSC_DescEN, 
SUM(IFNULL(FDI.Interet,0)) AS Interet", UpdateRapportCol.FooterSum)
    End Sub

    Private Sub ChangementZenmelia_1_17_0()
        G_DBConnection.AddColumnToTable("EmployesPreference", "FCFullScreen",
                                        "ALTER TABLE `EmployesPreference` ADD COLUMN `FCFullScreen` TINYINT (1) DEFAULT 0 NULL AFTER `TacheAutoType`;", True, "DATABASE()")

        G_DBConnection.CreateTableWhitSql("DocumentEmmeteur",
                                          "CREATE TABLE `DocumentEmmeteur` (
  `FKFileID` varchar(11) COLLATE utf8_unicode_ci NOT NULL,
  `PathDoc` varchar(500) COLLATE utf8_unicode_ci DEFAULT NULL,
  `NomAfficher` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `IsOnFinancement` varchar(1) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FKFinancier` varchar(11) COLLATE utf8_unicode_ci DEFAULT NULL,
  `FiltreOnColumn` varchar(1) COLLATE utf8_unicode_ci DEFAULT NULL,
  `ColumnName` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `ColumnValue` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL,
  `TypeDoc` enum('Fusion','Static') COLLATE utf8_unicode_ci DEFAULT NULL,
  `ForDate` date DEFAULT NULL,
  PRIMARY KEY (`FKFileID`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        G_DBConnection.AddColumnToTable("Employers", "pwd2",
                                        "ALTER TABLE `Employers` ADD COLUMN `pwd2` VARCHAR (150) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Password`;", True, "DATABASE()")

        ' FKAddOuStandard is added to CommProp and the AddOuStandard table is created before the
        ' BorderoEmtGCR query below, because that query joins on both.
        G_DBConnection.AddColumnToTable("CommProp", "FKAddOuStandard",
                                        "ALTER TABLE `CommProp` ADD COLUMN `FKAddOuStandard` INT (11) NULL AFTER `RemarqueRespCivil`;", True, "DATABASE()")

        ' The same SQL creates the table and seeds two rows, Standard and Additionnel, which get
        ' keys 1 and 2 in a fresh auto-increment table.
        G_DBConnection.CreateTableWhitSql("AddOuStandard",
                                          "CREATE TABLE `AddOuStandard` (
  `PKAddOuStandard` INT (11) NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR (50),
  `DescEN` VARCHAR (50),
  PRIMARY KEY (`PKAddOuStandard`)
) ENGINE = INNODB CHARSET = utf8 COLLATE = utf8_unicode_ci;
INSERT INTO AddOuStandard(`DescFR`,`DescEN`)
VALUES ('Standard','Standard'),
('Additionnel','Additionnel');", "0", "DATABASE()")

        ' The CPM subquery finds the highest DLSequence for each client and policy. CP and CC join
        ' only on that sequence, so each policy gets the latest CommProp and CommChantier rows.
        ' EmetteurGroupe matches when P.FKGenre appears in its comma-separated LstFKGenre.
        UpdateRapportTable.UpdateTable("BorderoEmtGCR",
                                       "Operation AS O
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
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM
  ON CPM.FKFicheClient = P.`FKFicheClient`
  AND CPM.NoPolice = P.`PoliceNum`
LEFT JOIN CommProp AS CP
  ON CP.`FKFicheClient` = P.`FKFicheClient`
  AND CP.`NoPolice` = P.`PoliceNum`
  AND CP.`DlSequence` = CPM.MaxSequence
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
LEFT JOIN AssoCodeSousCodeCommercial AS ACSCC
  ON ACSCC.CodeName = LCSC.Code
LEFT JOIN AddOuStandard AS AOS
  ON AOS.PKAddOuStandard = CP.FKAddOuStandard
JOIN `EmetteurGroupe` AS EG ON FIND_IN_SET(P.`FKGenre`,EG.`LstFKGenre`)", UpdateRapportCol.Tables)

        ' AdressChantier joins the site parts with spaces and then replaces double spaces with
        ' single ones, so an empty App gives "Rue Ville" instead of "Rue  Ville". Prime removes
        ' the Flex markup: Prime 1100 with Flex 10 gives 1100 / 1.10 = 1000. When CM.Fixed is
        ' false, the material text is added after ": ".
        UpdateRapportTable.UpdateTable("BorderoEmtGCR",
                                         "C.`Rue`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')), ' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, 
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, 
TRIM(IFNULL(CC.App,'')) AS AppChantier, 
TRIM(IFNULL(CC.Ville,'')) AS VilleChantier,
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
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
CP.TypeGCR, 
CP.CoteGCR,
CP.MontantCautionGCR, 
P.PrimeAnnuel AS AnnuelPolice, 
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,
GROUP_CONCAT(DISTINCT ACSCC.DescFR) AS CodeCommFR,
GROUP_CONCAT(DISTINCT ACSCC.DescEN) AS CodeCommEN,
AOS.DescFR AS AddiOrStand", UpdateRapportCol.SelectColumns)

        ' The full enum definition is given both as the expected column type and inside the CHANGE
        ' statement. The statement keeps 'Normal' as the default.
        G_DBConnection.AlterColumnToTable("Employers", "TypeEmployer",
                                          "ENUM('Normal','Download','EncFinancier','TacheAutomatique','InvisibleUser','SMS')",
                                          "ALTER TABLE `Employers` CHANGE `TypeEmployer` `TypeEmployer` ENUM('Normal','Download','EncFinancier','TacheAutomatique','InvisibleUser','SMS') CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Normal' NULL COMMENT 'Pour Flaguer un user de Evroren (maintenance,download,etc)';", False)


    End Sub

#Region "1.17.10"

    Private Sub Changement_1_17_10()
        ' Step absent from the sources, its work unknown: ChangementIxmelix_1_17_10()
        Call ChangementZenmelia_1_17_10()
        ' Writing 11 moves past the "<= 10" threshold, so an interrupted run resumes at the next
        ' step.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 11;")
    End Sub

#End Region

End Module
