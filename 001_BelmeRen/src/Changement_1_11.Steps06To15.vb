Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports ConnectionDll
Imports ConnectionDll.Connection
Imports BelmeRen.mEvroren

Partial Public Module Changement_1_11


    ''' <summary>
    ''' Updates report texts and filters and installs the cheque procedure.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_06()
        ' pName, pText and pColumn are reused by every report change below. Each block sets all
        ' three and then calls UpdateRapportTable.UpdateTable, so a block that skipped an
        ' assignment would pass the previous block's value.
        Dim pName As String
        Dim pText As String
        ' pColumn picks which column of the named report row receives pText. This method writes to
        ' DescEN, DescFR and Where.
        Dim pColumn As UpdateRapportCol

        ' The first two changes replace English descriptions. This method does not check that a
        ' report name exists, so what happens with an unknown name depends on UpdateTable.
        pName = "BordereauPolice"
        pText = "Slip & Fonts"
        pColumn = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)
        pName = "ProfAjout"
        pText = "List of occupations added"
        pColumn = UpdateRapportCol.DescEN
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)
        ' This change goes to DescFR, not DescEN, so only the French label of
        ' profils_agence_summary changes.
        pName = "profils_agence_summary"
        pText = "Sommaire profil d'agence"
        pColumn = UpdateRapportCol.DescFR
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

        pName = "ConcilliationBancaire"
        ' {0} and {1} bound DatePeriode and are already quoted here, so they must be inserted
        ' unquoted. {2} is the GL code and {3} the gestion.
        pText = "WHERE GO.DatePeriode BETWEEN '{0}' AND '{1}'" & vbCrLf &
                "AND GC.PKGLCode = {2}" & vbCrLf &
                "AND GC.FKGLGestion = {3}"
        ' Where replaces the report's filter text rather than a label, so the placeholders above
        ' stay literal in the stored row.
        pColumn = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

        ' SP describes one routine. Its members are set one by one below, and the whole value is
        ' handed to AddToDictio under the name SP_V_InfoChequeGL. The FROM text starts at GLCheque
        ' GH and reaches operations through FIND_IN_SET, so GH.FKGLTransaction holds a
        ' comma-separated list of transaction keys. Each operation's GL code is its destination
        ' code, or its source code when the destination is 0. That code's FKGLGestion selects the
        ' GLConfiguration row whose payroll accounts the sums compare against. Invoices are
        ' left-joined, so a transaction without one still appears.
        Dim SP As Routine
        SP.ChangeTab = False
        ' The date columns come in several forms. DateAMJ and DateJMA use a two-digit year, and
        ' the DateFinPer and DatePeriodePaye columns use four. Annee1 to Jour2 each hold a single
        ' digit of the four-digit year, month and day of GH.Date, so 2024-03-07 gives 2, 0, 2, 4,
        ' 0, 3, 0, 7.
        SP.RoutineType = e_RoutineType.StoredProc
        ' pWhere is the only parameter. It is appended after the FROM text exactly as given, so it
        ' must carry its own WHERE keyword and any GROUP BY. A NULL pWhere makes CONCAT return
        ' NULL, leaving no statement to prepare.
        SP.RoutineVariables = "(pWhere TEXT)"
        ' The amount is spelled out by splitting its integer part into three-digit groups.
        ' Billions are Amount mod 10^12 divided by 10^9, then come millions, thousands and the
        ' last three digits. Each group is looked up by key in EvrorenPublic.ChiffreEnLettre, and
        ' the two cents digits of FORMAT(Amount,2) form a fifth lookup. For 2300.45 the keys are 2
        ' for thousands, 300 for units and '45' for cents. The billions and millions keys are 0
        ' and add text only if row 0 exists. In French, milliard and million take an 's' above 1,
        ' and a thousands key of 1 gives just 'mille'.
        SP.RoutineDefinition = "BEGIN" & vbCrLf &
            "DECLARE pRequete TEXT;" & vbCrLf &
            "    DECLARE pChampsDefault TEXT;" & vbCrLf &
            "    " & vbCrLf &
            "    SET pChampsDefault = ""RPAD(TRIM(CONCAT(" & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' '," & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))" & vbCrLf &
            vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ," & vbCrLf &
            vbTab & vbTab & vbTab & "  RPAD(TRIM(CONCAT(" & vbCrLf &
            "  " & vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) " & vbCrLf &
            vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN," & vbCrLf &
            vbTab & vbTab & vbTab & "  CONCAT(RPAD(TRIM(CONCAT(" & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' '," & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) " & vbCrLf &
            vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00'))AS ValeurCentFR ," & vbCrLf &
            vbTab & vbTab & vbTab & "  CONCAT(RPAD(TRIM(CONCAT(" & vbCrLf &
            " " & vbTab & vbTab & vbTab & "    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  " & vbCrLf &
            vbTab & vbTab & vbTab & "    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) " & vbCrLf &
            " " & vbTab & vbTab & vbTab & "    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(CELSous.`PKChiffreEnLettre`,'00')) AS ValeurCentEN," & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GH.`Date`,'%y-%m-%d') AS DateAMJ, " & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GH.`Date`,'%d-%m-%y') AS DateJMA, " & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS DateFinPerJMA, " & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS DateFinPerAMJ, " & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1, " & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2, " & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1, " & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2," & vbCrLf &
            vbTab & vbTab & vbTab & "  FLOOR(GH.Amount) AS Chiffre, " & vbCrLf &
            vbTab & vbTab & vbTab & "  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR," & vbCrLf &
            vbTab & vbTab & vbTab & "  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents," & vbCrLf &
            vbTab & vbTab & vbTab & "  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant, " & vbCrLf &
            vbTab & vbTab & vbTab & "  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`NoCheque`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`OrderTo`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`Amount`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`Rue`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`App`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`Ville`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`Province`," & vbCrLf &
            vbTab & vbTab & vbTab & "  GH.`CodePostal`," & vbCrLf &
            "  " & vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,0)) AS MontantBrut," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed," & vbCrLf &
            " " & vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv," & vbCrLf &
            vbTab & vbTab & vbTab & "  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu," & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y-%m-%d') AS `DatePeriodePayeAMJ`," & vbCrLf &
            vbTab & vbTab & vbTab & "  DATE_FORMAT(GT.`DatePeriodePaye`,'%d-%m-%Y') AS `DatePeriodePayeJMA`," & vbCrLf &
            vbTab & vbTab & vbTab & "  IFNULL(GT.`NombreHeure`,0) AS NombreHeure," & vbCrLf &
            "             GROUP_CONCAT(DISTINCT CONCAT(IFNULL(GI.Numero,''),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture"";" & vbCrLf &
            vbTab & vbTab & vbTab & "  " & vbCrLf &
            vbTab & "SET pRequete = ""FROM GLCheque AS GH" & vbCrLf &
            vbTab & vbTab & vbTab & "JOIN GLOperation AS GO" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`)" & vbCrLf &
            vbTab & vbTab & vbTab & "JOIN GLTransaction AS GT" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON GO.`FKGLTransaction` = GT.PKGLTransaction" & vbCrLf &
            vbTab & vbTab & vbTab & "JOIN GLCode AS GC" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination)" & vbCrLf &
            vbTab & vbTab & vbTab & "JOIN GLConfiguration AS GCF" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON GCF.FKGLGestion = GC.FKGLGestion" & vbCrLf &
            vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000)" & vbCrLf &
            vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000)" & vbCrLf &
            vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000)" & vbCrLf &
            vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent" & vbCrLf &
            vbTab & vbTab & vbTab & "  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000))" & vbCrLf &
            vbTab & vbTab & vbTab & "LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous " & vbCrLf &
            vbTab & vbTab & vbTab & "  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1)" & vbCrLf &
            "           LEFT JOIN GLInvoice AS GI" & vbCrLf &
            "             ON GI.PKGLInvoice = GT.FKGLInvoice"";" & vbCrLf &
            vbTab & vbTab & vbTab & "  " & vbCrLf &
            vbTab & "SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);" & vbCrLf &
            "                    " & vbCrLf &
            "        PREPARE stmt FROM @pRequete;" & vbCrLf &
            vbTab & "EXECUTE stmt;" & vbCrLf &
            "END"
        ' Each words column is right-padded with '-' to at least 55 characters. A present group
        ' adds its word length plus its suffix and a space: 11 for milliards, 10 for millions, 7
        ' for mille, or 9, 9 and 10 in English. A missing group adds 0, and one more is added at
        ' the end. A units word of length 10 alone gives 11, so the padding stays at 55. The
        ' ValeurCent columns then append the cents key, or '00' when no cents row matched.
        pName = "SP_V_InfoChequeGL"
        ' The payroll columns sum operation amounts by the configured account their GL code
        ' matches. AE, RQAP and RRQ take the total account minus the employer account, and Retenu
        ' is the MontantBrut account minus the MontantNet account. The fixed text has no GROUP BY,
        ' so these SUMs and the invoice GROUP_CONCAT fold every matched row into one unless pWhere
        ' adds grouping.
        AddToDictio(pName, SP)

        ' This filter has no status test, so operations pass whatever their LCP.Code. The text is
        ' stored raw and only works inside a report query that defines the aliases LCSC and O.
        pName = "conciliation"
        pText = "LCSC.`GroupFacture` = 1 and O.Code <> 'DIV' AND O.MontantBrut <> 0"
        pColumn = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

        pName = "conciliationPaye"
        ' Same base as conciliation, restricted to status code 'P'.
        pText = "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code = 'P' AND O.MontantBrut <> 0"
        ' All three conciliation filters go to the Where column, so each replaces its report's
        ' filter outright.
        pColumn = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

        pName = "conciliationAPaye"
        ' Unpaid group-invoice operations due no later than one month from now. Like the two
        ' filters above, it excludes DIV and zero gross amounts.
        pText = "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code <> 'P' AND O.DatePeriode<=ADDDATE(NOW(), INTERVAL 1 MONTH) AND O.MontantBrut <> 0"
        pColumn = UpdateRapportCol.Where
        ' conciliationPaye and conciliationAPaye split the base filter on LCP.Code = 'P' or not. A
        ' NULL LCP.Code fails both tests, and APaye also drops operations dated more than a month
        ' ahead, so the two results need not add up to conciliation's.
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

    End Sub

    ''' <summary>
    ''' Table changes run before the stored procedure is installed.
    ''' </summary>
    Private Sub Changement_1_11_10()
        ChangementMaxime_1_11_10()
        ChangementStoredProc_1_11_10()
    End Sub

    ''' <summary>
    ''' Creates AssoSucGL, which is keyed by branch and control name with an optional GL code. It
    ''' then changes two column types and replaces the SommaireComptab footer total. Only
    ''' FKSuccursale is NOT NULL, so CtrlName and FKGLCode may be empty in any row.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_10()
        ' The composite index serves lookups by branch alone or by branch and control name.
        G_DBConnection.CreateTableWhitSql("AssoSucGL", "CREATE TABLE `AssoSucGL`(`PKAssoSucGL` INT(11) NOT NULL AUTO_INCREMENT,`FKSuccursale` INT(11) NOT NULL,`CtrlName` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci,`FKGLCode` INT(11),PRIMARY KEY (`PKAssoSucGL`),  INDEX (`FKSuccursale`, `CtrlName`));", "0", "DATABASE()")
        ' Widens the branch name to 200 utf8 characters and keeps it nullable.
        G_DBConnection.AlterColumnToTable("AutoProp", "AgenceNom", "varchar(200)", "alter table `AutoProp` change `AgenceNom` `AgenceNom` varchar(200) character set utf8 collate utf8_unicode_ci NULL  comment 'Nom Succurcale'", False)
        ' In SMALLINT(4) the (4) is only a display width, so values still range from -32768 to
        ' 32767. NULL stays allowed, and DEFAULT 0 applies only to rows inserted without a value.
        G_DBConnection.AlterColumnToTable("Succursales", "TacheAutomatiqueSurFusionDelais", "SMALLINT(4)", "ALTER TABLE `Succursales` CHANGE `TacheAutomatiqueSurFusionDelais` `TacheAutomatiqueSurFusionDelais` SMALLINT(4) DEFAULT 0 NULL;", False)

        Dim pName As String = "SommaireComptab"
        ' Footer total per row is gross plus tax, plus honoraire, plus FDMontant, cast to
        ' DECIMAL(12,2). Gross plus tax is zeroed for TypePol 'D' outside E, M, J, T and ACP, and
        ' for DUP and D. Honoraire is skipped for PRE, and a NULL honoraire or FDMontant counts as
        ' 0. For example, 100 + 9 + 20 + 5 gives 134.00; the same amounts under PRE give 114.00.
        Dim pText As String = "'' AS Text," & vbCrLf &
        "SUM(CAST(IF(((O.`TypePol`='D' AND O.`Code` NOT IN ('E','M','J','T','ACP')) OR `O`.`Code`='DUP' OR `O`.`Code`='D') ,0,(`O`.`MontantBrut` + `O`.`MontantTaxe`)) + IF(O.Code = 'PRE' , 0,IFNULL(O.Honoraire, 0)) + IFNULL(`O`.`FDMontant`, 0) AS DECIMAL (12, 2))) AS Total"
        ' FooterSum targets the report's footer totals, not its filter or labels. The text
        ' supplies two expressions: an empty Text column and Total.
        Dim pColumn As UpdateRapportCol = UpdateRapportCol.FooterSum
        UpdateRapportTable.UpdateTable(pName, pText, pColumn)

    End Sub

    ''' <summary>
    ''' Taches is joined to MinMax on Premier, so the outer Taches row is the chain's first task and
    ''' EndTache is its last. For a chain of one task both are the same row, so Creator and Closer
    ''' are the same employer and CountTache is 1.
    ''' </summary>
    Private Sub ChangementStoredProc_1_11_10()
        Dim SP As Routine = Nothing
        SP.ChangeTab = False
        SP.RoutineType = e_RoutineType.StoredProc
        ' pChamps is trimmed and compared to '', so blank or space-only text selects the default
        ' columns. A NULL pChamps fails that test and takes the ELSE branch. A NULL in any of the
        ' four arguments makes CONCAT return NULL, so callers pass '' for clauses they do not
        ' need.
        SP.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each memo chain (same NoMemoOriginal) becomes one row. The lowest PkTache gives the
        ' creator and the highest gives the closer, client and policy. CountTache and the first
        ' and last DateModifier come from MinMax. A regular policy is matched on number and
        ' client. A life policy is matched after removing 'V' from FKPolice, and P's number is
        ' preferred over PV's. Creator and Closer are inner joins, so a chain whose employer row
        ' is missing drops out. Clauses are appended as pWhere, pGroup, pOrder.
        SP.RoutineDefinition = "BEGIN" & vbCrLf &
             vbCrLf &
             "DECLARE pRequete TEXT;" & vbCrLf &
             "DECLARE pChampsDefault TEXT;" & vbCrLf &
             vbCrLf &
             "SET pChampsDefault = ""Creator.Prenom AS CreatorPrenom," & vbCrLf &
             vbTab & "Creator.Nom AS CreatorNom," & vbCrLf &
             vbTab & "CONCAT(Creator.Prenom, ' ', Creator.Nom) AS CreatorNomPrenom," & vbCrLf &
             vbTab & "Closer.Prenom AS CloserPrenom," & vbCrLf &
             vbTab & "Closer.Nom AS CloserNom," & vbCrLf &
             vbTab & "CONCAT(Closer.Prenom, ' ', Closer.Nom) AS CloserNomPrenom," & vbCrLf &
             vbTab & "MinMax.*," & vbCrLf &
             vbTab & "EndTache.FKFicheClient," & vbCrLf &
             vbTab & "EndTache.FKPolice," & vbCrLf &
             vbTab & "IFNULL(P.NoPolice,PV.`NoPolice`) AS NoPolice," & vbCrLf &
             vbTab & "C.Prenom AS ClientPrenom," & vbCrLf &
             vbTab & "C.Nom AS ClientNom," & vbCrLf &
             vbTab & "CONCAT(C.Nom, ' ', C.Prenom) AS ClientNomPrenom," & vbCrLf &
             vbTab & "CONCAT(C.Prenom, ' ', C.Nom) AS ClientPrenomNom"";" & vbCrLf &
             vbCrLf &
             "SET pRequete = ""FROM Taches" & vbCrLf &
             vbTab & "JOIN (SELECT MIN(PkTache) AS Premier, MAX(PkTache) AS Dernier, MIN(DateModifier) AS PremierDate," & vbCrLf &
             vbTab & vbTab & vbTab & "      MAX(DateModifier) AS DernierDate, COUNT(PkTache) AS CountTache" & vbCrLf &
             vbTab & vbTab & "     FROM     Taches" & vbCrLf &
             vbTab & vbTab & "     GROUP BY NoMemoOriginal) AS MinMax" & vbCrLf &
             vbTab & "  ON MinMax.Premier = Taches.PkTache" & vbCrLf &
             vbTab & "JOIN Taches AS EndTache" & vbCrLf &
             vbTab & "  ON EndTache.PkTache = MinMax.Dernier" & vbCrLf &
             vbTab & "JOIN Employers AS Creator" & vbCrLf &
             vbTab & "  ON Taches.FKEmployerDeQui = Creator.PKEmployer" & vbCrLf &
             vbTab & "JOIN Employers AS Closer" & vbCrLf &
             vbTab & "  ON EndTache.FKEmployerDeQui = Closer.PKEmployer" & vbCrLf &
             vbTab & "LEFT JOIN Polices AS P" & vbCrLf &
             vbTab & "  ON EndTache.FKPolice = P.PoliceNum " & vbCrLf &
             vbTab & "  AND EndTache.FKFicheClient = P.FKFicheClient" & vbCrLf &
             vbTab & "LEFT JOIN PoliceVie AS PV" & vbCrLf &
             vbTab & "  ON PV.`FKFicheClient` = EndTache.`FKFicheClient`" & vbCrLf &
             vbTab & "  AND PV.`PoliceNum` = REPLACE(EndTache.`FKPolice`,'V','')" & vbCrLf &
             vbTab & "LEFT JOIN Succursales AS S" & vbCrLf &
             vbTab & "  ON P.FKSuccursales = S.ID" & vbCrLf &
             vbTab & "LEFT JOIN FicheClient AS FC" & vbCrLf &
             vbTab & "  ON FC.PKFicheClient = EndTache.FKFicheClient" & vbCrLf &
             vbTab & "LEFT JOIN Clients AS C" & vbCrLf &
             vbTab & "  ON C.PKClient = FC.FKClient"";" & vbCrLf &
             vbCrLf &
             "  IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
             "  ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
             "  END IF;" & vbCrLf &
             "          " & vbCrLf &
             "  PREPARE stmt FROM @pRequete;" & vbCrLf &
             vbCrLf &
             "  EXECUTE stmt;" & vbCrLf &
             "END"
        ' Succursales S is joined but no default column reads it. Its columns are reachable only
        ' through pChamps, pWhere, pGroup or pOrder.
        Dim pName As String = "SP_V_TacheStatistique"
        AddToDictio(pName, SP)
    End Sub

    ''' <summary>
    ''' 1.11.12 applies column and index changes first, then rebuilds SP_V_HistoriqueSomme, then
    ''' changes the type of VersementsDetails.Part.
    ''' </summary>
    Private Sub Changement_1_11_12()
        ChangementMaxime_1_11_12()
        ChangementStoredProc_1_11_12()
        ChangementDavid_1_11_12()
    End Sub

    ''' <summary>
    ''' The default columns mix SUMs with plain columns, so pGroup decides how many rows come back.
    ''' With no GROUP BY, every filtered operation folds into one row and the plain columns come
    ''' from one of them. With GROUP BY NumOperation the sums, Debit and Credit are computed per
    ''' operation number.
    ''' </summary>
    Private Sub ChangementStoredProc_1_11_12()
        Dim SP As Routine = Nothing
        SP.ChangeTab = False
        SP.RoutineType = e_RoutineType.StoredProc
        ' The four parameters follow the same assembly rule as SP_V_TacheStatistique. pChamps
        ' picks the columns, and pWhere, pGroup and pOrder are appended after the FROM text.
        SP.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Builds SP_V_HistoriqueSomme. The signed total is gross plus tax, plus honoraires, plus
        ' FDMontant. Gross plus tax counts 0 for TypePol 'D' with codes N, P, Q, R, X, A or DEP,
        ' and for ACP or PRE. Debit shows a total of at least 1e-8 and Credit shows a total of at
        ' most -1e-8, negated. A zero total leaves both NULL, and DUP, ACP, PRE and those TypePol
        ' 'D' codes are always NULL in both. For example, gross 100, tax 15 and honoraire 10 give Debit 125.00; gross -100
        ' and tax -15 give Credit 115.00. TransactionFR/EN pad NumOperation to 4 characters, so 12
        ' becomes '0012'; LPAD cuts longer numbers to 4. '#' marks operations tied to a download
        ' or a financing transfer. pWhere, pGroup and pOrder are concatenated in that order and
        ' must each carry their own keyword; an empty or blank pChamps selects the default
        ' columns.
        SP.RoutineDefinition = "BEGIN " & vbCrLf &
            vbCrLf &
            "DECLARE pRequete TEXT; " & vbCrLf &
            "DECLARE pChampsDefault TEXT; " & vbCrLf &
            " " & vbCrLf &
            "SET pChampsDefault = ""  " & vbCrLf &
            "`O`.`PkOperation`         AS `PkOperation`, " & vbCrLf &
            "`O`.`FKClient`            AS `FKClient`, " & vbCrLf &
            "`O`.`Reference`           AS `Reference`, " & vbCrLf &
            "SUM(`O`.`MontantBrut`)    AS `MontantBrut`, " & vbCrLf &
            "SUM(`O`.`MontantTaxe`)    AS `MontantTaxe`, " & vbCrLf &
            "`O`.`NumOperation`        AS `NumOperation`, " & vbCrLf &
            "`O`.`RenversementNumOper` AS `RenversementNumOper`, " & vbCrLf &
            "`O`.`Renverse`            AS `Renverse`, " & vbCrLf &
            "`O`.`Code`                AS `Code`, " & vbCrLf &
            "`O`.`SousCode`            AS `SousCode`, " & vbCrLf &
            "`O`.`FKTAF`               AS `FKTAF`, " & vbCrLf &
            "`O`.`FKSuccursale`        AS `Succursale`, " & vbCrLf &
            "`O`.`FKModule`            AS `Module`, " & vbCrLf &
            "`O`.`RaisonCode`          AS `RaisonCode`," & vbCrLf &
            "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, " & vbCrLf &
            "`LCS`.`DescFR`            AS `DescFR`, " & vbCrLf &
            "`LCS`.`DescEN`            AS `DescEN`, " & vbCrLf &
            "CAST(`O`.`DateEff` AS DATE) AS `DateEff`, " & vbCrLf &
            "`O`.`NoFacture`           AS `Fact/Ojc`, " & vbCrLf &
            "CAST(`O`.`DateOp` AS DATE) AS `DateOp`, " & vbCrLf &
            "`O`.`NoIARD`              AS `Police`, " & vbCrLf &
            "`O`.`FkPolice`            AS `Num`, " & vbCrLf &
            "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, " & vbCrLf &
            "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, " & vbCrLf &
            "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, " & vbCrLf &
            "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, " & vbCrLf &
            "SUM(`O`.`NonTaxable`)     AS `NonTaxable`, " & vbCrLf &
            "SUM(`O`.`Honoraire`)      AS `Honoraire`, " & vbCrLf &
            "SUM(`O`.`FDMontant`)      AS `FDMontant`, " & vbCrLf &
            "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, " & vbCrLf &
            "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`," & vbCrLf &
            "`O`.`TypePol`             AS `TypePol`, " & vbCrLf &
            "E.CodeUtil  AS E_Code," & vbCrLf &
            "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom," & vbCrLf &
            "P.CodeUtil  AS P_Code," & vbCrLf &
            "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom," & vbCrLf &
            "IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; " & vbCrLf &
            vbCrLf &
            "SET pRequete = "" " & vbCrLf &
            "FROM `Operation` `O` " & vbCrLf &
            "LEFT JOIN `Genres` `G` " & vbCrLf &
            "  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbCrLf &
            "LEFT JOIN `Classes` `C` " & vbCrLf &
            "  ON `O`.`FKClasse` = `C`.`PKClasse`" & vbCrLf &
            "LEFT JOIN `LstCodeSousCodes` `LCS` " & vbCrLf &
            "  ON `O`.`Code` = `LCS`.`Code` " & vbCrLf &
            "  AND `O`.`SousCode` = `LCS`.`SousCode`" & vbCrLf &
            "LEFT JOIN Employers AS E " & vbCrLf &
            "  ON E.PKEmployer = O.PKUser" & vbCrLf &
            "LEFT JOIN Employers AS P " & vbCrLf &
            "  ON P.PKEmployer = O.PkProducteur"";" & vbCrLf &
            vbCrLf &
            " IF TRIM(pChamps) = """" THEN " & vbCrLf &
            "  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
            " ELSE " & vbCrLf &
            "  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
            " END IF;                     " & vbCrLf &
            " " & vbCrLf &
            " PREPARE stmt FROM @pRequete; " & vbCrLf &
            " EXECUTE stmt; " & vbCrLf &
            " END"
        ' TauxComiUsed lists each distinct commission rate in the group, taking NewTauxComiComp
        ' where it is set and TauxComiComp otherwise. E_ and P_ columns read the employers behind
        ' PKUser and PkProducteur. Both joins are LEFT joins, so a missing employer leaves E_Code
        ' or P_Code NULL and makes the name ', '.
        Dim pName As String = "SP_V_HistoriqueSomme"
        AddToDictio(pName, SP)

    End Sub

    ''' <summary>
    ''' Adds a nullable Operation.FKInfoBanque and a Succursales flag, then single-column indexes on
    ''' Cies.CodeIBM, Downloads.Statut, DownloadConfig.FKCieDetail and LstStatut.Code.
    ''' </summary>
    Private Sub ChangementMaxime_1_11_12()
        ' Nullable, so existing operations keep NULL.
        G_DBConnection.AddColumnToTable("Operation", "FKInfoBanque", "ALTER TABLE `Operation` ADD COLUMN `FKInfoBanque` INT(11) NULL AFTER `FKTAF`;", True, "DATABASE()")
        ' Every AddIndexToTable call here passes the column name as both the second and third
        ' argument, as ChangementIxmelix_1_11_43 does.
        G_DBConnection.AddIndexToTable("Cies", "CodeIBM", "CodeIBM")
        G_DBConnection.AddIndexToTable("Downloads", "Statut", "Statut")
        G_DBConnection.AddIndexToTable("DownloadConfig", "FKCieDetail", "FKCieDetail")
        ' New rows default to 0.
        G_DBConnection.AddColumnToTable("Succursales", "GLTransfertRdy", "ALTER TABLE `Succursales` ADD COLUMN `GLTransfertRdy` TINYINT(1) DEFAULT 0 NULL AFTER `CodeGL`;", True, "DATABASE()")
        G_DBConnection.AddIndexToTable("LstStatut", "Code", "Code")

    End Sub

    ''' <summary>
    ''' After this change, any stored Part value of 1000 or more, or of -1000 or less, no longer
    ''' fits the column type.
    ''' </summary>
    Private Sub ChangementDavid_1_11_12()
        ' decimal(8,5) keeps 3 integer digits and 5 decimals, so the largest value is 999.99999.
        G_DBConnection.AlterColumnToTable("VersementsDetails", "Part", "decimal(8,5)", "alter table `VersementsDetails` change `Part` `Part` decimal(8,5) NULL ", False)
    End Sub
    ''' <summary>
    ''' 1.11.15 runs the Zenmelia changes, then the stored procedure, then the Operation SousCode
    ''' update.
    ''' </summary>
    Private Sub Changement_1_11_15()
        ChangementZenmelia_1_11_15()
        ChangementStoredProc_1_11_15()
        ChangementDavid_1_11_15()
    End Sub

    Private Sub ChangementDavid_1_11_15()
        ' Resets SousCode from the linked code row, only where that row's SousCode is 'CE'.
        ' Operations whose FKCodeSousCode matches no row, or whose SousCode is NULL (the <> test
        ' is then not true), are left as they are. Running it again changes nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O JOIN `LstCodeSousCodes` AS C ON C.`PKCodeSousCode`= O.FKCodeSousCode SET O.SousCode=C.SousCode WHERE O.SousCode<>C.SousCode AND C.`SousCode`='CE';")
    End Sub

End Module
