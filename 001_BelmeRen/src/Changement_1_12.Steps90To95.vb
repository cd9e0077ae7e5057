' Applies the database changes for steps 1.12.90 and 1.12.95. Schema additions go through
' G_DBConnection.AddColumnToTable, and each call pairs a column name with the SQL that creates it.
' Seed rows are inserted only after a COUNT(*) check returns zero. A client-query stored procedure
' is built as a Routine and stored with AddToDictio. The BalVerif report source is also replaced.
' Changement_1_12_95 only chains two further steps in a fixed order.
Partial Public Module Changement_1_12

#Region "Changements 1.12.90"

    Private Sub ChangementMaxime_1_12_90()
        ' The new FKTache column is nullable, so existing ClientChangementAdresseFuture rows stay
        ' valid with NULL.
        G_DBConnection.AddColumnToTable("ClientChangementAdresseFuture", "FKTache", "ALTER TABLE `ClientChangementAdresseFuture` " _
                                & "ADD COLUMN `FKTache` INT(11) NULL AFTER `FKClient`;",
                                True, "DATABASE()")

        Dim r As New mEvroren.Routine
        With r
            .ChangeTab = False
            ' Marked as a stored procedure, so the definition below is a procedure body that takes
            ' the parameter list on the next line.
            .RoutineType = e_RoutineType.StoredProc
            ' pWhere is spliced into the query text between the FROM/JOIN block and the ORDER BY,
            ' so it must be empty or a full clause starting with WHERE. It cannot carry its own
            ' ORDER BY. Pass '' rather than NULL, because MySQL CONCAT returns NULL if any
            ' argument is NULL, leaving nothing to PREPARE.
            .RoutineVariables = "(pWhere TEXT)"
            ' Doubled quotes become SQL double-quoted literals. Display falls back from
            ' ProprioActio to AttDe to the bracketed full name. Dashes are ignored when testing
            ' AttDe. For example, ProprioActio '' with AttDe '-', Prenom 'Ana' and Nom 'Roy' gives
            ' '(Ana Roy)'. ForeColor is '255,96,96,96' only when both ProprioActio and AttDe are
            ' blank after dashes are removed. Cli_AddFut is TRUE when a 'ToChange' future-address
            ' row joins.
            .RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;
DECLARE pOrderBy TEXT;
SET pChampsDefault = ""ST.`DescFR` AS St_Cli_DescFR,
						ST.`DescEN` AS St_Cli_DescEN, 
						C.FKRelIndividu AS Individu, 
						SL.`DescFR` AS Sa_Cli_DescFR, 
						SL.`DescEN` AS Sa_Cli_DescEN, 
						C.`ProprioActio` AS Cli_ProActio, 
						C.`AttDe` AS Cli_AttDe, 
						EM.`eMail` AS Cli_Courriel, 
						C.`PKClient` AS FC_FKClient, 
						C.`CodePostal` AS Cli_CodePostal, 
						C.`Ville` AS Cli_Ville,
						C.`Province` AS Cli_Province,
						C.`Rue` AS Cli_RueSansApp,
						C.`App` AS Cli_App,
						IF(CCA.PKClientChangementAdresseFuture is NULL,FALSE,TRUE) AS Cli_AddFut,
               	    IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescFR, CCL.DescCommFR),'') AS `CCL_DescFR`,
               	    IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescEN, CCL.DescCommEN),'') AS `CCL_DescEN`,
						IF(TRIM(REPLACE(IFNULL(C.AttDe,''),'-','')) = '' AND TRIM(REPLACE(IFNULL(C.`ProprioActio`,''),'-','')) = '', '255,96,96,96','0') AS ForeColor,
						IF(TRIM(IFNULL(C.`ProprioActio`,'')) = '',IF(TRIM(REPLACE(IFNULL(C.`AttDe`,''),'-','')) = '',CONCAT('(',TRIM(CONCAT(TRIM(IFNULL(`C`.`Prenom`,'')), ' ', TRIM(IFNULL(`C`.`Nom`,'')))),')'),C.AttDe),TRIM(IFNULL(C.`ProprioActio`,''))) AS Display,
							   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescFR`,
							   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents`)                            AS `Antecedents_DescEN`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescFR`,
						(SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE   `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement`) AS `Consentement_DescEN`,
							   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND  `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescFR`,
							   (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
								FROM   `EvrorenPublic`.`CodeNonCSIO`
								WHERE  `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA'
										 AND `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat`) AS `Contrat_DescEN`,
						`C`.`Occupation` AS `Cli_Occupation`,
						`C`.`DateNaissance` AS `Cli_DateNaissance`,
						`datedlk`(`C`.`DateNaissance`, 0) AS `Cli_DateNaissanceFR`,
						`datedlk`(`C`.`DateNaissance`, 1) AS `Cli_DateNaissanceEN`,
						getage(`C`.`DateNaissance`) AS `Cli_Age`,
						`C`.`TelCell` AS `Cli_TelCell`,
						`C`.`TelTrav` AS `Cli_TelTrav`,
						`C`.`Telephone` AS `Cli_Telephone`,
						`C`.`NomSalut` AS `Cli_NomSalut`,
						CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS `Cli_NomComplet`,
						`C`.`Remarque` AS `Cli_Remarque`"";

