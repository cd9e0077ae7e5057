Partial Module Changement_1_18

    ''' <summary>
    ''' Upgrade step 1.18.70. Each insert is guarded by an existence check or done through an
    ''' add-if-missing helper, and each update overwrites a value, so the step can run again on a
    ''' database that already has it.
    ''' </summary>
    Private Sub ChangementIxmelix_1_18_70()
        ' The report groups by operation and paid producer. An operation shared between two
        ' producers shows as two rows, each with that producer's PartPaye share. The same GroupBy
        ' is applied to all four payable variants so their totals agree.
        UpdateRapportTable.UpdateTable("payable_producteur", "Group By O.PkOperation,PP.FKEmployerPaye", UpdateRapportCol.GroupBy)
        ' The GroupBy text is stored as a string and spliced into the report's query when it runs,
        ' so the aliases it names must be defined by that report's table text. In
        ' SP_V_PayableProducteur further down, O is Operation and PP is
        ' CommissionPayableProducteurs, which is where PkOperation and FKEmployerPaye come from.
        ' Each variant keeps its own row in Rapports, so the same clause has to be written once
        ' per ident.
        UpdateRapportTable.UpdateTable("payable_producteur_actuel", "Group By O.PkOperation,PP.FKEmployerPaye", UpdateRapportCol.GroupBy)
        ' PP is reached through a LEFT JOIN, so an operation with no matching payable row has
        ' FKEmployerPaye NULL. MySQL puts NULLs in one group, so such an operation still forms a
        ' single row, keyed by its PkOperation. Within a group, SUM(IFNULL(F.Montant, 0)) in the
        ' select list adds up the type-2 Frais rows joined to that operation. That is how FD
        ' becomes one figure per operation and producer.
        UpdateRapportTable.UpdateTable("payable_producteur_Agence", "Group By O.PkOperation,PP.FKEmployerPaye", UpdateRapportCol.GroupBy)
        ' The call overwrites the GroupBy the Direct variant held before without reading it first,
        ' so a local change to that column is replaced each time the step runs. The
        ' UpdateRapportCol value alone selects which column is written. The other UpdateTable
        ' calls in this step pass SelectColumns, FooterSum and the four description columns the
        ' same way.
        UpdateRapportTable.UpdateTable("payable_producteur_Direct", "Group By O.PkOperation,PP.FKEmployerPaye", UpdateRapportCol.GroupBy)
        ' The check is on the whole group. If even one IntVellatix row exists, none of the twelve
        ' codes is added, so a partial group stays partial. These rows take generated keys because
        ' PkCodeCSIO is not listed.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='IntVellatix';", 1) = 0 Then
            ' All inserts go in one batch separated by "; " with line breaks. The server
            ' connection must accept multiple statements per command, or only part of the batch
            ' would run or the call would fail.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','broker_cheque_date','Date Courtier','broker cheque date',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','financed_premium','Prime financer','financed premium',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','financing_fees','Frais de financement','financing fees',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','initial_amount','Montant initial','initial amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','initial_payment_date','Date initial','initial payment date',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','interest_rate','Taux interet','interest rate',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','monthly_amount','Montant mensuel','monthly amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','selected_plan','Plan choisit','selected plan',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','status','État','Status',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','total_payments','Total paiement','total payments',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','total_premium_amount','Total prime','total premium amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('IntVellatix','financing_factor','Facteur fin.','financing factor',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00');")
        End If

        ' Agence covers TypePol 'A', and Direct covers every other non-null TypePol. A NULL
        ' TypePol fails both tests and is counted in neither, while the _AD columns count only 'A'
        ' and 'D'. Tax is counted only when the operation's Tax, or the insurer's Tax when that is
        ' NULL, equals 'Assureur'.
        Call G_DBConnection.AddRapport("somprodassGenre", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)  " & vbCrLf &
        "VALUES('0', " & vbCrLf &
        "'somprodassGenre', " & vbCrLf &
        "'Sommaire de production - Assureurs/Ligne', " & vbCrLf &
        "'Production summary - Insurer/Type', " & vbCrLf &
        "'Sommaire de production - Assureurs/Ligne', " & vbCrLf &
        "'Summary of production - Insurers/Type', " & vbCrLf &
        "'NomLongFR,NomLongEN,GDescFR,GDescEN,FraisDivers_Agence,TPA_Agence,MontantBrut_Agence,MontantTotal_Agence,MontantComiComp_Agence,Payable_Agence,FraisDivers_Direct,TPA_Direct,MontantBrut_Direct,MontantTotal_Direct,MontantComiComp_Direct,Payable_Direct,MontantComiComp_Direct,MontantFraisBrut_Agence,MontantComiComp_Direct,MontantFraisBrut_Direct', " & vbCrLf &
        "'', " & vbCrLf &
        "'Ci.NomLongFR,\r\n" &
        "Ci.NomLongEN,\r\n" &
        "G.DescCourtFR as GDescFR,\r\n" &
        "G.DescCourtEN as GDescEN,\r\n" &
        "Ci.CodeAgent,\r\n" &
        "Ci.FKRegroupementDeCies,\r\n" &
        "Ci.FKSuccursale,\r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) AS MontantBrut_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) AS MontantTotal_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0)) AS MontantComiComp_Agence,\r\n" &
        "SUM(IF(O.TypePol = \'A\', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) AS MontantBrut_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) AS MontantTotal_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0)) AS MontantComiComp_Direct,\r\n" &
        "SUM(IF(O.TypePol <> \'A\',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,\r\n" &
        "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,\r\n" &
        "IF(ISNULL(SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0)) / SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Agence,\r\n" &
        "IF(ISNULL(SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) * 100.0,2))AS ComiMoyenne_Direct,\r\n" &
        "SUM(IF(O.TypePol IN (\'A\',\'D\'),`MontantBrut`,0)) AS MontantBrut_AD,\r\n" &
        "SUM(IF(O.TypePol IN (\'A\',\'D\'),`MontantComiComp`,0)) AS MontantComiComp_AD', " & vbCrLf &
        "'SP_V_SommaireProductionAssureur', " & vbCrLf &
        "'LCSC.`GroupFacture` = 1', " & vbCrLf &
        "'GROUP BY Ci.Code,O.FKGenre', " & vbCrLf &
        "'', " & vbCrLf &
        "'LIMIT 18446744073709551615', " & vbCrLf &
        "'\'\' AS NomLongFR,  \r\n" &
        "\'\' AS NomLongEN,  \r\n" &
        "\'\' AS GDescFR,  \r\n" &
        "\'\' AS GDescEN,  \r\n" &
        "\'\' AS CodeAgent,  \r\n" &
        "\'\' AS FKRegroupementDeCies,  \r\n" &
        "\'\' AS FKSuccursale,  \r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) AS MontantBrut_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) AS MontantTotal_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0)) AS MontantComiComp_Agence,  \r\n" &
        "SUM(IF(O.TypePol = \'A\', IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) AS MontantBrut_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0),0)) AS TPA_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) AS MontantTotal_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0)) AS MontantComiComp_Direct,  \r\n" &
        "SUM(IF(O.TypePol <> \'A\',IFNULL(VMTF.MtFDCie,0) + IF(IFNULL(O.Tax, `Ci`.`Tax`) = \'Assureur\',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,  \r\n" &
        "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,  \r\n" &
        "IF(ISNULL(SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = \'A\',`MontantComiComp`,0)) / SUM(IF(O.TypePol = \'A\',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,  \r\n" &
        "IF(ISNULL(SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> \'A\',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> \'A\',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct,  \r\n" &
        "SUM(IF(O.TypePol IN (\'A\',\'D\'),`MontantBrut`,0)) AS MontantBrut_AD,  \r\n" &
        "SUM(IF(O.TypePol IN (\'A\',\'D\'),`MontantComiComp`,0)) AS MontantComiComp_AD', " & vbCrLf &
        "'', " & vbCrLf &
        "'',NULL,'Date,DatePer,Producteur,Sous-Agent,User,TypePol,TypeAction,Assureur,Module,Succursale', " & vbCrLf &
        "'ChampDatePerName', " & vbCrLf &
        "'Evroren',NULL,'O.FKSuccursale', " & vbCrLf &
        "'O.FKModule', " & vbCrLf &
        "'O.DateEff', " & vbCrLf &
        "'', " & vbCrLf &
        "'O.DateOp', " & vbCrLf &
        "'O.DatePeriode', " & vbCrLf &
        "'O.PkProducteur', " & vbCrLf &
        "'O.PKUser',NULL,NULL,NULL,'', " & vbCrLf &
        "'O.FKCie', " & vbCrLf &
        "'O.FKGenre', " & vbCrLf &
        "'O.FKCodeSousCode', " & vbCrLf &
        "' AND GroupFacture = 1 ',NULL,NULL,'1', " & vbCrLf &
        "'Normal', " & vbCrLf &
        "'1', " & vbCrLf &
        "'Producteur',NULL,'0', " & vbCrLf &
        "'0', " & vbCrLf &
        "'Payable_Agence,Payable_Direct', " & vbCrLf &
        "'Payable agence, Payable direct', " & vbCrLf &
        "'NomLongFR', " & vbCrLf &
        "'Agency payment,Direct payment', " & vbCrLf &
        "'NomLongEN', " & vbCrLf &
        "'1', " & vbCrLf &
        "'2020-11-13 9:14:40');")

        ' Action is VARCHAR(20), so every code in the QuickMessageAction group must fit in 20
        ' characters ('NouvelleProposition' is 19). The column is nullable, so existing messages
        ' stay NULL.
        Call G_DBConnection.AddColumnToTable("QuickMessage", "Action", "ALTER TABLE `QuickMessage` ADD COLUMN `Action` VARCHAR(20) NULL AFTER `TexteSujet`;", True, "DATABASE()")

        ' The group gets an empty-code row next to 'NouvelleProposition', which gives a blank
        ' choice. The group check keeps a rerun from adding both rows again.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='QuickMessageAction';", 1) = 0 Then
            ' Neither row lists PkCodeCSIO, so the server assigns the keys, and the two rows can
            ' get different keys on different databases. The COUNT above and this batch both name
            ' the EvrorenPublic schema, so the guard and the insert address the same table
            ' whatever database the connection uses by default. Code is the value stored in
            ' QuickMessage.Action. DescFR and DescEN are the labels, here 'Proposition' in French
            ' and 'Application' in English.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('QuickMessageAction','','','',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-17 00:00:00');" & vbCrLf &
                                                   "INSERT INTO EvrorenPublic.CodeNonCSIO (`Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('QuickMessageAction','NouvelleProposition','Proposition','Application',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-17 00:00:00');")
        End If

        ' PKLogType 73 is given explicitly. Checking for that exact key keeps a rerun from failing
        ' on a duplicate key.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType=73;", 1) = 0 Then
            ' The check looks only at the key, so a row 73 that already exists with other
            ' descriptions is kept as it is and not rewritten. Unlike the CodeNonCSIO statements,
            ' LogType has no schema prefix in either the count or the insert, so both go to the
            ' connection's current database. The key is sent as the quoted '73', which MySQL
            ' converts to the column's type on insert.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) VALUES('73','Changer Ref Historique','Change Ref in ledger','2020-11-19 16:23:28');")
        End If

        ' Vehicles and creditors come from the highest DLSequence of each policy in AutoProp, so
        ' only the latest download counts. A policy appears once per creditor per vehicle. Only
        ' policies with FKStatusPolice 3 or 4 are listed.
        Call G_DBConnection.addRapport("AutoCreancier", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `CodeSousCodeFiltre`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) " &
        "VALUES('0','AutoCreancier','Liste des créancier auto','Liste des créancier','Liste des créancier automobile','Liste des créancier automobile','FKFicheClient,PoliceNum,DateEffective,DateEcheance,NoPolice,Prenom,C.Nom,NomMoyenFR,NomMoyenEN,NomProd,VehNo,Creancier,TypeCre',NULL,'P.FKFicheClient,\r\n" &
        "P.PoliceNum,\r\n" &
        "P.DateEffective,\r\n" &
        "P.DateEcheance,\r\n" &
        "P.NoPolice,\r\n" &
        "C.Prenom,\r\n" &
        "C.Nom,\r\n" &
        "CD.NomMoyenFR,\r\n" &
        "CD.NomMoyenEN,\r\n" &
        "CONCAT(EP.Prenom, \' \', EP.Nom) AS NomProd,\r\n" &
        "-- AV.`Marque`,\r\n" &
        "AC.`VehNo`,\r\n" &
        "CONCAT(IFNULL(AC.`CrNom`,\'\'),\', \',IFNULL(`CrRue`,\'\'),\', \',IFNULL(`CrVille`,\'\'),\', \',IFNULL(`CrCPostal`,\'\')) AS Creancier,\r\n" &
        "TypeCre',' Polices AS P\r\n" &
        "JOIN CieDetails AS CD  ON CD.PKCieDetail = P.FKCie\r\n" &
        "JOIN Clients AS C  ON C.`PKClient` = P.`FKAssure`\r\n" &
        "JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `AutoProp` AS AP GROUP BY FKFicheClient, NoPolice) AS APM  ON APM.FKFicheClient = P.`FKFicheClient`  AND APM.NoPolice = P.`PoliceNum`\r\n" &
        "JOIN AutoVehicules AS AV  ON AV.`FKFicheClient` = APM.`FKFicheClient`  AND AV.`NoPolice` = APM.`NoPolice`  AND AV.`DlSequence` = APM.MaxSequence\r\n" &
        "JOIN AutoCreanciers AS AC  ON AC.`FKFicheClient` = AV.`FKFicheClient`  AND AC.`NoPolice` = AV.`NoPolice`  AND AC.`DlSequence` = AV.DlSequence  AND AC.`VehNo` = AV.VehNo\r\n" &
        "LEFT JOIN Employers AS EP  ON EP.`PKEmployer` = P.`FKEmployer`','NOT ISNULL(AC.PKAutoCreancier ) AND P.FKStatusPolice IN (3,4)','','','ORDER BY P.FKFicheClient,P.PoliceNum LIMIT 18446744073709551615','',NULL,'',NULL,'Date,DateEch,DateEff,Producteur,Sous-Agent,TypePol,StatusPol,Assureur,Module,Succursale','ChampDateEchName','Evroren',NULL,'P.FKSuccursales','P.FKModule','P.DateEffective','P.DateEcheance','','','P.FKEmployer','',NULL,NULL,NULL,'P.FKStatusPolice','P.FKCie','P.FKGenre','',NULL,'P.FKMode',NULL,'1','Normal','1','Producteur','SELECT CAST(CONCAT(\'Ci.PKCieDetail = \', CD.`PKCieDetail`) AS CHAR) AS `Where`, CAST(CONCAT(CD.NomLongFR, \'-\',LM.TextFR, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreFR, CAST(CONCAT(CD.NomLongEN, \'-\',LM.TextEN, \'(\', IFNULL(CD.CodeAgent,\'\'), \')\') AS CHAR) AS ParametreEN FROM `CieDetails` AS CD LEFT JOIN `LstMode` AS LM ON LM.`PKMode` = CD.`FKMode`;','0','0',NULL,NULL,NULL,NULL,NULL,'1','2020-11-30 10:00:00');")

        ' OD keeps, per client, the lowest NumOperation among unreversed 'N' operations. This
        ' makes only the client's first new-business operation count, not each new policy. In the
        ' counts, SousCode 'Y' counts −1, 'C' counts 0 and any other counts +1. MontantTotal
        ' leaves out 'C' but keeps 'Y'. For example, two 'N' rows and one 'Y' in March give Mois03
        ' = 1.
        Call G_DBConnection.addRapport("MoisAnneeNouvEff", "INSERT INTO `Rapports` ( " & vbCrLf &
"  `FKCabinet`, " & vbCrLf &
"  `Ident`, " & vbCrLf &
"  `DescFR`, " & vbCrLf &
"  `DescEN`, " & vbCrLf &
"  `DescTxtFR`, " & vbCrLf &
"  `DescTxtEN`, " & vbCrLf &
"  `ChampsVisibleDefault`, " & vbCrLf &
"  `ChampsTotalDispo`, " & vbCrLf &
"  `SelectColumns`, " & vbCrLf &
"  `Tables`, " & vbCrLf &
"  `Where`, " & vbCrLf &
"  `GroupBy`, " & vbCrLf &
"  `Having`, " & vbCrLf &
"  `Order`, " & vbCrLf &
"  `FooterSum`, " & vbCrLf &
"  `FooterResumeFR`, " & vbCrLf &
"  `FooterResumeEN`, " & vbCrLf &
"  `Filtrer`, " & vbCrLf &
"  `UI`, " & vbCrLf &
"  `DateDefault`, " & vbCrLf &
"  `TypeRapport`, " & vbCrLf &
"  `ChampGLGestionName`, " & vbCrLf &
"  `ChampSuccName`, " & vbCrLf &
"  `ChampModuleName`, " & vbCrLf &
"  `ChampDateEffName`, " & vbCrLf &
"  `ChampDateEchName`, " & vbCrLf &
"  `ChampDateOpName`, " & vbCrLf &
"  `ChampDatePerName`, " & vbCrLf &
"  `ChampFKProdName`, " & vbCrLf &
"  `ChampFKUserName`, " & vbCrLf &
"  `ChampPromoteur`, " & vbCrLf &
"  `ChampFKCategorieClient`, " & vbCrLf &
"  `ChampFKCategorieVie`, " & vbCrLf &
"  `ChampFKStatusPoliceName`, " & vbCrLf &
"  `ChampFKCIeName`, " & vbCrLf &
"  `ChampFKGenreName`, " & vbCrLf &
"  `ChampFKCodeSousCodeName`, " & vbCrLf &
"  `CodeSousCodeFiltre`, " & vbCrLf &
"  `ChampChoixAgenceDirect`, " & vbCrLf &
"  `ChampFKLstCommissionPaye`, " & vbCrLf &
"  `ShowInRapportWindow`, " & vbCrLf &
"  `SpecialVisualize`, " & vbCrLf &
"  `ShowRowLine`, " & vbCrLf &
"  `TypeDeRapport`, " & vbCrLf &
"  `WhereFinDeMois`, " & vbCrLf &
"  `Comptabilite`, " & vbCrLf &
"  `SMS`, " & vbCrLf &
"  `ChartLstColName`, " & vbCrLf &
"  `ChartLstName`, " & vbCrLf &
"  `ChartDisplay`, " & vbCrLf &
"  `ChartLstNameEN`, " & vbCrLf &
"  `ChartDisplayEN`, " & vbCrLf &
"  `Actif`, " & vbCrLf &
"  `Updatedate` " & vbCrLf &
") " & vbCrLf &
"VALUES " & vbCrLf &
"  ( " & vbCrLf &
"    '0', " & vbCrLf &
"    'MoisAnneeNouvEff', " & vbCrLf &
"    'Mois Année Nouvelle Eff', " & vbCrLf &
"    'Month year New Pol Eff', " & vbCrLf &
"    'Mois Année nouvelle ficheClient selon la date Effective', " & vbCrLf &
"    'Month Year new client file form Effective date', " & vbCrLf &
"    'Annee,Total,MontantTotal,Mois01,Montant01,Mois02,Montant02,Mois03,Montant03,Mois04,Montant04,Mois05,Montant05,Mois06,Montant06,Mois07,Montant07,Mois08,Montant08,Mois09,Montant09,Mois10,Montant10,Mois11,Montant11,Mois12,Montant12', " & vbCrLf &
"    '', " & vbCrLf &
"    '" & vbTab & "YEAR(DateEff) AS Annee, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\',-1,IF(O.SousCode=\'C\',0,1))) AS Total, " & vbCrLf &
"   SUM(IF(O.SousCode<>\'C\',O.MontantBrut,0)) AS MontantTotal," & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=1,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=1,1,0)))  AS Mois01, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=1 ,O.MontantBrut,0)) AS Montant01, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=2,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=2,1,0)))  AS Mois02, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=2 ,O.MontantBrut,0)) AS Montant02, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=3,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=3,1,0)))  AS Mois03, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=3 ,O.MontantBrut,0)) AS Montant03, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=4,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=4,1,0)))  AS Mois04, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=4 ,O.MontantBrut,0)) AS Montant04, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=5,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=5,1,0)))  AS Mois05, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=5 ,O.MontantBrut,0)) AS Montant05, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=6,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=6,1,0)))  AS Mois06, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=6 ,O.MontantBrut,0)) AS Montant06, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=7,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=7,1,0)))  AS Mois07, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=7 ,O.MontantBrut,0)) AS Montant07, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=8,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=8,1,0)))  AS Mois08, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=8 ,O.MontantBrut,0)) AS Montant08, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=9,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=9,1,0)))  AS Mois09, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=9 ,O.MontantBrut,0)) AS Montant09, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=10,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=10,1,0)))AS Mois10, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=10,O.MontantBrut,0)) AS Montant10, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=11,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=11,1,0)))AS Mois11, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=11,O.MontantBrut,0)) AS Montant11, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode=\'Y\' AND MONTH(DateEff)=12,-1,IF(O.SousCode<>\'C\' AND MONTH(DateEff)=12,1,0)))AS Mois12, " & vbCrLf &
vbTab & "SUM(IF(O.SousCode<>\'C\' AND MONTH(DateEff)=12,O.MontantBrut,0)) AS Montant12', " & vbCrLf &
"    'Operation AS O\r\n" & vbTab & "JOIN (SELECT FKCLient,FKPolice,MIN(DATE(DateEff)) AS FirstDateEff, MIN(NumOperation) AS FirstOper FROM Operation WHERE CODE=\'N\' AND Renverse=0 GROUP BY FKCLient) AS OD ON O.NumOperation=OD.FirstOper -- Jointure pour avoir juste la nouvelle ficheClient et pas la nouvelle police\r\n" & vbTab & "LEFT JOIN FicheClient AS FC ON O.FKClient = FC.PKFicheClient ', " & vbCrLf &
"    'O.Code = \'N\'', " & vbCrLf &
"    'GROUP BY YEAR(DateEff)', " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    'Producteur,Assureur,Module,Succursale', " & vbCrLf &
"    NULL, " & vbCrLf &
"    'Evroren', " & vbCrLf &
"    NULL, " & vbCrLf &
"    'O.FKSuccursale', " & vbCrLf &
"    'FC.FKModule', " & vbCrLf &
"    'O.DateEff', " & vbCrLf &
"    NULL, " & vbCrLf &
"    'O.DateOp', " & vbCrLf &
"    NULL, " & vbCrLf &
"    'O.PkProducteur', " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    'O.FKCie', " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    '1', " & vbCrLf &
"    'Normal', " & vbCrLf &
"    '0', " & vbCrLf &
"    'Producteur', " & vbCrLf &
"    NULL, " & vbCrLf &
"    '0', " & vbCrLf &
"    '0', " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    NULL, " & vbCrLf &
"    '1', " & vbCrLf &
"    '2020-12-02 10:10:10' " & vbCrLf &
"  );")

        ' The descriptions are applied after the insert, so the corrected wording is what ends up
        ' stored, whether the row came from the insert above or was already there.
        UpdateRapportTable.UpdateTable("AutoCreancier", "Liste des créanciers automobiles", UpdateRapportCol.DescFR)
        ' DescEN gets English text here. The insert above put the French 'Liste des créancier' in
        ' that column, so without this call English users would see the French title. These four
        ' calls rewrite only the text columns. The SQL parts, filters and chart fields of
        ' AutoCreancier keep whatever the row already held.
        UpdateRapportTable.UpdateTable("AutoCreancier", "List of auto creditors", UpdateRapportCol.DescEN)
        ' DescTxtFR receives the same text as DescFR, so both French description columns show one
        ' wording. The insert had stored 'Liste des créancier automobile' in this column, and this
        ' call replaces it with the plural form.
        UpdateRapportTable.UpdateTable("AutoCreancier", "Liste des créanciers automobiles", UpdateRapportCol.DescTxtFR)
        ' DescTxtEN follows DescEN, so after the step the four description columns agree, two in
        ' French and two in English. UpdateTable sets one column per call, so a new report that
        ' needs its wording set this way needs its own four calls.
        UpdateRapportTable.UpdateTable("AutoCreancier", "List of auto creditors", UpdateRapportCol.DescTxtEN)

        ' The same order applies here: the insert first, then the updated wording, in both
        ' languages and in both description columns.
        UpdateRapportTable.UpdateTable("MoisAnneeNouvEff", "Mois-Année nouvelle Fiche client selon la date effective", UpdateRapportCol.DescFR)
        ' The insert stored 'Month year New Pol Eff' in DescEN. This call replaces it with an
        ' English title that matches the French one in meaning.
        UpdateRapportTable.UpdateTable("MoisAnneeNouvEff", "New month-year Customer file according to the effective date", UpdateRapportCol.DescEN)
        ' DescTxtFR also receives the French wording. It replaces the 'Mois Année nouvelle
        ' ficheClient selon la date Effective' text that the insert wrote.
        UpdateRapportTable.UpdateTable("MoisAnneeNouvEff", "Mois-Année nouvelle Fiche client selon la date effective", UpdateRapportCol.DescTxtFR)
        ' DescTxtEN gets the English wording in place of the insert's 'Month Year new client file
        ' form Effective date'. After these four calls, the MoisAnneeNouvEff row carries the same
        ' pair of titles in both pairs of description columns.
        UpdateRapportTable.UpdateTable("MoisAnneeNouvEff", "New month-year Customer file according to the effective date", UpdateRapportCol.DescTxtEN)

        ' DECIMAL(12,3) keeps three decimals, so a rate such as 12.125 is stored exactly. Values
        ' already stored with more decimals are rounded by MySQL during the change.
        Call G_DBConnection.AlterColumnToTable("Operation", "TauxComiComp", "DECIMAL(12,3)", "ALTER TABLE `Operation` CHANGE `TauxComiComp` `TauxComiComp` DECIMAL(12,3) DEFAULT 0.00 NULL COMMENT 'Taux Commission Compagny';", False)

        ' TaxeAnnuel turns the non-taxable part into a yearly figure before taxing. With
        ' PrimeAnnuel 1200, NonTaxable 100 and Periode 6, the non-taxable part is 100/6×12 = 200,
        ' the taxable part is 1000, and at TaxeTaux 9 the tax is 90.00, so PrimeTaxeAnnuel is
        ' 1290.00. A Periode of 0 divides by zero, which MySQL returns as NULL, so both columns
        ' are NULL for that policy.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "P.`FKFicheClient`   AS P_FKFicheClient,  " & vbCrLf &
"TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,  " & vbCrLf &
"TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,  " & vbCrLf &
"M.`CodeFR`       AS M_CodeFR,  " & vbCrLf &
"P.`NoPolice`      AS P_NoPolice,  " & vbCrLf &
"P.`PoliceNum`     AS P_PoliceNum,  " & vbCrLf &
"P.`FKStatusPolice`   AS P_FKStatusPolice,  " & vbCrLf &
"CL.`DescCourtFR`    AS CL_DescCourtFR,  " & vbCrLf &
"CL.`DescCourtEN`    AS CL_DescCourtEN,  " & vbCrLf &
"SP.`NomCourtFR`    AS SP_NomCourtFR,  " & vbCrLf &
"SP.`NomCourtEN`    AS SP_NomCourtEN,  " & vbCrLf &
"G.DescCourtFR AS G_DescCourteFR,  " & vbCrLf &
"G.DescCourtEN AS G_DescCourteEN,  " & vbCrLf &
"P.`DateEcheance`  AS P_DateEcheance,  " & vbCrLf &
"P.`DateEffective`  AS P_DateEffective,  " & vbCrLf &
"P.`PrimeTotal`     AS P_PrimeTotal,  " & vbCrLf &
"P.`CommissionPourcent` AS P_CommissionPourcent,  " & vbCrLf &
"P.`CommissionMontant` AS P_CommissionMontant,  " & vbCrLf &
"if(P.`FKFinancier`>0,'X','-') AS EstFinancer,  " & vbCrLf &
"P.`FKEmployer`     AS P_FKEmployer,  " & vbCrLf &
"DP.`Code`       AS DP_CodeProducteur,  " & vbCrLf &
"P.`PrimeAnnuel`    AS P_PrimeAnnuel,  " & vbCrLf &
"IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,  " & vbCrLf &
"ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,  " & vbCrLf &
"(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,  " & vbCrLf &
"CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,  " & vbCrLf &
"IFNULL(C.Rue, '') AS Rue,  " & vbCrLf &
"IFNULL(C.App, '') AS App,  " & vbCrLf &
"IFNULL(C.Ville,'') AS Ville,  " & vbCrLf &
"IFNULL(C.CodePostal,'') AS CodePostal,  " & vbCrLf &
"IFNULL(C.Province, '') AS Province,  " & vbCrLf &
"CI.NomMoyenFR AS CI_NomAssureur,IFNULL(C.Telephone, '') AS TelR,  " & vbCrLf &
"IFNULL(C.TelTrav, '') AS TelT,  " & vbCrLf &
"IFNULL(C.TelCell, '') AS TelA,  " & vbCrLf &
"Lng.Code as LangueCli ", UpdateRapportCol.SelectColumns)

        ' The footer keeps every alias of the select list in the same order. Amounts are summed
        ' and text columns are blanked, so a column added above needs a matching entry here.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "'' AS P_FKFicheClient,  " & vbCrLf &
"'' AS C_NomComplet,  " & vbCrLf &
"'' AS C_NomCompletInvert,  " & vbCrLf &
"'' AS M_CodeFR,  " & vbCrLf &
"'' AS P_NoPolice,  " & vbCrLf &
"'' AS P_PoliceNum,  " & vbCrLf &
"'' AS P_FKStatusPolice,  " & vbCrLf &
"'' AS CL_DescCourtFR,  " & vbCrLf &
"'' AS CL_DescCourtEN,  " & vbCrLf &
"'' AS SP_NomCourtFR,  " & vbCrLf &
"'' AS SP_NomCourtEN,  " & vbCrLf &
"'' AS G_DescCourteFR,  " & vbCrLf &
"'' AS G_DescCourteEN,  " & vbCrLf &
"'' AS P_DateEcheance,   " & vbCrLf &
"'' AS P_DateEffective,  " & vbCrLf &
"SUM(P.`PrimeTotal`) AS P_PrimeTotal,  " & vbCrLf &
"'' AS P_CommissionPourcent, " &
"SUM(P.`CommissionMontant`) AS P_CommissionMontant,  " & vbCrLf &
"'' AS EstFinancer,  " & vbCrLf &
"'' AS P_FKEmployer,  " & vbCrLf &
"'' AS DP_CodeProducteur,  " & vbCrLf &
"SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,  " & vbCrLf &
"SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,  " & vbCrLf &
"SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,  " & vbCrLf &
"SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,  " & vbCrLf &
"'' AS Adress,  " & vbCrLf &
"'' AS Rue,  " & vbCrLf &
"'' AS App,  " & vbCrLf &
"'' AS Ville,  " & vbCrLf &
"'' AS CodePostal,  " & vbCrLf &
"'' AS Province,  " & vbCrLf &
"'' AS CI_NomAssureur,  " & vbCrLf &
"'' AS TelR,  " & vbCrLf &
"'' AS TelT,  " & vbCrLf &
"'' AS TelA,  " & vbCrLf &
"'' AS LangueCli ", UpdateRapportCol.FooterSum)

        ' TINYINT(1) with DEFAULT 0 makes every existing preference row read as off until it is
        ' changed.
        Call G_DBConnection.AddColumnToTable("EmployesPreference", "TelRechercheGrouper", "ALTER TABLE `EmployesPreference` ADD COLUMN `TelRechercheGrouper` TINYINT(1) DEFAULT 0 NULL AFTER `IntegrationSearchFocus`;", True, "DATABASE()")

        ' Commission worked example: MontantBrut 1000, TauxComiComp 15 (NewTauxComiComp wins when
        ' not NULL), TauxComiProd 40 and PartPaye 50. This gives 1000 × 15/100 = 150, then × 0.40
        ' = 60, then × 0.50 = 30.00. TauxResultant is 15 × 0.40 × 0.50 = 3.000, and
        ' CommissionCabinet is 150 − 30 = 120.00. When Ci.HisCIME is set, O.MontantComiProd
        ' replaces the rate-based amount before the PartPaye share is applied.
        UpdateRapportTable.UpdateTable("payable_producteur", vbTab & "O.FKClient AS FKFicheClient,     " & vbCrLf &
vbTab & "TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,     " & vbCrLf &
vbTab & "TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,     " & vbCrLf &
vbTab & "CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,     " & vbCrLf &
vbTab & "Ci.NomCourtFR AS Ci_NomCourtFR,     " & vbCrLf &
vbTab & "Ci.NomCourtEN AS Ci_NomCourtEN,     " & vbCrLf &
vbTab & "O.NoIARD,     " & vbCrLf &
vbTab & "O.FkPolice,     " & vbCrLf &
vbTab & "O.NumOperation,     " & vbCrLf &
vbTab & "Cl.DescCourtFR AS Cl_DescCourtFR,     " & vbCrLf &
vbTab & "Cl.DescCourtEN AS Cl_DescCourtEN,     " & vbCrLf &
vbTab & "LCSC.GroupeDescFR AS LCSC_GroupeDescFR,     " & vbCrLf &
vbTab & "LCSC.GroupeDescEN AS LCSC_GroupeDescEN,     " & vbCrLf &
vbTab & "O.DateOp,     " & vbCrLf &
vbTab & "O.DateEff,     " & vbCrLf &
vbTab & "O.MontantBrut,     " & vbCrLf &
vbTab & "O.MontantTaxe AS MontantTaxe,     " & vbCrLf &
vbTab & "IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,     " & vbCrLf &
vbTab & "O.TauxComiProd,     " & vbCrLf &
vbTab & "PP.PartPaye,     " & vbCrLf &
vbTab & "ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,     " & vbCrLf &
vbTab & "MontantComiComp - ROUND(     " & vbCrLf &
vbTab & "IF(Ci.HisCIME, O.MontantComiProd,     " & vbCrLf &
vbTab & "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,     " & vbCrLf &
vbTab & "IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,     " & vbCrLf &
vbTab & "IFNULL(FCA.Montant, 0) AS FDCabinet,     " & vbCrLf &
vbTab & "ROUND(     " & vbCrLf &
vbTab & "IF(Ci.HisCIME, O.MontantComiProd,     " & vbCrLf &
vbTab & "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,     " & vbCrLf &
vbTab & "SUM(IFNULL(F.Montant, 0)) AS FD,     " & vbCrLf &
vbTab & "round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2) AS Hon,     " & vbCrLf &
vbTab & "ROUND(     " & vbCrLf &
vbTab & "IF(Ci.HisCIME, O.MontantComiProd,     " & vbCrLf &
vbTab & "IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,     " & vbCrLf &
vbTab & "IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -      " & vbCrLf &
vbTab & "ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,     " & vbCrLf &
vbTab & "ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent,     " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2) AS CommN5pour,     " & vbCrLf &
vbTab & "IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0) AS PourN5pour,    " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2) AS CommR2pour,     " & vbCrLf &
vbTab & "IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2) AS PourR2pour,  " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2) AS CommR075pour,     " & vbCrLf &
vbTab & "IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75) AS PourR075pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*if(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommN5pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0   ),0) AS PourCommN5pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommR2pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2   ),0) AS PourCommR2pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2) AS CommCommR075pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75),0) AS PourCommR075pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreN5pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0   )) AS PourAutreN5pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreR2pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2   )) AS PourAutreR2pour, " & vbCrLf &
vbTab & "ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2) AS CommAutreR075pour, " & vbCrLf &
vbTab & "IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0,IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,0.75)) AS PourAutreR075pour ", UpdateRapportCol.SelectColumns)

        ' This footer mirrors the SelectColumns list above alias by alias, in the same order. Add
        ' or remove a column in both places together. Count(*) reuses the FKFicheClient slot to
        ' show the row count. The Pour* rates of the Comm/Autre columns become the constants 5, 2
        ' and 0.75, and the plain Pour* columns become null because a sum of rates means nothing.
        UpdateRapportTable.UpdateTable("payable_producteur", "Count(*) AS FKFicheClient,    " & vbCrLf &
"'' AS Cli_NomComplet,    " & vbCrLf &
"'' AS Cli_NomCompletInvert,    " & vbCrLf &
"'' AS Prod_NomComplet,    " & vbCrLf &
"'' AS Ci_NomCourtFR,    " & vbCrLf &
"'' AS Ci_NomCourtEN,    " & vbCrLf &
"'' AS NoIARD,    " & vbCrLf &
"'' AS FkPolice,    " & vbCrLf &
"'' AS NumOperation,    " & vbCrLf &
"'' AS Cl_DescCourtFR,    " & vbCrLf &
"'' AS Cl_DescCourtEN,    " & vbCrLf &
"'' AS LCSC_GroupeDescFR,    " & vbCrLf &
"'' AS LCSC_GroupeDescEN,    " & vbCrLf &
"'' AS DateOp,    " & vbCrLf &
"'' AS DateEff,    " & vbCrLf &
"SUM(O.MontantBrut) AS MontantBrut,    " & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe,    " & vbCrLf &
"'' AS TauxComiComp,    " & vbCrLf &
"'' AS TauxComiProd,    " & vbCrLf &
"'' AS PartPaye,    " & vbCrLf &
"'' AS TauxResultant,    " & vbCrLf &
"SUM(ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,    " & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD,    " & vbCrLf &
"SUM(round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2)) AS Hon,    " & vbCrLf &
"SUM(MontantComiComp - ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,    " & vbCrLf &
"SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,    " & vbCrLf &
"SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,    " & vbCrLf &
"SUM(ROUND(    " & vbCrLf &
"IF(Ci.HisCIME, O.MontantComiProd,    " & vbCrLf &
"IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,round(IFNULL(O.Hon2Montant, 0)*(PP.PartPaye / 100.0),2),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,    " & vbCrLf &
"SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant -     " & vbCrLf &
"ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,    " & vbCrLf &
"SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent,    " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2)) AS CommN5pour,    " & vbCrLf &
"null AS PourN5pour,    " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2)) AS CommR2pour,    " & vbCrLf &
"null AS PourR2pour,    " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075),2)) AS CommR075pour,    " & vbCrLf &
"null AS PourR075pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommN5pour, " & vbCrLf &
"5 AS PourCommN5pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommR2pour, " & vbCrLf &
"2 AS PourCommR2pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',1.00,0.00),2)) AS CommCommR075pour, " & vbCrLf &
"0.75 AS PourCommR075pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.0000)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreN5pour, " & vbCrLf &
"5 AS PourAutreN5pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0200)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreR2pour, " & vbCrLf &
"2 AS PourAutreR2pour, " & vbCrLf &
"SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.0075)*IF(RG.DescFR LIKE '%comm%' OR RG.DescFR LIKE '%ferm%',0.00,1.00),2)) AS CommAutreR075pour, " & vbCrLf &
"0.75 AS PourAutreR075pour ", UpdateRapportCol.FooterSum)

        ' Every field of the definition is set right after the reset. RoutineType StoredProc means
        ' RoutineVariables is the parameter list and RoutineDefinition is the body.
        Dim Routine As Routine = Nothing
        ' The fields are set right after Nothing is assigned, so the code depends on Routine being
        ' a value type, where Nothing resets every field to its default instead of leaving a null
        ' reference. The column lists written to payable_producteur above use the aliases O, PP,
        ' F, FCA, P, RG, Ci, Cl, Cli, Prod and LCSC. Each of these is defined in this procedure's
        ' FROM text, so renaming an alias there breaks those stored lists.
        Routine.ChangeTab = False
        ' In the FROM text, PP matches on branch, cabinet, module and producer, on TypeUser
        ' 'Producteur', and on DateOp lying between Debut and Fin. A NULL Debut excludes a row,
        ' and a NULL Fin makes BETWEEN unknown, so that row never matches. FKTypeCommission is
        ' chosen per operation. When LCSC.GroupEncaisser is 1, it is 2 if DateEff is on or after
        ' the earliest 'R' DateEff of the same client and policy, and 1 otherwise. The IFNULL
        ' fallback date makes a policy without any 'R' operation always 1. Other codes use
        ' LCSC.FKTypeCommission.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' The four parameters are pasted into the statement text as given, so every caller owns
        ' their syntax. Changing their names or order means changing every caller's CALL.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The statement is put together as "Select " + columns + the FROM/JOIN text + pWhere +
        ' pGroup + pOrder, joined by single spaces. No keyword is added. pWhere must start with
        ' its own WHERE, pGroup with GROUP BY, and pOrder with ORDER BY or LIMIT. Unused parts
        ' must be empty strings, not NULL, because MySQL's CONCAT returns NULL when any argument
        ' is NULL, which leaves PREPARE with no statement. A NULL pChamps also ends up in the ELSE
        ' branch, since TRIM(NULL) = "" is not true. The body writes its string literals in double
        ' quotes, so it relies on ANSI_QUOTES being off in the server's sql_mode.
        Routine.RoutineDefinition = "BEGIN  " & vbCrLf &
vbTab & "DECLARE pRequete TEXT;  " & vbCrLf &
vbTab & "DECLARE pChampsDefault TEXT;  " & vbCrLf &
vbTab & vbTab & "  " & vbCrLf &
vbTab & "SET pChampsDefault = ""`O`.`PkOperation`     AS `O_PkOperation`,  " & vbCrLf &
"       `O`.`FKSuccursale`                       AS `O_FKSuccursale`,  " & vbCrLf &
"       `O`.`FKCabinet`                          AS `O_FKCabinet`,  " & vbCrLf &
"       `O`.`FKClient`                           AS `O_FKClient`,  " & vbCrLf &
"       `O`.`FKClasse`                           AS `O_FKClasse`,  " & vbCrLf &
"       `O`.`FKGenre`                            AS `O_FKGenre`,  " & vbCrLf &
"       `O`.`FKCie`                              AS `O_FKCie`,  " & vbCrLf &
"       `O`.`FkPolice`                           AS `O_FkPolice`,  " & vbCrLf &
"       `O`.`FKCodeSousCode`                     AS `O_FKCodeSousCode`,  " & vbCrLf &
"       `O`.`NumOperation`                       AS `O_NumOperation`,  " & vbCrLf &
"       `O`.`FKModule`                           AS `O_FKModule`,  " & vbCrLf &
"       `O`.`TypePol`                            AS `O_TypePol`,  " & vbCrLf &
"       `O`.`NoIARD`                             AS `O_NoIARD`,  " & vbCrLf &
"       `O`.`NoFacture`                          AS `O_NoFacture`,  " & vbCrLf &
"       `O`.`DateOp`                             AS `O_DateOp`,  " & vbCrLf &
"       `O`.`DateEff`                            AS `O_DateEff`,  " & vbCrLf &
"       `O`.`DatePeriode`                        AS `O_DatePeriode`,  " & vbCrLf &
"       `O`.`Code`                               AS `O_Code`,  " & vbCrLf &
"       `O`.`SousCode`                           AS `O_SousCode`,  " & vbCrLf &
"       `O`.`MontantBrut`                        AS `O_MontantBrut`,  " & vbCrLf &
"       `O`.`MontantComiComp`                    AS `O_MontantComiComp`,  " & vbCrLf &
"       `O`.`TauxComiComp`                       AS `O_TauxComiComp`,  " & vbCrLf &
"       `O`.`NonTaxable`                         AS `O_NonTaxable`,  " & vbCrLf &
"       `O`.`MontantTaxe`                        AS `O_MontantTaxe`,  " & vbCrLf &
"       `O`.`TauxTaxe`                           AS `O_TauxTaxe`,  " & vbCrLf &
"       `O`.`PkProducteur`                       AS `O_PkProducteur`,  " & vbCrLf &
"       `O`.`TauxComiProd`                       AS `O_TauxComiProd`,  " & vbCrLf &
"       `O`.`MontantComiProd`                    AS `O_MontantComiProd`,  " & vbCrLf &
"       `O`.`PKUser`                             AS `O_PKUser`,  " & vbCrLf &
"       `O`.`TauxComiUser`                       AS `O_TauxComiUser`,  " & vbCrLf &
"       `O`.`MontantComiUser`                    AS `O_MontantComiUser`,  " & vbCrLf &
"       `O`.`RaisonCode`                         AS `O_RaisonCode`,  " & vbCrLf &
"       `O`.`RaisonDesc`                         AS `O_RaisonDesc`,  " & vbCrLf &
"       `O`.`Honoraire`                          AS `O_Honoraire`,  " & vbCrLf &
"       `O`.`Hon1Type`                           AS `O_Hon1Type`,  " & vbCrLf &
"       `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`,  " & vbCrLf &
"       `O`.`Hon1Montant`                        AS `O_Hon1Montant`,  " & vbCrLf &
"       `O`.`Hon2Type`                           AS `O_Hon2Type`,  " & vbCrLf &
"       `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`,  " & vbCrLf &
"       `O`.`Hon2Montant`                        AS `O_Hon2Montant`,  " & vbCrLf &
"       `O`.`Hon3Type`                           AS `O_Hon3Type`,  " & vbCrLf &
"       `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`,  " & vbCrLf &
"       `O`.`Hon3Montant`                        AS `O_Hon3Montant`,  " & vbCrLf &
"       `O`.`FDMontant`                          AS `O_FDMontant`,  " & vbCrLf &
"       `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`,  " & vbCrLf &
"       `O`.`Reference`                          AS `O_Reference`,  " & vbCrLf &
"       `O`.`FkDownload`                         AS `O_FkDownload`,  " & vbCrLf &
"       `O`.`UpdateDate`                         AS `O_UpdateDate`,  " & vbCrLf &
"       `C`.`NomCourtFR`                         AS `C_NomCourtFR`,  " & vbCrLf &
"       `C`.`NomCourtEN`                         AS `C_NomCourtEN`,  " & vbCrLf &
"       `C`.`NomLongFR`                          AS `C_NomLongFR`,  " & vbCrLf &
"       `C`.`NomLongEN`                          AS `C_NomLongEN`,  " & vbCrLf &
"       `C`.`Adresse1`                           AS `C_Adresse1`,  " & vbCrLf &
"       `C`.`Adresse2`                           AS `C_Adresse2`,  " & vbCrLf &
"       `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`,  " & vbCrLf &
"       `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`,  " & vbCrLf &
"       `C`.`TelBurreau`                         AS `C_TelBurreau`,  " & vbCrLf &
"       `C`.`TelFax`                             AS `C_TelFax`,  " & vbCrLf &
"       `C`.`TelSansFrais`                       AS `C_TelSansFrais`,  " & vbCrLf &
"       `C`.`Courriel`                           AS `C_Courriel`,  " & vbCrLf &
"       `C`.`Website`                            AS `C_Website`,  " & vbCrLf &
"       `S`.`NomCourtFR`                         AS `S_NomCourtFR`,  " & vbCrLf &
"       `S`.`NomCourtEN`                         AS `S_NomCourtEN`,  " & vbCrLf &
"       `S`.`NomLongFR`                          AS `S_NomLongFR`,  " & vbCrLf &
"       `S`.`NomLongEN`                          AS `S_NomLongEN`,  " & vbCrLf &
"       `S`.`Adresse1`                           AS `S_Adresse1`,  " & vbCrLf &
"       `S`.`Adresse2`                           AS `S_Adresse2`,  " & vbCrLf &
"       `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`,  " & vbCrLf &
"       `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`,  " & vbCrLf &
"       `S`.`TelBurreau`                         AS `S_TelBurreau`,  " & vbCrLf &
"       `S`.`TelFax`                             AS `S_TelFax`,  " & vbCrLf &
"       `S`.`TelSansFrais`                       AS `S_TelSansFrais`,  " & vbCrLf &
"       `S`.`Courriel`                           AS `S_Courriel`,  " & vbCrLf &
"       `S`.`Website`                            AS `S_Website`,  " & vbCrLf &
"       `S`.`Code`                               AS `S_Code`,  " & vbCrLf &
"       `S`.`CodeGL`                             AS `S_CodeGL`,  " & vbCrLf &
"       `S`.`Proprietaire`                       AS `S_Proprietaire`,  " & vbCrLf &
"       `S`.`TauxInteret`                        AS `S_TauxInteret`,  " & vbCrLf &
"       `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`,  " & vbCrLf &
"       `Cli`.`TypeClient`                       AS `Cli_TypeClient`,  " & vbCrLf &
"       `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`,  " & vbCrLf &
"       `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`,  " & vbCrLf &
"       `Cli`.`NomSalut`                         AS `Cli_NomSalut`,  " & vbCrLf &
"       `Cli`.`Nom`                              AS `Cli_Nom`,  " & vbCrLf &
"       `Cli`.`Prenom`                           AS `Cli_Prenom`,  " & vbCrLf &
"       CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`,  " & vbCrLf &
"       `Cli`.`TelCell`                          AS `Cli_TelCell`,  " & vbCrLf &
"       `Cli`.`TelTrav`                          AS `Cli_TelTrav`,  " & vbCrLf &
"       `Cli`.`Telephone`                        AS `Cli_Telephone`,  " & vbCrLf &
"       `Cli`.`Sexe`                             AS `Cli_Sexe`,  " & vbCrLf &
"       `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`,  " & vbCrLf &
"       `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`,  " & vbCrLf &
"       `Cli`.`Occupation`                       AS `Cli_Occupation`,  " & vbCrLf &
"       `Cli`.`Employeur`                        AS `Cli_Employeur`,  " & vbCrLf &
"       `Cli`.`Adresse`                          AS `Cli_Adresse`,  " & vbCrLf &
"       `Cli`.`Rue`                              AS `Cli_Rue`,  " & vbCrLf &
"       `Cli`.`App`                              AS `Cli_App`,  " & vbCrLf &
"       `Cli`.`Ville`                            AS `Cli_Ville`,  " & vbCrLf &
"       `Cli`.`CodePostal`                       AS `Cli_CodePostal`,  " & vbCrLf &
"       `Cli`.`Province`                         AS `Cli_Province`,  " & vbCrLf &
"       `Cli`.`Pays`                             AS `Cli_Pays`,  " & vbCrLf &
"       `Cli`.`Courriel`                         AS `Cli_Courriel`,  " & vbCrLf &
"       `Cli`.`Antecedents`                      AS `Cli_Antecedents`,  " & vbCrLf &
"       `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`,  " & vbCrLf &
"       `Cli`.`Contrat`                          AS `Cli_Contrat`,  " & vbCrLf &
"       `Cli`.`ContratNote`                      AS `Cli_ContratNote`,  " & vbCrLf &
"       `Cli`.`Annule`                           AS `Cli_Annule`,  " & vbCrLf &
"       `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`,  " & vbCrLf &
"       `Cli`.`Consentement`                     AS `Cli_Consentement`,  " & vbCrLf &
"       `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`,  " & vbCrLf &
"       `Cli`.`AttDe`                            AS `Cli_AttDe`,  " & vbCrLf &
"       `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`,  " & vbCrLf &
"       `Ass`.`TypeClient`                       AS `Ass_TypeClient`,  " & vbCrLf &
"       `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`,  " & vbCrLf &
"       `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`,  " & vbCrLf &
"       `Ass`.`NomSalut`                         AS `Ass_NomSalut`,  " & vbCrLf &
"       `Ass`.`Nom`                              AS `Ass_Nom`,  " & vbCrLf &
"       `Ass`.`Prenom`                           AS `Ass_Prenom`,  " & vbCrLf &
"       CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`,  " & vbCrLf &
"       `Ass`.`TelCell`                          AS `Ass_TelCell`,  " & vbCrLf &
"       `Ass`.`TelTrav`                          AS `Ass_TelTrav`,  " & vbCrLf &
"       `Ass`.`Telephone`                        AS `Ass_Telephone`,  " & vbCrLf &
"       `Ass`.`Sexe`                             AS `Ass_Sexe`,  " & vbCrLf &
"       `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`,  " & vbCrLf &
"       `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`,  " & vbCrLf &
"       `Ass`.`Occupation`                       AS `Ass_Occupation`,  " & vbCrLf &
"       `Ass`.`Employeur`                        AS `Ass_Employeur`,  " & vbCrLf &
"       `Ass`.`Adresse`                          AS `Ass_Adresse`,  " & vbCrLf &
"       `Ass`.`Rue`                              AS `Ass_Rue`,  " & vbCrLf &
"       `Ass`.`App`                              AS `Ass_App`,  " & vbCrLf &
"       `Ass`.`Ville`                            AS `Ass_Ville`,  " & vbCrLf &
"       `Ass`.`CodePostal`                       AS `Ass_CodePostal`,  " & vbCrLf &
"       `Ass`.`Province`                         AS `Ass_Province`,  " & vbCrLf &
"       `Ass`.`Pays`                             AS `Ass_Pays`,  " & vbCrLf &
"       `Ass`.`Courriel`                         AS `Ass_Courriel`,  " & vbCrLf &
"       `Ass`.`Antecedents`                      AS `Ass_Antecedents`,  " & vbCrLf &
"       `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`,  " & vbCrLf &
"       `Ass`.`Contrat`                          AS `Ass_Contrat`,  " & vbCrLf &
"       `Ass`.`ContratNote`                      AS `Ass_ContratNote`,  " & vbCrLf &
"       `Ass`.`Annule`                           AS `Ass_Annule`,  " & vbCrLf &
"       `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`,  " & vbCrLf &
"       `Ass`.`Consentement`                     AS `Ass_Consentement`,  " & vbCrLf &
"       `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`,  " & vbCrLf &
"       `Ass`.`AttDe`                            AS `Ass_AttDe`,  " & vbCrLf &
"       `Cl`.`Classe`                            AS `Cl_Classe`,  " & vbCrLf &
"       `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`,  " & vbCrLf &
"       `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`,  " & vbCrLf &
"       `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`,  " & vbCrLf &
"       `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`,  " & vbCrLf &
"       `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`,  " & vbCrLf &
"       `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`,  " & vbCrLf &
"       `G`.`Classe`                             AS `G_Classe`,  " & vbCrLf &
"       `G`.`Genre`                              AS `G_Genre`,  " & vbCrLf &
"       `G`.`DescCourtFR`                        AS `G_DescCourtFR`,  " & vbCrLf &
"       `G`.`DescCourtEN`                        AS `G_DescCourtEN`,  " & vbCrLf &
"       `G`.`DescLongFR`                         AS `G_DescLongFR`,  " & vbCrLf &
"       `G`.`DescLongEN`                         AS `G_DescLongEN`,  " & vbCrLf &
"       `G`.`Orphelin`                           AS `G_Orphelin`,  " & vbCrLf &
"       `G`.`CodeCSIO`                           AS `G_CodeCSIO`,  " & vbCrLf &
"       `G`.`CustomOrder`                        AS `G_CustomOrder`,  " & vbCrLf &
"       `G`.`TauxTaxe`                           AS `G_TauxTaxe`,  " & vbCrLf &
"       `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`,  " & vbCrLf &
"       `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`,  " & vbCrLf &
"       `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`,  " & vbCrLf &
"       `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`,  " & vbCrLf &
"       `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`,  " & vbCrLf &
"       `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`,  " & vbCrLf &
"       `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`,  " & vbCrLf &
"       `Ci`.`Code`                              AS `Ci_Code`,  " & vbCrLf &
"       `Ci`.`Rue`                               AS `Ci_Rue`,  " & vbCrLf &
"       `Ci`.`Ville`                             AS `Ci_Ville`,  " & vbCrLf &
"       `Ci`.`SinFax`                               AS `Ci_Fax`,  " & vbCrLf &
"       `Ci`.`Tel`                               AS `Ci_Tel`,  " & vbCrLf &
"       `Ci`.`SansFrais`                         AS `Ci_SansFrais`,  " & vbCrLf &
"       `Ci`.`UpdateDate`                        AS `Ci_UpdateDate`,  " & vbCrLf &
"       `Ci`.`CodeIBM`                           AS `Ci_CodeIBM`,  " & vbCrLf &
"       `M`.`CodeModule`                         AS `M_CodeModule`,  " & vbCrLf &
"       `M`.`ModuleStart`                        AS `M_ModuleStart`,  " & vbCrLf &
"       `M`.`ModuleEnd`                          AS `M_ModuleEnd`,  " & vbCrLf &
"       `DP`.`NoPermi`                           AS `DP_NoPermi`,  " & vbCrLf &
"       `DP`.`Code`                              AS `DP_Code`,  " & vbCrLf &
"       `DP`.`Nom`                               AS `DP_Nom`,  " & vbCrLf &
"       `E`.`PKEmployer`                         AS `E_PKEmployer`,  " & vbCrLf &
"       `E`.`Prenom`                             AS `E_Prenom`,  " & vbCrLf &
"       `E`.`Nom`                                AS `E_Nom`,  " & vbCrLf &
"       CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`,  " & vbCrLf &
"       `E`.`EstActif`                           AS `E_EstActif`,  " & vbCrLf &
"       `E`.`DroitAdmin`                         AS `E_DroitAdmin`,  " & vbCrLf &
"       `E`.`DroitProd`                          AS `E_DroitProd`,  " & vbCrLf &
"       `E`.`DroitUtil`                          AS `E_DroitUtil`,  " & vbCrLf &
"       `E`.`CodeUtil`                           AS `E_CodeUtil`,  " & vbCrLf &
"       `E`.`Password`                           AS `E_Password`,  " & vbCrLf &
"       `E`.`Image`                              AS `E_Image`,  " & vbCrLf &
"       `E`.`Langue`                             AS `E_Langue`,  " & vbCrLf &
"       `E`.`FKCabinet`                          AS `E_FKCabinet`,  " & vbCrLf &
"       `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`,  " & vbCrLf &
"       `E`.`Email`                              AS `E_Email`,  " & vbCrLf &
"       `E`.`Telephone`                          AS `E_Telephone`,  " & vbCrLf &
"       `E`.`TelBur`                             AS `E_TelBur`,  " & vbCrLf &
"       `E`.`TypeEmployer`                       AS `E_TypeEmployer`,  " & vbCrLf &
"       `E`.`UpdateDate`                         AS `E_UpdateDate`,  " & vbCrLf &
"       CONCAT(IFNULL(`Prod`.Prenom,''),' ',IFNULL(`Prod`.Nom,'')) AS Prod_NomPaye,  " & vbCrLf &
"       `P`.`PKPolice`                           AS `P_PKPolice`,  " & vbCrLf &
"       `P`.`PoliceNum`                          AS `P_PoliceNum`,  " & vbCrLf &
"       `P`.`FKCabinet`                          AS `P_FKCabinet`,  " & vbCrLf &
"       `P`.`FKSuccursales`                      AS `P_FKSuccursales`,  " & vbCrLf &
"       `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`,  " & vbCrLf &
"       `P`.`FKFicheClient`                      AS `P_FKFicheClient`,  " & vbCrLf &
"       `P`.`FKClasse`                           AS `P_FKClasse`,  " & vbCrLf &
"       `P`.`FKGenre`                            AS `P_FKGenre`,  " & vbCrLf &
"       `P`.`FKModule`                           AS `P_FKModule`,  " & vbCrLf &
"       `P`.`FKClient`                           AS `P_FKClient`,  " & vbCrLf &
"       `P`.`FKAssure`                           AS `P_FKAssure`,  " & vbCrLf &
"       `P`.`FKEmployer`                         AS `P_FKEmployer`,  " & vbCrLf &
"       `P`.`FKCie`                              AS `P_FKCie`,  " & vbCrLf &
"       `P`.`DateEffective`                      AS `P_DateEffective`,  " & vbCrLf &
"       `P`.`DateEcheance`                       AS `P_DateEcheance`,  " & vbCrLf &
"       `P`.`DateCreation`                       AS `P_DateCreation`,  " & vbCrLf &
"       `P`.`FKMode`                             AS `P_FKMode`,  " & vbCrLf &
"       `P`.`Montant`                            AS `P_Montant`,  " & vbCrLf &
"       `P`.`PrimeTotal`                         AS `P_PrimeTotal`,  " & vbCrLf &
"       `P`.`NonTaxable`                         AS `P_NonTaxable`,  " & vbCrLf &
"       `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`,  " & vbCrLf &
"       `P`.`Solde`                              AS `P_Solde`,  " & vbCrLf &
"       `P`.`Taxe`                               AS `P_Taxe`,  " & vbCrLf &
"       `P`.`TaxeTaux`                           AS `P_TaxeTaux`,  " & vbCrLf &
"       `P`.`Honoraire`                          AS `P_Honoraire`,  " & vbCrLf &
"       `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`,  " & vbCrLf &
"       `P`.`CommissionMontant`                  AS `P_CommissionMontant`,  " & vbCrLf &
"       `P`.`Notes`                              AS `P_Notes`,  " & vbCrLf &
"       `P`.`Groupe`                             AS `P_Groupe`,  " & vbCrLf &
"       `P`.`NoPolice`                           AS `P_NoPolice`,  " & vbCrLf &
"       `P`.`SoldeTax`                           AS `P_SoldeTax`,  " & vbCrLf &
"       `P`.`SoldeHon`                           AS `P_SoldeHon`,  " & vbCrLf &
"       `P`.`SoldePrime`                         AS `P_SoldePrime`,  " & vbCrLf &
"       `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`,  " & vbCrLf &
"       `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`,  " & vbCrLf &
"       `P`.`UpdateDate`                         AS `P_UpdateDate`,  " & vbCrLf &
"       `P`.`Hon1Type`                           AS `P_Hon1Type`,  " & vbCrLf &
"       `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`,  " & vbCrLf &
"       `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`,  " & vbCrLf &
"       `P`.`Hon1Montant`                        AS `P_Hon1Montant`,  " & vbCrLf &
"       `P`.`Hon2Type`                           AS `P_Hon2Type`,  " & vbCrLf &
"       `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`,  " & vbCrLf &
"       `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`,  " & vbCrLf &
"       `P`.`Hon2Montant`                        AS `P_Hon2Montant`,  " & vbCrLf &
"       `P`.`Hon3Type`                           AS `P_Hon3Type`,  " & vbCrLf &
"       `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`,  " & vbCrLf &
"       `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`,  " & vbCrLf &
"       `P`.`Hon3Montant`                        AS `P_Hon3Montant`,  " & vbCrLf &
"       `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`,  " & vbCrLf &
"       `LCSC`.`Code`                            AS `LCSC_Code`,  " & vbCrLf &
"       `LCSC`.`SousCode`                        AS `LCSC_SousCode`,  " & vbCrLf &
"       `LCSC`.`DescFR`                          AS `LCSC_DescFR`,  " & vbCrLf &
"       `LCSC`.`DescEN`                          AS `LCSC_DescEN`,  " & vbCrLf &
"       `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`,  " & vbCrLf &
"       `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`,  " & vbCrLf &
"       `LCSC`.`GroupeDescFR`" & vbTab & vbTab & vbTab & "AS `LCSC_GroupeDescFR`,  " & vbCrLf &
"       `LCSC`.`GroupeDescEN`" & vbTab & vbTab & vbTab & "AS `LCSC_GroupeDescEN`,  " & vbCrLf &
"       `LCSC`.`Actif`                           AS `LCSC_Actif`,  " & vbCrLf &
"       `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`,  " & vbCrLf &
"       `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`,  " & vbCrLf &
"       `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`,  " & vbCrLf &
"       `PP`.`PartPaye`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_GroupTaux`,  " & vbCrLf &
"       `PP`.`TauxCom`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_Commision_Taux`,  " & vbCrLf &
"       `PP`.`TypeProd`" & vbTab & "  " & vbTab & vbTab & vbTab & "AS `PP_TypeProducteur`,  " & vbCrLf &
"       `PP`.`TypeUser`" & vbTab & vbTab & vbTab & vbTab & "AS `PP_ProdOuUser`"";  " & vbCrLf &
"                " & vbCrLf &
vbTab & "SET pRequete = "" FROM  " & vbCrLf &
"  `Operation` O  " & vbCrLf &
"LEFT JOIN `LstCodeSousCodes` LCSC   " & vbCrLf &
vbTab & "ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`   " & vbCrLf &
"LEFT JOIN ( `Frais` F   " & vbCrLf &
vbTab & "      INNER JOIN `FraisDivers` FD   " & vbCrLf &
"              ON F.`FKTypeFrais` = FD.`PKFraisDivers`   " & vbCrLf &
"              AND FD.`FKType` = 2 )  " & vbCrLf &
vbTab & "ON O.`PkOperation` = F.FKOper  " & vbCrLf &
"LEFT JOIN ( `Frais` FCA   " & vbCrLf &
vbTab & "      INNER JOIN `FraisDivers` FDC   " & vbCrLf &
"              ON FCA.`FKTypeFrais` = FDC.`PKFraisDivers`   " & vbCrLf &
"              AND FDC.`FKType` = 1 )  " & vbCrLf &
vbTab & "ON O.`PkOperation` = FCA.FKOper  " & vbCrLf &
"LEFT JOIN `Polices` `P`  " & vbCrLf &
vbTab & "ON `P`.`PoliceNum` = `O`.`FkPolice`   " & vbCrLf &
vbTab & "AND  `P`.`FKFicheClient` = `O`.`FKClient` " & vbTab & "  " & vbCrLf &
"LEFT JOIN `Clients` `Ass`  " & vbCrLf &
"        ON `Ass`.`PKClient` = `P`.`FKAssure`   " & vbCrLf &
"LEFT JOIN `Employers` `E`  " & vbCrLf &
"        ON `E`.`PKEmployer` = `O`.`PKUser`  " & vbCrLf &
"LEFT JOIN (SELECT O.`FKClient`, O.`FkPolice`,MIN(DATE(O.`DateEff`)) AS DateFinNouv FROM Operation AS O WHERE O.code='R' GROUP BY O.`FKClient`, O.`FkPolice`) AS OFTN  " & vbCrLf &
vbTab & "ON O.`FKClient`=OFTN.`FKClient`  " & vbCrLf &
vbTab & "AND O.`FkPolice`=OFTN.`FkPolice`  " & vbCrLf &
"LEFT JOIN `CommissionPayableProducteurs` PP   " & vbCrLf &
vbTab & "ON `O`.`FKSuccursale`  = PP.FKSuccursale   " & vbCrLf &
vbTab & "AND `O`.`FKCabinet` =  PP.FKCabinet   " & vbCrLf &
vbTab & "AND `O`.`FKModule`  = PP.FKModule   " & vbCrLf &
vbTab & "AND `O`.`PkProducteur`  = PP.`FKProducteur`   " & vbCrLf &
vbTab & "AND PP.`TypeUser` = 'Producteur'  " & vbCrLf &
vbTab & "AND PP.FKTypeCommission = IF(LCSC.GroupEncaisser = 1,IF(DATE(O.DateEff)>= IFNULL(OFTN.DateFinNouv,'3000-01-01'),2,1), LCSC.FKTypeCommission)  " & vbCrLf &
vbTab & "AND NOT `Debut` IS NULL  " & vbCrLf &
vbTab & "AND `O`.`DateOp` BETWEEN `Debut` AND `Fin`  " & vbCrLf &
"LEFT JOIN `Succursales` `S`  " & vbCrLf &
vbTab & "ON `S`.`ID` = `O`.`FKSuccursale`  " & vbCrLf &
"LEFT JOIN `Cabinets` `C`  " & vbCrLf &
vbTab & "ON `O`.`FKCabinet` = `C`.`ID`   " & vbCrLf &
"LEFT JOIN `Clients` `Cli`  " & vbCrLf &
vbTab & "ON `Cli`.`PKClient` = `P`.`FKClient`   " & vbCrLf &
"LEFT JOIN `Classes` `Cl`  " & vbCrLf &
vbTab & "ON `O`.`FKClasse` = `Cl`.`PKClasse`   " & vbCrLf &
"LEFT JOIN `Genres` `G`  " & vbCrLf &
vbTab & "ON `O`.`FKGenre` = `G`.`PKGenre`   " & vbCrLf &
"LEFT JOIN `RapportsGroupe` AS RG " & vbCrLf &
vbTab & "ON G.`GroupeRapportResultat` =RG.`PK` AND RG.`Groupe`='result_gr' " & vbCrLf &
"LEFT JOIN `CieDetails` `Ci`  " & vbCrLf &
"       ON `Ci`.`PKCieDetail` = `O`.`FKCie`   " & vbCrLf &
"LEFT JOIN `Employers` Prod  " & vbCrLf &
vbTab & "ON Prod.PKEmployer = PP.FKEmployerPaye  " & vbCrLf &
"LEFT JOIN `Modules` `M`  " & vbCrLf &
vbTab & "ON `O`.`FKModule` = `M`.`PkModule`   " & vbCrLf &
"LEFT JOIN `DroitProducteurs` `DP`  " & vbCrLf &
vbTab & "ON `DP`.`FKEmployer` = `PP`.`FKEmployerPaye`   " & vbCrLf &
vbTab & vbTab & "AND `DP`.`FKCabinet` = `O`.`FKCabinet`   " & vbCrLf &
vbTab & vbTab & "AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`   " & vbCrLf &
vbTab & vbTab & "AND `DP`.`FKModule` = `O`.`FKModule`"";  " & vbCrLf &
"  " & vbCrLf &
"                 " & vbCrLf &
vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbCrLf &
"        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  " & vbCrLf &
"          END IF;  " & vbCrLf &
"            " & vbCrLf &
"          PREPARE stmt FROM @pRequete;  " & vbCrLf &
vbTab & "  EXECUTE stmt;  " & vbCrLf &
"   " & vbCrLf &
"    END"
        ' The name under which the definition is added must match the name callers CALL, and the
        ' same goes for the second procedure below.
        AddToDictio("SP_V_PayableProducteur", Routine)


        ' This guard is the same as the earlier IntVellatix one, so these inserts with fixed
        ' PkCodeCSIO keys run only if the group is still empty at this point. After the earlier
        ' block has run the count is non-zero, and nothing here is inserted.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='IntVellatix';", 1) = 0 Then
            ' These are the same twelve codes as the first block, one for one, but each row here
            ' carries a fixed PkCodeCSIO from 819 to 830, written in descending order. The other
            ' fixed keys in this step are 805 to 818 for the two CommRS groups and 831 to 832 for
            ' QuickMessageAction, so none of the step's fixed keys overlap.
            G_DBConnection.ExecuteNonQueryDistant("insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('830','IntVellatix','financing_factor','Facteur fin.','financing factor',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('829','IntVellatix','selected_plan','Plan choisit','selected plan',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('828','IntVellatix','total_premium_amount','Total prime','total premium amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('827','IntVellatix','interest_rate','Taux interet','interest rate',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('826','IntVellatix','financing_fees','Frais de financement','financing fees',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('825','IntVellatix','financed_premium','Prime financer','financed premium',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('824','IntVellatix','total_payments','Total paiement','total payments',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('823','IntVellatix','broker_cheque_date','Date Courtier','broker cheque date',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('822','IntVellatix','monthly_amount','Montant mensuel','monthly amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('821','IntVellatix','initial_payment_date','Date initial','initial payment date',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('820','IntVellatix','initial_amount','Montant initial','initial amount',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00'); " & vbCrLf &
                                                   "insert into EvrorenPublic.`CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) values('819','IntVellatix','status','État','Status',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-13 00:00:00');")

        End If


        ' The whole group is inserted only when no CommRSActiviter row exists yet. A group with
        ' some rows already present is not completed, and rerunning the step adds nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='CommRSActiviter';", 0) = 0 Then
            ' PkCodeCSIO values are given explicitly, so an existing row with one of these keys
            ' makes the statement fail on a duplicate key even though the group count was 0. The
            ' row with an empty Code gives the list a blank choice.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('814','CommRSActiviter','i','Entrepreneur couvreur','Roofing contractor',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('813','CommRSActiviter','h','Entrepreneur couvreur (Excluant les travaux à chaud)','Roofing contractor (Excluding hot work)',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('812','CommRSActiviter','g','Entrepreneur général incluant plus de 15% de travaux spécialisés','General contractor including more than 15% of specialized activities',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('811','CommRSActiviter','f','Entrepreneur général incluant moins de 15% de travaux spécialisés','General contractor including less than 15% of specialized activities',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('810','CommRSActiviter','e','Entrepreneur général incluant plus de 15% de travaux de toiture','General contractor including more than 15% of roofing',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('809','CommRSActiviter','d','Entrepreneur général incluant moins de 15% de travaux de toiture','General contractor including less than 15% of roofing',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('808','CommRSActiviter','c','Entrepreneur général en construction neuve','General contractor in construction',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('807','CommRSActiviter','b','Entrepreneur général en rénovation','General contractor in renovation',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('806','CommRSActiviter','a','Entrepreneur général en construction et rénovation','General contractor in construction and renovation',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('805','CommRSActiviter','','','',NULL,NULL,NULL,'',NULL,'1900-01-01 00:00:00');")
        End If

        ' The same all-or-nothing guard applies per group. Code holds the limit as a plain number
        ' ('5000000') while DescFR and DescEN hold the spaced display form.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='CommRSLimit';", 0) = 0 Then
            ' This insert and the CommRSActiviter one above name CodeNonCSIO without a schema,
            ' while their guards count rows in EvrorenPublic.CodeNonCSIO. The guard and the insert
            ' therefore address the same table only when the connection's current database is
            ' EvrorenPublic. All three limit codes have seven digits, so sorting Code as text
            ' gives the same order as sorting by amount, with the empty row first.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('818','CommRSLimit','5000000','5 000 000','5 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('817','CommRSLimit','3000000','3 000 000','3 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('816','CommRSLimit','2000000','2 000 000','2 000 000',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('815','CommRSLimit','','','',NULL,NULL,NULL,'A vérifier',NULL,'1900-01-01 00:00:00');")
        End If

        ' The same group check as the earlier QuickMessageAction block, so this keyed insert runs
        ' only when that block found rows and skipped. Here the count is non-zero, so in practice
        ' it runs only if the earlier one did not.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe='QuickMessageAction';", 1) = 0 Then
            ' The keys here are fixed: 831 for the empty code and 832 for NouvelleProposition. The
            ' first QuickMessageAction block leaves the keys to the server. As with the CommRS
            ' groups, the table has no schema prefix, so the insert goes to the connection's
            ' current database while the count reads EvrorenPublic.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('832','QuickMessageAction','NouvelleProposition','Proposition','Application',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-17 00:00:00'); " & vbCrLf &
                                                   "INSERT INTO `CodeNonCSIO` (`PkCodeCSIO`, `Groupe`, `Code`, `DescFR`, `DescEN`, `EtaitDansEvroren`, `NexistePu`, `Remarques`, `VerifierLaTraductio`, `UseThisNewCode`, `UpdateDate`) VALUES('831','QuickMessageAction','','','',NULL,NULL,NULL,'A vérifier',NULL,'2020-11-17 00:00:00');")
        End If

        ' The routine is reset before reuse, so the second procedure starts from default field
        ' values and inherits nothing from SP_V_PayableProducteur.
        Routine = Nothing
        ' TempFactureUnique keeps one row per client, policy and invoice number, so joining it as
        ' F adds no duplicate operation rows, and its CodeImp comes from one row of each group.
        ' CieAssociationList holds, for each company, branch and mode with more than one active
        ' CieDetails row, the GROUP_CONCAT of their keys: active details 4, 9 and 12 give
        ' '4,9,12'. An FKCie of NULL, 0 or 1 is left out, and a single active detail gives no row,
        ' so ListCieDetail is NULL. pWhere is built with CONCAT, so a NULL pFicheClient makes the
        ' whole statement NULL.
        Routine.ChangeTab = False
        ' Debit and Credit share one amount. It starts as SUM(MontantBrut) + SUM(MontantTaxe),
        ' which becomes 0 for TypePol 'D' with code N, P, Q, R, X, A or DEP and for codes ACP and
        ' PRE. The Honoraire not paid by the company and SUM(FDMontant) are then added. With 500,
        ' 45, 20 and 10, the amount is 575, so Debit is 575.00 and Credit is NULL. At −575, Credit
        ' is 575.00 and Debit is NULL. An amount within 0.00000001 of zero, code DUP, or those
        ' excluded codes leave both NULL.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' Unlike the payable procedure, the client filter comes from an INT parameter. The
        ' procedure builds its WHERE itself, so callers pass no WHERE text.
        Routine.RoutineVariables = "(pFicheClient INT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Both temporary tables are dropped before they are created, so a call that failed before
        ' its final DROP on the same connection does not block the next call. They are also
        ' dropped after EXECUTE. Temporary tables belong to one connection, so two sessions
        ' running this at once each get their own.
        Routine.RoutineDefinition = "BEGIN   " & vbCrLf &
"DECLARE pRequete TEXT;   " & vbCrLf &
"DECLARE pChampsDefault TEXT;   " & vbCrLf &
"DECLARE pWhere TEXT;   " & vbCrLf &
"   " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;   " & vbCrLf &
" CREATE TEMPORARY TABLE `TempFactureUnique` (   " & vbCrLf &
vbTab & "`FKFicheClient` INT (11),   " & vbCrLf &
vbTab & "`PKPolice` INT (11),   " & vbCrLf &
vbTab & "`NoFacture` VARCHAR (64) CHARSET utf8 COLLATE utf8_unicode_ci,   " & vbCrLf &
vbTab & "`CodeImp` VARCHAR (20) CHARSET utf8 COLLATE utf8_unicode_ci,   " & vbCrLf &
vbTab & "INDEX (`FKFicheClient`,`PKPolice`,`NoFacture`)   " & vbCrLf &
" ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci;   " & vbCrLf &
"   " & vbCrLf &
" INSERT INTO TempFactureUnique    " & vbCrLf &
" (SELECT FKFicheClient, PKPolice, NoFacture, CodeImp   " & vbCrLf &
"  FROM Factures   " & vbCrLf &
"  WHERE FKFicheClient = pFicheClient   " & vbCrLf &
"  GROUP BY FKFicheClient, PKPolice, NoFacture);   " & vbCrLf &
"   " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS CieAssociationList;   " & vbCrLf &
" CREATE TEMPORARY TABLE `CieAssociationList` (   " & vbCrLf &
"  `FKSuccursale` INT DEFAULT NULL, " & vbCrLf &
"  `FKCie` INT DEFAULT NULL, " & vbCrLf &
"  `FKMode` INT DEFAULT NULL, " & vbCrLf &
"  `ListCieDetail` VARCHAR(500) CHARACTER SET utf8 COLLATE utf8_unicode_ci DEFAULT NULL, " & vbCrLf &
vbTab & "INDEX (`FKSuccursale`,`FKCie`,`FKMode`)   " & vbCrLf &
" ) ENGINE = MEMORY CHARSET = utf8 COLLATE = utf8_unicode_ci;   " & vbCrLf &
"   " & vbCrLf &
" INSERT INTO CieAssociationList    " & vbCrLf &
" (SELECT CD.`FKSuccursale`, CD.`FKCie`, FKMode, GROUP_CONCAT(PKCieDetail) AS LstPK " & vbCrLf &
"  FROM CieDetails AS CD " & vbCrLf &
"  WHERE CD.`Active` AND IFNULL(FKCie,0) > 1 " & vbCrLf &
"  GROUP BY FKCie, FKSuccursale, FKMode " & vbCrLf &
"  HAVING COUNT(PKCieDetail) > 1); " & vbCrLf &
"   " & vbCrLf &
" SET pChampsDefault = ""  COUNT(DISTINCT `O`.`PkOperation`) AS nbTrans, " & vbCrLf &
vbTab & "`O`.`PkOperation`       AS `PkOperation`,   " & vbCrLf &
vbTab & "`O`.`FKClient`          AS `FKClient`,   " & vbCrLf &
vbTab & "-- CONCAT(IFNULL(`O`.RaisonDesc,''), IF(IFNULL(`O`.`Reference`,'') <> '' AND IFNULL(`O`.RaisonDesc,'')<>'',' - ',''), IFNULL(`O`.`Reference`,''))         AS `Reference`,   " & vbCrLf &
vbTab & "CONCAT(IFNULL(`O`.Reference,''), IF(IFNULL(`O`.`RaisonDesc`,'') <> '' AND IFNULL(`O`.Reference,'')<>'',' - ',''), IFNULL(`O`.`RaisonDesc`,''))         AS `Reference`,   " & vbCrLf &
vbTab & "IFNULL(`O`.Reference,'')         AS `OpReference`,   " & vbCrLf &
vbTab & "`O`.`FKCabinet`" & vbTab & vbTab & "  " & vbTab & "AS `FKCabinet`,   " & vbCrLf &
vbTab & "`O`.`FKClasse`" & vbTab & vbTab & "  " & vbTab & "AS `FKClasse`,   " & vbCrLf &
vbTab & "`O`.`FKGenre`" & vbTab & vbTab & "  " & vbTab & "AS `FKGenre`,   " & vbCrLf &
vbTab & "`O`.`FKCie`" & vbTab & vbTab & "  " & vbTab & "AS `FKCie`,   " & vbCrLf &
vbTab & "`O`.`FKFinancier`" & vbTab & "  " & vbTab & "AS `FKFinancier`,   " & vbCrLf &
vbTab & "`O`.`Periode`" & vbTab & vbTab & "  " & vbTab & "AS `Periode`,   " & vbCrLf &
vbTab & "SUM(`O`.`MontantBrut`)  AS `MontantBrut`,   " & vbCrLf &
vbTab & "SUM(`O`.`MontantTaxe`)  AS `MontantTaxe`,   " & vbCrLf &
vbTab & "`O`.`NumOperation`      AS `NumOperation`,   " & vbCrLf &
vbTab & "`O`.`PkProducteur`      AS `PkProducteur`,   " & vbCrLf &
vbTab & "`O`.`RenversementNumOper` AS `RenversementNumOper`,   " & vbCrLf &
vbTab & "`O`.`Renverse`          AS `Renverse`,   " & vbCrLf &
vbTab & "`O`.`Code`              AS `Code`,   " & vbCrLf &
vbTab & "`O`.`SousCode`          AS `SousCode`,   " & vbCrLf &
vbTab & "`O`.`FKTAF`             AS `FKTAF`,   " & vbCrLf &
vbTab & "`O`.`FKSuccursale`      AS `Succursale`,   " & vbCrLf &
vbTab & "`O`.`FKModule`          AS `Module`,   " & vbCrLf &
vbTab & "`O`.`RaisonCode`        AS `RaisonCode`,   " & vbCrLf &
vbTab & "`O`.`RaisonDesc`        AS `RaisonDesc`,   " & vbCrLf &
vbTab & "O.FKVersement" & vbTab & vbTab & "AS FKVersement,   " & vbCrLf &
vbTab & "GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed,   " & vbCrLf &
vbTab & "O.MontantComiComp       AS MontantCommission,   " & vbCrLf &
vbTab & "`LCS`.`DescFR`          AS `DescFR`,   " & vbCrLf &
vbTab & "`LCS`.`DescEN`          AS `DescEN`,   " & vbCrLf &
vbTab & "CAST(`O`.`DateEff` AS DATE) AS `DateEff`,   " & vbCrLf &
vbTab & "`O`.`NoFacture`         AS `Fact/Ojc`,   " & vbCrLf &
vbTab & "CAST(`O`.`DateOp` AS DATE) AS `DateOp`,   " & vbCrLf &
vbTab & "Pol.NoPolice" & vbTab & vbTab & vbTab & "AS NoPolice,   " & vbCrLf &
vbTab & "`O`.`NoIARD`            AS `Police`,   " & vbCrLf &
vbTab & "`O`.`FkPolice`          AS `Num`,   " & vbCrLf &
vbTab & "F.CodeImp,   " & vbCrLf &
vbTab & "CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`,   " & vbCrLf &
vbTab & "CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`,   " & vbCrLf &
vbTab & "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`,   " & vbCrLf &
vbTab & "CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`,   " & vbCrLf &
vbTab & "SUM(`O`.`NonTaxable`)   AS `NonTaxable`,   " & vbCrLf &
vbTab & "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) AS `Honoraire`,   " & vbCrLf &
vbTab & "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie,   " & vbCrLf &
vbTab & "SUM(`O`.`FDMontant`)    AS `FDMontant`,   " & vbCrLf &
vbTab & "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`,   " & vbCrLf &
vbTab & "IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,   " & vbCrLf &
vbTab & "`O`.`TypePol`           AS `TypePol`,   " & vbCrLf &
vbTab & "E.CodeUtil  AS E_Code,   " & vbCrLf &
vbTab & "CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,   " & vbCrLf &
vbTab & "P.CodeUtil  AS P_Code,   " & vbCrLf &
vbTab & "CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,   " & vbCrLf &
vbTab & "IF(MAX(IFNULL(`O`.`FkDownload`,0))>0 OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#`, " & vbCrLf &
vbTab & "CD.NomCourtFR AS NomCieFR, " & vbCrLf &
vbTab & "CD.NomCourtEN AS NomCieEN, " & vbCrLf &
vbTab & "CAL.ListCieDetail"";   " & vbCrLf &
"   " & vbCrLf &
" SET pRequete = ""   " & vbCrLf &
vbTab & "FROM `Operation` `O`   " & vbCrLf &
vbTab & "LEFT JOIN TempFactureUnique AS F   " & vbCrLf &
vbTab & "  ON F.FKFicheClient = O.FKClient   " & vbCrLf &
vbTab & "  AND F.NoFacture = O.NoFacture   " & vbCrLf &
vbTab & "  AND F.PKPolice = O.FkPolice   " & vbCrLf &
vbTab & "LEFT JOIN `Genres` `G`   " & vbCrLf &
vbTab & "  ON `O`.`FKGenre` = `G`.`PKGenre`   " & vbCrLf &
vbTab & "LEFT JOIN `Classes` `C`   " & vbCrLf &
vbTab & "  ON `O`.`FKClasse` = `C`.`PKClasse`   " & vbCrLf &
vbTab & "LEFT JOIN `LstCodeSousCodes` `LCS`   " & vbCrLf &
vbTab & "  ON `O`.`Code` = `LCS`.`Code`   " & vbCrLf &
vbTab & "  AND `O`.`SousCode` = `LCS`.`SousCode`   " & vbCrLf &
vbTab & "LEFT JOIN Employers AS E   " & vbCrLf &
vbTab & "  ON E.PKEmployer = O.PKUser   " & vbCrLf &
vbTab & "LEFT JOIN Employers AS P   " & vbCrLf &
vbTab & "  ON P.PKEmployer = O.PkProducteur   " & vbCrLf &
vbTab & "LEFT JOIN Polices AS Pol   " & vbCrLf &
vbTab & "  ON Pol.FKFicheClient = O.FKClient   " & vbCrLf &
vbTab & "  AND Pol.Policenum = O.FkPolice " & vbCrLf &
vbTab & "JOIN CieDetails AS CD " & vbCrLf &
vbTab & "  ON CD.PKCieDetail = O.FKCie " & vbCrLf &
vbTab & "LEFT JOIN CieAssociationList AS CAL " & vbCrLf &
vbTab & "  ON CAL.FKSuccursale = O.FKSuccursale " & vbCrLf &
vbTab & "  AND CAL.FKCie = CD.FKCie " & vbCrLf &
vbTab & "  AND CAL.FKMode = CD.FKMode""; " & vbCrLf &
"   " & vbCrLf &
"SET pWhere = CONCAT("" WHERE O.FKClient = "", pFicheClient);   " & vbCrLf &
"   " & vbCrLf &
" IF TRIM(pChamps) = """" THEN   " & vbCrLf &
"  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   " & vbCrLf &
" ELSE   " & vbCrLf &
"  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);   " & vbCrLf &
" END IF;   " & vbCrLf &
"   " & vbCrLf &
" PREPARE stmt FROM @pRequete;   " & vbCrLf &
" EXECUTE stmt;   " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS TempFactureUnique;   " & vbCrLf &
" DROP TEMPORARY TABLE IF EXISTS CieAssociationList;   " & vbCrLf &
"END"
        ' This procedure is registered after the lookup inserts, and nothing in its body depends
        ' on them.
        AddToDictio("SP_V_HistoriqueSomme", Routine)


    End Sub


End Module
