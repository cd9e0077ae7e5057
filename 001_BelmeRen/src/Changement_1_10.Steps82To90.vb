' Applies the version 1.10 database changes through the shared G_DBConnection, one routine per
' step. Each step passes its SQL to AddColumnToTable or CreateTableWhitSql together with the
' column or table name and "DATABASE()". It inserts report definitions into Rapports only after a
' COUNT(*) on their Ident returns zero, so running a step again adds no duplicate report rows.
' Step 82 first realigns analytic sub-code keys and then alters the schema. Step 85 forwards to a
' single routine, and step 90 runs its three routines in a fixed order.
Imports System.Data.SqlServerCe

Partial Public Module Changement_1_10
    ''' <summary>
    ''' Moves two analytic sub-code entries to fixed keys, renames a column, adds two report
    ''' definitions, creates the TAF table and adds columns to Succursales, Licences, Operation and
    ''' DroitUtilisateurs.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_82()
        'Modifie pk des codes analytique de sous-code avec la même valeur que pk du code sous-code LS029
        Dim iCodeSousCodeOld = CodeSousCode.GetCodeSousCodePK("ACP", "CS")
        ' The re-keying runs only when the CS entry is not already at 228. For example, if it is
        ' stored as 150, the LstCodeSousCodes row 150 becomes 228 and every Operation row with
        ' FKCodeSousCode 150 follows, so operations keep pointing at the same entry. The "R" entry
        ' is moved only inside this branch.
        If iCodeSousCodeOld <> 228 Then
            'Pk d'analytique différente sur des bases existantes, donc on change toutes les pk du code sous-code demander et du code sous code dans les opérations
            Dim iOldPKCodeSousCodeAnalytique = CodeSousCode.GetCodeSousCodePK("ACP", "CS")
            ' The key row is updated before the Operation references. Both statements use the old
            ' key captured beforehand, because after this update a lookup would no longer find the
            ' old value.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET PKCodeSousCode = 228 WHERE PKCodeSousCode = " & iOldPKCodeSousCodeAnalytique)
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET FKCodeSousCode = 228 WHERE FKCodeSousCode = " & iOldPKCodeSousCodeAnalytique)
            ' The "R" key must be read before its row is changed on the next line. It is then
            ' moved to 229 in the same two-statement pattern.
            iOldPKCodeSousCodeAnalytique = CodeSousCode.GetCodeSousCodePK("ACP", "R")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeSousCodes SET PKCodeSousCode = 229 WHERE PKCodeSousCode = " & iOldPKCodeSousCodeAnalytique)
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET FKCodeSousCode = 229 WHERE FKCodeSousCode = " & iOldPKCodeSousCodeAnalytique)
        End If

        ' Changes only the letter case of FKFIcheClient to FKFicheClient and restates the type
        ' INT(32) NULL and the comment. Unlike the other changes here, it is not wrapped in an
        ' existence check.
        G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `AutoConducteurs` CHANGE `FKFIcheClient` `FKFicheClient` INT(32) NULL  COMMENT 'No fiche client';")

        ' The report row is inserted only when no Rapports row has the Ident SomProdModule, so a
        ' second run leaves the existing definition untouched.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'SomProdModule'") = 0 Then
            ' The stored SelectColumns split every sum on P.FKMode: 1 goes into the _Agence
            ' columns, any other value into _Direct. Payable is the miscellaneous fees plus tax
            ' (only when Ci.Tax is 'Assureur') plus MontantBrut minus MontantComiComp. ComiMoyenne
            ' is commission divided by gross, times 100, rounded to 2 places. For example, gross
            ' 1000 and commission 150 give 15.00. It is 0 when the commission sum is NULL or zero.
            ' The footer repeats the sums with empty CodeModule and FkSuccursale as a totals row.
            ' LIMIT 18446744073709551615 is the MySQL idiom for "no row limit".
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)" & vbCrLf &
" VALUES('0','SomProdModule','Sommaire de production - Assureur par module','Production summary - Insurer by module','Sommaire de production - Module','Production summary - Module'," & vbCrLf &
"'CodeModule,FkSuccursale,FraisDivers_Agence,TPA_Agence,MontantBrut_Agence,MontantTotal_Agence,MontantComiComp_Agence,Payable_Agence,FraisDivers_Direct,TPA_Direct,MontantBrut_Direct,MontantTotal_Direct,MontantComiComp_Direct,Payable_Direct,MontantComiComp_Direct,MontantFraisBrut_Agence,MontantComiComp_Direct,MontantFraisBrut_Direct',NULL," & vbCrLf &
"'M.CodeModule,\r\nM.FkSuccursale,\r\nSUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantBrut_Agence,\r\nSUM(IF(P.FKMode = 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,\r\nSUM(IF(P.FKMode = 1,IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Agence,\r\nSUM(IF(P.FKMode = 1,IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantTotal_Agence,\r\nSUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,\r\nSUM(IF(P.FKMode = 1,`MontantComiComp`,0)) AS MontantComiComp_Agence,\r\nSUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,\r\nSUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantBrut_Direct,\r\nSUM(IF(P.FKMode <> 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,\r\nSUM(IF(P.FKMode <> 1,IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Direct,\r\nSUM(IF(P.FKMode <> 1,IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantTotal_Direct,\r\nSUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,\r\nSUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) AS MontantComiComp_Direct,\r\nSUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,\r\nIF(ISNULL(SUM(IF(P.FKMode = 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode = 1,`MontantComiComp`,0))=0,0, ROUND(SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode = 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,\r\nIF(ISNULL(SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))=0,0,ROUND( SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct'," & vbCrLf &
"'SP_V_SommaireProductionAssureur','LCSC.`GroupFacture` = 1'," & vbCrLf &
"'GROUP BY O.FKModule'," & vbCrLf &
"'','ORDER BY M.CustomOrder,M.FkSuccursale\r\nLIMIT 18446744073709551615','\'\' AS CodeModule,\r\n\'\' AS FkSuccursale,\r\nSUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantBrut_Agence,\r\nSUM(IF(P.FKMode = 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,\r\nSUM(IF(P.FKMode = 1,IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Agence,\r\nSUM(IF(P.FKMode = 1,IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode = 1,`MontantBrut`,0)) AS MontantTotal_Agence,\r\nSUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,\r\nSUM(IF(P.FKMode = 1,`MontantComiComp`,0)) AS MontantComiComp_Agence,\r\nSUM(IF(P.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence,\r\nSUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantBrut_Direct,\r\nSUM(IF(P.FKMode <> 1,`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,\r\nSUM(IF(P.FKMode <> 1,IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Direct,\r\nSUM(IF(P.FKMode <> 1,IF(Ci.`Tax`=\'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) AS MontantTotal_Direct,\r\nSUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,\r\nSUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) AS MontantComiComp_Direct,\r\nSUM(IF(P.FKMode <> 1,IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,\r\nIF(ISNULL(SUM(IF(P.FKMode = 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode = 1,`MontantComiComp`,0))=0,0, ROUND(SUM(IF(P.FKMode = 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode = 1,`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,\r\nIF(ISNULL(SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))) OR SUM(IF(P.FKMode <> 1,`MontantComiComp`,0))=0,0,ROUND( SUM(IF(P.FKMode <> 1,`MontantComiComp`,0)) / SUM(IF(P.FKMode <> 1,`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct','','','Date,DatePer,Producteur,Sous-Agent,User,TypePol,TypeAction,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff','','O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser','','O.FKCie','O.FKGenre','O.FKCodeSousCode',NULL,NULL,'1','Normal','1','Producteur',NULL,'0','Payable_Agence,Payable_Direct','Payable agence, Payable direct','NomLongFR','Agency payment,Direct payment','NomLongEN','1','2015-06-30 10:33:18');")
        End If

        ' Adds an index named FKRapport on the FKRapport column of DroitRapport_Rapports.
        G_DBConnection.AddIndexToTable("DroitRapport_Rapports", "FKRapport", "FKRapport")

        'NOUVEAU
        G_DBConnection.AddColumnToTable("Succursales", "CodeIdentifiant", "ALTER TABLE `Succursales` ADD COLUMN `CodeIdentifiant` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `AfficherBoutonTelephoneFicheClient`;", True, "DATABASE()")

        'Update automatique de la table licence pour mettre les bon droit (ii)
        Dim Bases As List(Of String) = New List(Of String) From {"VelsariaBU", "Octave", "Milafen"}
        ' The UPDATE is part of the same SQL as the ALTER, so it runs together with the column
        ' creation. Bases.Contains yields a VB Boolean that concatenates as True or False, which
        ' MySQL reads as 1 or 0. Only databases whose CurrentDBName setting is in the list get
        ' AccessCommercial set to 1.
        G_DBConnection.AddColumnToTable("Licences", "AccessCommercial", "ALTER TABLE `Licences` ADD COLUMN `AccessCommercial` TINYINT(1) DEFAULT 0 NULL AFTER `AccessVELVOVOLite`; UPDATE Licences SET AccessCommercial = " & Bases.Contains(g_Settings.Item("CurrentDBName")), True, "DATABASE()")
        ' Adds the nullable FKTAF column to Operation, placed after DateComHistCreer.
        G_DBConnection.AddColumnToTable("Operation", "FKTAF", "ALTER TABLE `Operation` ADD COLUMN `FKTAF` INT(11) NULL AFTER `DateComHistCreer`;", True, "DATABASE()")

        ' TAF holds paired amount and transaction-count columns with C and D suffixes, plus the
        ' range of effective dates covered. DateOperation defaults to the insertion time.
        Dim ssql As String = "CREATE TABLE `TAF`(  " & vbCrLf &
