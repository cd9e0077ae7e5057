Partial Public Module Changement_1_16


    ''' <summary>
    ''' Applies a fixed run of schema and report changes in order: a rights column, the TaxeBalance
    ''' report and its texts, column retypes, report column lists for annulee and SommaireLignePol,
    ''' a guarded GL change, an index, the SP_V_InfoChequeGL procedure, and decimal retypes for
    ''' CARLateFees and TempCAR. Only the GL change reads a value before acting. No step checks what
    ''' an earlier helper call returned, so every later step is attempted whatever the earlier ones
    ''' did.
    ''' </summary>
    Private Sub ChangementZenmelia_1_16_50()
        ' Because the column is added with DEFAULT 0, MySQL fills every existing DroitUtilisateurs
        ' row with 0, so all current users start with D_DeleteB2B2C at 0.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_DeleteB2B2C", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_DeleteB2B2C` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Every later TaxeBalance update finds this row by Ident, so it must be inserted first.
        ' The report only selects operations whose Reference is exactly 'Balancement de la taxe
        ' des Polices'. It sums them into one row per NumOperation.
        G_DBConnection.addRapport("TaxeBalance", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)" & vbCrLf &
"values('0','TaxeBalance','Operation de balancement de taxe automatique','Operation de balancement de taxe automatique','Operation de balancement de taxe automatique','Operation de balancement de taxe automatique','NumOperation,FKClient,FkPolice,NoIARD,CodeModule,NomClient,MontantBrut,MontantComiComp,MontantTaxe,Honoraire,FDMontant,Reference','NumOperation,FKClient,FkPolice,NoIARD,CodeModule,NomClient,MontantBrut,MontantComiComp,MontantTaxe,Honoraire,FDMontant,Reference','O.NumOperation,\r\nO.FKClient,\r\nO.FkPolice,\r\nO.NoIARD,\r\nM.CodeModule,\r\nTRIM(CONCAT(TRIM(IFNULL(C.Prenom,\'\')), \' \', TRIM(IFNULL(C.Nom,\'\')))) AS NomClient,\r\nSUM(O.MontantBrut) AS MontantBrut,\r\nSUM(O.MontantComiComp) AS MontantComiComp,\r\nSUM(O.MontantTaxe) AS MontantTaxe,\r\nSUM(Honoraire) AS Honoraire,\r\nSUM(FDMontant) AS FDMontant,\r\nO.Reference','Operation AS O\r\nJOIN Modules AS M\r\n  ON M.PkModule =  O.FKModule\r\nJOIN FicheClient AS FC\r\n  ON FC.PKFicheClient = O.FKClient\r\nJOIN Clients AS C\r\n  ON C.PKClient = FC.FKClient','O.Reference = \'Balancement de la taxe des Polices\'','GROUP BY NumOperation',NULL,'ORDER BY O.FKClient, O.FkPolice',NULL,NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2018-10-04 09:27:13');")


        ' These overwrite the unaccented descriptions from the insert with accented French and
        ' real English text.
        UpdateRapportTable.UpdateTable("TaxeBalance", "Opération de balancement de taxe automatique", UpdateRapportCol.DescFR)
        ' Each call picks the TaxeBalance row by its Ident and one target column through the
        ' UpdateRapportCol value, so the four texts can be changed one at a time.
        UpdateRapportTable.UpdateTable("TaxeBalance", "Operation of automatic tax balancing", UpdateRapportCol.DescEN)
        ' DescTxtFR and DescTxtEN get the same strings as DescFR and DescEN, so each pair stays
        ' identical, as the insert left them.
        UpdateRapportTable.UpdateTable("TaxeBalance", "Opération de balancement de taxe automatique", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("TaxeBalance", "Operation of automatic tax balancing", UpdateRapportCol.DescTxtEN)

        ' Existing rows keep their TypeSin value; only the default becomes 'NC'.
        G_DBConnection.AlterColumnToTable("Sinistres", "TypeSin", "VARCHAR(3)", "ALTER TABLE `Sinistres` CHANGE `TypeSin` `TypeSin` VARCHAR(3) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'NC' NULL;", False)

        ' NOT NULL with a one-space default means inserts that omit NomForm store ' ' rather than
        ' fail.
        G_DBConnection.AlterColumnToTable("EventTemporel", "NomForm", "VARCHAR (100)", "ALTER TABLE `EventTemporel` CHANGE `NomForm` `NomForm` VARCHAR (100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT ' ' NOT NULL;", False)


        ' The new default list has 13 comma-separated field names with no spaces, in the same form
        ' as the ChampsVisibleDefault written by the TaxeBalance insert above.
        UpdateRapportTable.UpdateTable("annulee", "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,PoliceNum,DateEffective,NoPolice,CL_DescCourtFR,CL_DescCourtEN,Acompte,Tel,CodeUtil,E_Nom", UpdateRapportCol.ChampsVisibleDefault)

        ' The Cl_ and G_ prefixes keep apart the columns that both joined tables share by name,
        ' such as DescCourtFR and DescLongEN. Every entry but the last ends in a comma. The vbCrLf
        ' joins only put line breaks into the stored text.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "Cl.Classe AS Cl_Classe," & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
"Cl.DescLongFR AS Cl_DescLongFR," & vbCrLf &
"Cl.DescLongEN AS Cl_DescLongEN," & vbCrLf &
"G.Genre AS G_Genre," & vbCrLf &
"G.DescCourtFR AS G_DescCourtFR," & vbCrLf &
"G.DescCourtEN AS G_DescCourtEN," & vbCrLf &
"G.DescLongFR AS G_DescLongFR," & vbCrLf &
"G.DescLongEN AS G_DescLongEN," & vbCrLf &
"SUM(O.MontantBrut) AS MontantPrime," & vbCrLf &
"SUM(O.MontantComiComp) AS MontantComm", UpdateRapportCol.SelectColumns)

        ' The footer keeps the same aliases in the same order as the SelectColumns above. Text
        ' columns are blanked so only the two sums carry totals; keep both lists in step.
        UpdateRapportTable.UpdateTable("SommaireLignePol", "'' AS Cl_Classe," & vbCrLf &
"'' AS Cl_DescCourtFR," & vbCrLf &
"'' AS Cl_DescCourtEN," & vbCrLf &
"'' AS Cl_DescLongFR," & vbCrLf &
"'' AS Cl_DescLongEN," & vbCrLf &
"'' AS G_Genre," & vbCrLf &
"'' AS G_DescCourtFR," & vbCrLf &
"'' AS G_DescCourtEN," & vbCrLf &
"'' AS G_DescLongFR," & vbCrLf &
"'' AS G_DescLongEN," & vbCrLf &
"SUM(O.MontantBrut) AS MontantPrime," & vbCrLf &
"SUM(O.MontantComiComp) AS MontantComm", UpdateRapportCol.FooterSum)




        ' The alters run only while the FKPourEntity default is not 0. The second statement sets
        ' that default to 0, so a rerun skips both. The GLTransaction change has no check of its
        ' own and depends on this one.
        If G_DBConnection.GetDataScalar("SELECT column_default FROM information_schema.`COLUMNS` WHERE table_name = 'GLOperation' AND table_schema = DATABASE() AND column_name = 'FKPourEntity';", "") <> "0" Then
            ' Both ALTERs are sent in one string joined by vbCrLf, GLTransaction first. If the
            ' GLOperation statement fails after the first one succeeds, the FKPourEntity default
            ' stays non-zero and the next run sends both again; repeating the GLTransaction CHANGE
            ' only restates the same definition.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `GLTransaction` CHANGE `FKGLTransactionAncestor` `FKGLTransactionAncestor` INT (11) NULL;" & vbCrLf &
