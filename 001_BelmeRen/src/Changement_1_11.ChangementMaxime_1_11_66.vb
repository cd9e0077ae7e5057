Partial Public Module Changement_1_11

    ''' <summary>
    ''' This step adds the B2B2C licence flag, the file and employee columns, and the two B2B2C
    ''' tables. It then updates the FicheEnVigueur and Operation report definitions, widens
    ''' SuccursaleLogo.LogoType, and registers the SP_V_ListeVehicule and SP_V_FactureInfo
    ''' procedures. The column and table calls pass "DATABASE()", so they act on the current schema
    ''' of G_DBConnection.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_66()
        'PL-5955 récupere la license b2b2c
        G_DBConnection.AddColumnToTable("Licences", "AccessB2B2C", "ALTER TABLE `Licences` ADD COLUMN `AccessB2B2C` TINYINT(1) DEFAULT 0 NULL  COMMENT 's\'ils ont des lignes avec b2b2c' AFTER `AccessCommercial`;", True, "DATABASE()")
        'PL-6818 champ dans lequel je mets la B2B2CUniqueId 
        G_DBConnection.AddColumnToTable("FilesSansPapier", "B2B2CUniqueId", "ALTER TABLE `FilesSansPapier` ADD COLUMN `B2B2CUniqueId` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FileSize`;", True, "DATABASE()")
        ' NoPoste is VARCHAR(11), the same width as the Employers.Poste column added below, so a
        ' poste number fits in either. FKEmployer is a plain INT with no foreign key, so the
        ' database does not check that it points to an existing employer. UpdateDate refreshes
        ' itself on every change.
        G_DBConnection.CreateTableWhitSql("B2B2CPoste", "CREATE TABLE `B2B2CPoste`(`PKB2B2CPoste` INT(11) NOT NULL AUTO_INCREMENT, `NoPoste` VARCHAR(11) CHARSET utf8 COLLATE utf8_unicode_ci COMMENT 'Numero du poste', `FKEmployer` INT(11) COMMENT 'Employer qui utilise le poste', `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP COMMENT 'derniere modification',PRIMARY KEY (`PKB2B2CPoste`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' FKSuccursale has no unique key, so nothing here limits a branch to a single B2B2CConfig
        ' row. Both tables use utf8_unicode_ci to match the columns added in this step.
        G_DBConnection.CreateTableWhitSql("B2B2CConfig", "CREATE TABLE `B2B2CConfig`(`PKB2B2CConfig` INT(11) NOT NULL AUTO_INCREMENT, `FKSuccursale` INT(11), `UserName` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci, `Password` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci, `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`PKB2B2CConfig`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        'Jira 6875 poste employer
        G_DBConnection.AddColumnToTable("Employers", "Poste", "ALTER TABLE `Employers` ADD COLUMN `Poste` VARCHAR(11) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `TelBur`;", True, "DATABASE()")
        ' These three FicheEnVigueur entries name their columns through the FC alias.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "FC.FKSucc", UpdateRapportCol.ChampSuccName)
        ' The pairing is one column per UpdateRapportCol member: FC.FKModule goes to
        ' ChampModuleName, just as FC.FKSucc went to ChampSuccName on the line above.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "FC.FKModule", UpdateRapportCol.ChampModuleName)
        ' The employee column FC.FKEmploye is the one given for ChampFKProdName; the column name
        ' and the member name differ, and the call uses them as they stand.
        UpdateRapportTable.UpdateTable("FicheEnVigueur", "FC.FKEmploye", UpdateRapportCol.ChampFKProdName)
        ' One Routine object gathers a stored procedure's parameter list, body and type, and
        ' AddToDictio then files it under the procedure name; the variable is filled completely
        ' before that call, and it is used again for the second procedure.
        Dim p_Routine As Routine
        ' In the procedure built below, the merged rows in tmp are joined to
        ' EvrorenPublic.CodeCSIO where Code equals AV_NU and Groupe is 'NEWUS'. The join is LEFT,
        ' so a vehicle whose NU has no code in that group keeps its rows, with the CC columns
        ' NULL. The schema is named outright, so that table is read from EvrorenPublic whatever
        ' database holds the procedure.
        p_Routine = New Routine
        p_Routine.ChangeTab = False
        ' StoredProc fits this body. It builds its SQL text at run time and runs it with PREPARE
        ' and EXECUTE, which MySQL allows in procedures but not in stored functions, and the
        ' caller receives the result set that EXECUTE produces.
        p_Routine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are pasted into the statement as raw SQL text, and none may be NULL.
        ' CONCAT returns NULL if any part is NULL. TRIM(NULL) = '' is not true either, so a NULL
        ' pGroup or pChamps does not pick up the default and instead leaves @pRequete NULL. Pass
        ' an empty string to get the defaults.
        p_Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The inner query is a UNION of two branches over AutoVehicules. The first joins
        ' AutoRabMaj on FKFicheClient, NoPolice, VehNo and DlSequence. Its AutoAvenants join tests
        ' a primary key for NULL, which no stored row has, so every AVN column is NULL there. The
        ' second branch mirrors this, with ARM columns NULL and avenants matched on the same four
        ' keys. A vehicle with two rabais rows and one avenant gives three rows in tmp, and the
        ' default GROUP BY folds them into one row: RabMaj lists both RMType values, since
        ' GROUP_CONCAT skips NULLs.
        p_Routine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	
	
	SET pChampsDefault = ""	GROUP_CONCAT(CASE WHEN ARM_RMType IS NOT NULL THEN ARM_RMType END) AS RabMaj,
				GROUP_CONCAT(CASE WHEN AVN_FAQL IS NOT NULL THEN AVN_FAQL END) AS FAQ,
				tmp.*"";
	
SET pRequete = CONCAT(""FROM ((SELECT 
  `AV`.`PKAutoVehicules` AS `AV_PKAutoVehicules`,
  `AV`.`FKFicheClient`   AS `AV_FKFicheClient`,
  `AV`.`NoClient`        AS `AV_NoClient`,
  `AV`.`NoPolice`        AS `AV_NoPolice`,
  `AV`.`RefCre`          AS `AV_RefCre`,
  `AV`.`VehNo`           AS `AV_VehNo`,
  `AV`.`Annee`           AS `AV_Annee`,
  `AV`.`Marque`          AS `AV_Marque`,
  `AV`.`Type`            AS `AV_Type`,
  `AV`.`Serie`           AS `AV_Serie`,
  `AV`.`Cyl`             AS `AV_Cyl`,
  `AV`.`AchAn`           AS `AV_AchAn`,
  `AV`.`AchMois`         AS `AV_AchMois`,
  `AV`.`NU`              AS `AV_NU`,
  `AV`.`Val`             AS `AV_Val`,
  `AV`.`VAch`            AS `AV_VAch`,
  `AV`.`AVCode`          AS `AV_AVCode`,
  `AV`.`AVCodTx`         AS `AV_AVCodTx`,
  `AV`.`AVMarque`        AS `AV_AVMarque`,
  `AV`.`Plur`            AS `AV_Plur`,
  `AV`.`VN`              AS `AV_VN`,
  `AV`.`CarCode`         AS `AV_CarCode`,
  `AV`.`Terr`            AS `AV_Terr`,
  `AV`.`CVIL`            AS `AV_CVIL`,
  `AV`.`Classe`          AS `AV_Classe`,
  `AV`.`TPL`             AS `AV_TPL`,
  `AV`.`DossierB2`       AS `AV_DossierB2`,
  `AV`.`DossierFM`       AS `AV_DossierFM`,
  `AV`.`DCCL`            AS `AV_DCCL`,
  `AV`.`GT2`             AS `AV_GT2`,
  `AV`.`GT`              AS `AV_GT`,
  `AV`.`GravCode`        AS `AV_GravCode`,
  `AV`.`GvCodTx`         AS `AV_GvCodTx`,
  `AV`.`GravCie`         AS `AV_GravCie`,
  `AV`.`GvCieTx`         AS `AV_GvCieTx`,
  `AV`.`Libre`           AS `AV_Libre`,
  `AV`.`AL`              AS `AV_AL`,
  `AV`.`B1L`             AS `AV_B1L`,
  `AV`.`B2L`             AS `AV_B2L`,
  `AV`.`B3L`             AS `AV_B3L`,
  `AV`.`B4L`             AS `AV_B4L`,
  `AV`.`CapL`            AS `AV_CapL`,
  `AV`.`PerL`            AS `AV_PerL`,
  `AV`.`IHL`             AS `AV_IHL`,
  `AV`.`AP`              AS `AV_AP`,
  `AV`.`B1P`             AS `AV_B1P`,
  `AV`.`B2P`             AS `AV_B2P`,
  `AV`.`B3P`             AS `AV_B3P`,
  `AV`.`B4P`             AS `AV_B4P`,
  `AV`.`CapP`            AS `AV_CapP`,
  `AV`.`PerP`            AS `AV_PerP`,
  `AV`.`IHP`             AS `AV_IHP`,
  `AV`.`FAQP`            AS `AV_FAQP`,
  `AV`.`Prm`             AS `AV_Prm`,
  `AV`.`CD1`             AS `AV_CD1`,
  `AV`.`CD2`             AS `AV_CD2`,
  `AV`.`CD3`             AS `AV_CD3`,
  `AV`.`Loue`            AS `AV_Loue`,
  `AV`.`TrspPers`        AS `AV_TrspPers`,
  `AV`.`TrspExpl`        AS `AV_TrspExpl`,
  `AV`.`TrspMds`         AS `AV_TrspMds`,
  `AV`.`Infirm`          AS `AV_Infirm`,
  `AV`.`Refus`           AS `AV_Refus`,
  `AV`.`UsageP`          AS `AV_UsageP`,
  `AV`.`UsageB`          AS `AV_UsageB`,
  `AV`.`AffOcc`          AS `AV_AffOcc`,
  `AV`.`KmAff`           AS `AV_KmAff`,
  `AV`.`AutreUs`         AS `AV_AutreUs`,
  `AV`.`Tract`           AS `AV_Tract`,
  `AV`.`DisY`            AS `AV_DisY`,
  `AV`.`DisN`            AS `AV_DisN`,
  `AV`.`DisTrv`          AS `AV_DisTrv`,
  `AV`.`DisAn`           AS `AV_DisAn`,
  `AV`.`HQuePour`        AS `AV_HQuePour`,
  `AV`.`CoVoitY`         AS `AV_CoVoitY`,
  `AV`.`CoVoitN`         AS `AV_CoVoitN`,
  `AV`.`CoVoitRef`       AS `AV_CoVoitRef`,
  `AV`.`CoVoitDesc`      AS `AV_CoVoitDesc`,
  `AV`.`GasY`            AS `AV_GasY`,
  `AV`.`GasN`            AS `AV_GasN`,
  `AV`.`MoteurDesc`      AS `AV_MoteurDesc`,
  `AV`.`ModifY`          AS `AV_ModifY`,
  `AV`.`ModifN`          AS `AV_ModifN`,
  `AV`.`ModifDesc`       AS `AV_ModifDesc`,
  `AV`.`EqSpecY`         AS `AV_EqSpecY`,
  `AV`.`EqSpecN`         AS `AV_EqSpecN`,
  `AV`.`EqSpecDesc`      AS `AV_EqSpecDesc`,
  `AV`.`VUtPers`         AS `AV_VUtPers`,
  `AV`.`VUtLivreY`       AS `AV_VUtLivreY`,
  `AV`.`VUtLivreN`       AS `AV_VUtLivreN`,
  `AV`.`VUtLivreGros`    AS `AV_VUtLivreGros`,
  `AV`.`VUtLivreDetail`  AS `AV_VUtLivreDetail`,
  `AV`.`VUtTrspOnerY`    AS `AV_VUtTrspOnerY`,
  `AV`.`VUtTrspOnerN`    AS `AV_VUtTrspOnerN`,
  `AV`.`VUtTrspOnerDesc` AS `AV_VUtTrspOnerDesc`,
  `AV`.`VUtValMdsTrsp`   AS `AV_VUtValMdsTrsp`,
  `AV`.`VUtDescEquip`    AS `AV_VUtDescEquip`,
  `AV`.`DlDate`          AS `AV_DlDate`,
  `AV`.`DlSequence`      AS `AV_DlSequence`,
  `AV`.`actif`           AS `AV_actif`,
  `AV`.`DlRmk`           AS `AV_DlRmk`,
  `AV`.`NoCondPrinc`     AS `AV_NoCondPrinc`,
  `AV`.`NoCondSec`       AS `AV_NoCondSec`,
  `AV`.`NoCondOcc1`      AS `AV_NoCondOcc1`,
  `AV`.`NoCondOcc2`      AS `AV_NoCondOcc2`,
  `AV`.`NoCondOcc3`      AS `AV_NoCondOcc3`,
  `AV`.`UpdateDate`      AS `AV_UpdateDate`,
  `ARM`.`PKRabMaj`       AS `ARM_PKRabMaj`,
  `ARM`.`FKFicheClient`  AS `ARM_FKFicheClient`,
  `ARM`.`NoClient`       AS `ARM_NoClient`,
  `ARM`.`NoPolice`       AS `ARM_NoPolice`,
  `ARM`.`VehNo`          AS `ARM_VehNo`,
  `ARM`.`RMC`            AS `ARM_RMC`,
  `ARM`.`RAB`            AS `ARM_RAB`,
  `ARM`.`MAJ`            AS `ARM_MAJ`,
  `ARM`.`RMType`         AS `ARM_RMType`,
  `ARM`.`RMPour`         AS `ARM_RMPour`,
  `ARM`.`RMMontant`      AS `ARM_RMMontant`,
  `ARM`.`Noval`          AS `ARM_Noval`,
  `ARM`.`DlDate`         AS `ARM_DlDate`,
  `ARM`.`DlSequence`     AS `ARM_DlSequence`,
  `ARM`.`actif`          AS `ARM_actif`,
  `ARM`.`DlRmk`          AS `ARM_DlRmk`,
  `ARM`.`UpdateDate`     AS `ARM_UpdateDate`,
  `AVN`.`PKAutoAvenants` AS `AVN_PKAutoAvenants`,
  `AVN`.`FKFicheClient`  AS `AVN_FKFicheClient`,
  `AVN`.`NoClient`       AS `AVN_NoClient`,
  `AVN`.`NoPolice`       AS `AVN_NoPolice`,
  `AVN`.`Serie`          AS `AVN_Serie`,
  `AVN`.`VehNo`          AS `AVN_VehNo`,
  `AVN`.`FAQ`            AS `AVN_FAQ`,
  `AVN`.`FAQL`           AS `AVN_FAQL`,
  `AVN`.`FAQP`           AS `AVN_FAQP`,
  `AVN`.`AvCode`         AS `AVN_AvCode`,
  `AVN`.`DlDate`         AS `AVN_DlDate`,
  `AVN`.`DlSequence`     AS `AVN_DlSequence`,
  `AVN`.`actif`          AS `AVN_actif`,
  `AVN`.`DlRmk`          AS `AVN_DlRmk`,
  `AVN`.`UpdateDate`     AS `AVN_UpdateDate` 
FROM (`AutoVehicules` AV 
	LEFT JOIN `AutoRabMaj` ARM 
		ON  AV.`FKFicheClient`	= ARM.`FKFicheClient` 
		AND AV.`NoPolice`     	= ARM.`NoPolice` 
		AND AV.`VehNo`		= ARM.`VehNo` 
		AND AV.`DlSequence`	= ARM.`DlSequence`)
	LEFT JOIN `AutoAvenants` AVN 
		ON  AVN.`PKAutoAvenants` IS NULL
"",pWhere,""		
) UNION		
(SELECT 
	`AV`.`PKAutoVehicules` AS `AV_PKAutoVehicules`,
  `AV`.`FKFicheClient`   AS `AV_FKFicheClient`,
  `AV`.`NoClient`        AS `AV_NoClient`,
  `AV`.`NoPolice`        AS `AV_NoPolice`,
  `AV`.`RefCre`          AS `AV_RefCre`,
  `AV`.`VehNo`           AS `AV_VehNo`,
  `AV`.`Annee`           AS `AV_Annee`,
  `AV`.`Marque`          AS `AV_Marque`,
  `AV`.`Type`            AS `AV_Type`,
  `AV`.`Serie`           AS `AV_Serie`,
  `AV`.`Cyl`             AS `AV_Cyl`,
  `AV`.`AchAn`           AS `AV_AchAn`,
  `AV`.`AchMois`         AS `AV_AchMois`,
  `AV`.`NU`              AS `AV_NU`,
  `AV`.`Val`             AS `AV_Val`,
  `AV`.`VAch`            AS `AV_VAch`,
  `AV`.`AVCode`          AS `AV_AVCode`,
  `AV`.`AVCodTx`         AS `AV_AVCodTx`,
  `AV`.`AVMarque`        AS `AV_AVMarque`,
  `AV`.`Plur`            AS `AV_Plur`,
  `AV`.`VN`              AS `AV_VN`,
  `AV`.`CarCode`         AS `AV_CarCode`,
  `AV`.`Terr`            AS `AV_Terr`,
  `AV`.`CVIL`            AS `AV_CVIL`,
  `AV`.`Classe`          AS `AV_Classe`,
  `AV`.`TPL`             AS `AV_TPL`,
  `AV`.`DossierB2`       AS `AV_DossierB2`,
  `AV`.`DossierFM`       AS `AV_DossierFM`,
  `AV`.`DCCL`            AS `AV_DCCL`,
  `AV`.`GT2`             AS `AV_GT2`,
  `AV`.`GT`              AS `AV_GT`,
  `AV`.`GravCode`        AS `AV_GravCode`,
  `AV`.`GvCodTx`         AS `AV_GvCodTx`,
  `AV`.`GravCie`         AS `AV_GravCie`,
  `AV`.`GvCieTx`         AS `AV_GvCieTx`,
  `AV`.`Libre`           AS `AV_Libre`,
  `AV`.`AL`              AS `AV_AL`,
  `AV`.`B1L`             AS `AV_B1L`,
  `AV`.`B2L`             AS `AV_B2L`,
  `AV`.`B3L`             AS `AV_B3L`,
  `AV`.`B4L`             AS `AV_B4L`,
  `AV`.`CapL`            AS `AV_CapL`,
  `AV`.`PerL`            AS `AV_PerL`,
  `AV`.`IHL`             AS `AV_IHL`,
  `AV`.`AP`              AS `AV_AP`,
  `AV`.`B1P`             AS `AV_B1P`,
  `AV`.`B2P`             AS `AV_B2P`,
  `AV`.`B3P`             AS `AV_B3P`,
  `AV`.`B4P`             AS `AV_B4P`,
  `AV`.`CapP`            AS `AV_CapP`,
  `AV`.`PerP`            AS `AV_PerP`,
  `AV`.`IHP`             AS `AV_IHP`,
  `AV`.`FAQP`            AS `AV_FAQP`,
  `AV`.`Prm`             AS `AV_Prm`,
  `AV`.`CD1`             AS `AV_CD1`,
  `AV`.`CD2`             AS `AV_CD2`,
  `AV`.`CD3`             AS `AV_CD3`,
  `AV`.`Loue`            AS `AV_Loue`,
  `AV`.`TrspPers`        AS `AV_TrspPers`,
  `AV`.`TrspExpl`        AS `AV_TrspExpl`,
  `AV`.`TrspMds`         AS `AV_TrspMds`,
  `AV`.`Infirm`          AS `AV_Infirm`,
  `AV`.`Refus`           AS `AV_Refus`,
  `AV`.`UsageP`          AS `AV_UsageP`,
  `AV`.`UsageB`          AS `AV_UsageB`,
  `AV`.`AffOcc`          AS `AV_AffOcc`,
  `AV`.`KmAff`           AS `AV_KmAff`,
  `AV`.`AutreUs`         AS `AV_AutreUs`,
  `AV`.`Tract`           AS `AV_Tract`,
  `AV`.`DisY`            AS `AV_DisY`,
  `AV`.`DisN`            AS `AV_DisN`,
  `AV`.`DisTrv`          AS `AV_DisTrv`,
  `AV`.`DisAn`           AS `AV_DisAn`,
  `AV`.`HQuePour`        AS `AV_HQuePour`,
  `AV`.`CoVoitY`         AS `AV_CoVoitY`,
  `AV`.`CoVoitN`         AS `AV_CoVoitN`,
  `AV`.`CoVoitRef`       AS `AV_CoVoitRef`,
  `AV`.`CoVoitDesc`      AS `AV_CoVoitDesc`,
  `AV`.`GasY`            AS `AV_GasY`,
  `AV`.`GasN`            AS `AV_GasN`,
  `AV`.`MoteurDesc`      AS `AV_MoteurDesc`,
  `AV`.`ModifY`          AS `AV_ModifY`,
  `AV`.`ModifN`          AS `AV_ModifN`,
  `AV`.`ModifDesc`       AS `AV_ModifDesc`,
  `AV`.`EqSpecY`         AS `AV_EqSpecY`,
  `AV`.`EqSpecN`         AS `AV_EqSpecN`,
  `AV`.`EqSpecDesc`      AS `AV_EqSpecDesc`,
  `AV`.`VUtPers`         AS `AV_VUtPers`,
  `AV`.`VUtLivreY`       AS `AV_VUtLivreY`,
  `AV`.`VUtLivreN`       AS `AV_VUtLivreN`,
  `AV`.`VUtLivreGros`    AS `AV_VUtLivreGros`,
  `AV`.`VUtLivreDetail`  AS `AV_VUtLivreDetail`,
  `AV`.`VUtTrspOnerY`    AS `AV_VUtTrspOnerY`,
  `AV`.`VUtTrspOnerN`    AS `AV_VUtTrspOnerN`,
  `AV`.`VUtTrspOnerDesc` AS `AV_VUtTrspOnerDesc`,
  `AV`.`VUtValMdsTrsp`   AS `AV_VUtValMdsTrsp`,
  `AV`.`VUtDescEquip`    AS `AV_VUtDescEquip`,
  `AV`.`DlDate`          AS `AV_DlDate`,
  `AV`.`DlSequence`      AS `AV_DlSequence`,
  `AV`.`actif`           AS `AV_actif`,
  `AV`.`DlRmk`           AS `AV_DlRmk`,
  `AV`.`NoCondPrinc`     AS `AV_NoCondPrinc`,
  `AV`.`NoCondSec`       AS `AV_NoCondSec`,
  `AV`.`NoCondOcc1`      AS `AV_NoCondOcc1`,
  `AV`.`NoCondOcc2`      AS `AV_NoCondOcc2`,
  `AV`.`NoCondOcc3`      AS `AV_NoCondOcc3`,
  `AV`.`UpdateDate`      AS `AV_UpdateDate`,
  `ARM`.`PKRabMaj`       AS `ARM_PKRabMaj`,
  `ARM`.`FKFicheClient`  AS `ARM_FKFicheClient`,
  `ARM`.`NoClient`       AS `ARM_NoClient`,
  `ARM`.`NoPolice`       AS `ARM_NoPolice`,
  `ARM`.`VehNo`          AS `ARM_VehNo`,
  `ARM`.`RMC`            AS `ARM_RMC`,
  `ARM`.`RAB`            AS `ARM_RAB`,
  `ARM`.`MAJ`            AS `ARM_MAJ`,
  `ARM`.`RMType`         AS `ARM_RMType`,
  `ARM`.`RMPour`         AS `ARM_RMPour`,
  `ARM`.`RMMontant`      AS `ARM_RMMontant`,
  `ARM`.`Noval`          AS `ARM_Noval`,
  `ARM`.`DlDate`         AS `ARM_DlDate`,
  `ARM`.`DlSequence`     AS `ARM_DlSequence`,
  `ARM`.`actif`          AS `ARM_actif`,
  `ARM`.`DlRmk`          AS `ARM_DlRmk`,
  `ARM`.`UpdateDate`     AS `ARM_UpdateDate`,
  `AVN`.`PKAutoAvenants` AS `AVN_PKAutoAvenants`,
  `AVN`.`FKFicheClient`  AS `AVN_FKFicheClient`,
  `AVN`.`NoClient`       AS `AVN_NoClient`,
  `AVN`.`NoPolice`       AS `AVN_NoPolice`,
  `AVN`.`Serie`          AS `AVN_Serie`,
  `AVN`.`VehNo`          AS `AVN_VehNo`,
  `AVN`.`FAQ`            AS `AVN_FAQ`,
  `AVN`.`FAQL`           AS `AVN_FAQL`,
  `AVN`.`FAQP`           AS `AVN_FAQP`,
  `AVN`.`AvCode`         AS `AVN_AvCode`,
  `AVN`.`DlDate`         AS `AVN_DlDate`,
  `AVN`.`DlSequence`     AS `AVN_DlSequence`,
  `AVN`.`actif`          AS `AVN_actif`,
  `AVN`.`DlRmk`          AS `AVN_DlRmk`,
  `AVN`.`UpdateDate`     AS `AVN_UpdateDate` 
FROM (`AutoVehicules` AV 
	LEFT JOIN `AutoRabMaj` ARM 
		ON   ARM.`PKRabMaj` IS NULL )
	LEFT JOIN `AutoAvenants` AVN 
		ON  AV.`FKFicheClient`	= AVN.`FKFicheClient` 
		AND AV.`NoPolice`	= AVN.`NoPolice` 
		AND AV.`VehNo`		= AVN.`VehNo` 
		AND AV.`DlSequence`	= AVN.`DlSequence`
		AND ARM.`PKRabMaj` IS NULL
		
"",pWhere,"")) AS tmp 
LEFT JOIN EvrorenPublic.`CodeCSIO` AS CC
  ON CC.`Code` = tmp.AV_NU
  AND CC.`Groupe` = 'NEWUS' ""); 
	
	IF TRIM(pGroup) = """" THEN SET pGroup = ""GROUP BY `AV_PKAutoVehicules`"";
        END IF;
	
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pGroup,"" "",pOrder);
        END IF;
        PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
    END"
        ' Each doubled quote in the VB literal becomes one double quote in the SQL, so the
        ' procedure's own string literals are double-quoted. pWhere is pasted into both UNION
        ' branches right after their last join condition, so it must name columns by the AV, ARM
        ' and AVN aliases rather than the AV_ names, and it acts within each branch before the
        ' rows are merged. pGroup and then pOrder follow the outer query. CodeCSIO columns are not
        ' in the default field list and can be reached only through pChamps.
        AddToDictio("SP_V_ListeVehicule", p_Routine)
        ' FD and Interets split the same amount, FDMontant + FDMontantTaxe. A DIV operation with
        ' NSF = 0 puts it in Interets, and every other row puts it in FD. With 10 + 1.5, a DIV row
        ' with NSF 0 gives Interets 11.5 and FD 0. When NSF is NULL on a DIV row, both tests are
        ' NULL and the row counts in neither column. Those two sums use no IFNULL, so a NULL part
        ' makes them NULL, while MontantTotal treats NULL parts as 0. For example, Brut 100, Taxe
        ' 15, Honoraire 5 and FD 10 + 1.5 give a MontantTotal of 131.5. With ComiComp 12,
        ' MontantPayable is 88.
        UpdateRapportTable.UpdateTable("Operation", "O.FKClient,
TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom, 
TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert,
Ci.NomCourtFR as Ci_NomCourtFR,
Ci.NomCourtEN as Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR as Cl_DescCourtFR,
Cl.DescCourtEN as Cl_DescCourtEN,
O.RaisonDesc,
O.DateOp,
O.DateEff,
O.Code, 
P.FKStatusPolice,
O.MontantBrut AS MontantBrut,
O.MontantBrut AS MontantReel,
IFNULL(O.Honoraire,0) AS Hon,
if( NOT (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD,
if( (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets,
`O`.`MontantComiComp` AS `O_MontantComiComp`,
`O`.`TauxComiComp`           AS `O_TauxComiComp`,
`O`.`TauxComiProd`           AS `O_TauxComiProd`,
`O`.`MontantComiProd` AS `O_MontantComiProd`,
`O`.`NonTaxable`            AS `O_NonTaxable`,
`O`.`MontantTaxe` AS `O_MontantTaxe`,
`O`.`MontantTaxe` AS TaxeReel,
`O`.`TauxTaxe`             AS `O_TauxTaxe`,
CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)   AS `E_NomComplet`,
`LCSC`.`DescFR`             AS `LCSC_DescFR`,
`LCSC`.`DescEN`             AS `LCSC_DescEN`,
(IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal,
(IFNULL(O.MontantBrut,0) - IFNULL(`O`.`MontantComiComp`,0)) AS MontantPayable, 
O.Reference", UpdateRapportCol.SelectColumns)
        ' This footer list must keep the same columns, in the same order and with the same
        ' aliases, as the SelectColumns list above, so the totals row lines up with the detail
        ' rows. Text columns are filled with '' for that reason. Rates are averaged and amounts
        ' summed. AVG and SUM skip NULLs, and a column that is entirely NULL sums to NULL rather
        ' than 0.
        UpdateRapportTable.UpdateTable("Operation", "'' AS FKClient,
'' AS Nom, 
'' AS NomInvert,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' as NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS RaisonDesc,
'' AS DateOp,
'' AS DateEff,
'' AS Code, 
'' AS FKStatusPolice,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantBrut) AS MontantReel,
SUM(IFNULL(O.Honoraire,0)) AS Hon,
SUM(IF( NOT (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS FD,
SUM(IF( (O.Code IN ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
SUM(`O`.`MontantComiComp`) AS `O_MontantComiComp`,
AVG(`O`.`TauxComiComp`)           AS `O_TauxComiComp`,
AVG(`O`.`TauxComiProd`)           AS `O_TauxComiProd`,
SUM(`O`.`MontantComiProd`) AS `O_MontantComiProd`,
SUM(`O`.`NonTaxable`)            AS `O_NonTaxable`,
SUM(`O`.`MontantTaxe`) AS `O_MontantTaxe`,
SUM(`O`.`MontantTaxe`) AS TaxeReel,
AVG(`O`.`TauxTaxe`)             AS `O_TauxTaxe`,
''   AS `E_NomComplet`,
''   AS `LCSC_DescFR`,
''             AS `LCSC_DescEN`,
SUM((IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0))) AS MontantTotal,
SUM(IFNULL(O.MontantBrut,0) - IFNULL(`O`.`MontantComiComp`,0)) AS MontantPayable,
'' AS Reference", UpdateRapportCol.FooterSum)
        ' Facture2 is appended at the end of the ENUM. MySQL stores an ENUM by position, so
        ' existing rows keep their values only while the earlier names keep their order. The value
        ' list appears twice in this call, and both copies must stay identical.
        G_DBConnection.AlterColumnToTable("SuccursaleLogo", "LogoType", "ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2')", "ALTER TABLE `SuccursaleLogo` CHANGE `LogoType` `LogoType` ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL;", False)
        ' A new Routine is created so that none of the settings made for SP_V_ListeVehicule carry
        ' over to SP_V_FactureInfo.
        p_Routine = New Routine
        ' These two settings repeat those of SP_V_ListeVehicule, so both procedures are registered
        ' the same way and differ only in name, parameter list text and body.
        p_Routine.ChangeTab = False
        ' In SP_V_FactureInfo, Employers is joined twice: Employe through Factures.PKUser and
        ' Producteur through Factures.FKProducteur, so the employee and producer name columns can
        ' differ for one invoice. LstMode matches TypePol against either CodeFR or PKMode. Polices
        ' is matched on FkFicheClient and on PKPolice against PoliceNum, and the company name
        ' lists are ordered by IsMaster descending, then by name.
        p_Routine.RoutineType = e_RoutineType.StoredProc
        ' Parameter order is the same as for SP_V_ListeVehicule, and the same no-NULL rule
        ' applies. An empty pChamps selects the default field list below.
        p_Routine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' The FROM text starts at Factures and only LEFT JOINs follow, so each Factures row that
        ' the filter keeps appears even when its branch, genre, module, cabinet or employee is
        ' missing; those columns are then NULL. pWhere is pasted after the last join, so any
        ' filter in it must carry its own WHERE keyword. Unlike SP_V_ListeVehicule, this procedure
        ' has no default pGroup. With an empty pGroup, the SUM and GROUP_CONCAT columns fold the
        ' whole result into one row, so a caller that wants one row per invoice must pass its own
        ' GROUP BY.
        p_Routine.RoutineDefinition = "BEGIN
  DECLARE pRequete TEXT ;
  DECLARE pChampsDefault TEXT ;
  SET pChampsDefault = ""
  `Factures`.`PKFacture`              AS `FA_PKFacture`,
  `Factures`.`FKCabinet`              AS `FA_FKCabinet`,
  `Factures`.`FKSucc`                 AS `FA_FKSucc`,
  `Factures`.`NoFacture`              AS `FA_NoFacture`,
  `Factures`.`NoPolice`               AS `FA_NoPolice`,
  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`,
  `Factures`.`PKUser`                 AS `FA_PKUser`,
  `Factures`.`FKProducteur`           AS `FA_FKProducteur`,
  `Factures`.`PKPolice`               AS `FA_PKPolice`,
  `Factures`.`FKGenre`                AS `FA_FKGenre`,
  `Factures`.`CodeImp`                AS `FA_CodeImp`,
  `Factures`.`Module`                 AS `FA_Module`,
  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`,
  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`,
  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`,
  `Factures`.`TypePol`                AS `FA_TypePol`,
  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`,
  `Factures`.`DateEff`                As `FA_DateEff`,
  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`,
  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`,
  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`,
  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`,
  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`,
  `Factures`.`Code`                   AS `FA_Code`,
  `Factures`.`SousCode`               AS `FA_SousCode`,
  `CO`.`DescFR`                       AS `CO_Desc_FR`,
  `CO`.`DescEN`                       AS `CO_Desc_EN`,
  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`,
  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`,
  `CO`.`NotesFR`                      AS `CO_Notes_FR`,
  `CO`.`NotesEN`                      AS `CO_Notes_EN`,
  CAST(CONCAT(SUM(`Factures`.`Acompte`),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,
  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,
  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,
  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,
  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,
  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,
  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,
  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + `Factures`.`Acompte`),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,
  SUM(`Factures`.`Total`) AS `FA_TotalDec`,
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,
  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,
  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,
  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,
  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,
  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,
  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,
  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,
  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,
  `Factures`.`IntM`                   AS `FA_IntM`,
  `Factures`.`IntA`                   AS `FA_IntA`,
  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`,
  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`,
  `Factures`.`OptionHon`              AS `FA_OptionHon`,
  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`,
  `Factures`.`Commentaire`            AS `FA_Commentaire`,
  `Factures`.`Notes`                  AS `FA_Notes`,
  `Factures`.`Memo`                   AS `FA_Memo`,
  `Factures`.`NomCourtier`            AS `FA_NomCourtier`,
  `Factures`.`RueCourtier`            AS `FA_RueCourtier`,
  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`,
  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`,
  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`,
  `Factures`.`TelCourtier`            AS `FA_TelCourtier`,
  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`,
  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,
  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,
  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,
  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,
  TRIM(`Factures`.`Province`)               AS `FA_Province`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,
  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,
  ''                                  AS `Logo_Facture`,
  ''				      AS `Logo2_Facture`,
  ''                                  AS `InfoVersementBloc`,
  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`,
  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`,
  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`,
  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`,
  `Succursales`.`Adresse1`            AS `SU_Adresse1`,
  `Succursales`.`Adresse2`            AS `SU_Adresse2`,
  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`,
  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`,
  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`,
  `Succursales`.`TelFax`              AS `SU_TelFax`,
  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`,
  `Succursales`.`Courriel`            AS `SU_Courriel`,
  `Succursales`.`Website`             AS `SU_Website`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`,
  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`,
  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`,
  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`,
  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`,
  'Police No:' AS str_PolNo_FR,
  'Policy No:' AS str_PolNo_EN,
  'TPA' AS str_TPA_FR,
  'TPA' AS str_TPA_EN,
  'Taxable' AS str_Taxable_FR,
  'Taxable' AS str_Taxable_EN,
  'Annuel' AS str_Annuel_FR,
  'Annual' AS str_Annuel_EN,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN,
  C.FactNotifFR AS str_Notice_FR,
  C.FactNotifEN AS str_Notice_EN,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,
  'Voir option de versement en annexe' AS OptionVersement_FR,
  'See attached payment option' AS OptionVersement_EN,
  Employe.Nom AS EmployerNom,
  Employe.Prenom AS EmployerPrenom,
  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom,
  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom,
  Producteur.Nom AS ProducteurNom,
  Producteur.Prenom AS ProducteurPrenom,
  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom,
  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom,
  'Acompte' AS str_Acompte_FR,
  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"" ;
  
  SET pRequete = 'FROM `Factures`
        LEFT JOIN `Succursales`
               ON `Factures`.`FKSucc` = `Succursales`.`ID`
        LEFT JOIN `Genres` `G`
               ON `Factures`.`FKGenre` = `G`.`PKGenre`
        LEFT JOIN `DroitProducteurs` `DP`
               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`
        LEFT JOIN `LstMode` `TP`
               ON `Factures`.`TypePol` = `TP`.`CodeFR`
               OR `Factures`.`TypePol` = `TP`.`PKMode`
        LEFT JOIN `Modules` `MD`
               ON `Factures`.`Module` = `MD`.`PkModule`
        LEFT JOIN `LstCodeSousCodes` `CO`
               ON `Factures`.`Code` = `CO`.`Code`
              AND `Factures`.`SousCode` = `CO`.`SousCode`
        LEFT JOIN Polices AS Pol 
               ON Factures.FkFicheClient = Pol.FKFicheClient AND Factures.PKPolice = Pol.PoliceNum
        LEFT JOIN CieDetails AS Cie 
               ON Pol.FKCie = Cie.PKCieDetail
        LEFT JOIN Cabinets AS C
               ON C.ID = Factures.FKCabinet
        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser
        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;
  IF TRIM(pChamps) = """" 
  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  END IF ;
  PREPARE stmt FROM @pRequete ;
  EXECUTE stmt ;
END"
        ' Amounts leave the procedure as text. FORMAT rounds to two decimals and adds thousands
        ' separators, so a summed Montant of 1234.5 shows as '1,234.50 $', while FA_Acompte skips
        ' FORMAT and shows the raw sum. MontantCredit takes negative sums and MontantDebit zero or
        ' more, while the tax, taxable, fee and FD pairs put a zero in neither. FD sums are
        ' rounded before the test, so 0.004 counts as zero. Reference for client 42 and policy 7
        ' reads C42P7. LPAD to 5 turns 42 into 00042 but cuts 123456 to 12345, and the 7-wide
        ' codes keep it whole.
        AddToDictio("SP_V_FactureInfo", p_Routine)
    End Sub

End Module
