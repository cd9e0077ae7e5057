Partial Module Changement_1_19

    ''' <summary>
    ''' Applies the 1.19 upgrade steps: the financial-statement report query, a new CieDetails
    ''' column, compression of AskedRapportLog, the Sinistres.actif default, the SP_V_FactureInfo
    ''' procedure, six payment codes and the QuickMessage types. The compression and the code
    ''' inserts each run only when their check passes.
    ''' </summary>
    Private Sub ChangementMaxime_1_19_01()
        ' Holds the routine descriptor for the SP_V_FactureInfo procedure. It is first assigned
        ' only after the report, column and code-table steps have run. It is then filled property
        ' by property and passed with its name to AddToDictio.
        Dim rt As mEvroren.Routine

        ' Codes with FKTypeCode 1, 3 or 5 get NULL in all four amounts and NeeToBeBold true. For
        ' other codes, the sum goes to AmountST when IncludeInSousTotal is set and to Amount
        ' otherwise, with the other column NULL; the Fiscal pair follows the same rule. Sums for
        ' codes below 5000 are negated: a code 4100 summing to -250 shows 250, while a code 5200
        ' summing to 300 shows 300. IFNULL turns a code with no operations into 0.
        UpdateRapportTable.UpdateTable("EtatResultat",
                           "GC.`Code`, " & vbNewLine &
                           "CONCAT(DeepPrequel,`NAME`) AS `NAME`," & vbNewLine &
                           "IF(NOT FKTypeCode IN (1,3,5),IF(IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS AmountST," & vbNewLine &
                           "IF(NOT FKTypeCode IN (1,3,5),IF(NOT IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.Amount) * -1,0),IFNULL(SUM(GO.Amount),0)),NULL),NULL) AS Amount," & vbNewLine &
                           "IF(NOT FKTypeCode IN (1,3,5),IF(IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.AmountFiscal) * -1,0),IFNULL(SUM(GO.AmountFiscal),0)),NULL),NULL) AS AmountSTFiscal," & vbNewLine &
                           "IF(NOT FKTypeCode IN (1,3,5),IF(NOT IncludeInSousTotal,IF(`Code` < 5000,IFNULL(SUM(GO.AmountFiscal) * -1,0),IFNULL(SUM(GO.AmountFiscal),0)),NULL),NULL) AS AmountFiscal," & vbNewLine &
                           "FKTypeCode, " & vbNewLine &
                           "SousTotalDe, " & vbNewLine &
                           "SousTotalA, " & vbNewLine &
                           "IncludeInSousTotal," & vbNewLine &
                           "(FKTypeCode IN (1,3,5)) AS NeeToBeBold",
                           UpdateRapportCol.SelectColumns)
        ' Each GL operation enters the derived table twice. Once it appears under its source code
        ' with the amount negated and FKCodeDestination set to 0, and once under its destination
        ' code with the amount as stored and FKCodeSource set to 0. The ON clause picks whichever
        ' key is not 0. UNION ALL keeps identical rows, which UNION would merge and so drop from
        ' the sums. Both bounds {2} and {1} are strict, so operations dated exactly on either
        ' bound are excluded. AmountFiscal covers the whole range, while Amount counts only
        ' operations dated after {0} and counts 0 for the rest. Only operations on codes whose
        ' FKGLGestion equals {3} are joined. Codes without any operations remain through the LEFT
        ' JOIN and get 0 from the IFNULL in the column list.
        UpdateRapportTable.UpdateTable("EtatResultat",
                           "GLCode AS GC " & vbNewLine &
                           "LEFT JOIN  (" & vbNewLine &
                           "SELECT FKGLTransaction, FKCodeSource, 0 AS FKCodeDestination, (IF(DatePeriode > '{0}', Amount, 0) * -1) AS Amount, (Amount * -1) AS AmountFiscal, DateOperation, DateEffective, DatePeriode" & vbNewLine &
                           "FROM GLOperation" & vbNewLine &
                           "JOIN GLCode AS GC" & vbNewLine &
                           "  ON GC.PKGLCode = FKCodeSource" & vbNewLine &
                           "  AND GC.FKGLGestion = {3}" & vbNewLine &
                           "WHERE DatePeriode > '{2}'" & vbNewLine &
                           "  AND DatePeriode < '{1}'" & vbNewLine &
                           "UNION ALL" & vbNewLine &
                           "SELECT FKGLTransaction, 0 AS FKCodeSource, FKCodeDestination, IF(DatePeriode > '{0}', Amount, 0) AS Amount, Amount AS AmountFiscal, DateOperation, DateEffective, DatePeriode" & vbNewLine &
                           "FROM GLOperation" & vbNewLine &
                           "JOIN GLCode AS GC" & vbNewLine &
                           "  ON GC.PKGLCode = FKCodeDestination" & vbNewLine &
                           "  AND GC.FKGLGestion = {3}" & vbNewLine &
                           "WHERE DatePeriode > '{2}'" & vbNewLine &
                           "  AND DatePeriode < '{1}'" & vbNewLine &
                           ")AS GO" & vbNewLine &
                           "  ON IF(GO.`FKCodeSource` = 0, GO.FKCodeDestination, GO.FKCodeSource) = GC.`PKGLCode`" & vbNewLine &
                           "WHERE GC.Active",
                           UpdateRapportCol.Tables)

        ' The new column is nullable with a default of 0, so existing companies start at 0.
        G_DBConnection.AddColumnToTable("CieDetails", "VerificationFraisFacturer", "ALTER TABLE `CieDetails`" & vbNewLine &
                                        "ADD COLUMN `VerificationFraisFacturer` TINYINT (1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The guard looks for TableMain values that still begin with the plain XML "<NewDataSet>".
        ' COMPRESS output begins with a four-byte length, so compressed values never match and a
        ' rerun after the update does nothing. Once any match is found, the update compresses
        ' every row, not only the matching ones.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM AskedRapportLog WHERE TableMain LIKE '<NewDataSet>%';", 0) > 0 Then
            ' From here on, the three columns hold compressed bytes and must be read through
            ' UNCOMPRESS. COMPRESS keeps NULL as NULL and an empty string as empty.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE `AskedRapportLog`" & vbNewLine &
                                                  "SET `TableMain` = COMPRESS(`TableMain`)," & vbNewLine &
                                                  "    `TableTotal` = COMPRESS(`TableTotal`)," & vbNewLine &
                                                  "    `TableResume` = COMPRESS(`TableResume`);")
        End If

        ' Rows inserted without actif now default to 1; values already stored keep their value.
        G_DBConnection.AlterColumnToTable("Sinistres", "actif", "TINYINT(1)",
                                          "ALTER TABLE `Sinistres` CHANGE `actif` `actif` TINYINT (1) DEFAULT 1 NULL;", False)

        ' A fresh instance is created so that no property from another descriptor carries over.
        ' ChangeTab, RoutineType, RoutineVariables and RoutineDefinition are each set explicitly
        ' before the object is handed on.
        rt = New mEvroren.Routine()
        rt.ChangeTab = False

        ' The body first drops and recreates the TexteFrais temporary table, so a copy left over
        ' in the same session cannot make CREATE fail. It then fills the table with exactly one
        ' row: an aggregate without GROUP BY always yields one row, and IFNULL turns an invoice
        ' with no fees into two empty strings. The final query joins TexteFrais with no ON clause,
        ' so that single row is attached to every invoice row without adding or removing any. The
        ' query text and both keys pass through @ session variables because PREPARE and EXECUTE
        ' ... USING accept only user variables there.
        rt.RoutineType = e_RoutineType.StoredProc
        ' Despite their names, pWhere carries the invoice number and pOrder the client key; both
        ' are used in the fee lookup and bound to the two placeholders. A blank or all-space
        ' pChamps selects the default column list. pGroup is appended after the client condition.
        ' Without a GROUP BY there, the SUM and GROUP_CONCAT columns fold all matched rows into
        ' one.
        rt.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' pChampsDefault is written as a double-quoted SQL literal because its column list
        ' contains single-quoted strings. pRequete ends at "WHERE NoFacture = ", and the CONCAT
        ' appends "? AND Factures.FKFicheClient = ?" and then pGroup. With RabaisPourcent 10 and
        ' Montant plus MontantNonComish summing to 90, FA_MontantDebit is 90 / 0.9 = 100.00 $ and
        ' FA_RabaisDebit is -10.00 $. With Succursales.Code A and client 42, CodeBank_SucCli is
        ' A00042 and CodeBank7_SucCli is A0000042. When city, province and postal code together
        ' exceed 40 characters, VilProvCPNorme leaves out the postal code and CPNorme carries it
        ' instead; otherwise CPNorme is empty.
        rt.RoutineDefinition =
          "BEGIN  " & vbNewLine &
          "  DECLARE pRequete TEXT;" & vbNewLine &
          "  DECLARE pChampsDefault TEXT;" & vbNewLine &
          "  " & vbNewLine &
          "   DROP TEMPORARY TABLE IF EXISTS `TexteFrais`;" & vbNewLine &
          "  CREATE TEMPORARY TABLE TexteFrais(" & vbNewLine &
          "  FraisCompletFR VARCHAR(400)," & vbNewLine &
          "  FraisCompletEN VARCHAR(400)" & vbNewLine &
          "  ) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;" & vbNewLine &
          "  " & vbNewLine &
          "  INSERT INTO TexteFrais(" & vbNewLine &
          "  SELECT IFNULL(GROUP_CONCAT(DISTINCT FD.`DescFR`),'') AS str_FraisComplet_FR," & vbNewLine &
          "  IFNULL(GROUP_CONCAT(DISTINCT FD.`DescEN`),'') AS str_FraisComplet_EN" & vbNewLine &
          "  FROM Frais AS F" & vbNewLine &
          "  JOIN Operation AS O" & vbNewLine &
          "    ON O.`PkOperation` = F.`FKOper`" & vbNewLine &
          "    AND O.`NoFacture` = pWhere" & vbNewLine &
          "    AND O.FKClient = pOrder" & vbNewLine &
          "  JOIN FraisDivers AS FD" & vbNewLine &
          "    ON FD.`PKFraisDivers` = F.`FKTypeFrais`);" & vbNewLine &
          "  " & vbNewLine &
          "  SET pChampsDefault = """ & "`Factures`.`PKFacture`              AS `FA_PKFacture`,  " & vbNewLine &
          "  `Factures`.`FKCabinet`              AS `FA_FKCabinet`,  " & vbNewLine &
          "  `Factures`.`FKSucc`                 AS `FA_FKSucc`,  " & vbNewLine &
          "  `Factures`.`NoFacture`              AS `FA_NoFacture`,  " & vbNewLine &
          "  `Factures`.`NoPolice`               AS `FA_NoPolice`,  " & vbNewLine &
          "  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`,  " & vbNewLine &
          "  `Factures`.`PKUser`                 AS `FA_PKUser`,  " & vbNewLine &
          "  `Factures`.`FKProducteur`           AS `FA_FKProducteur`,  " & vbNewLine &
          "  `Factures`.`PKPolice`               AS `FA_PKPolice`,  " & vbNewLine &
          "  `Factures`.`FKGenre`                AS `FA_FKGenre`,  " & vbNewLine &
          "  `Factures`.`CodeImp`                AS `FA_CodeImp`," & vbTab & "  " & vbNewLine &
          "  `Factures`.`Module`                 AS `FA_Module`,  " & vbNewLine &
          "  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`,  " & vbNewLine &
          "  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`,  " & vbNewLine &
          "  `Factures`.`TypePol`                AS `FA_TypePol`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`,  " & vbNewLine &
          "  `Factures`.`DateEff`                As `FA_DateEff`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`,  " & vbNewLine &
          "  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`,  " & vbNewLine &
          "  `Factures`.`Code`                   AS `FA_Code`,  " & vbNewLine &
          "  `Factures`.`SousCode`               AS `FA_SousCode`,  " & vbNewLine &
          "  `CO`.`DescFR`                       AS `CO_Desc_FR`,  " & vbNewLine &
          "  `CO`.`DescEN`                       AS `CO_Desc_EN`,  " & vbNewLine &
          "  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`,  " & vbNewLine &
          "  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`,  " & vbNewLine &
          "  `CO`.`NotesFR`                      AS `CO_Notes_FR`,  " & vbNewLine &
          "  `CO`.`NotesEN`                      AS `CO_Notes_EN`,  " & vbNewLine &
          "  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` + Factures.MontantNonComish),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,  " & vbNewLine &
          "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`,  " & vbNewLine &
          "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,    " & vbNewLine &
          "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`,  " & vbNewLine &
          "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM((`Factures`.`Montant` + Factures.MontantNonComish) / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,    " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT CONCAT(ROUND(`Factures`.`TaxeTaux`,2),' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,  " & vbNewLine &
          "  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`) <> SUM(`Factures`.`Montant` + Factures.MontantNonComish), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,  " & vbNewLine &
          "  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,    " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`,  " & vbNewLine &
          "  SUM(`Factures`.`Total`) AS `FA_TotalDec`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,  " & vbNewLine &
          "  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,  " & vbNewLine &
          "  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,  " & vbNewLine &
          "  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,  " & vbNewLine &
          "  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,  " & vbNewLine &
          "  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,  " & vbNewLine &
          "  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,  " & vbNewLine &
          "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,  " & vbNewLine &
          "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,  " & vbNewLine &
          "  CAST(CONCAT((`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,  " & vbNewLine &
          "  CAST(CONCAT((`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,  " & vbNewLine &
          "  `Factures`.`IntM`                   AS `FA_IntM`,  " & vbNewLine &
          "  `Factures`.`IntA`                   AS `FA_IntA`,  " & vbNewLine &
          "  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`,  " & vbNewLine &
          "  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`,  " & vbNewLine &
          "  `Factures`.`OptionHon`              AS `FA_OptionHon`,  " & vbNewLine &
          "  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`,  " & vbNewLine &
          "  `Factures`.`Commentaire`            AS `FA_Commentaire`,  " & vbNewLine &
          "  `Factures`.`Notes`                  AS `FA_Notes`,  " & vbNewLine &
          "  `Factures`.`Memo`                   AS `FA_Memo`,  " & vbNewLine &
          "  `Factures`.`NomCourtier`            AS `FA_NomCourtier`,  " & vbNewLine &
          "  `Factures`.`RueCourtier`            AS `FA_RueCourtier`,  " & vbNewLine &
          "  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`,  " & vbNewLine &
          "  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`,  " & vbNewLine &
          "  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`,  " & vbNewLine &
          "  `Factures`.`TelCourtier`            AS `FA_TelCourtier`,  " & vbNewLine &
          "  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`,  " & vbNewLine &
          "  IFNULL(`Factures`.`NePasCorriger`,FALSE)" & vbTab & "AS `FA_NePasCorriger`,  " & vbNewLine &
          "  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,  " & vbNewLine &
          "  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,  " & vbNewLine &
          "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,  " & vbNewLine &
          "  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,  " & vbNewLine &
          "  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,  " & vbNewLine &
          "  TRIM(`Factures`.`Province`)               AS `FA_Province`,  " & vbNewLine &
          "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,  " & vbNewLine &
          "  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,  " & vbNewLine &
          "  TRIM(Factures.RemarqueFact)" & vbTab & vbTab &
          "        AS `FA_RemarqueFact`,  " & vbNewLine &
          "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40,   " & vbNewLine &
          "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))),  " & vbNewLine &
          "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme,   " & vbNewLine &
          "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme,   " & vbNewLine &
          "  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,  " & vbNewLine &
          "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,  " & vbNewLine &
          "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,  " & vbNewLine &
          "  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,  " & vbNewLine &
          "  ''                                  AS `Logo_Facture`,  " & vbNewLine &
          "  ''                                  AS `Logo2_Facture`,  " & vbNewLine &
          "  ''                                  AS `SimplePIN`,  " & vbNewLine &
          "  ''                                  AS `InfoVersementBloc`,  " & vbNewLine &
          "  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`,  " & vbNewLine &
          "  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`,  " & vbNewLine &
          "  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`,  " & vbNewLine &
          "  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`,  " & vbNewLine &
          "  `Succursales`.`Adresse1`            AS `SU_Adresse1`,  " & vbNewLine &
          "  `Succursales`.`Adresse2`            AS `SU_Adresse2`,  " & vbNewLine &
          "  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`,  " & vbNewLine &
          "  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`,  " & vbNewLine &
          "  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`,  " & vbNewLine &
          "  `Succursales`.`TelFax`              AS `SU_TelFax`,  " & vbNewLine &
          "  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`,  " & vbNewLine &
          "  `Succursales`.`Courriel`            AS `SU_Courriel`,  " & vbNewLine &
          "  `Succursales`.`Website`             AS `SU_Website`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`,  " & vbNewLine &
          "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`,  " & vbNewLine &
          "  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`,  " & vbNewLine &
          "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`,  " & vbNewLine &
          "  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`,  " & vbNewLine &
          "  'Police No:' AS str_PolNo_FR,  " & vbNewLine &
          "  'Policy No:' AS str_PolNo_EN,  " & vbNewLine &
          "  'TPA' AS str_TPA_FR,  " & vbNewLine &
          "  'TPA' AS str_TPA_EN,  " & vbNewLine &
          "  'Taxable' AS str_Taxable_FR,  " & vbNewLine &
          "  'Taxable' AS str_Taxable_EN,  " & vbNewLine &
          "  'Annuel' AS str_Annuel_FR,  " & vbNewLine &
          "  'Annual' AS str_Annuel_EN,  " & vbNewLine &
          "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR,  " & vbNewLine &
          "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN,  " & vbNewLine &
          "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR,  " & vbNewLine &
          "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN,  " & vbNewLine &
          "  C.FactNotifFR AS str_Notice_FR,  " & vbNewLine &
          "  C.FactNotifEN AS str_Notice_EN,  " & vbNewLine &
          "  C.OptionVersement_FR,  " & vbNewLine &
          "  C.OptionVersement_EN,  " & vbNewLine &
          "  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN,  " & vbNewLine &
          "  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR,  " & vbNewLine &
          "  C.NouveauSoldeEN AS NouveauSoldeTexte_EN,  " & vbNewLine &
          "  C.NouveauSoldeFR AS NouveauSoldeTexte_FR,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,  " & vbNewLine &
          "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,  " & vbNewLine &
          "  Employe.Nom AS EmployerNom,  " & vbNewLine &
          "  Employe.Prenom AS EmployerPrenom,  " & vbNewLine &
          "  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom,  " & vbNewLine &
          "  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom,  " & vbNewLine &
          "  Producteur.Nom AS ProducteurNom,  " & vbNewLine &
          "  Producteur.Prenom AS ProducteurPrenom,  " & vbNewLine &
          "  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom,  " & vbNewLine &
          "  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom,  " & vbNewLine &
          "  'Acompte' AS str_Acompte_FR,  " & vbNewLine &
          "  'down payment' AS str_Acompte_EN,  " & vbNewLine &
          "  'Code Bancaire' AS str_CodeBank_FR,  " & vbNewLine &
          "  'Bank Code' AS str_CodeBank_EN," & vbNewLine &
          "  TF.FraisCompletFR AS Str_FraisList_FR," & vbNewLine &
          "  TF.FraisCompletEN AS Str_FraisList_EN" & """;  " & vbNewLine &
          "    " & vbNewLine &
          "  SET pRequete = 'FROM `Factures`  " & vbNewLine &
          "        LEFT JOIN `Succursales`  " & vbNewLine &
          "               ON `Factures`.`FKSucc` = `Succursales`.`ID`  " & vbNewLine &
          "        LEFT JOIN `Genres` `G`  " & vbNewLine &
          "               ON `Factures`.`FKGenre` = `G`.`PKGenre`  " & vbNewLine &
          "        LEFT JOIN `DroitProducteurs` `DP`  " & vbNewLine &
          "               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`  " & vbNewLine &
          "        LEFT JOIN `LstMode` `TP`  " & vbNewLine &
          "               ON `Factures`.`TypePol` = `TP`.`CodeFR`  " & vbNewLine &
          "               OR `Factures`.`TypePol` = `TP`.`PKMode`  " & vbNewLine &
          "        LEFT JOIN `Modules` `MD`  " & vbNewLine &
          "               ON `Factures`.`Module` = `MD`.`PkModule`  " & vbNewLine &
          "        LEFT JOIN `LstCodeSousCodes` `CO`  " & vbNewLine &
          "               ON `Factures`.`Code` = `CO`.`Code`  " & vbNewLine &
          "              AND `Factures`.`SousCode` = `CO`.`SousCode`  " & vbNewLine &
          "        LEFT JOIN Polices AS Pol   " & vbNewLine &
          "               ON Factures.FkFicheClient = Pol.FKFicheClient  " & vbNewLine &
          "               AND Factures.PKPolice = Pol.PoliceNum  " & vbNewLine &
          "        LEFT JOIN CieDetails AS Cie   " & vbNewLine &
          "               ON Pol.FKCie = Cie.PKCieDetail  " & vbNewLine &
          "        LEFT JOIN Cabinets AS C  " & vbNewLine &
          "               ON C.ID = Factures.FKCabinet  " & vbNewLine &
          "        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser  " & vbNewLine &
          "        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur" & vbNewLine &
          "        JOIN TexteFrais AS TF" & vbNewLine &
          "        " & "WHERE NoFacture = ';" & vbNewLine &
          "  IF TRIM(pChamps) = """" THEN " & vbNewLine &
          vbTab & "SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ? AND Factures.FKFicheClient = ? ',pGroup);" & vbNewLine &
          "  ELSE " & vbNewLine &
          vbTab & "SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ? AND Factures.FKFicheClient = ? ',pGroup);" & vbNewLine &
          "  END IF;" & vbNewLine &
          "  SET @pNoFacture = pWhere;" & vbNewLine &
          "  SET @pFKFicheClient = pOrder;" & vbNewLine &
          "  PREPARE stmt FROM @pRequete;" & vbNewLine &
          "  EXECUTE stmt USING @pNoFacture, @pFKFicheClient;" & vbNewLine &
          "  DROP TEMPORARY TABLE IF EXISTS `TexteFrais`;" & vbNewLine &
          "END"
        ' Every property of rt is set before this call, and rt is not used again in this method,
        ' so the descriptor passed under this name is the complete one.
        AddToDictio("SP_V_FactureInfo", rt)

        ' Only key 80 is checked, and all six rows are inserted in one call, so a database that
        ' already has key 80 receives none of the six.
        If G_DBConnection.GetDataScalar("SELECT COUNT(PKCodeSousCode) FROM LstCodeSousCodes WHERE PKCodeSousCode = 80", 1) = 0 Then
            ' The rows pair by sous-code, EM and TD, under code E (80, 81), M (90, 91) and ACP
            ' (100, 101). The E and M rows set GroupEncaisser to 1 and FKTypeCommission to 2; the
            ' ACP rows set both to 0. NotesEN precedes NotesFR in the column list, and the values
            ' follow that order.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('80','E','EM','Enc-eM','Pmt-eM','Payment - Emailed money','Encaissement - Argent par courriel','Crl','Eml','Transfert Courr','Emailed Money','Enc-Em','Ecn-Em','1','2');" & vbNewLine &
                      "INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('81','E','TD','Enc-TrD','Pmt-DTr','Payment - Direct transfer','Encaissement - Transfert direct','TD','DT','Transfert direc','Direct transfer','Enc-TrD','Pmt-DTr','1','2');" & vbNewLine &
                      "INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('90','M','EM','Rem-eM','Rmb-eM','Reimbursement - Emailed money','Remboursement - Argent par courriel','Remb','Ref','Remboursement','Refund','Rem-eM','Rmb-eM','1','2');" & vbNewLine &
                      "INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('91','M','TD','Rem-TrD','Rmb-DTr','Reimbursement - Direct transfer','Remboursement - Transfert direct','Remb','Ref','Remboursement','Refund','Rem-TrD','Rmb-DTr','1','2');" & vbNewLine &
                      "INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('100','ACP','EM','Acp-eM','Dpt-eM','Deposit - Emailed money','Acompte- Argent par courriel','AEM','DEM','Acompte EM','Deposit EM','Acp-eM','Dpt-eM','0','0');" & vbNewLine &
                      "INSERT INTO `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `GroupEncaisser`, `FKTypeCommission`) " & vbNewLine &
                      "VALUES('101','ACP','TD','Acp-TrD','Dpt-DTr','Deposit - Direct transfer','Acompte- Transfert direct','ATD','DDT','Acompte TD','Deposit DT','Acp-TrD','Dpt-DTr','0','0');")
        End If

        ' The type given as the third argument and the one in the statement list the same members
        ' in the same order; keep them identical when adding a type. Every value already stored
        ' must stay in the list, because MySQL rejects or empties a stored value that the new ENUM
        ' lacks, depending on the SQL mode.
        G_DBConnection.AlterColumnToTable("QuickMessage", "Type", "ENUM('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache','Ajustement','Courriel','IntegrationTelephonique')", "ALTER TABLE `QuickMessage`" & vbNewLine &
            "  CHANGE `Type` `Type` ENUM (" & vbNewLine &
            "    'Facture'," & vbNewLine &
            "    'TitreDeTacheSuivis'," & vbNewLine &
            "    'TitreTacheToutSaufSuivis'," & vbNewLine &
            "    'ReleveDeCompte'," & vbNewLine &
            "    'Transfert'," & vbNewLine &
            "    'Encaissement'," & vbNewLine &
            "    'Remboursement'," & vbNewLine &
            "    'ContenuDeTache'," & vbNewLine &
            "    'Ajustement'," & vbNewLine &
            "    'Courriel'," & vbNewLine &
            "    'IntegrationTelephonique'" & vbNewLine &
            "  ) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
    End Sub

End Module
