' Applies the database changes for steps 69, 72 and 74 through the shared G_DBConnection object,
' always against the schema returned by DATABASE(). Each numbered entry routine runs two private
' sub-steps in a fixed order. The sub-steps create tables, widen decimal columns and add columns.
' They also rewrite the SelectColumns and Tables text of the stored reports identified as
' AjustGroupe and BordereauPolice through UpdateRapportTable.UpdateTable. Order matters in two
' places. In step 72, the BordereauPolice row has to exist before its query text is replaced. The
' B2B2C columns added in step 69 for existing tables match the ones the step-72 CREATE TABLE
' defines for new tables.
Partial Public Module Changement_1_11


    ''' <summary>
    ''' Runs the two step-69 routines one after the other. They work on separate tables: one handles
    ''' Versements, and the other handles everything else in step 69.
    ''' </summary>
    Private Sub Changement_1_11_69()
        Changementmaxime_1_11_69()
        ChangementIxmelix_1_11_69()
    End Sub

    ''' <summary>
    ''' DECIMAL(7,5) keeps five digits after the point and at most two before it, so the largest
    ''' value is 99.99999, and a rate of 5.25 is stored as 5.25000. Rows inserted without a rate get
    ''' the zero default, and NULL is still allowed.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_69()
        G_DBConnection.AlterColumnToTable("Versements", "TauxInterest", "decimal(7,5)", _
                "alter table `Versements` change `TauxInterest` `TauxInterest` decimal(7,5) default '0.00' NULL;", False)
    End Sub

    Private Sub Changementmaxime_1_11_69()
        ' Each row pairs a Mois and Annee with an FKGLGestion and an FKEmployer, and the server
        ' fills UpdateDate at insert time. In MySQL, SMALLINT(2) and SMALLINT(4) only set the
        ' display width, so neither column is actually limited to two or four digits.
        G_DBConnection.CreateTableWhitSql("GLMoisFerme", _
                                          "CREATE TABLE `GLMoisFerme`(  " & vbCrLf & _
                                          "`PKGLMoisFerme` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf & _
                                          "`FKGLGestion` INT(11) DEFAULT NULL," & vbCrLf & _
                                          "`Mois` SMALLINT(2)," & vbCrLf & _
                                          "`Annee` SMALLINT(4)," & vbCrLf & _
                                          "`FKEmployer` INT(11)," & vbCrLf & _
                                          "`UpdateDate` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP," & vbCrLf & _
                                          "PRIMARY KEY (`PKGLMoisFerme`)" & vbCrLf & _
                                          ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' Has the same layout as GLMoisFerme, except that the period is a single DateFinFiscal
        ' date instead of a month and year pair.
        G_DBConnection.CreateTableWhitSql("GLAnneeFiscalFerme", _
                                          "CREATE TABLE `GLAnneeFiscalFerme`(  " & vbCrLf & _
                                          "`PKGLAnneeFiscalFerme` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf & _
                                          "`FKGLGestion` INT(11) DEFAULT NULL," & vbCrLf & _
                                          "`DateFinFiscal` DATE," & vbCrLf & _
                                          "`FKEmployer` INT(11)," & vbCrLf & _
                                          "`UpdateDate` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP," & vbCrLf & _
                                          "PRIMARY KEY (`PKGLAnneeFiscalFerme`)" & vbCrLf & _
                                          ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")


        ' Table holds a report identifier, the same kind of value as the BordereauPolice Ident
        ' inserted into Rapports further down. It is not a database table name.
        Dim Table As String = "AjustGroupe"
        ' Reference is split at the first "\ Commentaire" marker; the doubled backslash in the
        ' literal is one backslash in MySQL. For "Frais \ Commentaire: urgent", INSTR gives 7, so
        ' Ref is the first 6 characters trimmed to "Frais". Commentaire starts at character 6, is
        ' trimmed, and has "\ Commentaire:" removed, which leaves "urgent". Without the marker,
        ' Ref is the whole trimmed text and Commentaire starts past the end, which gives an empty
        ' string. Ordre falls back to 0 when no RefAjustement row matches.
        Dim SelectCol As String = "O.FKClient, " & vbCrLf & _
                    "O.FKPolice," & vbCrLf & _
                    "IFNULL(RA.`PKRefAjustement`,0) AS Ordre," & vbCrLf & _
                    "TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) AS Ref, " & vbCrLf & _
                    "TRIM(REPLACE(TRIM(SUBSTRING(O.`Reference`,IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)+1))),'\\ Commentaire:','')) AS Commentaire," & vbCrLf & _
                    "O.`MontantBrut`, " & vbCrLf & _
                    "O.`MontantTaxe`, " & vbCrLf & _
                    "O.Honoraire, " & vbCrLf & _
                    "O.`FDMontant`, " & vbCrLf & _
                    "(1=0) AS NeeToBeBold"
        ' The ten columns stored here are, in order, the columns that every UNION ALL branch in
        ' the Tables text below has to reproduce.
        UpdateRapportTable.UpdateTable(Table, SelectCol, UpdateRapportCol.SelectColumns)

        ' Despite its name, Where holds the same report identifier as Table. It is not a WHERE
        ' clause.
        Dim Where As String = "AjustGroupe"
        ' The first branch starts at its FROM source and takes its columns from the SelectColumns
        ' stored above. The two extra branches each build ten matching columns. Detail rows get
        ' Ordre equal to the RefAjustement key, the total row gets key+0.5 with COUNT(*) in the
        ' FKPolice slot and bold set, and an empty spacer row gets key+0.75. With key 3, sorting
        ' by Ordre gives the details at 3, the total at 3.5, the blank at 3.75, then group 4.
        ' Unmatched references fall into group 0. The {0} placeholder appears in all three
        ' branches, so whatever condition is substituted filters details and totals alike.
        Dim TableCol As String = "Operation AS O" & vbCrLf & _
        "LEFT JOIN `RefAjustement` AS RA" & vbCrLf & _
        " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        "JOIN Operation AS OO" & vbCrLf & _
        "  ON OO.PkOperation = O.`NumOperation`" & vbCrLf & _
        "WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'" & vbCrLf & _
        "AND {0}" & vbCrLf & _
        "UNION ALL" & vbCrLf & _
        "SELECT NULL AS FKClient, " & vbCrLf & _
        "COUNT(*) AS FKPolice," & vbCrLf & _
        "IFNULL(RA.`PKRefAjustement`,0) +0.5 AS Ordre," & vbCrLf & _
        "'Total: ' AS Ref, " & vbCrLf & _
        "'' AS Commentaire," & vbCrLf & _
        "SUM(O.`MontantBrut`), " & vbCrLf & _
        "SUM(O.`MontantTaxe`), " & vbCrLf & _
        "SUM(O.Honoraire), " & vbCrLf & _
        "SUM(O.`FDMontant`), " & vbCrLf & _
        "(1=1) AS NeeToBeBold" & vbCrLf & _
        "FROM Operation AS O" & vbCrLf & _
        "LEFT JOIN `RefAjustement` AS RA" & vbCrLf & _
        " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        "JOIN Operation AS OO" & vbCrLf & _
        "  ON OO.PkOperation = O.`NumOperation`" & vbCrLf & _
        "WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'" & vbCrLf & _
        "AND {0}" & vbCrLf & _
        "GROUP BY Ordre" & vbCrLf & _
        "UNION ALL" & vbCrLf & _
        "SELECT NULL AS FKClient, " & vbCrLf & _
        "NULL AS FKPolice," & vbCrLf & _
        "IFNULL(RA.`PKRefAjustement`,0) +0.75 AS Ordre," & vbCrLf & _
        "'' AS Ref, " & vbCrLf & _
        "'' AS Commentaire," & vbCrLf & _
        "NULL, " & vbCrLf & _
        "NULL, " & vbCrLf & _
        "NULL, " & vbCrLf & _
        "NULL, " & vbCrLf & _
        "(1=0) AS NeeToBeBold" & vbCrLf & _
        "FROM Operation AS O" & vbCrLf & _
        "LEFT JOIN `RefAjustement` AS RA" & vbCrLf & _
        " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`))))" & vbCrLf & _
        "JOIN Operation AS OO" & vbCrLf & _
        "  ON OO.PkOperation = O.`NumOperation`" & vbCrLf & _
        "WHERE OO.`Code` = 'J' AND OO.`SousCode` = '*'" & vbCrLf & _
        "AND {0}" & vbCrLf & _
        "GROUP BY Ordre"
        ' Writes the three-branch text into the Tables column of the same report row. It only fits
        ' with the SelectColumns text written just before.
        UpdateRapportTable.UpdateTable(Where, TableCol, UpdateRapportCol.Tables)


        ' Only TauxAE is named as the column for AlterColumnToTable. However, the single statement
        ' changes all five rate columns at once, to DECIMAL(12,3) NOT NULL with a default of 1.00,
        ' which allows values up to 999999999.999.
        G_DBConnection.AlterColumnToTable("GLConfiguration", "TauxAE", " DECIMAL(12,3)", "ALTER TABLE `GLConfiguration` CHANGE `TauxAE` `TauxAE` DECIMAL(12,3) DEFAULT 1.00 NOT NULL, " & vbCrLf & _
                                          "CHANGE `TauxRRQ` `TauxRRQ` DECIMAL(12,3) DEFAULT 1.00 NOT NULL, " & vbCrLf & _
                                          "CHANGE `TauxFSSQ` `TauxFSSQ` DECIMAL(12,3) DEFAULT 1.00 NOT NULL, " & vbCrLf & _
                                          "CHANGE `TauxRQAP` `TauxRQAP` DECIMAL(12,3) DEFAULT 1.00 NOT NULL, " & vbCrLf & _
                                          "CHANGE `TauxCSST` `TauxCSST` DECIMAL(12,3) DEFAULT 1.00 NOT NULL;", False)


        ' One statement adds both columns, and B2B2CUser is the one named for the check. B2B2CPwd
        ' is placed AFTER B2B2CUser, so it cannot be added before that column exists.
        G_DBConnection.AddColumnToTable("Succursales", "B2B2CUser", "ALTER TABLE `Succursales`" & vbCrLf & _
                                        "ADD COLUMN `B2B2CUser` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoCompte`," & vbCrLf & _
                                        "ADD COLUMN `B2B2CPwd` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `B2B2CUser`;", True, "DATABASE()")


        ' This runs only where B2B2C already exists in the current schema. The CREATE TABLE in
        ' ChangementZenmelia_1_11_72 already includes these columns for databases that lack
        ' the table.
        If EvrorenCInt(G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = 'B2B2C' AND TABLE_SCHEMA = DATABASE()"), 0) > 0 Then
            ' The AFTER clauses chain rawdata, FKEmployer, FKFicheClient and FKPolice. This
            ' reproduces the column order of the B2B2C CREATE TABLE in ChangementZenmelia_1_11_72.
            G_DBConnection.AddColumnToTable("B2B2C", "FKEmployer", "ALTER TABLE `B2B2C`   " & vbCrLf & _
                                            "ADD COLUMN `FKEmployer` INT(11) NULL AFTER `rawdata`," & vbCrLf & _
                                            "ADD COLUMN `FKFicheClient` INT(11) NULL AFTER `FKEmployer`," & vbCrLf & _
                                            "ADD COLUMN `FKPolice` INT(11) NULL AFTER `FKFicheClient`;", True, "DATABASE()")

            ' This is a separate statement named by its own column. It places FKEmployerTransferer
            ' AFTER FKPolice, so it relies on the previous statement having added FKPolice,
            ' because MySQL rejects AFTER with an unknown column.
            G_DBConnection.AddColumnToTable("B2B2C", "FKEmployerTransferer", "ALTER TABLE `B2B2C` " & _
                                            "ADD COLUMN `FKEmployerTransferer` INT(11) NULL AFTER `FKPolice`;", True, "DATABASE()")

        End If

        ' Adds a single nullable VARCHAR(11) column, positioned right after Actif.
        G_DBConnection.AddColumnToTable("EmployerLog", "B2B2CPoste", "ALTER TABLE `EmployerLog` ADD COLUMN `B2B2CPoste` VARCHAR(11) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Actif`;", True, "DATABASE()")

    End Sub

    Private Sub Changement_1_11_72()
        ' Zenmelia runs first because it inserts the BordereauPolice report row when none
        ' exists. ChangementIxmelix_1_11_72 then rewrites that row's SelectColumns and Tables.
        ChangementZenmelia_1_11_72()
        ChangementIxmelix_1_11_72()

    End Sub
    ''' <summary>
    ''' Inserts the BordereauPolice report definition when it is missing, creates B2B2C and
    ''' TrueFalse, and adds the AssoClick2Call column to B2B2C.
    ''' </summary>
    Private Sub ChangementZenmelia_1_11_72()

        ' The insert happens only when no Rapports row has this Ident, so running the step again
        ' does not add a second BordereauPolice report.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'BordereauPolice';") = 0 Then
            ' Inside the MySQL literals, \r\n becomes a line break and \' becomes a quote. The
            ' stored SelectColumns and Tables text match what ChangementIxmelix_1_11_72 writes
            ' later, except for the Financement and CDPSF columns and the Financiers join. The row
            ' groups by client and policy, orders by NoPolice, and uses LCSC.GroupFacture in its
            ' Where field.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " & vbCrLf & _
                  "values('0','BordereauPolice','Bordereau & Polices','Slip & Fonts',NULL,NULL,'NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR','NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,AffectationEN,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR','CD.`NomMoyenFR`,\r\nCD.`NomMoyenEN`,\r\nIF(P.`FKMode` = 1,\'A\',\'D\') AS TypePol,\r\nCL.`DescCourtFR`,\r\nCL.`DescCourtEN`,\r\nTRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,\'\')), \' \', TRIM(IFNULL(EP.`Nom`,\'\')))) AS NomProd,\r\nP.`FKFicheClient`,\r\nP.`Solde`,\r\nP.`PoliceNum`,\r\nREPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,\'\')),\' \',TRIM(IFNULL(CC.App,\'\')),\' \', TRIM(IFNULL(CC.Province,\'\')),\' \', TRIM(IFNULL(CC.CodePostal,\'\')))),\'  \',\' \') AS AdressChantier,\r\nTRIM(IFNULL(CC.`Rue`,\'\')) AS RueChantier,\r\nTRIM(IFNULL(CC.App,\'\')) AS AppChantier,\r\nTRIM(IFNULL(CC.CodePostal,\'\')) AS CodePostalChantier,\r\nTRIM(IFNULL(CC.Province,\'\')) AS ProvinceChantier,\r\nIFNULL(CA.`Display_EN`,\'\') AS AffectationEN,\r\nIFNULL(CA.`Display_FR`,\'\') AS AffectationFR,\r\nIFNULL(CT.`Display_EN`,\'\') AS TypeChantierEN,\r\nIFNULL(CT.`Display_FR`,\'\') AS TypeChantierFR,\r\nCONCAT(IFNULL(CM.`Display_EN`,\'\'),IF(CM.`Fixed`,\'\',CONCAT(\': \',CC.MaterielText))) AS MaterielTextEN,\r\nCONCAT(IFNULL(CM.`Display_FR`,\'\'),IF(CM.`Fixed`,\'\',CONCAT(\': \',CC.MaterielText))) AS MaterielTextFR,\r\nP.`NoPolice`, \r\nTRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,\'\')), \' \', TRIM(IFNULL(C.`Nom`,\'\')))) AS Nom,\r\nC.`Rue`,\r\nC.`Ville`,\r\nC.`Province`,\r\nC.`CodePostal`,\r\nCP.`LimParSin`,\r\nCP.`LimParYear`,\r\nCP.`Franchise`,\r\nCP.`NbRepresentant`,\r\nCAST(P.`DateEffective` AS DATE) AS `DateEffective`,\r\nCAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,\r\nSUM(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,\r\nCP.`Flex`,\r\nCP.`PrimeAnnuel`,\r\nSUM(O.`MontantBrut`) AS MontantBrut,\r\nSUM(O.`FDMontant` + O.Honoraire) AS `Frais`,\r\nSUM(O.`MontantTaxe`) AS MontantTaxe,\r\nSUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,\r\nSUM(O.`MontantComiComp`) AS MontantComiComp,\r\nSUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`','Operation AS O\r\nJOIN CieDetails AS CD\r\n  ON CD.PKCieDetail = O.FKCie\r\nJOIN Emetteur AS E\r\n  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.`FKFicheClient` = O.`FKClient`\r\n  AND P.`PoliceNum` = O.`FkPolice`\r\nJOIN Clients AS C\r\n  ON C.`PKClient` = P.`FKAssure`\r\nLEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM\r\n  ON CPM.FKFicheClient = P.`FKFicheClient`\r\n  AND CPM.NoPolice = P.`PoliceNum`\r\nLEFT JOIN CommProp AS CP\r\n  ON CP.`FKFicheClient` = P.`FKFicheClient`\r\n  AND CP.`NoPolice` = P.`PoliceNum`\r\n  AND CP.`DlSequence` = CPM.MaxSequence\r\nLEfT JOIN CommChantier AS CC\r\n  ON CC.`FKFicheClient` = P.`FKFicheClient`\r\n  AND CC.`NoPolice` = P.`PoliceNum`\r\n  AND CC.`DlSequence` = CPM.MaxSequence\r\nLEFT JOIN `CommChantierChoix` AS CA\r\n  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`\r\nLEFT JOIN `CommChantierChoix` AS CT\r\n  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`\r\nLEFT JOIN `CommChantierChoix` AS CM\r\n  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`\r\nLEFT JOIN Employers AS EP\r\n  ON EP.`PKEmployer` = P.`FKEmployer`\r\nLEFT JOIN Classes AS CL\r\n  ON CL.`PKClasse` = P.`FKClasse`','LCSC.GroupFacture','GROUP BY O.FKClient,O.FkPolice',NULL,'ORDER BY P.NoPolice',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Emetteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.Dateop','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-04-13 13:15:06');")
        End If

        ' Call details such as StartTime, AnswerTime, EndTime and Duration are all stored as
        ' VARCHAR(200) text, not as time types. The last four columns are the ones step 69 adds to
        ' tables created before this definition.
        G_DBConnection.CreateTableWhitSql("B2B2C", _
                                         "CREATE TABLE `B2B2C` (" & vbCrLf & _
                                         "  `PKB2B2C` int(11) NOT NULL AUTO_INCREMENT," & vbCrLf & _
                                         "  `Type` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `UniqueID` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `Calling` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `Called` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `EndTime` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `CalledExtension` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `CallerID` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `StartTime` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `AnswerTime` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `Duration` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `Disposition` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `RecordingFile` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `Extension` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `CallerIDNumber` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `CallerIDName` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `IpAddress` varchar(50) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `UpdateDate` timestamp NULL DEFAULT CURRENT_TIMESTAMP," & vbCrLf & _
                                         "  `rawdata` varchar(500) COLLATE utf8_unicode_ci DEFAULT NULL," & vbCrLf & _
                                         "  `FKEmployer` int(11) DEFAULT NULL," & vbCrLf & _
                                         "  `FKFicheClient` int(11) DEFAULT NULL," & vbCrLf & _
                                         "  `FKPolice` int(11) DEFAULT NULL," & vbCrLf & _
                                         "  `FKEmployerTransferer` int(11) DEFAULT NULL," & vbCrLf & _
                                         "  PRIMARY KEY (`PKB2B2C`)" & vbCrLf & _
                                         ") ENGINE=InnoDB AUTO_INCREMENT=1 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")


        ' The column carries a MySQL column comment and is placed AFTER CallerID, among the call
        ' fields rather than at the end of the table.
        G_DBConnection.AddColumnToTable("B2B2C", "AssoClick2Call", "ALTER TABLE `B2B2C` ADD COLUMN `AssoClick2Call` INT(11) NULL  COMMENT 'Association Click2Call' AFTER `CallerID`;", True, "DATABASE()")


        ' The CREATE and both INSERTs go in one multi-statement string. The rows use explicit
        ' keys: 1 maps Result 1 to Vrai/True, and 2 maps Result 0 to Faux/False.
        G_DBConnection.CreateTableWhitSql("TrueFalse", _
                                   "CREATE TABLE `TrueFalse`(  " & vbCrLf & _
                                   "  `PKTrueFalse` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf & _
                                   "  `ValFR` VARCHAR(10)," & vbCrLf & _
                                   "  `ValEN` VARCHAR(10)," & vbCrLf & _
                                   "  `Result` TINYINT(1)," & vbCrLf & _
                                   "  PRIMARY KEY (`PKTrueFalse`)" & vbCrLf & _
                                   ") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;" & vbCrLf & _
                                   "insert into `TrueFalse` (`PKTrueFalse`, `ValFR`, `ValEN`, `Result`) values('1','Vrai','True','1');" & vbCrLf & _
                                   "insert into `TrueFalse` (`PKTrueFalse`, `ValFR`, `ValEN`, `Result`) values('2','Faux','False','0');", "0", "DATABASE()")


    End Sub
    ''' <summary>
    ''' Replaces the BordereauPolice query text in two writes. It keeps the earlier columns and adds
    ''' the Financement short code and CP.CDPSF, and the Tables text gains a LEFT JOIN on Financiers
    ''' for them.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_72()
        Dim Table As String = "BordereauPolice"
        ' Prime removes the Flex percentage before summing: a Prime of 1100 with Flex 10 gives
        ' ROUND(1100/1.10) = 1000. A Flex of -100 divides by zero, which yields NULL in MySQL.
        ' TypePol is 'A' only when FKMode is 1, and otherwise 'D', including when FKMode is NULL.
        ' AdressChantier turns a double space left by one empty part into a single space, and TRIM
        ' drops the edges. MaterielText appends ": " and the free text unless the choice is Fixed,
        ' and CONCAT gives NULL if that text is NULL.
        Dim SelectCol As String = "CD.`NomMoyenFR`," & vbCrLf & _
    "CD.`NomMoyenEN`," & vbCrLf & _
    "IF(P.`FKMode` = 1,'A','D') AS TypePol," & vbCrLf & _
    "CL.`DescCourtFR`," & vbCrLf & _
    "CL.`DescCourtEN`," & vbCrLf & _
    "TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd," & vbCrLf & _
    "P.`FKFicheClient`," & vbCrLf & _
    "P.`Solde`," & vbCrLf & _
    "P.`PoliceNum`," & vbCrLf & _
    "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier," & vbCrLf & _
    "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier," & vbCrLf & _
    "TRIM(IFNULL(CC.App,'')) AS AppChantier," & vbCrLf & _
    "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier," & vbCrLf & _
    "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier," & vbCrLf & _
    "IFNULL(CA.`Display_EN`,'') AS AffectationEN," & vbCrLf & _
    "IFNULL(CA.`Display_FR`,'') AS AffectationFR," & vbCrLf & _
    "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN," & vbCrLf & _
    "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR," & vbCrLf & _
    "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN," & vbCrLf & _
    "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR," & vbCrLf & _
    "P.`NoPolice`, " & vbCrLf & _
    "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom," & vbCrLf & _
    "C.`Rue`," & vbCrLf & _
    "C.`Ville`," & vbCrLf & _
    "C.`Province`," & vbCrLf & _
    "C.`CodePostal`," & vbCrLf & _
    "CP.`LimParSin`," & vbCrLf & _
    "CP.`LimParYear`," & vbCrLf & _
    "CP.`Franchise`," & vbCrLf & _
    "CP.`NbRepresentant`," & vbCrLf & _
    "CAST(P.`DateEffective` AS DATE) AS `DateEffective`," & vbCrLf & _
    "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`," & vbCrLf & _
    "SUM(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime," & vbCrLf & _
    "CP.`Flex`," & vbCrLf & _
    "CP.`PrimeAnnuel`," & vbCrLf & _
    "SUM(O.`MontantBrut`) AS MontantBrut," & vbCrLf & _
    "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`," & vbCrLf & _
    "SUM(O.`MontantTaxe`) AS MontantTaxe," & vbCrLf & _
    "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`," & vbCrLf & _
    "SUM(O.`MontantComiComp`) AS MontantComiComp," & vbCrLf & _
    "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`," & vbCrLf & _
    "IFNULL(FI.ShortCode,'') AS Financement," & vbCrLf & _
    "CP.`CDPSF`"
        ' Financement reads FI, which only the Tables text written next defines. Both writes must
        ' therefore run, or the stored report will refer to an alias it does not join.
        UpdateRapportTable.UpdateTable(Table, SelectCol, UpdateRapportCol.SelectColumns)
        Table = "BordereauPolice"
        ' CPM picks the highest DLSequence for each client and policy, so CP and CC join only that
        ' version. With sequences 1, 2 and 3, only 3 is used. Financiers is a LEFT JOIN, so a
        ' policy without a financier keeps its row and gets Financement ''.
        Dim TableCol As String = "Operation AS O " & vbCrLf & _
    "JOIN CieDetails AS CD " & vbCrLf & _
    "  ON CD.PKCieDetail = O.FKCie " & vbCrLf & _
    "JOIN Emetteur AS E " & vbCrLf & _
    "  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies " & vbCrLf & _
    "JOIN LstCodeSousCodes AS LCSC " & vbCrLf & _
    "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf & _
    "JOIN Polices AS P " & vbCrLf & _
    "  ON P.`FKFicheClient` = O.`FKClient` " & vbCrLf & _
    "  AND P.`PoliceNum` = O.`FkPolice` " & vbCrLf & _
    "JOIN Clients AS C " & vbCrLf & _
    "  ON C.`PKClient` = P.`FKAssure` " & vbCrLf & _
    "LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM " & vbCrLf & _
    "  ON CPM.FKFicheClient = P.`FKFicheClient` " & vbCrLf & _
    "  AND CPM.NoPolice = P.`PoliceNum` " & vbCrLf & _
    "LEFT JOIN CommProp AS CP " & vbCrLf & _
    "  ON CP.`FKFicheClient` = P.`FKFicheClient` " & vbCrLf & _
    "  AND CP.`NoPolice` = P.`PoliceNum` " & vbCrLf & _
    "  AND CP.`DlSequence` = CPM.MaxSequence " & vbCrLf & _
    "LEfT JOIN CommChantier AS CC " & vbCrLf & _
    "  ON CC.`FKFicheClient` = P.`FKFicheClient` " & vbCrLf & _
    "  AND CC.`NoPolice` = P.`PoliceNum` " & vbCrLf & _
    "  AND CC.`DlSequence` = CPM.MaxSequence " & vbCrLf & _
    "LEFT JOIN `CommChantierChoix` AS CA " & vbCrLf & _
    "  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` " & vbCrLf & _
    "LEFT JOIN `CommChantierChoix` AS CT " & vbCrLf & _
    "  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` " & vbCrLf & _
    "LEFT JOIN `CommChantierChoix` AS CM " & vbCrLf & _
    "  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` " & vbCrLf & _
    "LEFT JOIN Employers AS EP " & vbCrLf & _
    "  ON EP.`PKEmployer` = P.`FKEmployer` " & vbCrLf & _
    "LEFT JOIN Classes AS CL " & vbCrLf & _
    "  ON CL.`PKClasse` = P.`FKClasse` " & vbCrLf & _
    "LEFT JOIN `Financiers` AS FI  " & vbCrLf & _
    "  ON FI.`PKFinancier` = P.`FKFinancier`"
        ' Writes the Tables text after SelectColumns, which completes the matched pair for
        ' BordereauPolice.
        UpdateRapportTable.UpdateTable(Table, TableCol, UpdateRapportCol.Tables)
    End Sub

    ''' <summary>
    ''' Runs the two step-74 routines in a fixed order, with ChangementZenmelia_1_11_74 first.
    ''' </summary>
    Private Sub Changement_1_11_74()
        ChangementZenmelia_1_11_74()
        ChangementIxmelix_1_11_74()
    End Sub

    ''' <summary>
    ''' The CREATE, the seeding INSERT and the UPDATE go in one multi-statement string. CodeXML is
    ''' indexed but not unique, so a code value found in several matching source rows gets one row,
    ''' and one Ordre, per occurrence.
    ''' </summary>
    Private Sub ChangementIxmelix_1_11_74()
        ' The table is seeded from EvrorenPublic.CodeCSIOXML, so that schema must be
        ' reachable from the current connection. Only codes whose list name contains
        ' "coverage", whose sub-list name contains "comm", and whose XML value is not NULL are
        ' copied. They are inserted in order of their French description, so the
        ' AUTO_INCREMENT keys follow that order. Ordre then starts equal to the key but is a
        ' separate column, so it can be changed without touching the key.
        G_DBConnection.CreateTableWhitSql("CommCouvertureOrdre", "CREATE TABLE `CommCouvertureOrdre`(`PKCommCouvertureOrdre` INT(11) NOT NULL AUTO_INCREMENT," & vbCrLf & _
                                       "`CodeXML` VARCHAR(50)," & vbCrLf & _
                                       "`Ordre` INT(11)," & vbCrLf & _
                                       "PRIMARY KEY (`PKCommCouvertureOrdre`)," & vbCrLf & _
                                       "INDEX (`CodeXML`)" & vbCrLf & _
                                       ")ENGINE=InnoDB CHARSET=utf8 COLLATE=utf8_unicode_ci;" & vbCrLf & _
                                       "INSERT INTO CommCouvertureOrdre (CodeXML) SELECT `XML CodeValue` AS CodeXML FROM EvrorenPublic.CodeCSIOXML " & _
                                       " WHERE `Code List Name` LIKE '%coverage%' AND `SubCode List Name` LIKE '%comm%' AND `XML CodeValue` IS NOT NULL" & _
                                       " ORDER BY `Code Description (French Translation)`;" & vbCrLf & _
                                       "UPDATE CommCouvertureOrdre SET Ordre=PKCommCouvertureOrdre;", "0", "DATABASE()")
    End Sub
End Module