SET pRequete = ""FROM Clients AS C
		LEFT JOIN LstSalutation AS SL
		  ON SL.`Code` = C.`CodeSalut`
		LEFT JOIN LstStatut AS ST
		  ON ST.`Code` = C.`CodeStatut`
		LEFT JOIN ClientCommunicationList AS CCL
		  ON CCL.PKClientCommunicationList = C.FKClientCommunicationList
		LEFT JOIN eMail AS EM
		  ON EM.`PKeMail` = C.`Courriel`
		LEFT JOIN ClientChangementAdresseFuture AS CCA
		  ON CCA.FKClient = C.PKClient
		  AND CCA.Statut = 'ToChange'"";

SET pOrderBy = ""ORDER BY C.`FKRelIndividu`, CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`)"";

SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pOrderBy);
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"
            ' Stores the finished routine under the procedure name SP_V_InfoClientFC.
            AddToDictio("SP_V_InfoClientFC", r)
        End With

        ' The count guard keeps reruns from inserting a second 'TacheAdress' subtype. The \'
        ' escapes the apostrophe inside the MySQL literal.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'TacheAdress'") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesSousType` (`NomSousTypeFR`,`FkType`,`NomSousTypeEN`,`CodeType`) VALUES('Changement d\'addresse',4,'Adress change','TacheAdress')")
        End If

        ' The Texte charset change travels in the same ALTER string as the new column, so it runs
        ' only when that string is executed.
        G_DBConnection.AddColumnToTable("NoteAttentions", "IsQuestionnaire", "ALTER TABLE `NoteAttentions` " _
                                & "ADD COLUMN `IsQuestionnaire` TINYINT(1) DEFAULT 0  NULL AFTER `DateCreation`,  CHANGE `Texte` `Texte` TEXT CHARSET utf8 COLLATE utf8_unicode_ci ",
                                True, "DATABASE()")
        G_DBConnection.AddColumnToTable("NoteAttentionTexte", "IsQuestionnaire", "ALTER TABLE `NoteAttentionTexte` " _
                                & "ADD COLUMN `IsQuestionnaire` TINYINT(1) DEFAULT 0  NULL;",
                                True, "DATABASE()")

        ' Each GLOperation row is split into a source leg and a destination leg, with the other
        ' code set to 0. The join then matches either leg to its GL code. For example, 50 moved
        ' from code 10 to code 20 yields (10,0,50), joining GC 10, and (0,20,50), joining GC 20.
        ' Both branches carry the {0} slot, so one filter restricts both legs.
        UpdateRapportTable.UpdateTable("BalVerif", "GLCode AS GC 
LEFT JOIN  (
SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
LEFT JOIN GLCode AS GC
  ON GC.PKGLCode = FKCodeSource
WHERE IFNULL(FKCodeSource,0) <> 0
{0}
UNION ALL
SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, Amount, DateOperation, DateEffective, DatePeriode
FROM GLOperation
LEFT JOIN GLCode AS GC
  ON GC.PKGLCode = FKCodeDestination
WHERE IFNULL(FKCodeDestination,0) <> 0
{0}
)AS GO
  ON GO.`FKCodeSource` = GC.`PKGLCode` OR GO.`FKCodeDestination` = GC.`PKGLCode`", UpdateRapportCol.Tables)
    End Sub

    Private Sub ChangementDavid_1_12_90()
        G_DBConnection.AddColumnToTable("DownloadConfig", "TacheFacture", "ALTER TABLE `DownloadConfig` " _
                                & "ADD COLUMN `TacheFacture` VARCHAR(250) DEFAULT ''  NULL  COMMENT 'Ajout de tache quand facture' AFTER `TacheRevision`;",
                                True, "DATABASE()")
        ' The second argument to GetDataScalar is 0. The insert runs only when no pregenerated
        ' task is linked to the 'download' subtype.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesSousType JOIN `TachesPregenere` ON PkSousType=FkSousType WHERE CodeType = 'download';", 0) = 0 Then
            ' This insert comes before the SujetFR block. So on a run that also adds SujetFR, this
            ' row's &0/&1 markers are converted to {0}/{1} by the final UPDATE there.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesPregenere` (`FKSousType`,`TextFR`,`TextEN`) SELECT (SELECT PkSousType FROM TachesSousType WHERE CodeType = 'download') AS FKSousType, 'Facture automatique du téléchargement (&0 de &1$)' AS TextFR,'Automatic invoice from the download (&0 of &1$)' AS TextEN ;")
        End If
        ' The UPDATEs share one string with the ALTER, so subjects are filled and markers
        ' rewritten exactly when this string runs. The last statement maps &0, &1 and &2 to {0},
        ' {1} and {2} in both languages. For example, '(&0 de &1$)' becomes '({0} de {1}$)'.
        Dim tSQL As String = "" &
            "ALTER TABLE `TachesPregenere` ADD COLUMN `SujetFR` VARCHAR(100) NULL AFTER `TextEN`, ADD COLUMN `SujetEN` VARCHAR(100) NULL AFTER `SujetFR`;" &
            "UPDATE `TachesPregenere` SET SujetFR='Révision {1}', SujetEN='Revise {1}' WHERE FKSousType=9; " &
            "UPDATE `TachesPregenere` SET SujetFR='Solicitation {1}', SujetEN='Solicitation {1}' WHERE FKSousType=10; " &
            "UPDATE `TachesPregenere` SET SujetFR='Surprime {0} %', SujetEN='Overchage {0} %' WHERE FKSousType=24; " &
            "UPDATE `TachesPregenere` SET SujetFR='nouveau eDocs', SujetEN='new eDoc' WHERE FKSousType=36; " &
            "UPDATE `TachesPregenere` SET SujetFR='Communication {2}', SujetEN='Communication {2}' WHERE FKSousType=38; " &
            "UPDATE `TachesPregenere` SET SujetFR='Communication {2}', SujetEN='Communication {2}' WHERE FKSousType=39; " &
            "UPDATE `TachesPregenere` SET SujetFR='Communication {2}', SujetEN='Communication {2}' WHERE FKSousType=42; " &
            "UPDATE `TachesPregenere` SET SujetFR='Communication {2}', SujetEN='Communication {2}' WHERE FKSousType=43; " &
            "UPDATE `TachesPregenere` SET SujetFR='Facture téléchargement {0}', SujetEN='Invoice Download {0}' WHERE FKSousType=8; " &
            "UPDATE `TachesPregenere` SET TextFR=REPLACE(REPLACE(REPLACE(TextFR,'&0', '{0}'),'&1', '{1}'),'&2', '{2}'), TextEN=REPLACE(REPLACE(REPLACE(TextEN,'&0', '{0}'),'&1', '{1}'),'&2', '{2}'); "
        G_DBConnection.AddColumnToTable("TachesPregenere", "SujetFR", tSQL, True, "DATABASE()")

        ' Ordre puts type 2 first and type 1 second. PKVersementType 4 receives no value and stays
        ' NULL. These UPDATEs likewise run only together with the ALTER.
        tSQL = "ALTER TABLE `VersementsType` ADD COLUMN `Ordre` INT(32) NULL AFTER `AfficherDansDepotJournalier`; " &
                "UPDATE `VersementsType` SET Ordre=2 WHERE PKVersementType=1; " &
                "UPDATE `VersementsType` SET Ordre=1 WHERE PKVersementType=2; " &
                "UPDATE `VersementsType` SET Ordre=3 WHERE PKVersementType=3; " &
                "UPDATE `VersementsType` SET Ordre=4 WHERE PKVersementType=5; " &
                "UPDATE `VersementsType` SET Ordre=5 WHERE PKVersementType=6; "
        G_DBConnection.AddColumnToTable("VersementsType", "Ordre", tSQL, True, "DATABASE()")
    End Sub

#End Region

    ''' <summary>
    ''' Runs the Zenmelia step before the Ixmelix step.
    ''' </summary>
    Private Sub Changement_1_12_95()
        ChangementZenmelia_1_12_95()
        ChangementIxmelix_1_12_95()
    End Sub

End Module
