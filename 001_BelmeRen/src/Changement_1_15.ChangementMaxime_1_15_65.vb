Partial Public Module Changement_1_15

#Region "Version 1.15.65"

    ''' <summary>
    ''' Applies this version's schema and report changes in one pass. Order matters: the
    ''' AskedRapportLog columns feed the later AFTER clause and log updates, and the RapportLog
    ''' insert comes before the updates that replace its column lists.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_65()
        'On update les rapports
        G_DBConnection.AddColumnToTable("AskedRapportLog", "Ident", "ALTER TABLE `AskedRapportLog`
  ADD COLUMN `Ident` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL ,
  ADD COLUMN `ChampsVisibleDefault` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  ADD COLUMN `DescFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL ,
  ADD COLUMN `DescEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL ;
UPDATE `AskedRapportLog` AS ARL
JOIN Rapports AS R
  ON R.PKRapport = ARL.FKRapports
SET ARL.Ident = R.Ident, ARL.DescFR = R.DescFR, ARL.DescEN = R.DescEN, ARL.ChampsVisibleDefault = R.ChampsVisibleDefault", True, "DATABASE()")

        ' Matching entries get the _Display suffix, for example RapportRecevableClient becomes
        ' RapportRecevableClient_Display. The NOT LIKE guard stops a second run from adding the
        ' suffix twice. In LIKE the underscore matches any one character, so any name containing
        ' Display after its first character is skipped as well.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE EvrorenPublic.`ColumnDisplayName`
SET TableName = CONCAT(TableName,'_Display')
WHERE (TableName LIKE '%RapportRecevableClient%'
   OR TableName LIKE '%ListeEmployerConnecte%%')
  AND NOT TableName LIKE '%_Display%';")

        ' These four texts also appear in the insert below, so the report carries them whether it
        ' already exists or is first inserted here.
        UpdateRapportTable.UpdateTable("RapportLog", "Ouverture de rapport", UpdateRapportCol.DescFR)
        ' Each UpdateTable call passes a report Ident, the new value and the UpdateRapportCol
        ' member naming the column to set. The copy into AskedRapportLog at the top of this step
        ' runs before these calls. Log rows it fills therefore carry the RapportLog titles as they
        ' stood then, not these texts.
        UpdateRapportTable.UpdateTable("RapportLog", "Report openings", UpdateRapportCol.DescEN)
        ' DescTxtFR and DescTxtEN hold the longer sentence, while DescFR and DescEN hold the short
        ' title. AskedRapportLog gained only DescFR and DescEN, so these two longer texts are kept
        ' in Rapports alone.
        UpdateRapportTable.UpdateTable("RapportLog", "Liste des rapports qui ont été ouvert", UpdateRapportCol.DescTxtFR)
        ' These values are plain VB strings without the backslash escapes used in the insert
        ' below, so any text put here is passed to UpdateTable exactly as written.
        UpdateRapportTable.UpdateTable("RapportLog", "List of reports that have been opened", UpdateRapportCol.DescTxtEN)

        ' The AFTER `DescEN` clause needs the column added at the top of this step, so this
        ' statement must stay after it.
        G_DBConnection.AddColumnToTable("AskedRapportLog", "IsComptabilite", "ALTER TABLE `AskedRapportLog` ADD COLUMN `IsComptabilite` TINYINT(1) DEFAULT 0 NULL AFTER `DescEN`;", True, "DATABASE()")

        ' The SQL text uses MySQL backslash escapes (\' and \r\n) inside its literals. These are
        ' read as a quote and a line break only while NO_BACKSLASH_ESCAPES is off.
        G_DBConnection.addRapport("RapportLog", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','RapportLog','Ouverture de rapport','Report openings','Liste des rapports qui ont été ouvert','List of reports that have been opened','Ident,DateAsked,PKAskedRapportLog,FKRapports,Parametre,NomEmployer,DescFR,DescEN','Ident,DateAsked,PKAskedRapportLog,FKRapports,Parametre,NomEmployer,DescFR,DescEN','ARL.Ident,\r\nARL.DateAsked,\r\nARL.PKAskedRapportLog,\r\nARL.FKRapports,\r\nARL.Parametre,\r\nTRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\')))) AS NomEmployer,\r\nARL.DescFR,\r\nARL.DescEN,\r\nTF.Result AS RapportVide','AskedRapportLog as ARL\r\nJOIN Employers AS E\r\n  ON E.PKEmployer = ARL.FKEmployer\r\nJOIN TrueFalse AS TF\r\n  ON TF.Result = (IFNULL(ARL.`TableMain`,\'\') = \'\')',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateOp,User','ChampDateOpName','Evroren',NULL,NULL,NULL,NULL,NULL,'ARL.DateAsked',NULL,NULL,'ARL.FKEmployer',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','Ignore','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2018-03-15 13:31:09');")

        ' The AFTER `UpdateDate` clause requires that column to exist in Clients.
        G_DBConnection.AddColumnToTable("Clients", "ShowRemarqueInFacture", "ALTER TABLE `Clients` ADD COLUMN `ShowRemarqueInFacture` TINYINT(1) DEFAULT 0 NULL AFTER `UpdateDate`;", True, "DATABASE()")
        ' The eleven names here are output column names, like the RapportLog lists further down,
        ' not table-qualified expressions. The same string is repeated as a separate literal in
        ' the AskedRapportLog update that follows. Editing one copy without the other leaves the
        ' report and its log rows with different lists.
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "FKClient,FkPolice,DateEff,MontantBrut,TauxComiComp,NoIARD,NomComplet,CommissionPaidDate,ConcilErreur,Concilier,ConsilDesc", UpdateRapportCol.ChampsVisibleDefault)
        ' Log rows keep their own copy of ChampsVisibleDefault, taken from Rapports at the top of
        ' this step. This list is therefore set in both places, and the WHERE relies on Ident
        ' having been filled there.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE AskedRapportLog
