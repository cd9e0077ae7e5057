Partial Public Module Changement_1_10

#Region "v1.10.6.7"


    ''' <summary>
    ''' Entry point for this step, declared Private. It must be called from elsewhere in the partial
    ''' module Changement_1_10.
    ''' </summary>
    Private Sub Changement_1_10_67()
        ' Runs first, so Operation.CommissionPaidDate exists before the report rows that select
        ' and filter on O.CommissionPaidDate are stored.
        ChangementMaxime_1_10_67()
        ' Runs second, after every column and report change above has been sent to the database.
        ChangementStoredProc_1_10_67()
    End Sub
    ''' <summary>
    ''' Each AddColumnToTable call passes the table, the column, the full DDL, a flag and the text
    ''' DATABASE(), which is the MySQL function naming the current schema. The columns are added in
    ''' a fixed order. Operation comes first, then the report rows, then
    ''' CommClasseRisqueType.HasExtraDesc (TINYINT, default 0), CommClasseRisque.ExtraDesc
    ''' (VARCHAR(40), utf8) and CommProp.PrimeExpirant. The last one is DECIMAL(7,2), so it holds
    ''' values up to 99999.99. Its DDL string also carries an UPDATE that sets the existing NULL
    ''' rows to 0, so older rows read as zero instead of NULL.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_67()

        ' The new column is nullable and placed after FKLstCommissionPaye. The paid conciliation
        ' report later uses it as its period date field (ChampDatePerName), so that report can
        ' filter by the date the commission was paid.
        mEvroren.G_DBConnection.AddColumnToTable("Operation", "CommissionPaidDate", "ALTER TABLE `Operation` ADD COLUMN `CommissionPaidDate` DATETIME NULL AFTER `FKLstCommissionPaye`;", True, "DATABASE()")


        'Insert into Rapports
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'conciliationAPaye'") = 0 Then

            ' The guard counts only the conciliationAPaye row, and this one call sends both INSERT
            ' statements. The two reports differ in their filter: LCP.Code <> 'P' selects unpaid
            ' rows and LCP.Code = 'P' selects paid ones. The paid report also shows
            ' CommissionPaidDate, leaves the effective-date and operation-date fields NULL, and
            ' maps its period date to O.CommissionPaidDate. Rows are grouped per O.PkOperation.
            ' Example: fees 10, tax 9 with Tax='Assureur', gross 100 and commission 15 give
            ' Payable 104 and MontantTotal 109. The footer sums these amounts and blanks the text
            ' columns. The LIMIT value is the largest unsigned 64-bit number, so rows are
            ' effectively uncapped.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
