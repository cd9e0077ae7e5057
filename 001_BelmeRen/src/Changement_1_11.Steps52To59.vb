' Applies upgrade steps 52, 53 and 59 of the 1_11 series to the database through the shared
' G_DBConnection object. Each numbered Changement_1_11_N sub only dispatches to one or more
' per-area subs, and those subs do the work. The work adds indexes and columns and creates tables
' for documents stored as binary chunks. It also inserts display labels into the
' EvrorenPublic.ColumnDisplayName table, queues a stored-procedure definition through AddToDictio,
' rebuilds a report footer layout and turns on a flag for one code row. Label inserts and the flag
' update first read the current state, so running a step again adds no duplicate rows.
Partial Public Module Changement_1_11

    ''' <summary>
    ''' Zenmelia and Ixmelix touch different tables here, so their order carries no dependency.
    ''' </summary>
    Private Sub Changement_1_11_52()

        ChangementZenmelia_1_11_52()
        ChangementIxmelix_1_11_52()

    End Sub

    ''' <summary>
    ''' Adds a single index on Operation.FkDownload and nothing else, so this sub has no link to the
    ''' other changes of step 52.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_52()

        '###########################
        '### INDEX
        '###########################
        G_DBConnection.AddIndexToTable("Operation", "FkDownload", "FkDownload")

    End Sub

    ''' <summary>
    ''' Within this sub the Proprietaire column is added before the procedure definition that
    ''' selects it is queued. The procedure's default column list refers to AV.Proprietaire by name
    ''' and would fail on any database lacking that column.
    ''' </summary>
    Private Sub ChangementZenmelia_1_11_52()

        ' ++++++++++++++++++++++++++++++++++++++++++++++
        '   INDEX 
        ' ++++++++++++++++++++++++++++++++++++++++++++++
        G_DBConnection.AddIndexToTable("CieDetailsTauxCommissions", "FKCieDetails", "FKCieDetails")

        ' ++++++++++++++++++++++++++++++++++++++++++++++
        ' FICHE AUTO
        ' ++++++++++++++++++++++++++++++++++++++++++++++
        'proprietaire
        G_DBConnection.AddColumnToTable("AutoVehicules", "Proprietaire", "ALTER TABLE `AutoVehicules` ADD COLUMN `Proprietaire` VARCHAR(400) CHARSET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Nom Du Proprietaire' AFTER `VehNo`;", True)
        ' Counts label rows for this table and field pair and inserts only when none exist. The
        ' table is named with the EvrorenPublic schema, while the other statements in this sub run
        ' against the current database.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.ColumnDisplayName WHERE `TableName` = 'FusionAutoVehicule#' AND `ChampName` = '@NomProprio#@';") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("insert into EvrorenPublic.`ColumnDisplayName` (`TableName`, `ChampName`, `Display_FR`, `Display_EN`, `ReadOnly`, `Hidden`, `VisibleField`, `PermetNegatif`, `Precision`, `Format`, `Width`, `DropDownWidth`, `Ordre`, `ShowOnlyInThisLang`, `TextAlign`, `SpecialType`, `Comment`, `UpdateDate`, `DescFR`, `DescEN`, `NomBDMod`) " & vbCrLf &
                                          " values('FusionAutoVehicule#','@NomProprio#@','Proprietaire','Proprietaire','0','0','0','0',NULL,' ','50','0','-1','','0','None',NULL,'2015-12-15 14:22:54','Nom du propriétaire','Car owner\'s name',NULL);")
        End If
        ' A second label for the same owner column under another table key. Its display text
        ' AV_Proprietaire matches the alias the procedure below gives to the column.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.ColumnDisplayName WHERE `TableName` = 'Fusion-Veh#' AND `ChampName` = '@ProprioVeh#@';") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("insert into EvrorenPublic.`ColumnDisplayName` (`TableName`, `ChampName`, `Display_FR`, `Display_EN`, `ReadOnly`, `Hidden`, `VisibleField`, `PermetNegatif`, `Precision`, `Format`, `Width`, `DropDownWidth`, `Ordre`, `ShowOnlyInThisLang`, `TextAlign`, `SpecialType`, `Comment`, `UpdateDate`, `DescFR`, `DescEN`, `NomBDMod`) " & vbCrLf &
                                          " values('Fusion-Veh#','@ProprioVeh#@','AV_Proprietaire','AV_Proprietaire','0','0','0','0',NULL,' ','50','0','-1','','0','None',NULL,'2015-12-15 14:22:54','Nom du propriétaire','Car owner\'s name',NULL);")
        End If

        ' The routine is only described here. Its type, parameter list and body are filled in,
        ' then it is handed over by name at the end of the sub.
        Dim vRoutine As New Routine
        vRoutine.ChangeTab = False
        vRoutine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are raw SQL fragments joined with single spaces, so callers must
        ' pass whole clauses with their keywords, such as "WHERE AV.actif = 1" or "ORDER BY
        ' AV.VehNo". A blank fragment just leaves an extra space in the statement.
        vRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' With pChamps blank the body runs "Select <default list> FROM AutoVehicules AV LEFT JOIN
        ' AutoCreanciers AC ..." followed by pWhere, pGroup and pOrder. Any other pChamps replaces
        ' the whole default list. The LEFT JOIN keeps vehicles that have no creditor row, leaving
        ' their AC_ columns null. Amount columns are rounded to whole units. TypeCre 'C' or 'L'
        ' becomes a French and an English label, and any other value becomes an empty string. The
        ' subquery joins every matching FAQ from AutoAvenants with ' / ', where a match needs the
        ' same client, policy, vehicle and sequence.
        vRoutine.RoutineDefinition =
            "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	
	SET pChampsDefault = ""`AV`.`PKAutoVehicules` AS `AV_PKAutoVehicules`,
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
  `AV`.`GT`              AS `AV_GT`,
  `AV`.`GravCode`        AS `AV_GravCode`,
  `AV`.`GvCodTx`         AS `AV_GvCodTx`,
  `AV`.`GravCie`         AS `AV_GravCie`,
  `AV`.`GvCieTx`         AS `AV_GvCieTx`,
  `AV`.`Libre`           AS `AV_Libre`,
  ROUND(`AV`.`AL`,0)     AS `AV_AL`,
  ROUND(`AV`.`B1L`,0)             AS `AV_B1L`,
  ROUND(`AV`.`B2L`,0)             AS `AV_B2L`,
  ROUND(`AV`.`B3L`,0)             AS `AV_B3L`,
  ROUND(`AV`.`B4L`,0)             AS `AV_B4L`,
  ROUND(`AV`.`CapL`,0)            AS `AV_CapL`,
  ROUND(`AV`.`PerL`,0)            AS `AV_PerL`,
  ROUND(`AV`.`IHL`,0)             AS `AV_IHL`,
  ROUND(`AV`.`AP`,0)              AS `AV_AP`,
  ROUND(`AV`.`B1P`,0)             AS `AV_B1P`,
  ROUND(`AV`.`B2P`,0)             AS `AV_B2P`,
  ROUND(`AV`.`B3P`,0)             AS `AV_B3P`,
  ROUND(`AV`.`B4P`,0)             AS `AV_B4P`,
  ROUND(`AV`.`CapP`,0)            AS `AV_CapP`,
  ROUND(`AV`.`PerP`,0)            AS `AV_PerP`,
  ROUND(`AV`.`IHP`,0)             AS `AV_IHP`,
  ROUND(`AV`.`FAQP`,0)            AS `AV_FAQP`,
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
  `AV`.Proprietaire      AS `AV_Proprietaire`,
  `AC`.`PKAutoCreancier` AS `AC_PKAutoCreancier`,
  `AC`.`FKFicheClient`   AS `AC_FKFicheClient`,
  `AC`.`NoClient`        AS `AC_NoClient`,
  `AC`.`NoPolice`        AS `AC_NoPolice`,
  `AC`.`VehNo`           AS `AC_VehNo`,
  `AC`.`RefCreancier`    AS `AC_RefCreancier`,
  `AC`.`TypeCre`         AS `AC_TypeCre`,
  IF(`AC`.`TypeCre` = 'C', 'Créancier', IF(`AC`.`TypeCre` = 'L','Locateur','')) as AC_TypeCreF,
  IF(`AC`.`TypeCre` = 'C', 'Lienholder', IF(`AC`.`TypeCre` = 'L','Lessor','')) as AC_TypeCreA,
  `AC`.`CrNom`           AS `AC_CrNom`,
  `AC`.`CrRue`           AS `AC_CrRue`,
  `AC`.`CrVille`         AS `AC_CrVille`,
  `AC`.`CrCPostal`       AS `AC_CrCPostal`,
  `AC`.`DlDate`          AS `AC_DlDate`,
  `AC`.`DlSequence`      AS `AC_DlSequence`,
  `AC`.`actif`           AS `AC_actif`,
  `AC`.`DlRmk`           AS `AC_DlRmk`,
  (select group_concat(`AA`.`FAQ` separator ' / ') AS `GROUP_CONCAT(AA.FAQ SEPARATOR ' / ')`
   from `AutoAvenants` `AA`
   where ((`AA`.`FKFicheClient` = `AV`.`FKFicheClient`)
          and (`AA`.`NoPolice` = `AV`.`NoPolice`)
          and (`AA`.`VehNo` = `AV`.`VehNo`)
          and (`AV`.`DlSequence` = `AA`.`DlSequence`))
   group by `AA`.`FKFicheClient`) AS `AV_GROUP_FAQ`"";
	
	SET pRequete = ""
	FROM `AutoVehicules` `AV`
	LEFT JOIN `AutoCreanciers` `AC`
	  ON (`AV`.`FKFicheClient` = `AC`.`FKFicheClient`)
          AND (`AV`.`NoPolice` = `AC`.`NoPolice`)
          AND (`AV`.`VehNo` = `AC`.`VehNo`)
          AND (`AV`.`DlSequence` = `AC`.`DlSequence`)"";
	
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
          END IF;
                    
          PREPARE stmt FROM @pRequete;
	  EXECUTE stmt;
END"
        ' The definition is stored under the key SP_V_DetailsVehicules instead of being executed
        ' in this sub.
        AddToDictio("SP_V_DetailsVehicules", vRoutine)


    End Sub

    ''' <summary>
    ''' Step 53 has changes in one area only.
    ''' </summary>
    Private Sub Changement_1_11_53()
        ChangementZenmelia_1_11_53()
    End Sub

    ''' <summary>
    ''' Creates the tables for stored yearly statements and their file data. Each CREATE statement
    ''' is passed together with the table name to the helper.
    ''' </summary>
    Private Sub ChangementZenmelia_1_11_53()

        'GLReleve
        G_DBConnection.CreateTableWhitSql("GLReleve",
        "CREATE TABLE `GLReleve`(  
  `PKGLReleve` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKFileID` INT(11),
  `NomDoc` varchar(400) COLLATE utf8_unicode_ci DEFAULT NULL,
  `Extention` varchar(20) COLLATE utf8_unicode_ci DEFAULT NULL,
  `TemplateType` enum('T4','T4Sum') COLLATE utf8_unicode_ci DEFAULT NULL,
  `Annee` SMALLINT(4),
  `Actif` TINYINT(1) DEFAULT 1,
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKGLReleve`),
  INDEX (`NomDoc`, `Annee`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        'GLReleveChunk
        G_DBConnection.CreateTableWhitSql("GLReleveChunk",
        "CREATE TABLE `GLReleveChunk`(  
  `PKGLReleveChunk` INT(11) NOT NULL AUTO_INCREMENT,
  `GLReleveChunkID` INT(11) NULL,
  `FileSize` INT(64),
  `FileData` LONGBLOB,
  PRIMARY KEY (`PKGLReleveChunk`),
  INDEX (`GLReleveChunkID`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' CREATE TABLE ... LIKE copies the column and index layout of FactureModel, so that table
        ' must already exist. The ALTER then limits FKModelType to the same two template values
        ' used by GLReleve.TemplateType and renames FKSuccursale to FKFileID.
        G_DBConnection.CreateTableWhitSql("GLReleveModel",
        "CREATE TABLE GLReleveModel LIKE FactureModel; ALTER TABLE `GLReleveModel` CHANGE `FKModelType` `FKModelType` ENUM('T4','T4Sum') CHARSET utf8 COLLATE utf8_unicode_ci NULL,CHANGE `FKSuccursale` `FKFileID` INT(11) NULL,  ADD INDEX (`Model`), ADD INDEX (`FKFileID`);", "0", "DATABASE()")

        ' The CREATE TABLE for GLReleve has no FKPDFFileID column. It is added here as a separate
        ' change and placed right after FKFileID.
        G_DBConnection.AddColumnToTable("GLReleve", "FKPDFFileID", "ALTER TABLE `GLReleve` ADD COLUMN `FKPDFFileID` INT(11) NULL AFTER `FKFileID`;", True)

        ' Rebuilds the footer of the resume_RefFicheClient report. Text columns are blank and
        ' amount columns are summed. Tax counts only on rows where Ci.Tax is 'Assureur'.
        ' TauxComiComp divides total commission by total gross, for example 150 / 1000 * 100 =
        ' 15.00, and gives 0 when the gross total is 0 so it never divides by zero. Payable for
        ' one row with fees 10, insurer tax 9, gross 100 and commission 15 is 10 + 9 + 100 - 15 =
        ' 104. Null fees count as 0.
        UpdateRapportTable.UpdateTable("resume_RefFicheClient",
        "'' AS Reference,
'' AS FKClient,
'' AS FKPolice,
'' AS FKFicheClient,
'' AS `NoPolice`,
'' AS `Cli_NomComplet`,
'' AS `Cli_NomCompletInvert`,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS `G_DescCourtFR`,
'' AS `G_DescCourtEN`,
'' AS `LCSC_GroupeDescFR`,
'' AS `LCSC_GroupeDescEN`,
'' AS O_DateEff,
'' AS FraisDivers,
SUM(IF(Ci.`Tax` = 'Assureur', `MontantTaxe`, 0)) AS TPA,
SUM(O.Honoraire) AS Hon,
SUM(`MontantBrut`) AS MontantBrut,
SUM(IF(Ci.`Tax` = 'Assureur', `MontantTaxe`, 0) + `MontantBrut`) AS MontantTotal,
IF(SUM(IFNULL(MontantBrut, 0)) = 0 ,0, ROUND((SUM(IFNULL(`MontantComiComp`,0)) / SUM(IFNULL(`MontantBrut`,0))) * 100,2)) AS `TauxComiComp`,
SUM(`MontantComiComp`) AS MontantComiComp,
SUM(IFNULL(O.FDMontant, 0) + IF(Ci.`Tax` = 'Assureur', `MontantTaxe`, 0) + `MontantBrut` - `MontantComiComp`) AS Payable,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
COUNT(O.PKOperation) AS NbTrans", UpdateRapportCol.FooterSum)

        'Mettre le champs GroupFacture = vrai pour le code sous code = 19 (GL)
        If Not CBool(G_DBConnection.GetDataScalar("SELECT GroupFacture FROM LstCodeSousCodes WHERE PKCodeSousCode = 19;")) Then
            ' Runs only when the flag read just above is false, so a row that already has
            ' GroupFacture set is not written again.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET GroupFacture = TRUE WHERE PKCodeSousCode = 19;")
        End If

    End Sub

    ''' <summary>
    ''' Step 59 only forwards to one area sub. Its changes are not part of this module's code.
    ''' </summary>
    Private Sub Changement_1_11_59()
        ChangementMaxime_1_11_59()
    End Sub

End Module
