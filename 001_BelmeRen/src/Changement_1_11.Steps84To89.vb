' Holds upgrade steps 84 and 89 of Changement_1_11, which apply their changes through a
' G_DBConnection. Step 84 adds and resizes columns, rewrites stored report texts and queries
' through UpdateRapportTable.UpdateTable, and adds a column to EvrorenPublic.Textes only when
' INFORMATION_SCHEMA shows it missing. Step 89 runs ChangementZenmelia_1_11_89 and then
' ChangementDavid_1_11_89. The latter inserts two CoverageOption rows into
' EvrorenPublic.CodeCSIOXML, each behind a COUNT check so that a repeat run adds no duplicates.
Partial Public Module Changement_1_11


    Private Sub Changement_1_11_84()

        ' One statement adds FKEmployer and UpdateDate after C28, then copies each client's
        ' UpdateDate into the eMail rows whose FKClient matches; because the JOIN is inner, eMail
        ' rows with no matching client are left out of that UPDATE.
        mEvroren.G_DBConnection.AddColumnToTable("eMail", "FKEmployer", "ALTER TABLE `eMail` ADD COLUMN `FKEmployer` INT(11) NULL AFTER `C28`, ADD COLUMN `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL AFTER `FKEmployer`;UPDATE eMail AS E JOIN Clients AS C ON E.FKClient = C.PKClient SET E.UpdateDate = C.UpdateDate;", True, "DATABASE()")

        mEvroren.G_DBConnection.AlterColumnToTable("HabiProp", "TAAlarmeVolDescr", "VARCHAR(30)", "ALTER TABLE `HabiProp` CHANGE `TAAlarmeVolDescr` `TAAlarmeVolDescr` VARCHAR(30) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `TAAlarmeFeuDescr` `TAAlarmeFeuDescr` VARCHAR(30) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        UpdateRapportTable.UpdateTable(Ident:="HonParPol",
                             NewTexte:="Honorary by policy",
                             ColumnToUpdate:=UpdateRapportCol.DescEN)

        ' Activite gets the same French text in DescFR and DescTxtFR and the same English text in
        ' DescEN and DescTxtEN, so each pair stays in step.
        UpdateRapportTable.UpdateTable(Ident:="Activite",
                                     NewTexte:="Activitées",
                                     ColumnToUpdate:=UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable(Ident:="Activite",
                             NewTexte:="Activities",
                             ColumnToUpdate:=UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable(Ident:="Activite",
                             NewTexte:="Activitées",
                             ColumnToUpdate:=UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable(Ident:="Activite",
                             NewTexte:="Activities",
                             ColumnToUpdate:=UpdateRapportCol.DescTxtEN)

        ' The stored query keeps {0} where FKEmploye is compared. HAVING without GROUP BY filters
        ' rows on the Solde alias, so a row with Solde 0 is dropped and one with 12.50 is kept.
        ' NeeToBeBold is fixed at 0 on every row.
        UpdateRapportTable.UpdateTable(Ident:="SommaireChrono",
                                       NewTexte:="SELECT `FKPourEntity`,`PourEntityName`,`Solde`,`Solde90`,`Solde60`,`Solde30`,`SoldeCurrent`, 0 AS NeeToBeBold
FROM GLCar
WHERE FKEmploye = {0}
HAVING Solde <> 0",
                                       ColumnToUpdate:=UpdateRapportCol.FooterSum)


        ' SommChronFour receives exactly the same query text as SommaireChrono.
        UpdateRapportTable.UpdateTable(Ident:="SommChronFour",
                                     NewTexte:="SELECT `FKPourEntity`,`PourEntityName`,`Solde`,`Solde90`,`Solde60`,`Solde30`,`SoldeCurrent`, 0 AS NeeToBeBold
FROM GLCar
WHERE FKEmploye = {0}
HAVING Solde <> 0",
                                     ColumnToUpdate:=UpdateRapportCol.FooterSum)

        ' The text starts at the FROM tables rather than at SELECT, then adds a UNION ALL branch
        ' listing every operation of the transactions picked by the DISTINCT subquery on {0} and
        ' {1}. That branch splits Amount on FKCodeSource: source 0 with Amount 100 gives 100 then
        ' 0, and any other source gives 0 then 100. GLCode is matched on the destination code when
        ' the source is 0 and on the source code otherwise.
        UpdateRapportTable.UpdateTable(Ident:="JournalEncaissement",
                             NewTexte:="GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
JOIN Employers AS E
  ON E.PKEmployer = GO.FKEmployerFait
WHERE {0} AND {1}
GROUP BY PKGLTransaction
UNION ALL
SELECT '' AS NoReference, '' AS DatePeriode, GO.NoReference AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.Name, IF(GO.`FKCodeSource` = 0,GO.Amount,0), IF(GO.`FKCodeSource` <> 0,GO.Amount,0), 0 AS NeeToBeBold, GO.`FKCodeSource`, GO.`FKCodeDestination`, GT.PKGLTransaction 
FROM GLTransaction AS GT
JOIN
(SELECT DISTINCT GO.FKGLTransaction 
FROM GLOperation AS GO 
JOIN GLTransaction AS GT
  ON GT.PKGLTransaction = GO.`FKGLTransaction`
WHERE {0} AND {1}) AS GF
ON GF.FKGLTransaction = GT.PKGLTransaction
JOIN GLOperation AS GO
  ON GO.FKGLTransaction = GT.PKGLTransaction  
JOIN GLCode AS GC
  ON GC.PKGLCode = IF(GO.FKCodeSource = 0, GO.FKCodeDestination, GO.FKCodeSource)",
                             ColumnToUpdate:=UpdateRapportCol.Tables)

        ' Textes lives in the shared EvrorenPublic schema, so its column is checked there
        ' directly rather than in the current database; the check lets this step run again without
        ' failing on the ALTER.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE table_name = 'Textes' AND TABLE_SCHEMA = 'EvrorenPublic' AND COLUMN_NAME= 'ControlType'") = 0 Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `EvrorenPublic`.`Textes` ADD COLUMN `ControlType` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NomBDMod`;")
        End If
    End Sub

    Private Sub Changement_1_11_89()
        ' Step 89 runs its two sub-steps in this order.
        ChangementZenmelia_1_11_89()
        ChangementDavid_1_11_89()
    End Sub

    Private Sub ChangementDavid_1_11_89()
        ' The COUNT on code list and XML code value stops a repeated run from inserting ZInfo
        ' twice. When the count is 0, the row is inserted with ID -1.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `EvrorenPublic`.`CodeCSIOXML` WHERE `Code List Name` = 'CoverageOption' AND `XML CodeValue` = 'ZInfo';", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`CodeCSIOXML`  
	(`ID`, 
	`Organization Id`,  
	`Code List Name`,  
	`SubCode List Name`,  
	`XML CodeValue`,  
	`Code Description`,  
	`Code Description (French Translation)`,  
	`CSIO Notes`,  
	`Code Value Id`,  
	`Revision #`,  
	`Used By` 
	) 
	VALUES 
	(-1, 
	'H',  
	'CoverageOption',  
	'Commercial Property & Liability',  
	'ZInfo',  
	'Computer Hardware',  
	'Matériel informatique',  
	NULL,  
	'C',  
	'',  
	'Evroren' ); ")
        End If

        ' Same guard for ZMate. Its row uses ID -2, so it does not share the ID given to ZInfo.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `EvrorenPublic`.`CodeCSIOXML` WHERE `Code List Name` = 'CoverageOption' AND `XML CodeValue` = 'ZMate';", 0) = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`CodeCSIOXML`  
	(`ID`, 
	`Organization Id`,  
	`Code List Name`,  
	`SubCode List Name`,  
	`XML CodeValue`,  
	`Code Description`,  
	`Code Description (French Translation)`,  
	`CSIO Notes`,  
	`Code Value Id`,  
	`Revision #`,  
	`Used By` 
	) 
	VALUES 
	(-2, 
	'H',  
	'CoverageOption',  
	'Commercial Property & Liability',  
	'ZMate',  
	'Contractors equipment',  
	'Matériel d’entrepreneur',  
	NULL,  
	'C',  
	'',  
	'Evroren' ); ")
        End If
    End Sub
End Module