"ALTER TABLE `GLOperation` CHANGE `FKPourEntity` `FKPourEntity` INT (11) DEFAULT 0 NOT NULL COMMENT 'Lier à la vue GLEntitites';")
        End If

        ' Composite index on FKEmployer then FKSousType, so lookups on FKEmployer alone can use it
        ' as well.
        G_DBConnection.AddIndexToTable("TacheSousTypeOrder", "FKEmployer", "FKEmployer,FKSousType")

        ' SP_V_InfoChequeGL returns cheque rows with the amount spelled out. The amount is split
        ' into three-digit groups, each looked up in ChiffreEnLettre: billions are FLOOR((Amount %
        ' 1000000000000) / 1000000000), then millions, then thousands, then FLOOR(Amount % 1000).
        ' For 1234567.89 the groups are 0, 1, 234 and 567, and the cents string is '89'. A group
        ' with no matching row adds nothing to the text. The first modulo drops any part of the
        ' amount from a trillion up.
        Dim rtTemp As New Routine
        ' In the generated words, millions and billions take a plural suffix unless their group is
        ' 1. A thousands group of 1 prints a bare 'mille'. The hundreds group gains an 's' only
        ' when its word ends in 'cent' with a value above 199, or ends in 'quatre-vingt'; English
        ' adds no plurals. Each RPAD target counts a group's length plus its suffix and a space:
        ' 11, 10 and 7 in French, 9, 9 and 10 in English, and 1 for the hundreds. A missing group
        ' adds 0 through IFNULL, and GREATEST keeps at least 55 characters, padded with '-'.
        With rtTemp
            .ChangeTab = False
            ' PREPARE only accepts a string literal or a user variable, so the finished query is
            ' copied into @pRequete rather than the local pRequete.
            .RoutineType = e_RoutineType.storedproc
            ' pWhere is appended verbatim after the joins, so the caller must supply the WHERE
            ' keyword itself. The select list uses SUM and GROUP_CONCAT, so if pWhere has no GROUP
            ' BY, every matched cheque collapses into one row.
            .RoutineVariables = "(pWhere TEXT)"
            ' The doubled quotes become double quotes in the procedure, which MySQL reads as
            ' string literals unless ANSI_QUOTES is on, so the single quotes inside need no
            ' escaping. FORMAT adds thousands commas: 1234567.89 gives Montant '$1,234,567.89' and
            ' Cents '89'. CELSous compares that cents string numerically, so '05' matches row 5;
            ' when no row matches, the ValeurCent columns end in '00' and CentFR is 'zéro'. The GL
            ' account is FKCodeDestination, or FKCodeSource when that is 0. Retenu adds the pay
            ' accounts and subtracts CodeSourcePaye, so gross 1000 and net 780 give 220.
            .RoutineDefinition = "BEGIN " & vbCrLf &
