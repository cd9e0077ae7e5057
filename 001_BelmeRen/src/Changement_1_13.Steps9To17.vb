' Applies one group of database upgrade steps through G_DBConnection. The report step adds a new
' invoice-based solicitation summary to Rapports and then copies its column display settings from
' the existing resume_SolPolice rows. The module step adds columns to several tables and renumbers
' each branch's module order. The combined step only calls per-author helpers in a fixed order.
' The report step's inserts are guarded by COUNT checks, so running it again after a successful
' run inserts nothing.
Imports System.ComponentModel
Imports EvrorenAdmin
Imports EvrorenRendezVous

Partial Public Module Changement_1_13

#Region "Changements rapports"

    ''' <summary>
    ''' Does nothing once a Rapports row with Ident 'resume_SolPoliceNouv' exists, so a second run
    ''' leaves the report and its display names untouched.
    ''' </summary>
    Private Sub ChangementDavid_1_13_9()
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident='resume_SolPoliceNouv';", 0) = 0 Then
            ' The Where clause keeps operations with Code N and SousCode in -, N, Q or P, plus
            ' every Code Q operation. GroupBy adds a flag that is 1 for Code Q, so a policy with
            ' both kinds gives two rows. TauxComiComp is commission over gross times 100, rounded
            ' to 2 places, and is 0 when gross sums to 0; commission 150 on gross 1000 gives
            ' 15.00. Payable is fees plus insurer-side tax plus gross minus commission: 20 + 90 +
            ' 1000 - 150 = 960. The footer blanks text columns with '' and keeps the sums.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','resume_SolPoliceNouv','Résumé des Soliciations Polices (fact. Nouv,)','Summary of pol. sol.','Résumé des Soliciations Polices actuelle (sur facture nouvelle)','Summary of pol. sol.','P_RefTexte,FKFicheClient,Cli_NomComplet,LCSC_GroupeDescFR,LCSC_GroupeDescEN,NoPolice,DateEff,FraisDivers,TPA,MontantBrut,TauxComiComp,MontantComiComp,Payable,MontantTotal,Cl_DescCourtFR,Cl_DescCourtEN,NomCourtFR,NomCourtEN,Hon',NULL,'P.RefTexte as P_RefTexte,O.FKClient,\r\nO.FKPolice,Cli.FKFicheClient,\r\nP.`NoPolice`,\r\nTRIM(CONCAT(`Ass`.`Prenom`, \' \', `Ass`.`Nom`)) AS `Cli_NomComplet`,\r\nTRIM(CONCAT(`Ass`.`Nom`, \' \', `Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,\r\nGROUP_CONCAT(DISTINCT Cl.DescCourtFR SEPARATOR \'/\') AS Cl_DescCourtFR,\r\nGROUP_CONCAT(DISTINCT Cl.DescCourtEN SEPARATOR \'/\') AS Cl_DescCourtEN,\r\nGROUP_CONCAT(DISTINCT `G`.`DescCourtFR` SEPARATOR \'/\') AS `G_DescCourtFR`,\r\nGROUP_CONCAT(DISTINCT `G`.`DescCourtEN` SEPARATOR \'/\') AS `G_DescCourtEN`,\r\nGROUP_CONCAT(DISTINCT `LCSC`.`GroupeDescFR` SEPARATOR \'/\') AS `LCSC_GroupeDescFR`,\r\nGROUP_CONCAT(DISTINCT `LCSC`.`GroupeDescEN` SEPARATOR \'/\') AS `LCSC_GroupeDescEN`,\r\nGROUP_CONCAT(DISTINCT `O`.`DateEff` SEPARATOR \'/\') AS O_DateEff,\r\nSUM(O.FDMontant) AS FraisDivers,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0)) AS TPA,\r\nSUM(O.Honoraire) AS Hon,\r\nSUM(`MontantBrut`) AS MontantBrut,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut`) AS MontantTotal,\r\nIF(SUM(IFNULL(MontantBrut, 0)) = 0 ,0, ROUND((SUM(IFNULL(`MontantComiComp`,0)) / SUM(IFNULL(`MontantBrut`,0))) * 100,2)) AS `TauxComiComp`,\r\nSUM(`MontantComiComp`) AS MontantComiComp,\r\nSUM(IFNULL(O.FDMontant, 0) + IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut` - `MontantComiComp`) AS Payable,\r\nGROUP_CONCAT(DISTINCT Ci.NomCourtFR SEPARATOR \'/\') AS Ci_NomCourtFR,\r\nGROUP_CONCAT(DISTINCT Ci.NomCourtEN SEPARATOR \'/\') AS Ci_NomCourtEN,\r\nCOUNT(O.PKOperation) AS NbTrans','SP_V_OperationDetailFicheClient',' ((O.Code = \'N\' AND O.SousCode in (\'-\',\'N\',\'Q\',\'P\')) OR O.Code=\'Q\')','GROUP BY P.RefTexte, if(O.Code=\'Q\' ,1,0)',NULL,'ORDER BY P.RefTexte LIMIT    18446744073709551615','\'\' AS RefTexte,\r\n\'\' AS FKClient,\r\n\'\' AS FKPolice,\r\n\'\' AS FKFicheClient,\r\n\'\' AS `NoPolice`,\r\n\'\' AS `Cli_NomComplet`,\r\n\'\' AS `Cli_NomCompletInvert`,\r\n\'\' AS Cl_DescCourtFR,\r\n\'\' AS Cl_DescCourtEN,\r\n\'\' AS `G_DescCourtFR`,\r\n\'\' AS `G_DescCourtEN`,\r\n\'\' AS `LCSC_GroupeDescFR`,\r\n\'\' AS `LCSC_GroupeDescEN`,\r\n\'\' AS O_DateEff,\r\n\'\' AS FraisDivers,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0)) AS TPA,\r\nSUM(O.Honoraire) AS Hon,\r\nSUM(`MontantBrut`) AS MontantBrut,\r\nSUM(IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut`) AS MontantTotal,\r\nIF(SUM(IFNULL(MontantBrut, 0)) = 0 ,0, ROUND((SUM(IFNULL(`MontantComiComp`,0)) / SUM(IFNULL(`MontantBrut`,0))) * 100,2)) AS `TauxComiComp`,\r\nSUM(`MontantComiComp`) AS MontantComiComp,\r\nSUM(IFNULL(O.FDMontant, 0) + IF(Ci.`Tax` = \'Assureur\', `MontantTaxe`, 0) + `MontantBrut` - `MontantComiComp`) AS Payable,\r\n\'\' AS Ci_NomCourtFR,\r\n\'\' AS Ci_NomCourtEN,\r\nCOUNT(O.PKOperation) AS NbTrans',NULL,NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypePol,StatusPol,TypeAction,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','P.FKStatusPolice','O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur','SELECT CAST(CONCAT(\'Ci.PKCieDetail = \', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, \'-\',LM.TextFR, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, \'-\',LM.TextEN, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;','0',NULL,NULL,NULL,NULL,NULL,'1','2013-11-27 08:52:22');")
            ' Nested under the report check, so display names are copied only in the run that
            ' inserts the report, and only if none already match the new name.
            If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.`ColumnDisplayName` WHERE `TableName` LIKE '%resume_SolPoliceNouv%';", 0) = 0 Then
                ' Copies every ColumnDisplayName row whose TableName contains 'resume_SolPolice'
                ' and renames it with REPLACE, so 'resume_SolPolice' becomes
                ' 'resume_SolPoliceNouv'. The guard above means no Nouv rows exist yet to be
                ' matched and copied again.
                G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`ColumnDisplayName`  
	(`TableName`,  
	`ChampName`,  
	`Display_FR`,  
	`Display_EN`,  
	`ReadOnly`,  
	`Hidden`,  
	`VisibleField`,  
	`PermetNegatif`,  
	`Precision`,  
	`Format`,  
	`Width`,  
	`DropDownWidth`,  
	`Ordre`,  
	`ShowOnlyInThisLang`,  
	`TextAlign`,  
	`SpecialType`,  
	`Comment`,  
	`UpdateDate`,  
	`DescFR`,  
	`DescEN` 
	) 
SELECT 	 
	REPLACE(`TableName`,'resume_SolPolice','resume_SolPoliceNouv') TableName,  
	`ChampName`,  
	`Display_FR`,  
	`Display_EN`,  
	`ReadOnly`,  
	`Hidden`,  
	`VisibleField`,  
	`PermetNegatif`,  
	`Precision`,  
	`Format`,  
	`Width`,  
	`DropDownWidth`,  
	`Ordre`,  
	`ShowOnlyInThisLang`,  
	`TextAlign`,  
	`SpecialType`,  
	`Comment`,  
	`UpdateDate`,  
	`DescFR`,  
	`DescEN` 
FROM EvrorenPublic.`ColumnDisplayName` WHERE `TableName` LIKE '%resume_SolPolice%'; ")
            End If
        End If
    End Sub

#End Region

#Region "Changements modules"

    ''' <summary>
    ''' Has no work of its own and only forwards to the Maxime step for this version.
    ''' </summary>
    Private Sub Changement_1_13_15()
        ChangementMaxime_1_13_15()
    End Sub

    ''' <summary>
    ''' Renumbers CustomOrder within each branch to 1..n while keeping the current relative order,
    ''' so orders 5, 10, 30 become 1, 2, 3. Modules that share a CustomOrder value get numbers in
    ''' whatever order the database returns them.
    ''' </summary>
    Private Sub UpdateModuleOrder()
        ' Both {0} placeholders take the same branch ID. The cross join resets the @cnt user
        ' variable to 0 inside each statement, so numbering restarts at 1 for every branch.
        Dim sqlStr As String = "UPDATE Modules AS M
JOIN (SELECT M.PkModule, (@cnt := @cnt + 1) AS rowNumber 
	FROM Modules AS M
	CROSS JOIN (SELECT @cnt := 0) AS dummy
	WHERE M.FkSuccursale = {0}
	ORDER BY FkSuccursale, CustomOrder) AS D
  ON D.PkModule = M.PkModule
  SET M.CustomOrder = D.RowNumber
WHERE M.FkSuccursale = {0};"

        ' Sends one UPDATE per row of Succursales. A module whose FkSuccursale matches no ID is
        ' never renumbered.
        For Each dr2 As DataRow In G_DBConnection.GetDataTable("SELECT ID FROM Succursales", False).Rows
            G_DBConnection.ExecuteNonQueryDistantWithVariable(String.Format(sqlStr, dr2.Item("ID")), True)
        Next
    End Sub

    Private Sub ChangementMaxime_1_13_15()
        G_DBConnection.AddColumnToTable("EmployesPreference", "AppendTacheNote", "ALTER TABLE `EmployesPreference` ADD COLUMN `AppendTacheNote` TINYINT(1) DEFAULT 1  NULL;", True, "DATABASE()")
        G_DBConnection.AddColumnToTable("Modules", "Actif", "ALTER TABLE `Modules` ADD COLUMN `Actif` TINYINT(1) DEFAULT 1  NULL;", True, "DATABASE()")
        ' AFTER `FKEmployer` needs that column to already exist in ChangementTelephoneB2B2C.
        G_DBConnection.AddColumnToTable("ChangementTelephoneB2B2C", "FKClient", "ALTER TABLE `ChangementTelephoneB2B2C` ADD COLUMN `FKClient` INT(11) NULL AFTER `FKEmployer`;", True, "DATABASE()")

        ' Runs after the Modules Actif column is added and before the Clients change; the
        ' renumbering reads and writes only PkModule, FkSuccursale and CustomOrder.
        UpdateModuleOrder()

        ' One ALTER adds both columns, with FalliteNote placed after Fallite. Only "Fallite" is
        ' passed as the column name to check, and ConsentementNote must already exist for the
        ' AFTER clause.
        G_DBConnection.AddColumnToTable("Clients", "Fallite", "ALTER TABLE `Clients` ADD COLUMN `Fallite` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'N/A'  NULL AFTER `ConsentementNote`, ADD COLUMN `FalliteNote` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Fallite`;", True, "DATABASE()")

    End Sub
#End Region

#Region "Changements combinés"

    ''' <summary>
    ''' Always runs the Maxime changes before the Ixmelix changes for this version.
    ''' </summary>
    Private Sub Changement_1_13_17()
        ChangementMaxime_1_13_17()

        ChangementIxmelix_1_13_17()
    End Sub

#End Region

End Module
