' Applies one database update step. G_DBConnection alters or adds columns on PhoneNumber,
' DroitAdministrateurs, ConciliationTableLog and EmployesPreference.
' UpdateRapportTable.UpdateTable rewrites stored report settings (selected and visible columns,
' HAVING, order clause, WHERE list, date default) for several reports. Steps run top to bottom,
' with nothing checked between them.
Partial Module Changement_1_19

    Private Sub ChangementZenmelia_1_19_40()

        ' Widens Poste to a nullable utf8 VARCHAR(50). Numbers unequal to ExtractNumber's result
        ' are replaced by it, with all leading '1' characters trimmed; '15145550000' becomes
        ' '5145550000'.
        G_DBConnection.AlterColumnToTable("PhoneNumber", "Poste", "VARCHAR(50)", "ALTER TABLE `PhoneNumber` CHANGE `Poste` `Poste` VARCHAR (50) CHARSET utf8 COLLATE utf8_unicode_ci NULL;
UPDATE PhoneNumber
SET `Number` = TRIM(LEADING '1' FROM CONVERT(ExtractNumber(`Number`) USING utf8))
WHERE `Number` <> ExtractNumber(`Number`);", False)

        ' The new permission defaults to 0, so no existing administrator gets it.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--ChangerMainPhone", "ALTER TABLE `DroitAdministrateurs` 
ADD COLUMN `D_Gestion--ChangerMainPhone` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' JustName removes '.' plus the dot-free FileType from FileName; with 'scan.pdf' and
        ' '.pdf' it gives 'scan', and FileNameExtention gives 'scan.pdf'.
        UpdateRapportTable.UpdateTable("SansPapier", "FSP.FKFicheClient, 
FSP.FKPolice, 
FSP.FileName,
(REPLACE(FileName,CONCAT('.',REPLACE(FileType,'.','')),'')) AS JustName,
CONCAT(REPLACE(FileName,CONCAT('.',REPLACE(FileType,'.','')),''),'.',REPLACE(FileType,'.','')) AS FileNameExtention, 
FSP.Assigned, FSP.Created, IFNULL(FSP.Desc,'') AS Description,
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomEmployer,
FileID,
FileType,
IF(FileType = 'B2B2C','Téléphone', FileType) AS FileTypeFR,
IF(FileType = 'B2B2C','Phone', FileType) AS FileTypeEN,
FilesDate", UpdateRapportCol.SelectColumns)

        ' These names match the aliases selected above.
        UpdateRapportTable.UpdateTable("SansPapier", "FKFicheClient,FKPolice,FileName,JustName,FileNameExtention,Assigned,Created,Description,NomEmployer,FileID,FileType,FileTypeFR,FileTypeEN,FilesDate", UpdateRapportCol.ChampsVisibleDefault)


        G_DBConnection.AddColumnToTable("ConciliationTableLog", "UserCompleted", "ALTER TABLE `ConciliationTableLog`
ADD COLUMN `UserCompleted` TINYINT (1) DEFAULT 0 NULL AFTER `Actif`;", True, "DATABASE()")

        UpdateRapportTable.UpdateTable("HonParPol", "HAVING Montant <> 0", UpdateRapportCol.Having)
        ' 18446744073709551615 is the largest unsigned 64-bit value, the usual MySQL way to say no
        ' row limit.
        UpdateRapportTable.UpdateTable("HonParPol", "LIMIT 18446744073709551615", UpdateRapportCol.Order)

        ' Each CieDetails row yields a WHERE fragment on its key plus French and English labels
        ' shaped 'NomLong-ModeText(CodeAgent)'.
        UpdateRapportTable.UpdateTable("AutoCreancier", "SELECT CAST(CONCAT('CD.PKCieDetail = ', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, '-',IFNULL(LM.TextFR,''), '(', IFNULL(CD.CodeAgent,''), ')') AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, '-',IFNULL(LM.TextEN,''), '(', IFNULL(CD.CodeAgent,''), ')') AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;", UpdateRapportCol.WhereFinDeMois)
        UpdateRapportTable.UpdateTable("AppelIgnorer", "", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("ClasseRisque", "", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("MoisAnneeDeuxAns", "ChampDateEffName", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("sommaire_police_en_vigueur", "", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("sommaire_police_par_genre_prime_annualise", "ChampDateEffName", UpdateRapportCol.DateDefault)
        UpdateRapportTable.UpdateTable("somPolVigueurFC", "", UpdateRapportCol.DateDefault)


        G_DBConnection.AddColumnToTable("EmployesPreference", "UtilitaireSansPapierSearch", "ALTER TABLE `EmployesPreference` ADD COLUMN `UtilitaireSansPapierSearch` SMALLINT DEFAULT 0 NULL;", True, "DATABASE()")

    End Sub

End Module
