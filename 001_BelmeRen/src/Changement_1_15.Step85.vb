' Applies one schema-and-data upgrade step to the application's MySQL database through the shared
' G_DBConnection object and the UpdateRapportTable helper. Changement_1_15_85 is the entry point
' and runs two sub-steps in a fixed order: first ChangementZenmelia_1_15_85, then
' ChangementIxmelix_1_15_85. Together they add columns, indexes and tables, rewrite stored report
' metadata, and insert lookup rows into EvrorenPublic tables. Each insert is guarded by a COUNT
' query. The step also builds the definition of a dynamic-SQL stored procedure for claim reports
' and hands it to AddToDictio.
Partial Public Module Changement_1_15
  ''' <summary>
  ''' Calls the two sub-steps in sequence. The column Sinistres.FermerComment and the
  ''' SinFermerComment lookup rows are both created inside ChangementIxmelix_1_15_85, before the
  ''' procedure that joins them is built, so that method keeps its internal order regardless of
  ''' which sub-step runs first.
  ''' </summary>
  Private Sub Changement_1_15_85()
    Call ChangementZenmelia_1_15_85()
    Call ChangementIxmelix_1_15_85()
  End Sub

  Private Sub ChangementIxmelix_1_15_85()
    ' The script adds the Concilier flag and, in the same call, back-fills it. Rows whose Status
    ' is Uploaded or Closed and whose TraiteLe is before midnight seven days ago get 1; all other
    ' rows keep the default 0. For example, if the script runs on a Friday, a document processed
    ' on the previous Friday at 09:00 is not before that Friday's midnight, so it stays 0. One
    ' processed the Thursday before is flagged.
    G_DBConnection.AddColumnToTable("eDocs", "Concilier", "ALTER TABLE `eDocs` ADD COLUMN `Concilier` INT(1) NULL DEFAULT 0;UPDATE eDocs SET Concilier=1 WHERE TraiteLe<DATE(DATE_ADD(NOW(),INTERVAL -7 DAY)) AND `Status` IN ('Uploaded','Closed');", False, "DATABASE()")


    ' Each of these four calls uses a single ALTER to add both FontUnderline and FontStrikeout,
    ' placed right after FontBold. Both default to 0, and FontStrikeout is positioned after
    ' FontUnderline, so the clause order inside the ALTER matters. Only FontUnderline is passed as
    ' the column name argument, even though the script adds two columns.
    G_DBConnection.AddColumnToTable("FactureModel", "FontUnderline", "ALTER TABLE `FactureModel` ADD COLUMN `FontUnderline` INT(11) DEFAULT 0 NULL AFTER `FontBold`, ADD COLUMN `FontStrikeout` INT(11) DEFAULT 0 NULL AFTER `FontUnderline`;", True, "DATABASE()")
    G_DBConnection.AddColumnToTable("ReleveDeCompteModel", "FontUnderline", "ALTER TABLE `ReleveDeCompteModel` ADD COLUMN `FontUnderline` INT(11) DEFAULT 0 NULL AFTER `FontBold`, ADD COLUMN `FontStrikeout` INT(11) DEFAULT 0 NULL AFTER `FontUnderline`;", True, "DATABASE()")
    G_DBConnection.AddColumnToTable("EtiquetteModel", "FontUnderline", "ALTER TABLE `EtiquetteModel` ADD COLUMN `FontUnderline` INT(11) DEFAULT 0 NULL AFTER `FontBold`, ADD COLUMN `FontStrikeout` INT(11) DEFAULT 0 NULL AFTER `FontUnderline`;", True, "DATABASE()")
    G_DBConnection.AddColumnToTable("CarteRoseModel", "FontUnderline", "ALTER TABLE `CarteRoseModel` ADD COLUMN `FontUnderline` INT(11) DEFAULT 0 NULL AFTER `FontBold`, ADD COLUMN `FontStrikeout` INT(11) DEFAULT 0 NULL AFTER `FontUnderline`;", True, "DATABASE()")

    ' UpdateTable is given the report key, a text and the UpdateRapportCol member naming which
    ' stored column receives it. These four calls write the same French text into DescFR and
    ' DescTxtFR, and the same English text into DescEN and DescTxtEN, for the SomPommoCommPol
    ' report.
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "Sommaire commissions promoteur par police", UpdateRapportCol.DescFR)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "Summary commissions promoter by policy", UpdateRapportCol.DescEN)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "Sommaire commissions promoteur par police", UpdateRapportCol.DescTxtFR)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "Summary commissions promoter by policy", UpdateRapportCol.DescTxtEN)

    ' FermerComment holds a short code looked up in EvrorenPublic.CodeNonCSIO under group
    ' SinFermerComment. VARCHAR(10) fits the seeded codes NCouv and Spaie (five characters each).
    ' The default is an empty string rather than NULL, so existing and new claims match the seeded
    ' row whose Code is empty.
    G_DBConnection.AddColumnToTable("Sinistres", "FermerComment", "ALTER TABLE `Sinistres` ADD COLUMN `FermerComment` VARCHAR(10) DEFAULT '' NULL AFTER `Ferme`;", False, "DATABASE()")

    ' The three lookup rows are inserted only when the count for group SinFermerComment compares
    ' equal to 0. If even one row of that group already exists, the whole insert is skipped, so
    ' the rows are never duplicated and a partial set is never completed here.
    If G_DBConnection.GetDataScalar("select count(*) from EvrorenPublic.`CodeNonCSIO` where Groupe='SinFermerComment';", 1) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("insert into EvrorenPublic.`CodeNonCSIO` " _
                                            & "(Groupe,`Code`,DescFR,DescEN,Remarques,UpdateDate) values " _
                                            & "('SinFermerComment','','','','Etat de la fermeture du sinstres',Now())," _
                                            & "('SinFermerComment','NCouv','Non-Couvert','Not covered','Etat de la fermeture du sinstres',Now())," _
                                            & "('SinFermerComment','Spaie','Sans paiement','Without payment','Etat de la fermeture du sinstres',Now());")
    End If
    ' Builds an in-memory description of the stored procedure SP_V_SinistresRapport. Nothing is
    ' executed against the database in this method; the object is only filled and passed to
    ' AddToDictio.
    Dim tmpRoutine As New Routine

    tmpRoutine.ChangeTab = False
    tmpRoutine.RoutineType = e_RoutineType.StoredProc
    ' The four TEXT parameters are pasted verbatim into the final query, so callers supply the
    ' keywords themselves. For example, pWhere is "WHERE Sinistres.Ferme<>0" and pOrder is "ORDER
    ' BY PKSinistre". An unused clause should be an empty string rather than NULL: in MySQL,
    ' CONCAT returns NULL if any argument is NULL, which would leave nothing to prepare.
    tmpRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' SinistresGrouper is a session temporary table mapping each FKSinistreOriginal to the highest
    ' PKSinistre sharing it. It is truncated and rebuilt on every call because a temporary table
    ' created earlier in the same session survives. For example, claims 10, 14 and 22 with
    ' original 10 give one row (10, 22), joined below as alias SO. If pChamps trims to empty, the
    ' default field list is used. The query goes into the user variable @pRequete because PREPARE
    ' accepts a literal or user variable, not a local one. TotalDebourse subtracts Recouvre
    ' treated as 0 when NULL: Montant 1000 with Recouvre 250 gives 750.
    tmpRoutine.RoutineDefinition = "BEGIN " & vbNewLine &
                                    "DECLARE pRequete TEXT;  " & vbNewLine &
                                    "DECLARE pChampsDefault TEXT;  " & vbNewLine &
                                    " " & vbNewLine &
                                    "CREATE TEMPORARY TABLE IF NOT EXISTS `SinistresGrouper`(   " & vbNewLine &
                                        "  `FKSinistreOriginal` INT(11) NOT NULL, " & vbNewLine &
                                        "  `FKSinistreMax` INT(11), " & vbNewLine &
                                        "  PRIMARY KEY (`FKSinistreOriginal`), " & vbNewLine &
                                        "  INDEX (`FKSinistreMax`) " & vbNewLine &
                                        ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci; " & vbNewLine &
                                    " " & vbNewLine &
                                    "TRUNCATE SinistresGrouper; " & vbNewLine &
                                    " " & vbNewLine &
                                    "INSERT INTO SinistresGrouper (SELECT FKSinistreOriginal,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & vbTab & "MAX(PKSinistre) AS FKSinistreMax " & vbNewLine &
                                    vbTab & vbTab & vbTab & vbTab & "FROM Sinistres  " & vbNewLine &
                                    vbTab & vbTab & vbTab & vbTab & "WHERE FKSinistreOriginal IS NOT NULL  " & vbNewLine &
                                    vbTab & vbTab & vbTab & vbTab & "GROUP BY FKSinistreOriginal); " & vbNewLine &
                                    " " & vbNewLine &
                                    "SET pChampsDefault =""PKSinistre, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.FKFicheClient AS NoClient,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "IF(Sinistres.ParAgence <> 0, 'Oui', 'Non') AS ParAgenceFR,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "IF(Sinistres.ParAgence <> 0, 'Yes', 'No') AS ParAgenceEN,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "IF(Sinistres.Ferme <> 0, 'Oui', 'Non') AS FermeFR,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "IF(Sinistres.Ferme <> 0, 'Yes', 'No') AS FermeEN,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "CNC.DescFR AS FermerCommentFR, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "CNC.DescEN AS FermerCommentEN, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Assure, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.NoPolice, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Classes.Classe, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.CieName, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "SDateEff, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Details, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "`Circonstances`,  " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Reserve, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Recouvre, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.Montant, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Polices.NoPolice AS P_NoPolice, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.CieRef, " & vbNewLine &
                                    vbTab & vbTab & vbTab & "Sinistres.Montant - IFNULL(Sinistres.Recouvre,0.00) AS TotalDebourse""; " & vbNewLine &
                                    vbTab & vbTab & vbTab & " " & vbNewLine &
                                    "SET pRequete = ""FROM Sinistres  " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN Succursales  " & vbNewLine &
                                    vbTab & vbTab & "  ON Sinistres.FKSuccursales = Succursales.ID  " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN Polices  " & vbNewLine &
                                    vbTab & vbTab & "  ON Polices.PoliceNum = Sinistres.NoPolice AND Polices.FKFicheClient = Sinistres.FKFicheClient  " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN Classes  " & vbNewLine &
                                    vbTab & vbTab & "  ON Polices.FKClasse = Classes.PKClasse  " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN CieDetails AS CD  " & vbNewLine &
                                    vbTab & vbTab & "  ON CD.Code = Sinistres.Cie  " & vbNewLine &
                                    vbTab & vbTab & "  AND CD.FKSuccursale = Sinistres.FKSuccursales  " & vbNewLine &
                                    vbTab & vbTab & "  AND CD.FKMode = Polices.FKMode " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN SinistresGrouper AS SO " & vbNewLine &
                                    vbTab & vbTab & "  ON SO.FKSinistreOriginal = Sinistres.FKSinistreOriginal " & vbNewLine &
                                    vbTab & vbTab & "LEFT JOIN (SELECT `Code`,DescFR,DescEN FROM EvrorenPublic.`CodeNonCSIO` WHERE Groupe='SinFermerComment') AS CNC " & vbNewLine &
                                    vbTab & vbTab & "  ON Sinistres.FermerComment = CNC.Code""; " & vbNewLine &
                                    " " & vbNewLine &
                                     vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbNewLine &
                                     vbTab & "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbNewLine &
                                     vbTab & "END IF; " & vbTab & " " & vbNewLine &
                                    " " & vbNewLine &
                                     vbTab & "PREPARE stmt FROM @pRequete;  " & vbNewLine &
                                     vbTab & "EXECUTE stmt;  " & vbNewLine &
                                    "END"

    ' Registers the routine object under the procedure name SP_V_SinistresRapport. The name passed
    ' here is the one callers of the report procedure use.
    AddToDictio("SP_V_SinistresRapport", tmpRoutine)


    ' Adds separate single-column indexes on both foreign keys of EmployerFicheClientFavoris. This
    ' lets a lookup filtered by either the employee or the client file use its own index.
    G_DBConnection.AddIndexToTable("EmployerFicheClientFavoris", "FKEmployerID", "FKEmployerID")
    G_DBConnection.AddIndexToTable("EmployerFicheClientFavoris", "FKFicheClientID", "FKFicheClientID")
    ' Same four-column description pattern as above, this time for the DetailPolPerso report:
    ' identical French text in DescFR and DescTxtFR, identical English text in DescEN and
    ' DescTxtEN.
    UpdateRapportTable.UpdateTable("DetailPolPerso", "Détail des polices en vigueur des lignes personnelles", UpdateRapportCol.DescFR)
    UpdateRapportTable.UpdateTable("DetailPolPerso", "Details of the policies in force of personal lines", UpdateRapportCol.DescEN)
    UpdateRapportTable.UpdateTable("DetailPolPerso", "Détail des polices en vigueur des lignes personnelles", UpdateRapportCol.DescTxtFR)
    UpdateRapportTable.UpdateTable("DetailPolPerso", "Details of the policies in force of personal lines", UpdateRapportCol.DescTxtEN)

    ' The guard counts the ten fixed primary keys 4294 through 4303. The whole batch is inserted
    ' only if none of them exist, so rerunning the step never collides on PkCodeCSIO. If any
    ' single key is already present, none of the ten are added. Inside the values, \' is read by
    ' MySQL's default string parsing as a literal apostrophe, and \n as a newline in Remarques.
    If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.`CodeCSIO` WHERE PkCodeCSIO IN (4294,4295,4296,4297,4298,4299,4300,4301,4302,4303);", 0) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeCSIO` (`PkCodeCSIO`, `Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) VALUES " & vbCrLf &
                                            "('4294','CCLCD','AUTO','038','Collision mineure responsable','Minor At-Fault Collision',NULL,'0','CSIO-2015-028','2018-05',NULL,NULL,'2018-05-23 13:21:55'), " & vbCrLf &
                                            "('4295','CCLCD','HABIT','643','Eau de surface - Eau de surface entre dans la structure à un point en haut du sol provenant de l\'accumulation de pluies fortes, etc.','Surface Water - Surface water enters structure at a point at surface of ground from accumulation of heavy rain, etc.',NULL,'0','CSIO-2015-022,\nCSIO-2016-002','2018-05',NULL,NULL,'2018-05-23 13:26:07'), " & vbCrLf &
                                            "('4296','CCLCD','HABIT','644','Ligne d\'eau extérieure - Bris de la ligne extérieure d\'eau fraîche/potable.','Exterior Water Line - Breakage of the exterior fresh/potable water line.',NULL,'0','CSIO-2015-022','2018-05',NULL,NULL,'2018-05-23 13:26:08'), " & vbCrLf &
                                            "('4297','CCLCD','HABIT','645','Ligne d\'égoût extérieure - Bris de la ligne extérieure d\'égoût.','Exterior Sewer Line - Breakage of the exterior sewer line.',NULL,'0','CSIO-2015-022','2018-05',NULL,NULL,'2018-05-23 13:26:08'), " & vbCrLf &
                                            "('4298','CCLCD','HABIT','646','Eau au sol - Infiltration soudaine et accidentale d\'eau à travers la fondation.','Ground Water  - Sudden and accidental infiltration of water through a foundation',NULL,'0','CSIO-2015-022','2018-05',NULL,NULL,'2018-05-23 13:26:10'), " & vbCrLf &
                                            "('4299','CCLCD','HABIT','647','Eau d\'inondation - Eau d\'inondation entre dans la structure à un point en haut du sol provenant du débordement d\'eau intérieure, etc.','Flood Water - Flood water enters structure at a point at surface of ground from inland water overflow, etc.',NULL,'0','CSIO-2015-022','2018-05',NULL,NULL,'2018-05-23 13:26:16'), " & vbCrLf &
                                            "('4300','CCLCD','HABIT','648','Flottante','Floater',NULL,'0','CSIO-2017-021','2018-05',NULL,NULL,'2018-05-23 13:26:18'), " & vbCrLf &
                                            "('4301','CCLCD','HABIT','649','Entreprise basées à la maison','Home Based Business',NULL,'0','CSIO-2017-021','2018-05',NULL,NULL,'2018-05-23 13:26:19'), " & vbCrLf &
                                            "('4302','CCLCD','HABIT','650','Vol d\'identité','Identity theft',NULL,'0','CSIO-2017-021','2018-05',NULL,NULL,'2018-05-23 13:26:20'), " & vbCrLf &
                                            "('4303','CCLCD','HABIT','651','Accident personnel','Personal accident',NULL,'0','CSIO-2017-021','2018-05',NULL,NULL,'2018-05-23 13:26:29');")
    End If
    ' Same all-or-nothing guard for the 32 keys 4304 through 4335, which carry Code values 28
    ' through 59 in group BODCT. The count must be exactly 0 for the insert to run, so a database
    ' holding any one of these keys receives none of the batch.
    If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.`CodeCSIO` WHERE PkCodeCSIO  IN (4304,4305,4306,4307,4308,4309,4310,4311,4312,4313,4314,4315,4316,4317,4318,4319,4320,4321,4322,4323,4324,4325,4326,4327,4328,4329,4330,4331,4332,4333,4334,4335)", 0) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.`CodeCSIO` (`PkCodeCSIO`, `Groupe`, `SousGroupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `DifferenceXML`, `UpdateDate`) VALUES " & vbCrLf &
                                            "('4304','BODCT','--','28','Motocyclette à 3 roues (excluant 2 roues arrière)','3 Wheel Motorcycle (Excludes 2 rear wheels)',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4305','BODCT','--','29','Scooter à 3 roues (excluant 2 roues arrière)','3 Wheel Scooter (Excludes 2 rear wheels)',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4306','BODCT','--','30','Aventurière','Adventure',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4307','BODCT','--','31','Caravane à sellette','Cabin/Home - Fifth Wheel',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4308','BODCT','--','32','Classe A','Class A',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4309','BODCT','--','33','Classe B','Class B',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4310','BODCT','--','34','Classe C','Class C',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4311','BODCT','--','35','Cruiser','Cruiser',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4312','BODCT','--','36','Montagne','Deep snow / Mountain',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4313','BODCT','--','37','Double usage','Dual Purpose',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4314','BODCT','--','38','Enduro','Enduro',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4315','BODCT','--','39','Très résistant','Heavy Duty',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4316','BODCT','--','40','Hybride / Croisée','Hybrid / Crossover',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4317','BODCT','--','41','Pour jeunes','Junior',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4318','BODCT','--','42','Léger','Lite',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4319','BODCT','--','43','Mono-ski','Monoski',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4320','BODCT','--','44','Motard / Supermotard','Motard / Super Motard',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4321','BODCT','--','45','Sport dépouillée','Naked Sport',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4322','BODCT','--','46','Hors route','Off Road',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4323','BODCT','--','47','Hors route motocross','Off Road Motocross',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4324','BODCT','--','48','Hors route trial','Off Road Trials',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4325','BODCT','--','49','Performance','Performance',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4326','BODCT','--','50','Loisir','Recreational',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4327','BODCT','--','51','Loisir utilitaire','Recreational Utility',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4328','BODCT','--','52','Sport','Sport',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4329','BODCT','--','53','Routière sportive','Sport Touring',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4330','BODCT','--','54','Standard','Standard',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4331','BODCT','--','55','Side-car standard','Standard Sidecar',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4332','BODCT','--','56','Tourisme','Touring',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4333','BODCT','--','57','Sentier / Sport','Trail / Sport',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4334','BODCT','--','58','Inconnu','Unknown',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02'), " & vbCrLf &
                                            "('4335','BODCT','--','59','Utilitaire','Utility',NULL,'0','Personal - Miscellaneous Vehicles','CSIO-2014-056',NULL,NULL,'2018-05-23 14:16:02');")
    End If
  End Sub
  
  ''' <summary>
  ''' Sub-step that creates the invoice-comment history table, adds a firm-level flag, and rewrites
  ''' several report definitions stored through UpdateRapportTable.
  ''' </summary>
  Private Sub ChangementZenmelia_1_15_85()
    ' Creates the history table with an auto-increment key. UpdateDate defaults to
    ' CURRENT_TIMESTAMP, so a row inserted without that column records its insertion time.
    ' Commentaire uses the same utf8 collation as the table.
    G_DBConnection.CreateTableWhitSql("FactureCommentaireHistorique", "CREATE TABLE `FactureCommentaireHistorique`( " & vbCrLf &
                                      "  `PKFactureCommentaireHistorique` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf &
                                      "  `FKEmployer` INT(11)," & vbCrLf &
                                      "  `FKFicheClient` INT(11)," & vbCrLf &
                                      "  `NoFacture` VARCHAR(64)," & vbCrLf &
                                      "  `Commentaire` TEXT CHARSET utf8 COLLATE utf8_unicode_ci," & vbCrLf &
                                      "  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP," & vbCrLf &
                                      "  PRIMARY KEY (`PKFactureCommentaireHistorique`)" & vbCrLf &
                                      ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    ' ProrateSurAvenant is a 0/1 flag on Cabinets that defaults to 0. Every existing firm
    ' therefore starts with the flag off until it is changed.
    G_DBConnection.AddColumnToTable("Cabinets", "ProrateSurAvenant", "ALTER TABLE `Cabinets` ADD COLUMN `ProrateSurAvenant` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")


    ' Replaces the footer expression of the Depot report. Descriptive columns are emptied with ''
    ' so that only the two money columns carry totals. Both totals are negated and treat NULL
    ' parts as 0. For example, a row with MontantBrut 100, FDMontant 5, Honoraire NULL and
    ' MontantTaxe 15 gives MontantBrut -100 and MontantTotal -120. The expression relies on the
    ' report's query exposing the operation table as alias O.
    UpdateRapportTable.UpdateTable("Depot", "'' AS FKSuccursale,
'' AS GLTransfered,
'' AS PkOperation,
'' AS FKClient,
'' AS Nom,
'' AS NomInvert,
'' AS DateEff,
'' as LCSC_DescCourteFR,
'' AS LCSC_DescCourteEN,
'' AS FKCodeSousCode,
Sum(IFNULL(O.MontantBrut,0))*-1 as MontantBrut,
SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.FDMontant,0) + IFNULL(O.Honoraire,0) + IFNULL(O.MontantTaxe,0)) * -1 AS MontantTotal, 
'' AS Reference", UpdateRapportCol.FooterSum)


    ' The same four settings are applied to PromoComm, PommoCommPol, SomPromoComm and
    ' SomPommoCommPol. Each report gets the same comma-separated UI list, the value
    ' ChampDateEffName in DateDefault, and P.DateCreation and P.DateEcheance as its operation-date
    ' and due-date fields. These field names require each report's query to expose an alias P.
    UpdateRapportTable.UpdateTable("PromoComm", "DATE,DateEch,DateEff,DateOp,Assureur,Promoteur", UpdateRapportCol.UI)
    UpdateRapportTable.UpdateTable("PromoComm", "ChampDateEffName", UpdateRapportCol.DateDefault)
    UpdateRapportTable.UpdateTable("PromoComm", "P.DateCreation", UpdateRapportCol.ChampDateOpName)
    UpdateRapportTable.UpdateTable("PromoComm", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)
    UpdateRapportTable.UpdateTable("PommoCommPol", "DATE,DateEch,DateEff,DateOp,Assureur,Promoteur", UpdateRapportCol.UI)
    UpdateRapportTable.UpdateTable("PommoCommPol", "ChampDateEffName", UpdateRapportCol.DateDefault)
    UpdateRapportTable.UpdateTable("PommoCommPol", "P.DateCreation", UpdateRapportCol.ChampDateOpName)
    UpdateRapportTable.UpdateTable("PommoCommPol", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)
    UpdateRapportTable.UpdateTable("SomPromoComm", "DATE,DateEch,DateEff,DateOp,Assureur,Promoteur", UpdateRapportCol.UI)
    UpdateRapportTable.UpdateTable("SomPromoComm", "ChampDateEffName", UpdateRapportCol.DateDefault)
    UpdateRapportTable.UpdateTable("SomPromoComm", "P.DateCreation", UpdateRapportCol.ChampDateOpName)
    UpdateRapportTable.UpdateTable("SomPromoComm", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "DATE,DateEch,DateEff,DateOp,Assureur,Promoteur", UpdateRapportCol.UI)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "ChampDateEffName", UpdateRapportCol.DateDefault)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "P.DateCreation", UpdateRapportCol.ChampDateOpName)
    UpdateRapportTable.UpdateTable("SomPommoCommPol", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)

    ' Replaces the stored table clause of DetailsEmp. The text begins after a FROM and holds
    ' placeholders {0} to {11} that are filled in before running; {0} is the filter and appears in
    ' both branches. In the inner SELECT, the GL code is the destination when the source is 0.
    ' Amounts for codes {4}, {6} and {8} are negated, and negated again when NoReference starts
    ' with REV-, so a REV- row of 50 under {4} yields 50. MontantRetenu adds {1} and subtracts
    ' {2}: 1000 and 800 give 200. Both branches of the UNION ALL must return the same number of
    ' columns, fifteen in the second.
    UpdateRapportTable.UpdateTable("DetailsEmp", "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
GROUP BY GO.`FKPourEntity`
UNION ALL
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1} OR GO.CodeGL = {11}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {11}, GO.Amount,0)) AS MontantCommission,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) * IF(NoReference LIKE 'REV-%',-1,1) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}", UpdateRapportCol.Tables)

    '==================================Ajout de la table temporaire; pour le probleme TX POST '
    G_DBConnection.CreateTableWhitSql("TempCAR", "CREATE TABLE `TempCAR` (
  `FKFicheClient` int(11) DEFAULT NULL,
  `FKPolice` int(11) DEFAULT NULL,
  `FKEmployer` int(11) DEFAULT NULL,
  `SoldeFuture` decimal(12,2) DEFAULT '0.00',
  `Solde0-30` decimal(12,2) DEFAULT '0.00',
  `Solde30-60` decimal(12,2) DEFAULT '0.00',
  `Solde60-90` decimal(12,2) DEFAULT '0.00',
  `solde90+` decimal(12,2) DEFAULT '0.00',
  `FuturePos` decimal(12,2) DEFAULT '0.00',
  `FutureNeg` decimal(12,2) DEFAULT '0.00',
  `90+Pos` decimal(12,2) DEFAULT '0.00',
  `90+Neg` decimal(12,2) DEFAULT '0.00',
  `60-90Pos` decimal(12,2) DEFAULT '0.00',
  `60-90Neg` decimal(12,2) DEFAULT '0.00',
  `30-60Pos` decimal(12,2) DEFAULT '0.00',
  `30-60Neg` decimal(12,2) DEFAULT '0.00',
  `0-30Pos` decimal(12,2) DEFAULT '0.00',
  `0-30Neg` decimal(12,2) DEFAULT '0.00',
  KEY `Secondary` (`FKFicheClient`,`FKPolice`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

  End Sub
End Module