SET ChampsVisibleDefault = 'FKClient,FkPolice,DateEff,MontantBrut,TauxComiComp,NoIARD,NomComplet,CommissionPaidDate,ConcilErreur,Concilier,ConsilDesc'
WHERE Ident = 'ConcilBankAssu';")

        ' No matching AskedRapportLog update follows these lists, so log rows copied earlier keep
        ' the previous ChampsVisibleDefault. Entries are comma separated with no spaces.
        UpdateRapportTable.UpdateTable("Activite", "Source,FKFicheClient,FKPolice,DateEff,DateOp,TimeOp,Sujet,Texte,Actif,EmployerID,EmployerName,ClientName", UpdateRapportCol.ChampsVisibleDefault)
        ' Only ChampsVisibleDefault changes for these reports. Their SelectColumns and
        ' ChampsTotalDispo are left as stored, so nothing in this step checks the ten AjustGroupe
        ' names against the report's select.
        UpdateRapportTable.UpdateTable("AjustGroupe", "FKClient,NomClient,FKPolice,Ordre,Ref,Commentaire,MontantBrut,MontantTaxe,Honoraire,FDMontant", UpdateRapportCol.ChampsVisibleDefault)

        ' ClasseRisque lists both language descriptions, DescEN first, among its six fields.
        UpdateRapportTable.UpdateTable("ClasseRisque", "DescEN,DescFR,Pourcentage,FKFicheClient,NoPolice,CustomOrder", UpdateRapportCol.ChampsVisibleDefault)
        ' CommJournalier lists 21 fields. Seven of them, Comish through Producteurs, appear again
        ' in the same order in the SomCommJournalier list set further down.
        UpdateRapportTable.UpdateTable("CommJournalier", "DateEff,DatePeriode,DateEcheance,Prime,GroupeDescFR,GroupeDescEN,FKFicheClient,FKPolice,NbJours,MontantJournalier,Comish,TauxComHon,MontantComHon,Frais,TauxFD,MontantFrais,Producteurs,TypePol,NoIARD,NomLongFR,NomLongEN", UpdateRapportCol.ChampsVisibleDefault)

        ' One of the nine entries, GI.FKGLGestion, keeps a table alias prefix while the others are
        ' bare names. The string is stored exactly as given.
        UpdateRapportTable.UpdateTable("DetailFournisseur", "FKPourEntity,PourEntityName,Amount,DatePeriode,PKGLOperation,PKGLInvoice,GI.FKGLGestion,FactPaieFR,FactPaieEN", UpdateRapportCol.ChampsVisibleDefault)
        ' DetailPolPerso gets six fields: the client and policy keys, three Info columns and
        ' DlSequence.
        UpdateRapportTable.UpdateTable("DetailPolPerso", "FKFicheClient,PoliceNum,Info1,Info2,Info3,DlSequence", UpdateRapportCol.ChampsVisibleDefault)
        ' Of the 13 DetailsEmp fields, both DisplayDateFR and DisplayDateEN are shown by default
        ' alongside DateEffective. The eight amount fields all begin with Montant.
        UpdateRapportTable.UpdateTable("DetailsEmp", "FKPourEntity,DateEffective,DisplayDateFR,DisplayDateEN,NoCheque,MontantBrut,MontantRetenu,MontantNet,MontantAE,MontantRRQ,MontantRQAP,MontantImpotFed,MontantImpotProv", UpdateRapportCol.ChampsVisibleDefault)

        ' FirstYear shows eight fields: the client and policy keys, the separate amounts with
        ' their Total, and DateNouvel.
        UpdateRapportTable.UpdateTable("FirstYear", "FKClient,FkPolice,Prime,Taxe,Honoraire,Frais,Total,DateNouvel", UpdateRapportCol.ChampsVisibleDefault)

        ' Six fields for ListB2B2CMalTransfere, running from the file key and name through the
        ' client and policy keys to B2B2CUniqueId.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "PKFile,FileName,FKFicheClient,FKPolice,DateInserted,B2B2CUniqueId", UpdateRapportCol.ChampsVisibleDefault)
        ' ListeClient and ListeFournisseur receive identical ten-name lists. A change meant for
        ' both has to be made in both calls.
        UpdateRapportTable.UpdateTable("ListeClient", "Name,PersonneRessource,Rue,App,Ville,Province,CodePostal,NoTelephone,NoFax,Courriel", UpdateRapportCol.ChampsVisibleDefault)
        ' Same ten names as ListeClient above, set through a separate call and its own literal.
        UpdateRapportTable.UpdateTable("ListeFournisseur", "Name,PersonneRessource,Rue,App,Ville,Province,CodePostal,NoTelephone,NoFax,Courriel", UpdateRapportCol.ChampsVisibleDefault)
        ' The Ident lstCheque starts in lower case, as do somPolVig and profils_agence_summary
        ' below. Each is passed exactly as written.
        UpdateRapportTable.UpdateTable("lstCheque", "NoCheque,OrderTo,Amount,Date,Imprime,Name,DatePeriode,EntreJournal", UpdateRapportCol.ChampsVisibleDefault)
        ' Only three fields are listed, and only the French NomLongFR appears, with no English
        ' counterpart in the list.
        UpdateRapportTable.UpdateTable("NbPoliceActif", "Annee,NomLongFR,NbPolice", UpdateRapportCol.ChampsVisibleDefault)

        ' Eight fields, including both the original and the new number, and the PKClient key next
        ' to FKFicheClient.
        UpdateRapportTable.UpdateTable("PhoneChange", "FKFicheClient,NomClient,NumOriginal,NewNum,TelephoneType,NomEmployer,PKClient,DateModif", UpdateRapportCol.ChampsVisibleDefault)
        ' PlacementAppel lists twelve fields. NomEmployer and TypeDappel also open the
        ' SommairePlacementAppel list below.
        UpdateRapportTable.UpdateTable("PlacementAppel", "NomEmployer,StartTime,EndTime,UniqueID,TypeDappel,Numereau,CallerID,FKFicheClient,FKPolice,NomEmployerTransfere,Raison,Duration", UpdateRapportCol.ChampsVisibleDefault)
        ' Six fields, two of them premiums: PrimeAnnuel and Prime.
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "NoClient,NomClient,NomProd,PrimeAnnuel,Prime,eMail", UpdateRapportCol.ChampsVisibleDefault)
        ' Four of these names (PrimeTotal, MontantFixe, PrimePourcent and Total) also appear in
        ' the SomPommoCommPol list below.
        UpdateRapportTable.UpdateTable("PommoCommPol", "FKFicheClient,PoliceNum,DescFR,DescEN,PrimeTotal,MontantFixe,PrimePourcent,PrimePourcent,Total", UpdateRapportCol.ChampsVisibleDefault)
        ' With 22 entries this is one of the longest lists in this group. Its FR and EN pairs
        ' (GroupName, DescCourt, T and Desc) are all shown by default.
        UpdateRapportTable.UpdateTable("profils_agence_summary", "GroupNameFR,GroupNameEN,DescCourtFR,DescCourtEN,TFR,TEN,VolumePrimeAutre,NbAutre,NbPolices,VolumeCommission,PourcentVolume,PourcentCommission,GrandPourcentVolume,GrandPourcentCommission,DescFR,DescEN,NbFicheClient,PourcentFicheClient,NbFrancais,PourcentFrancais,NbAutre,PourcentAutre", UpdateRapportCol.ChampsVisibleDefault)
        ' Retention lists 23 fields. Those with the PR and MT suffixes form matching sets, one set
        ' per suffix: DateEff, DatePer, Mt, MtCom and the CSC description pair.
        UpdateRapportTable.UpdateTable("Retention", "FKClient,FkPolice,DateEffPR,DatePerPR,MtPR,MtComPR,CSCPR_DescFR,CSCPR_DescEN,DateEffMT,DatePerMT,MtMT,MtComMT,CSCMT_DescFR,CSCMT_DescEN,MontantAug,StatusPol,MontantRetention,MontantRetentionV2,NbFacture,Rentention,NbFacture2ans,Rentention2ans,NomProducteur", UpdateRapportCol.ChampsVisibleDefault)
        ' SansPapier shows twelve fields. FileName, JustName and FileNameExtention are all listed
        ' separately.
        UpdateRapportTable.UpdateTable("SansPapier", "FKFicheClient,FKPolice,FileName,JustName,FileNameExtention,Assigned,Created,Description,NomEmployer,FileID,FileType,FilesDate", UpdateRapportCol.ChampsVisibleDefault)

        ' Ten fields: the DescFR and DescEN pair, PKEmployer and the seven amounts shared with
        ' CommJournalier above.
        UpdateRapportTable.UpdateTable("SomCommJournalier", "DescFR,DescEN,PKEmployer,Comish,TauxComHon,MontantComHon,Frais,TauxFD,MontantFrais,Producteurs", UpdateRapportCol.ChampsVisibleDefault)
        ' SommaireChrono and SommChronFour get the same 16 names. After the Employe and entity
        ' columns and the overall Solde come four groups of Pos, Neg and Solde, for 90, 60, 30 and
        ' Current.
        UpdateRapportTable.UpdateTable("SommaireChrono", "Employe,FKPourEntity,PourEntityName,Solde,90Pos,90Neg,Solde90,60Pos,60Neg,Solde60,30Pos,30Neg,Solde30,CurrentPos,CurrentNeg,SoldeCurrent", UpdateRapportCol.ChampsVisibleDefault)
        ' Seven fields. Etat, TempDAppelStr and nbAppel appear only in this summary, not in the
        ' PlacementAppel list above.
        UpdateRapportTable.UpdateTable("SommairePlacementAppel", "NomEmployer,TypeDappel,Etat,TempDAppelStr,nbAppel,DescFR,DescEN", UpdateRapportCol.ChampsVisibleDefault)
        ' This is identical to the SommaireChrono list above but kept in its own literal, so
        ' editing only one of them makes the two differ.
        UpdateRapportTable.UpdateTable("SommChronFour", "Employe,FKPourEntity,PourEntityName,Solde,90Pos,90Neg,Solde90,60Pos,60Neg,Solde60,30Pos,30Neg,Solde30,CurrentPos,CurrentNeg,SoldeCurrent", UpdateRapportCol.ChampsVisibleDefault)

        ' Seven fields: the grouping key and its two long descriptions, then Agence with
        ' CommissionAgence and Direct with CommissionDirect.
        UpdateRapportTable.UpdateTable("somPolVig", "FKRegroupementDeCies,DescLongFR,DescLongEN,Agence,CommissionAgence,Direct,CommissionDirect", UpdateRapportCol.ChampsVisibleDefault)
        ' Fifteen fields mixing totals (PrimeTotal, Total, TotalAnnuel and TotalFix) with their
        ' percentage columns.
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "DescFR,DescEN,PrimeTotal,PrimeAnnuel,CommissionMontant,NbPolice,MontantFixe,PourcentDePrime,PourcentDeComm,TotalFix,PrimePourcent,PrAnnuelPourcent,CommPourcent,Total,TotalAnnuel", UpdateRapportCol.ChampsVisibleDefault)

        ' Time is the clock part of DateAsked, for example 14:05:09 for a request made at that
        ' time. The two lists below refer to it by the alias Time.
        UpdateRapportTable.UpdateTable("RapportLog", "ARL.Ident,
ARL.DateAsked,
DATE_FORMAT(ARL.DateAsked,'%H:%i:%s') AS Time,
ARL.PKAskedRapportLog,
ARL.FKRapports,
ARL.Parametre,
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomEmployer,
ARL.DescFR,
ARL.DescEN,
TF.Result AS RapportVide", UpdateRapportCol.SelectColumns)

        ' Time goes last in both lists and must match the alias in the select above.
        UpdateRapportTable.UpdateTable("RapportLog", "Ident,DateAsked,PKAskedRapportLog,FKRapports,Parametre,NomEmployer,DescFR,DescEN,Time", UpdateRapportCol.ChampsVisibleDefault)
        ' The insert above gives eight names without Time, and these two calls add it, so Time is
        ' both available and shown by default. No AskedRapportLog update follows for RapportLog,
        ' so log rows copied earlier keep the list without Time.
        UpdateRapportTable.UpdateTable("RapportLog", "Ident,DateAsked,PKAskedRapportLog,FKRapports,Parametre,NomEmployer,DescFR,DescEN,Time", UpdateRapportCol.ChampsTotalDispo)

        ' The procedure defined below reads Factures.RemarqueFact, so this column must exist
        ' before that procedure is called. Each AFTER clause needs its anchor column already in
        ' place, and only ClientRemarque is named to AddColumnToTable.
        G_DBConnection.AddColumnToTable("Factures", "ClientRemarque", "ALTER TABLE `Factures`
  ADD COLUMN `ClientRemarque` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ClientCodePostal`,
  ADD COLUMN `RemarqueFact` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `CodePostal`,
  ADD COLUMN `AssurerRemarque` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `AssurerCodePostal`;", True, "DATABASE()")


        ' pRoutine describes the SP_V_FactureInfo procedure. When called, it returns the rows of
        ' one SELECT built at run time. The SELECT is the field list (pChamps, or the long default
        ' list when pChamps is blank), then the fixed FROM clause with its joins, then pWhere,
        ' pGroup and pOrder, pasted in that order. Each fragment must carry its own keyword, such
        ' as WHERE or GROUP BY. pChamps may use any alias the FROM clause defines: Factures,
        ' Succursales, G, DP, TP, MD, CO, Pol, Cie, C, Employe and Producteur.
        Dim pRoutine As Routine
        ' The default field list mixes aggregates such as SUM and GROUP_CONCAT with plain Factures
        ' columns. Without a pGroup fragment, all matching invoices fold into a single row, or the
        ' server refuses the query when ONLY_FULL_GROUP_BY is on.
        pRoutine = New Routine()
        ' The default fields also build text codes. CodeBank_Cli pads the client number with LPAD,
        ' so 42 gives 00042. LPAD also cuts a longer value to the given length, so a six-digit
        ' client number keeps only its first five digits. Reference gives C42P3 for client 42 and
        ' policy 3. When Ville, Province and CodePostal joined by spaces exceed 40 characters, the
        ' postal code moves from VilProvCPNorme to CPNorme. For example, a 35-character city, a
        ' 2-character province and a 7-character code give 46 characters, so they are split.
        pRoutine.ChangeTab = False
        ' The body ends with PREPARE on @pRequete, a user variable rather than a declared local,
        ' because MySQL PREPARE accepts only a literal or a user variable. A NULL in pWhere,
        ' pGroup or pOrder makes CONCAT return NULL, and the PREPARE then fails. A NULL pChamps
        ' fails the blank test, takes the ELSE branch and gives the same NULL. Unused fragments
        ' therefore have to be passed as empty strings.
        pRoutine.RoutineType = e_RoutineType.StoredProc
        ' The four parameters are raw SQL fragments that are concatenated into a prepared
        ' statement.
        pRoutine.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' The default field list is a double-quoted SQL literal because it contains single quotes.
        ' It parses only while the server's ANSI_QUOTES mode is off, and any double quote added
        ' inside it ends the literal early.
        pRoutine.RoutineDefinition = "BEGIN" & vbCrLf &
  "  DECLARE pRequete TEXT ;" & vbCrLf &
  "  DECLARE pChampsDefault TEXT ;" & vbCrLf &
  "  SET pChampsDefault = """ & vbCrLf &
  "  `Factures`.`PKFacture`              AS `FA_PKFacture`," & vbCrLf &
  "  `Factures`.`FKCabinet`              AS `FA_FKCabinet`," & vbCrLf &
  "  `Factures`.`FKSucc`                 AS `FA_FKSucc`," & vbCrLf &
  "  `Factures`.`NoFacture`              AS `FA_NoFacture`," & vbCrLf &
  "  `Factures`.`NoPolice`               AS `FA_NoPolice`," & vbCrLf &
  "  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`," & vbCrLf &
  "  `Factures`.`PKUser`                 AS `FA_PKUser`," & vbCrLf &
  "  `Factures`.`FKProducteur`           AS `FA_FKProducteur`," & vbCrLf &
  "  `Factures`.`PKPolice`               AS `FA_PKPolice`," & vbCrLf &
  "  `Factures`.`FKGenre`                AS `FA_FKGenre`," & vbCrLf &
  "  `Factures`.`CodeImp`                AS `FA_CodeImp`," & vbTab & vbCrLf &
  "  `Factures`.`Module`                 AS `FA_Module`," & vbCrLf &
  "  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`," & vbCrLf &
  "  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`," & vbCrLf &
  "  `Factures`.`TypePol`                AS `FA_TypePol`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`," & vbCrLf &
  "  `Factures`.`DateEff`                As `FA_DateEff`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`," & vbCrLf &
  "  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`," & vbCrLf &
  "  `Factures`.`Code`                   AS `FA_Code`," & vbCrLf &
  "  `Factures`.`SousCode`               AS `FA_SousCode`," & vbCrLf &
  "  `CO`.`DescFR`                       AS `CO_Desc_FR`," & vbCrLf &
  "  `CO`.`DescEN`                       AS `CO_Desc_EN`," & vbCrLf &
  "  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`," & vbCrLf &
  "  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`," & vbCrLf &
  "  `CO`.`NotesFR`                      AS `CO_Notes_FR`," & vbCrLf &
  "  `CO`.`NotesEN`                      AS `CO_Notes_EN`," & vbCrLf &
  "  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`," & vbCrLf &
  "  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`," & vbCrLf &
  "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`," & vbCrLf &
  "  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,  " & vbCrLf &
  "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`," & vbCrLf &
  "  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,  " & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`," & vbCrLf &
  "  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`," & vbCrLf &
  "  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`," & vbCrLf &
  "  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`," & vbCrLf &
  "  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,  " & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`," & vbCrLf &
  "  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`," & vbCrLf &
  "  SUM(`Factures`.`Total`) AS `FA_TotalDec`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`," & vbCrLf &
  "  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`," & vbCrLf &
  "  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`," & vbCrLf &
  "  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`," & vbCrLf &
  "  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`," & vbCrLf &
  "  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`," & vbCrLf &
  "  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`," & vbCrLf &
  "  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`," & vbCrLf &
  "  `Factures`.`IntM`                   AS `FA_IntM`," & vbCrLf &
  "  `Factures`.`IntA`                   AS `FA_IntA`," & vbCrLf &
  "  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`," & vbCrLf &
  "  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`," & vbCrLf &
  "  `Factures`.`OptionHon`              AS `FA_OptionHon`," & vbCrLf &
  "  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`," & vbCrLf &
  "  `Factures`.`Commentaire`            AS `FA_Commentaire`," & vbCrLf &
  "  `Factures`.`Notes`                  AS `FA_Notes`," & vbCrLf &
  "  `Factures`.`Memo`                   AS `FA_Memo`," & vbCrLf &
  "  `Factures`.`NomCourtier`            AS `FA_NomCourtier`," & vbCrLf &
  "  `Factures`.`RueCourtier`            AS `FA_RueCourtier`," & vbCrLf &
  "  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`," & vbCrLf &
  "  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`," & vbCrLf &
  "  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`," & vbCrLf &
  "  `Factures`.`TelCourtier`            AS `FA_TelCourtier`," & vbCrLf &
  "  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`," & vbCrLf &
  "  IFNULL(`Factures`.`NePasCorriger`,FALSE)" & vbTab & "AS `FA_NePasCorriger`," & vbCrLf &
  "  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`," & vbCrLf &
  "  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`," & vbCrLf &
  "  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`," & vbCrLf &
  "  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`," & vbCrLf &
  "  TRIM(`Factures`.`Province`)               AS `FA_Province`," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`," & vbCrLf &
  "  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`," & vbCrLf &
  "  TRIM(Factures.RemarqueFact)" & vbTab & vbTab & "        AS `FA_RemarqueFact`," & vbCrLf &
  "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, " & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,''))))," & vbCrLf &
  "  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme, " & vbCrLf &
  "  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme, " & vbCrLf &
  "  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`," & vbCrLf &
  "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`," & vbCrLf &
  "  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`," & vbCrLf &
  "  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`," & vbCrLf &
  "  ''                                  AS `Logo_Facture`," & vbCrLf &
  "  ''" & vbTab & vbTab & vbTab & vbTab & "                  AS `Logo2_Facture`," & vbCrLf &
  "  ''                                  AS `InfoVersementBloc`," & vbCrLf &
  "  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`," & vbCrLf &
  "  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`," & vbCrLf &
  "  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`," & vbCrLf &
  "  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`," & vbCrLf &
  "  `Succursales`.`Adresse1`            AS `SU_Adresse1`," & vbCrLf &
  "  `Succursales`.`Adresse2`            AS `SU_Adresse2`," & vbCrLf &
  "  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`," & vbCrLf &
  "  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`," & vbCrLf &
  "  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`," & vbCrLf &
  "  `Succursales`.`TelFax`              AS `SU_TelFax`," & vbCrLf &
  "  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`," & vbCrLf &
  "  `Succursales`.`Courriel`            AS `SU_Courriel`," & vbCrLf &
  "  `Succursales`.`Website`             AS `SU_Website`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`," & vbCrLf &
  "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`," & vbCrLf &
  "  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`," & vbCrLf &
  "  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`," & vbCrLf &
  "  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`," & vbCrLf &
  "  'Police No:' AS str_PolNo_FR," & vbCrLf &
  "  'Policy No:' AS str_PolNo_EN," & vbCrLf &
  "  'TPA' AS str_TPA_FR," & vbCrLf &
  "  'TPA' AS str_TPA_EN," & vbCrLf &
  "  'Taxable' AS str_Taxable_FR," & vbCrLf &
  "  'Taxable' AS str_Taxable_EN," & vbCrLf &
  "  'Annuel' AS str_Annuel_FR," & vbCrLf &
  "  'Annual' AS str_Annuel_EN," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR," & vbCrLf &
  "  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR," & vbCrLf &
  "  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN," & vbCrLf &
  "  C.FactNotifFR AS str_Notice_FR," & vbCrLf &
  "  C.FactNotifEN AS str_Notice_EN," & vbCrLf &
  "  C.OptionVersement_FR," & vbCrLf &
  "  C.OptionVersement_EN," & vbCrLf &
  "  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN," & vbCrLf &
  "  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR," & vbCrLf &
  "  C.NouveauSoldeEN AS NouveauSoldeTexte_EN," & vbCrLf &
  "  C.NouveauSoldeFR AS NouveauSoldeTexte_FR," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`," & vbCrLf &
  "  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`," & vbCrLf &
  "  Employe.Nom AS EmployerNom," & vbCrLf &
  "  Employe.Prenom AS EmployerPrenom," & vbCrLf &
  "  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom," & vbCrLf &
  "  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom," & vbCrLf &
  "  Producteur.Nom AS ProducteurNom," & vbCrLf &
  "  Producteur.Prenom AS ProducteurPrenom," & vbCrLf &
  "  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom," & vbCrLf &
  "  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom," & vbCrLf &
  "  'Acompte' AS str_Acompte_FR," & vbCrLf &
  "  'down payment' AS str_Acompte_EN, " &
  " 'Code Bancaire' AS str_CodeBank_FR, " &
  " 'Bank Code' AS str_CodeBank_EN"";" & vbCrLf &
  "  " & vbCrLf &
  "  SET pRequete = 'FROM `Factures`" & vbCrLf &
  "        LEFT JOIN `Succursales`" & vbCrLf &
  "               ON `Factures`.`FKSucc` = `Succursales`.`ID`" & vbCrLf &
  "        LEFT JOIN `Genres` `G`" & vbCrLf &
  "               ON `Factures`.`FKGenre` = `G`.`PKGenre`" & vbCrLf &
  "        LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf &
  "               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`" & vbCrLf &
  "        LEFT JOIN `LstMode` `TP`" & vbCrLf &
  "               ON `Factures`.`TypePol` = `TP`.`CodeFR`" & vbCrLf &
  "               OR `Factures`.`TypePol` = `TP`.`PKMode`" & vbCrLf &
  "        LEFT JOIN `Modules` `MD`" & vbCrLf &
  "               ON `Factures`.`Module` = `MD`.`PkModule`" & vbCrLf &
  "        LEFT JOIN `LstCodeSousCodes` `CO`" & vbCrLf &
  "               ON `Factures`.`Code` = `CO`.`Code`" & vbCrLf &
  "              AND `Factures`.`SousCode` = `CO`.`SousCode`" & vbCrLf &
  "        LEFT JOIN Polices AS Pol " & vbCrLf &
  "               ON Factures.FkFicheClient = Pol.FKFicheClient" & vbCrLf &
  "               AND Factures.PKPolice = Pol.PoliceNum" & vbCrLf &
  "        LEFT JOIN CieDetails AS Cie " & vbCrLf &
  "               ON Pol.FKCie = Cie.PKCieDetail" & vbCrLf &
  "        LEFT JOIN Cabinets AS C" & vbCrLf &
  "               ON C.ID = Factures.FKCabinet" & vbCrLf &
  "        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser" & vbCrLf &
  "        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur';" & vbCrLf &
  "  IF TRIM(pChamps) = """" " & vbCrLf &
  "  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf &
  "  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & vbCrLf &
  "  END IF ;" & vbCrLf &
  "  PREPARE stmt FROM @pRequete ;" & vbCrLf &
  "  EXECUTE stmt ;" & vbCrLf &
  "END"
        ' In the default fields, a Montant sum of zero or more fills the Debit columns and a
        ' negative sum fills the Credit ones. For Montant 90 with RabaisPourcent 10,
        ' FA_MontantDebit is 90/(1-0.1) = 100.00 $ and FA_RabaisDebit is 100*10/100*-1 = -10.00 $.
        ' The tax columns test > 0 and < 0, so a TaxeMontan sum of zero leaves both of them empty.
        ' A RabaisPourcent of 100 divides by zero and yields NULL. pRoutine is passed to
        ' AddToDictio under the key SP_V_FactureInfo.
        AddToDictio("SP_V_FactureInfo", pRoutine)

        ' CPM takes the highest DLSequence per client and policy, so CP and CC join only the rows
        ' at that latest sequence rather than every sequence. CC is matched on CommProp's highest
        ' sequence, not on its own.
        UpdateRapportTable.UpdateTable("BordereauPolice", "Operation AS O " & vbCrLf &
"JOIN CieDetails AS CD " & vbCrLf &
"  ON CD.PKCieDetail = O.FKCie " & vbCrLf &
"JOIN Emetteur AS E " & vbCrLf &
"  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies " & vbCrLf &
"JOIN LstCodeSousCodes AS LCSC " & vbCrLf &
"  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode` " & vbCrLf &
"JOIN Polices AS P " & vbCrLf &
"  ON P.`FKFicheClient` = O.`FKClient` " & vbCrLf &
"  AND P.`PoliceNum` = O.`FkPolice` " & vbCrLf &
"JOIN Clients AS C " & vbCrLf &
"  ON C.`PKClient` = P.`FKAssure` " & vbCrLf &
"LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM " & vbCrLf &
"  ON CPM.FKFicheClient = P.`FKFicheClient` " & vbCrLf &
"  AND CPM.NoPolice = P.`PoliceNum` " & vbCrLf &
"LEFT JOIN CommProp AS CP " & vbCrLf &
"  ON CP.`FKFicheClient` = P.`FKFicheClient` " & vbCrLf &
"  AND CP.`NoPolice` = P.`PoliceNum` " & vbCrLf &
"  AND CP.`DlSequence` = CPM.MaxSequence " & vbCrLf &
"LEfT JOIN CommChantier AS CC " & vbCrLf &
"  ON CC.`FKFicheClient` = P.`FKFicheClient` " & vbCrLf &
"  AND CC.`NoPolice` = P.`PoliceNum` " & vbCrLf &
"  AND CC.`DlSequence` = CPM.MaxSequence " & vbCrLf &
"LEFT JOIN `CommChantierChoix` AS CA " & vbCrLf &
"  ON CA.`PKCommChantierChoix` = CC.`FKAffectation` " & vbCrLf &
"LEFT JOIN `CommChantierChoix` AS CT " & vbCrLf &
"  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj` " & vbCrLf &
"LEFT JOIN `CommChantierChoix` AS CM " & vbCrLf &
"  ON CM.`PKCommChantierChoix` = CC.`FKMateriel` " & vbCrLf &
"LEFT JOIN Employers AS EP " & vbCrLf &
"  ON EP.`PKEmployer` = P.`FKEmployer` " & vbCrLf &
"LEFT JOIN Classes AS CL " & vbCrLf &
"  ON CL.`PKClasse` = P.`FKClasse` " & vbCrLf &
"LEFT JOIN `Financiers` AS FI  " & vbCrLf &
"  ON FI.`PKFinancier` = P.`FKFinancier`" & vbCrLf &
"LEFT JOIN Succursales AS S" & vbCrLf &
"  ON S.ID = O.FKSuccursale" & vbCrLf &
"LEFT JOIN FicheClient AS FC" & vbCrLf &
"  ON FC.PKFicheClient = O.FKClient" & vbCrLf &
"LEFT JOIN Langues AS L" & vbCrLf &
"  ON L.PKLangue = FC.FKLangue" & vbCrLf &
"LEFT JOIN Genres as G" & vbCrLf &
"  ON G.PKGenre = O.FKGenre", UpdateRapportCol.Tables)

        ' Prime removes the Flex percentage. For example, Prime 1100 with Flex 10 gives
        ' ROUND(1100/1.1,0) = 1000. A Flex of -100 divides by zero and gives NULL.
        UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`, " & vbCrLf &
"CD.`NomMoyenEN`, " & vbCrLf &
"IF(P.`FKMode` = 1,'A','D') AS TypePol, " & vbCrLf &
"CL.`DescCourtFR`, " & vbCrLf &
"CL.`DescCourtEN`, " & vbCrLf &
"TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd, " & vbCrLf &
"P.`FKFicheClient`, " & vbCrLf &
"P.`Solde`, " & vbCrLf &
"P.`PoliceNum`, " & vbCrLf &
"L.`NomFR` AS LangueFR, " & vbCrLf &
"L.`NomEN` AS LangueEN, " & vbCrLf &
"REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, " & vbCrLf &
"TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, " & vbCrLf &
"TRIM(IFNULL(CC.App,'')) AS AppChantier, " & vbCrLf &
"TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, " & vbCrLf &
"TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, " & vbCrLf &
"IFNULL(CA.`Display_EN`,'') AS AffectationEN, " & vbCrLf &
"IFNULL(CA.`Display_FR`,'') AS AffectationFR, " & vbCrLf &
"IFNULL(CT.`Display_EN`,'') AS TypeChantierEN, " & vbCrLf &
"IFNULL(CT.`Display_FR`,'') AS TypeChantierFR, " & vbCrLf &
"CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN, " & vbCrLf &
"CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR, " & vbCrLf &
"P.`NoPolice`,  " & vbCrLf &
"TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom, " & vbCrLf &
"C.`Rue`, " & vbCrLf &
"C.`Ville`, " & vbCrLf &
"C.`Province`, " & vbCrLf &
"C.`CodePostal`, " & vbCrLf &
"CP.`LimParSin`, " & vbCrLf &
"CP.`LimParYear`, " & vbCrLf &
"CP.`Franchise`, " & vbCrLf &
"CP.`NbRepresentant`, " & vbCrLf &
"CAST(P.`DateEffective` AS DATE) AS `DateEffective`, " & vbCrLf &
"CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, " & vbCrLf &
"(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, " & vbCrLf &
"CP.`Flex`, " & vbCrLf &
"CP.`PrimeAnnuel`, " & vbCrLf &
"P.PrimeAnnuel AS AnnuelPolice," & vbCrLf &
"SUM(O.`MontantBrut`) AS MontantBrut, " & vbCrLf &
"SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, " & vbCrLf &
"SUM(O.`MontantTaxe`) AS MontantTaxe, " & vbCrLf &
"SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, " & vbCrLf &
"SUM(O.`MontantComiComp`) AS MontantComiComp, " & vbCrLf &
"SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`, " & vbCrLf &
"IFNULL(FI.ShortCode,'') AS Financement, " & vbCrLf &
"CP.`CDPSF`, " & vbCrLf &
"CP.NoteInfoSup, " & vbCrLf &
"GetEmailsFormated(C.Courriel) AS Internet, " & vbCrLf &
"S.NomLongFR AS NomSucc," & vbCrLf &
"G.DescCourtFR AS GenreFR," & vbCrLf &
"G.DescCourtEN AS GenreEN", UpdateRapportCol.SelectColumns)

        ' ChampsTotalDispo and ChampsVisibleDefault get the same list. Each name must be an alias
        ' from the select above, for example DateExpiration for P.DateEcheance.
        UpdateRapportTable.UpdateTable("BordereauPolice", "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,GenreFR,GenreEN,LangueFR,LangueEN", UpdateRapportCol.ChampsTotalDispo)
        ' Six outputs of the select appear in neither list, so they are selected but not listed:
        ' PrimeAnnuel, Financement, CDPSF, NoteInfoSup, Internet and NomSucc. TypePol is 'A' only
        ' when FKMode is 1, and a NULL FKMode gives 'D'. When no CommChantier row matches,
        ' CM.Fixed is NULL and the IF takes its second branch. CONCAT with the NULL MaterielText
        ' then makes both MaterielText columns NULL rather than empty.
        UpdateRapportTable.UpdateTable("BordereauPolice", "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,GenreFR,GenreEN,LangueFR,LangueEN", UpdateRapportCol.ChampsVisibleDefault)

        ' CHANGE restates ConsolidatedDate as DATE, so any time part already stored is dropped if
        ' the column held one. Only ConsolidatedChangeOn is named to AddColumnToTable;
        ' ConsolidatedChangeBy is added in the same statement.
        G_DBConnection.AddColumnToTable("GLOperation", "ConsolidatedChangeOn", "ALTER TABLE `GLOperation`
  CHANGE `ConsolidatedDate` `ConsolidatedDate` DATE NULL COMMENT 'Date De la consolidation',
  ADD COLUMN `ConsolidatedChangeOn` DATETIME NULL,
  ADD COLUMN `ConsolidatedChangeBy` INT(11) NULL;", True, "DATABASE()")


        ' CHANGE rewrites the full column definition, so the charset, collation, NULL and comment
        ' are repeated here. Anything left out reverts to its default. Values longer than 10
        ' characters do not fit the new type.
        G_DBConnection.AlterColumnToTable("AutoProp", "CPostal", "VARCHAR(10)", "ALTER TABLE `AutoProp` CHANGE `CPostal` `CPostal` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'CPOstal Assurer';", False)
        ' This applies the same change to HabiProp as to AutoProp above. The third argument
        ' repeats the VARCHAR(10) that the statement sets, so a change to the target type belongs
        ' in both places.
        G_DBConnection.AlterColumnToTable("HabiProp", "CPostal", "VARCHAR(10)", "ALTER TABLE `HabiProp` CHANGE `CPostal` `CPostal` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'CPOstal Assurer';", False)
    End Sub
#End Region


End Module