"values('0','conciliationAPaye','Conciliation - Assureurs a payer','Insurer to pay concilation','Rapport de conciliation bancaire avec l\'assureur (toutes les facturation non concilie)','Rapport de conciliation bancaire avec l\'assureur (toutes les facturation non concilie)','Cli_NomComplet,LCSC_GroupeDescFR,LCSC_GroupeDescEN,NoPolice,DateEff,FraisDivers,TPA,MontantBrut,TauxComiComp,MontantComiComp,Payable,MontantTotal,Cl_DescCourtFR,Cl_DescCourtEN,NomCourtFR,NomCourtEN,LstCommPayeFR,LstCommPayeEN',NULL,'P.`NoPolice`, \r\n" & _
"O.FKLstCommissionPaye, \r\n" & _
"O.PkOperation AS PKOper, \r\n" & _
"LCP.DescFR AS LstCommPayeFR, \r\n" & _
"LCP.DescEN AS LstCommPayeEN, \r\n" & _
"TRIM(CONCAT(`Ass`.`Prenom`, \' \', `Ass`.`Nom`)) AS `Cli_NomComplet`,\r\n" & _
"TRIM(CONCAT(`Ass`.`Nom`, \' \',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, \r\n" & _
"Cl.DescCourtFR AS Cl_DescCourtFR, \r\n" & _
"Cl.DescCourtEN AS Cl_DescCourtEN, \r\n" & _
"`G`.`DescCourtFR` AS `G_DescCourtFR`, \r\n" & _
"`G`.`DescCourtEN` AS `G_DescCourtEN`, \r\n" & _
"`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, \r\n" & _
"`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, \r\n" & _
"`O`.`DateEff`, \r\n" & _
"SUM(VMTF.MtFDCie) AS FraisDivers, \r\n" & _
"IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) AS TPA, \r\n" & _
"`MontantBrut`, \r\n" & _
"IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, \r\n" & _
"`TauxComiComp`, \r\n" & _
"`MontantComiComp`, \r\n" & _
"IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, \r\n" & _
"Ci.NomCourtFR, Ci.NomCourtEN','SP_V_SommaireProductionAssureur','LCSC.`GroupFacture` = 1 AND O.Code <> \'DIV\' AND LCP.Code <> \'P\'','Group By O.PkOperation\r\n" & _
"','','LIMIT 18446744073709551615','\'\' AS Cli_NomComplet, \r\n" & _
"\'\' AS Cli_NomCompletInvert, \r\n" & _
"\'\' AS FKLstCommissionPaye, \r\n" & _
"\'\' AS PKOper, \r\n" & _
"\'\' AS LstCommPayeFR, \r\n" & _
"\'\' AS LstCommPayeEN, \r\n" & _
"\'\' AS NoPolice, \r\n" & _
"\'\' AS Cl_DescCourtFR, \r\n" & _
"\'\' AS Cl_DescCourtEN, \r\n" & _
"\'\' AS G_DescCourtFR, \r\n" & _
"\'\' AS G_DescCourtEN, \r\n" & _
"\'\' AS LCSC_GroupeDescFR, \r\n" & _
"\'\' AS LCSC_GroupeDescEN, \r\n" & _
"\'\' AS DateEff, \r\n" & _
"SUM(VMTF.MtFDCie) AS FraisDivers, \r\n" & _
"SUM(IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0)) AS TPA, \r\n" & _
"SUM(`MontantBrut`) AS MontantBrut, \r\n" & _
"SUM(IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, \r\n" & _
"\'\' AS TauxComiComp, \r\n" & _
"SUM(`MontantComiComp`) AS MontantComiComp, \r\n" & _
"SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, \r\n" & _
"\'\' AS NomCourtFR, \r\n" & _
"\'\' AS NomCourtEN',NULL,NULL,'Producteur,Sous-Agent,User,TypePol,StatusPol,Assureur,Module,Succursale,CommissionPaye','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol','FKLstCommissionPaye','1','Normal','1','Producteur','SELECT CAST(CONCAT(\'Ci.PKCieDetail = \', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, \'-\',LM.TextFR) AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, \'-\',LM.TextEN) AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;','0',NULL,NULL,NULL,NULL,NULL,'1','2015-05-28 14:05:32');" & vbCrLf & _
"insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
"values('0','conciliationPaye','Conciliation - Assureurs payer','Insurer paid concilation','Rapport de conciliation bancaire avec l\'assureur (toutes les facturation concilie)','Rapport de conciliation bancaire avec l\'assureur (toutes les facturation concilie)','Cli_NomComplet,LCSC_GroupeDescFR,LCSC_GroupeDescEN,NoPolice,CommissionPaidDate,DateEff,FraisDivers,TPA,MontantBrut,TauxComiComp,MontantComiComp,Payable,MontantTotal,Cl_DescCourtFR,Cl_DescCourtEN,NomCourtFR,NomCourtEN,LstCommPayeFR,LstCommPayeEN',NULL,'P.`NoPolice`, \r\n" & _
"O.FKLstCommissionPaye, \r\n" & _
"O.PkOperation AS PKOper, \r\n" & _
"LCP.DescFR AS LstCommPayeFR, \r\n" & _
"LCP.DescEN AS LstCommPayeEN, \r\n" & _
"TRIM(CONCAT(`Ass`.`Prenom`, \' \', `Ass`.`Nom`)) AS `Cli_NomComplet`,\r\n" & _
"TRIM(CONCAT(`Ass`.`Nom`, \' \',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, \r\n" & _
"Cl.DescCourtFR AS Cl_DescCourtFR, \r\n" & _
"Cl.DescCourtEN AS Cl_DescCourtEN, \r\n" & _
"`G`.`DescCourtFR` AS `G_DescCourtFR`, \r\n" & _
"`G`.`DescCourtEN` AS `G_DescCourtEN`, \r\n" & _
"`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, \r\n" & _
"`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, \r\n" & _
"O.CommissionPaidDate, \r\n" & _
"O.DateEff, \r\n" & _
"SUM(VMTF.MtFDCie) AS FraisDivers, \r\n" & _
"IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) AS TPA, \r\n" & _
"`MontantBrut`, \r\n" & _
"IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, \r\n" & _
"`TauxComiComp`, \r\n" & _
"`MontantComiComp`, \r\n" & _
"IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, \r\n" & _
"Ci.NomCourtFR, Ci.NomCourtEN','SP_V_SommaireProductionAssureur','LCSC.`GroupFacture` = 1 AND O.Code <> \'DIV\' AND LCP.Code = \'P\'','Group By O.PkOperation\r\n" & _
"','','LIMIT 18446744073709551615','\'\' AS Cli_NomComplet, \r\n" & _
"\'\' AS Cli_NomCompletInvert, \r\n" & _
"\'\' AS FKLstCommissionPaye, \r\n" & _
"\'\' AS PKOper, \r\n" & _
"\'\' AS LstCommPayeFR, \r\n" & _
"\'\' AS LstCommPayeEN, \r\n" & _
"\'\' AS NoPolice, \r\n" & _
"\'\' AS Cl_DescCourtFR, \r\n" & _
"\'\' AS Cl_DescCourtEN, \r\n" & _
"\'\' AS G_DescCourtFR, \r\n" & _
"\'\' AS G_DescCourtEN, \r\n" & _
"\'\' AS LCSC_GroupeDescFR, \r\n" & _
"\'\' AS LCSC_GroupeDescEN, \r\n" & _
"\'\' AS CommissionPaidDate, \r\n" & _
"\'\' AS DateEff, \r\n" & _
"SUM(VMTF.MtFDCie) AS FraisDivers, \r\n" & _
"SUM(IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0)) AS TPA, \r\n" & _
"SUM(`MontantBrut`) AS MontantBrut, \r\n" & _
"SUM(IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, \r\n" & _
"\'\' AS TauxComiComp, \r\n" & _
"SUM(`MontantComiComp`) AS MontantComiComp, \r\n" & _
"SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, \r\n" & _
"\'\' AS NomCourtFR, \r\n" & _
"\'\' AS NomCourtEN',NULL,NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypePol,StatusPol,Assureur,Module,Succursale,CommissionPaye','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule',NULL,'',NULL,'O.CommissionPaidDate','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol','FKLstCommissionPaye','1','Normal','1','Producteur','SELECT CAST(CONCAT(\'Ci.PKCieDetail = \', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, \'-\',LM.TextFR) AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, \'-\',LM.TextEN) AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;','0',NULL,NULL,NULL,NULL,NULL,'1','2015-05-28 14:13:52');")

        End If

        'CommClasseRisqueType
        mEvroren.G_DBConnection.AddColumnToTable("CommClasseRisqueType", "HasExtraDesc", "ALTER TABLE `CommClasseRisqueType` ADD COLUMN `HasExtraDesc` TINYINT(1) DEFAULT 0 NULL AFTER `DescEN`;", True, "DATABASE()")

        'CommClasseRisque
        mEvroren.G_DBConnection.AddColumnToTable("CommClasseRisque", "ExtraDesc", "ALTER TABLE `CommClasseRisque` ADD COLUMN `ExtraDesc` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Pourcentage`;", True, "DATABASE()")

        'CommProp
        mEvroren.G_DBConnection.AddColumnToTable("CommProp", "PrimeExpirant", "ALTER TABLE `CommProp` ADD COLUMN `PrimeExpirant` DECIMAL(7,2) NULL AFTER `PrimeAnnuel`;UPDATE CommProp SET PrimeExpirant = 0 WHERE PrimeExpirant IS NULL;", True, "DATABASE()")

    End Sub

#End Region

End Module