"  `PKTAF` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
"  `TAFNoTrans` SMALLINT(4)," & vbCrLf &
"  `MontantC` DECIMAL(14,2)," & vbCrLf &
"  `NbTransC` SMALLINT(8)," & vbCrLf &
"  `MontantD` DECIMAL(14,2)," & vbCrLf &
"  `NbTransD` SMALLINT(8)," & vbCrLf &
"  `DateOperation` TIMESTAMP DEFAULT CURRENT_TIMESTAMP," & vbCrLf &
"  `MaxDateEff` DATE," & vbCrLf &
"  `MinDateEff` DATE," & vbCrLf &
"  `Commentaire` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
"  PRIMARY KEY (`PKTAF`)" & vbCrLf &
");"
        ' The table name is passed separately from the CREATE statement, together with "0" and
        ' "DATABASE()".
        G_DBConnection.CreateTableWhitSql("TAF", ssql, "0", "DATABASE()")

        ' The \' inside the SQL string escapes the apostrophe in the MySQL column comment. The
        ' permission defaults to 0 for every existing user row.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Envoyer_TAF", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_Envoyer_TAF` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Si les gens on le droit d\'envoyer les documents TAF';", True, "DATABASE()")

        'NOUVEAU 2
        G_DBConnection.AddColumnToTable("Succursales",
                                        "CodeDestinataire",
                                        "ALTER TABLE `Succursales` ADD COLUMN `CodeDestinataire` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `CodeIdentifiant`, " &
                                        "ADD COLUMN `TAFNoTrans` SMALLINT(4) DEFAULT 1 NULL AFTER `AfficherBoutonTelephoneFicheClient`;",
                                        True,
                                        "DATABASE()")

        ' Same guard as the production summary: the Activite report is inserted only when its
        ' Ident is absent.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Activite'") = 0 Then
            ' The Tables field is a derived table named Data. It is the UNION of eight activity
            ' sources: tasks, client-file openings, notes, scanned files, AutoProp, receipts,
            ' HabiProp and user log entries. Each branch is reduced to the same ten columns, from
            ' Source to EmployerID. UNION takes column names from the first SELECT, so later
            ' aliases such as Contenu or NoPolice do not rename anything. Plain UNION also drops
            ' identical rows. Every branch carries a {0} composite-format placeholder after its
            ' employer column, so one filter fragment applies to all sources. Doubled backslashes
            ' keep \r, \n and \t escapes in the stored query, whose REPLACE calls turn line breaks
            ' and tabs into spaces.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`) values('0','Activite','Activite','activite',NULL,NULL,NULL,NULL,'Data.*, CONCAT(E.Prenom, \' \',E.Nom) AS EmployerName ','(/* Tache */\r\n" & vbTab &
"SELECT \'Taches\' AS Source, m.FKFicheClient, CAST(m.FKPolice AS SIGNED INTEGER) AS \'FKPolice\', m.DatePour AS DateEff, m.DateHeureCreation AS DateOp, DATE_FORMAT(m.DateHeureCreation,\'%T\') AS TimeOp, CONCAT(ms.NomTypeFR, \' - \', st.NomSousTypeFR , IFNULL(CONCAT(\' - \', m.FkConcernat),\'\')) AS Sujet, REPLACE(REPLACE(REPLACE(m.Contenu, \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte, ArchiveTache <= 0 AS Actif, e.PkEmployer AS EmployerID\r\n" & vbTab &
"FROM Taches AS m LEFT JOIN FicheClient AS f ON f.PKFicheClient = m.FKFicheClient \r\n" & vbTab &
"LEFT JOIN Clients AS c \r\n" & vbTab &
"  ON c.PKClient = f.FKClient \r\n" & vbTab &
"LEFT JOIN TachesType AS ms \r\n" & vbTab &
"  ON ms.PkType = m.FkType \r\n" & vbTab &
"LEFT JOIN TachesSousType AS st \r\n" & vbTab &
"  ON st.PkSousType = m.FkSousType \r\n" & vbTab &
"LEFT JOIN Employers AS e \r\n" & vbTab &
"  ON e.PkEmployer = m.FkEmployerDeQui \r\n" & vbTab &
"LEFT JOIN TachesAQui AS ma \r\n" & vbTab &
"  ON ma.FkTache = m.PkTache \r\n" & vbTab &
"LEFT JOIN TachesPriorite AS tp \r\n" & vbTab &
"  ON tp.PKPriorite = m.FKPriorite \r\n" & vbTab &
"LEFT JOIN Polices P \r\n" & vbTab &
"  ON P.FKFicheClient = m.FKFicheClient \r\n" & vbTab &
"  AND P.PoliceNum = m.FKPolice \r\n" & vbTab &
"LEFT JOIN Classes C \r\n" & vbTab &
"  ON C.PKClasse = P.FKClasse\r\n" & vbTab &
"WHERE ((ArchiveTache >= 0 AND CodeType <> \'log\') \r\n" & vbTab &
"  OR (CodeType = \'log\' AND ArchiveTache >= 0)) \r\n" & vbTab &
"  AND e.PkEmployer {0}\r\n" & vbTab &
"UNION  \r\n" & vbTab &
"/* Ouverture fiche client */  \r\n" & vbTab &
"SELECT \'OuvertureFC\' AS Source, FkFicheClientID AS FKFicheClient, 0 AS FKPolice, `FicheClientOpenLog`.`Date` AS DateEff,`FicheClientOpenLog`.`Date` AS DateOp, DATE_FORMAT(`FicheClientOpenLog`.`Date`,\'%T\') AS TimeOp, \'Ouverture fiche client\' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(Prenom, \' \', Nom, \' a ouvert la fiche client\')), \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte, -1 AS Actif, FKEmployerID AS EmployerID \r\n" & vbTab &
"FROM `FicheClientOpenLog` \r\n" & vbTab &
"LEFT JOIN Employers \r\n" & vbTab &
"  ON FKEmployerID = PKEmployer \r\n" & vbTab &
"WHERE FKEmployerID {0}\r\n" & vbTab &
"UNION  \r\n" & vbTab &
"/* Note Attention */\r\n" & vbTab &
"SELECT \'NoteAttentions\' AS Source, FKFicheClient, FKPolice AS FKPolice, DateCreation AS DateEff,DateCreation AS DateOp, DATE_FORMAT(DateCreation,\'%T\') AS TimeOp, IF(FKTypeNoteAttention = 0, \'Note\', \'Attention\') AS Sujet, REPLACE(REPLACE(REPLACE(Texte, \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte, Actif, FKEmployer AS EmployerID \r\n" & vbTab &
"FROM NoteAttentions \r\n" & vbTab &
"WHERE FKEmployer {0}\r\n" & vbTab &
"UNION  \r\n" & vbTab &
"/* Scan */  \r\n" & vbTab &
"SELECT  \'FilesSansPapier\' AS Source, FKFicheClient, CAST(FKPolice AS SIGNED INTEGER), Created AS DateEff, Created AS DateOp, DATE_FORMAT(Created,\'%T\') AS TimeOp,FileName AS Sujet, REPLACE(REPLACE(REPLACE(`Desc`, \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte, Deleted = 0 AS Actif, Uploader AS EmployerID \r\n" & vbTab &
"FROM FilesSansPapier \r\n" & vbTab &
"WHERE Uploader {0}\r\n" & vbTab &
"  AND Deleted = 0\r\n" & vbTab &
"UNION  \r\n" & vbTab &
"/* AutoProp */  \r\n" & vbTab &
"SELECT \'Auto Prop\' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,\'%T\') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, \'\\r\',\' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Contenu,actif <> \'N\' AS Actif, CreatedBy AS EmployerID \r\n" & vbTab &
"FROM AutoProp \r\n" & vbTab &
"WHERE CreatedBy {0}\r\n" & vbTab &
"UNION  \r\n" & vbTab &
"/* Impression de Recu */\r\n" & vbTab &
"SELECT \'Reçu\' AS Source, FKFicheClient AS FKFicheClient, 0 AS FKPolice, R.DateEffective AS DateEff, R.DateDemande AS DateOp, DATE_FORMAT(R.DateDemande,\'%T\') AS TimeOp, \'Demande de reçu\' AS Sujet, REPLACE(REPLACE(REPLACE(TRIM(CONCAT(E.Prenom, \' \', E.Nom, \' à demandé le reçu \',R.FKNumOperation,\' de \', FORMAT(R.Montant,2),\'$\' )), \'\\r\',\' \'),\'\\n\',\' \'),\'\\t\', \' \') AS Texte, -1 AS Actif, R.FKEmployer AS EmployerID\r\n" & vbTab &
"FROM Recu AS R\r\n" & vbTab &
"LEFT JOIN Employers AS E\r\n" & vbTab &
"  ON R.FKEmployer = E.PKEmployer\r\n" & vbTab &
"WHERE R.FKEmployer {0}\r\n" & vbTab &
"UNION\r\n" & vbTab &
"/* HabiProp */\r\n" & vbTab &
"SELECT \'Habi Prop\' AS Source, FKFicheClient, NoPolice AS FKPolice, DateEff, DateMAJ AS DateOp, DATE_FORMAT(DateMAJ,\'%T\') AS TimeOp, DlRmk AS Sujet, REPLACE(REPLACE(REPLACE(DlRmkFR, \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte,actif <> \'N\' AS Actif, CreatedBy AS EmployerID\r\n" & vbTab &
"FROM HabiProp\r\n" & vbTab &
"WHERE CreatedBy {0}\r\n" & vbTab &
"UNION\r\n" & vbTab &
"/*LogEmployer*/\r\n" & vbTab &
"SELECT \'Action de l\'\'usagé\' AS Source, FKFiche AS FKFicheClient, FKPolice AS NoPolice, TimeLog AS DateEff, TimeLog AS DateOp, DATE_FORMAT(TimeLog,\'%T\') AS TimeOp, DescFR AS Sujet, REPLACE(REPLACE(REPLACE(Description, \'\\r\', \' \'), \'\\n\', \' \'), \'\\t\', \' \') AS Texte, 1 AS Actif, FKUser AS EmployerID\r\n" & vbTab &
"FROM LogUsers\r\n" & vbTab &
"JOIN LogType\r\n" & vbTab &
"  ON LogUsers.FKType = LogType.PKLogType\r\n" & vbTab &
"WHERE FKUser {0}) AS `Data`\r\nLEFT JOIN Employers E \r\n  ON E.PKEmployer = Data.EmployerID',NULL,NULL,NULL,'Limit 18446744073709551615',NULL,NULL,NULL,'Date,DateOp,User','ChampDateOpName','Evroren',NULL,NULL,NULL,NULL,NULL,'Data.DateOp',NULL,NULL,'',NULL,NULL,NULL,NULL,NULL,NULL,'1','Activite','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1');")
        End If
    End Sub

    ''' <summary>
    ''' The version 1.10.85 step only forwards to ChangementIxmelix_1_10_85.
    ''' </summary>
    Private Sub Changement_1_10_85()
        ChangementIxmelix_1_10_85()
    End Sub
    ''' <summary>
    ''' Adds the Flotte field to CarteRose and its layout row, adds a user permission flag, and
    ''' creates the CommCouvertures table.
    ''' </summary>
    Private Sub ChangementIxmelix_1_10_85()
        ' The CarteRoseModel insert is part of the same SQL as the ALTER, so the layout entry for
        ' Flotte is added together with the column. It is placed at Left 320, Top 54, with Height
        ' 53 and Width 236, and uses an 8-point Microsoft Sans Serif font.
        G_DBConnection.AddColumnToTable("CarteRose",
                                        "Flotte",
                                        "alter table `CarteRose` " &
                                        "add column `Flotte` varchar(500) NULL after `AutoVhCode4`;" &
                                        "insert into `CarteRoseModel` (`Model`, `FKModelType`, `FKSuccursale`, `NomChamp`, `Left`, `Top`, `Height`, `Width`, `FontBold`, `FontItalic`, `FontSize`, `FontName`, `FontColor`, `TextAlign`) values('1',NULL,NULL,'Flotte','320','54','53','236','0','0','8.00','Microsoft Sans Serif','255,0,0,0,0','1');",
                                        True,
                                        "DATABASE()")

        ' The UPDATE explicitly sets every existing row to 0, the same value as the column
        ' default, as part of the same statement that creates the column.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs",
                                        "D_ForcerLogFermetureClient",
                                        "alter table `DroitUtilisateurs` " &
                                        "add column `D_ForcerLogFermetureClient` tinyint(1) DEFAULT '0' NULL COMMENT 'Forcer les log a la fermeture des fiche client' after `D_Taches_Voir-Tous`;" &
                                        "UPDATE DroitUtilisateurs set D_ForcerLogFermetureClient=0;",
                                        True,
                                        "DATABASE()")

        'NOUVEAU3
        Dim ssql As String = "CREATE TABLE `CommCouvertures` (" & vbCrLf &
"  `PKCommCouverture` int(32) NOT NULL AUTO_INCREMENT," & vbCrLf &
"  `FKFicheClient` int(32) DEFAULT NULL," & vbCrLf &
"  `NoPolice` int(32) DEFAULT '0'," & vbCrLf &
"  `Groupe` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `Code` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `DescFR` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `DescEN` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `Pourcent` decimal(12,3) DEFAULT NULL," & vbCrLf &
"  `Franchise` decimal(12,3) DEFAULT NULL," & vbCrLf &
"  `LimitGarantie` decimal(12,3) DEFAULT NULL," & vbCrLf &
"  `Prime` decimal(12,3) DEFAULT NULL," & vbCrLf &
"  `Description` varchar(500) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `DlSequence` int(32) DEFAULT NULL," & vbCrLf &
"  `DlDate` date DEFAULT NULL COMMENT 'date de creation'," & vbCrLf &
"  `actif` varchar(1) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf &
"  `UpdateDate` timestamp," & vbCrLf &
"  PRIMARY KEY (`PKCommCouverture`)" & vbCrLf &
") ENGINE=InnoDB AUTO_INCREMENT=1 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;"
        ' CommCouvertures stores coverage lines per client file and policy number, with
        ' percentage, deductible, limit and premium kept as decimal(12,3).
        G_DBConnection.CreateTableWhitSql("CommCouvertures", ssql, "0", "DATABASE()")

    End Sub

    ''' <summary>
    ''' Changements pour la version "1.10.90.0"
    ''' </summary>
    Private Sub Changement_1_10_90()
        ' The three routines run in this order, so the stored-procedure step comes after the
        ' schema changes made by the first two.
        ChangementZenmelia_1_10_90()
        ChangementIxmelix_1_10_90()
        ChangementStoredProc_1_10_90()

    End Sub

End Module