"DECLARE pRequete TEXT; " & vbCrLf &
"    DECLARE pChampsDefault TEXT; " & vbCrLf &
"     " & vbCrLf &
"    SET pChampsDefault = ""RPAD(TRIM(CONCAT( " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) " & vbCrLf &
vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR , " & vbCrLf &
vbTab & vbTab & vbTab & "  RPAD(TRIM(CONCAT( " & vbCrLf &
"  " & vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  " & vbCrLf &
vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN, " & vbCrLf &
vbTab & vbTab & vbTab & "  CONCAT(RPAD(TRIM(CONCAT( " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ', " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))  " & vbCrLf &
vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR , " & vbCrLf &
vbTab & vbTab & vbTab & "  CONCAT(RPAD(TRIM(CONCAT( " & vbCrLf &
" " & vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',   " & vbCrLf &
vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`))  " & vbCrLf &
" " & vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN, " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%d-%m-%Y') AS DateDebutPayeJMA,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePayeFrom`,'%Y-%m-%d') AS DateDebutPayeAMJ,  " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`, " & vbCrLf &
vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1,  " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2,  " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1,  " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2, " & vbCrLf &
vbTab & vbTab & vbTab & "  FLOOR(GH.Amount) AS Chiffre,  " & vbCrLf &
vbTab & vbTab & vbTab & "  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, " & vbCrLf &
vbTab & vbTab & vbTab & "  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents, " & vbCrLf &
vbTab & vbTab & vbTab & "  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant,  " & vbCrLf &
vbTab & vbTab & vbTab & "  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`NoCheque`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`OrderTo`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`Amount`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`Rue`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`App`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`Ville`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`Province`, " & vbCrLf &
vbTab & vbTab & vbTab & "  GH.`CodePostal`, " & vbCrLf &
"  " & vbTab & vbTab & vbTab & "  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,0)) AS MontantBrut, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeCommission = GC.PKGLCode, GO.Amount,0)) AS MontantCommission," & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed, " & vbCrLf &
" " & vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv, " & vbCrLf &
vbTab & vbTab & vbTab & "  SUM(IF(GC.PKGLCode IN (GCF.ComptePayeClientRegulier,GCF.ComptePayeCommission), GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu," & vbTab & vbTab & vbTab & "   " & vbCrLf &
vbTab & vbTab & vbTab & "  IFNULL(GT.`NombreHeure`,0) AS NombreHeure, " & vbCrLf &
vbTab & vbTab & vbTab & "GROUP_CONCAT(DISTINCT CONCAT(REPLACE(REPLACE(IFNULL(GI.Numero,''),'@','#'),';',','),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture""; " & vbCrLf &
vbTab & vbTab & vbTab & "   " & vbCrLf &
vbTab & "SET pRequete = ""FROM GLCheque AS GH " & vbCrLf &
vbTab & vbTab & vbTab & "JOIN GLOperation AS GO " & vbCrLf &
vbTab & vbTab & vbTab & "  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`) " & vbCrLf &
vbTab & vbTab & vbTab & "JOIN GLTransaction AS GT " & vbCrLf &
vbTab & vbTab & vbTab & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction " & vbCrLf &
vbTab & vbTab & vbTab & "JOIN GLCode AS GC " & vbCrLf &
vbTab & vbTab & vbTab & "  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination) " & vbCrLf &
vbTab & vbTab & vbTab & "JOIN GLConfiguration AS GCF " & vbCrLf &
vbTab & vbTab & vbTab & "  ON GCF.FKGLGestion = GC.FKGLGestion " & vbCrLf &
vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil " & vbCrLf &
vbTab & vbTab & vbTab & "  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000) " & vbCrLf &
vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil " & vbCrLf &
vbTab & vbTab & vbTab & "  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000) " & vbCrLf &
vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho " & vbCrLf &
vbTab & vbTab & vbTab & "  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000) " & vbCrLf &
vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent " & vbCrLf &
vbTab & vbTab & vbTab & "  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000)) " & vbCrLf &
vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous  " & vbCrLf &
vbTab & vbTab & vbTab & "  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) " & vbCrLf &
"           LEFT JOIN GLInvoice AS GI " & vbCrLf &
"             ON GI.PKGLInvoice = GT.FKGLInvoice""; " & vbCrLf &
vbTab & vbTab & vbTab & "   " & vbCrLf &
vbTab & "SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);" & vbCrLf &
"                     " & vbCrLf &
"        PREPARE stmt FROM @pRequete; " & vbCrLf &
vbTab & "EXECUTE stmt; " & vbCrLf &
"END"
            ' AddToDictio receives rtTemp, with the procedure name SP_V_InfoChequeGL, only after
            ' all four properties above are set, so any change to the routine belongs above this
            ' call.
            AddToDictio("SP_V_InfoChequeGL", rtTemp)
        End With


        ' The statement retypes every amount column in one ALTER, though only Interest is named to
        ' the helper. Names such as `0-30` and `90+` must stay backquoted or MySQL reads them as
        ' expressions.
        G_DBConnection.AlterColumnToTable("CARLateFees", "Interest", "DECIMAL(15,2)", "ALTER TABLE `CARLateFees`" & vbCrLf &
"  CHANGE `Interest` `Interest` DECIMAL(15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Honoraire` `Honoraire` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `FraisDivers` `FraisDivers` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Future` `Future` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Total` `Total` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Acompte` `Acompte` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `0-30` `0-30` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `30-60` `30-60` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `60-90` `60-90` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90+` `90+` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90-` `90-` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `SoldeFutTot` `SoldeFutTot` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `PostDate` `PostDate` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `PostDateAcompte` `PostDateAcompte` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `SoldeFuture` `SoldeFuture` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `SoldeTotal` `SoldeTotal` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde0-30` `Solde0-30` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde30-60` `Solde30-60` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde60-90` `Solde60-90` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `solde90+` `solde90+` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `FuturePos` `FuturePos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `FutureNeg` `FutureNeg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90+Pos` `90+Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90+Neg` `90+Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `60-90Pos` `60-90Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `60-90Neg` `60-90Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `30-60Pos` `30-60Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `30-60Neg` `30-60Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `0-30Pos` `0-30Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `0-30Neg` `0-30Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL;", False)

        ' Retypes the TempCAR balance columns to the same DECIMAL(15, 2) as the matching
        ' CARLateFees columns.
        G_DBConnection.AlterColumnToTable("TempCAR", "SoldeFuture", "DECIMAL(15,2)", "ALTER TABLE `TempCAR`" & vbCrLf &
"  CHANGE `SoldeFuture` `SoldeFuture` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde0-30` `Solde0-30` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde30-60` `Solde30-60` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `Solde60-90` `Solde60-90` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `solde90+` `solde90+` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `FuturePos` `FuturePos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `FutureNeg` `FutureNeg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90+Pos` `90+Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `90+Neg` `90+Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `60-90Pos` `60-90Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `60-90Neg` `60-90Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `30-60Pos` `30-60Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `30-60Neg` `30-60Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `0-30Pos` `0-30Pos` DECIMAL (15, 2) DEFAULT 0.00 NULL," & vbCrLf &
"  CHANGE `0-30Neg` `0-30Neg` DECIMAL (15, 2) DEFAULT 0.00 NULL;", False)

        ' The backquotes keep the double dash part of the column name.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--B2B2CDemandeAppelManquant", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--B2B2CDemandeAppelManquant` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")


    End Sub


    ''' <summary>
    ''' Runs the Zenmelia steps before the Ixmelix steps for 1.16.70.
    ''' </summary>
    Private Sub changement_1_16_70()

        ' ChangementMaxime_1_16_70 always runs before ChangementIxmelix_1_16_70; keep this order
        ' if the second step relies on anything the first one creates.
        ChangementMaxime_1_16_70()
        ChangementIxmelix_1_16_70()

    End Sub

End Module
