Imports Evroren

Partial Public Module Changement_1_12

#Region "Version 1.19"

    ''' <summary>
    ''' Applies one batch of report and schema changes in a fixed sequence. It rewrites the
    ''' grouping, detail columns and footer totals of the encaiss report, then of the Remboursement
    ''' report, through UpdateRapportTable.UpdateTable. It then redefines Operation.Renverse, builds
    ''' two stored-procedure definitions as Routine values and passes each to AddToDictio, and adds
    ''' columns to AutoConducteurs, HabiProp, Employers and EmployesPreference. The three local
    ''' strings are reused, and each report block reassigns them before its UpdateTable calls, so
    ''' moving a block means carrying its assignments with it.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_73()

        '----- ON SONDE LE RAPPORT ENCAISSEMENT AFIN DE LUI METTRE A JOUR LA CLAUSE GROUP BY
        Dim GroupByValue As String = "GROUP BY IF(O.Renverse,O.NUmOperation,O.PkOperation), O.FKClient, O.FkPolice" 'Nouvelle valeur à la version 
        ' Detail columns for the encaiss report: 23 entries ending with O.Renverse. Names are
        ' built as TRIM(CONCAT(first,' ',last)) and in reverse order, so a blank first name gives
        ' 'Nom' rather than ' Nom'; with no IFNULL here, a NULL in either part makes the whole
        ' name NULL. Each amount is multiplied by LCSC.DebitCredit before summing, so the sign
        ' comes from the code/sub-code row. For example, DebitCredit -1, MontantBrut 100,
        ' MontantTaxe 9, Honoraire NULL and FDMontant 5 give MontantTotal -114, MontantBrut -100,
        ' PrimeTx -109, Hon 0 and FD -5.
        Dim SelectColumnsValue As String = "O.FKCodeSousCode," & vbCrLf &
"O.FKClient," & vbCrLf &
"TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom," & vbCrLf &
"TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert," & vbCrLf &
"Ci.NomCourtFR AS Ci_NomCourtFR," & vbCrLf &
"Ci.NomCourtEN AS Ci_NomCourtEN," & vbCrLf &
"O.NoIARD," & vbCrLf &
"O.FkPolice," & vbCrLf &
"O.NumOperation," & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
"O.RaisonDesc," & vbCrLf &
"O.DateOp," & vbCrLf &
"O.DateEff," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx," & vbCrLf &
"SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.FDMontant)) AS FD," & vbCrLf &
"DP.Nom AS Prod_Nom," & vbCrLf &
"LCSC.DescFR AS LCSC_DescFR," & vbCrLf &
"LCSC.DescEN AS LCSC_DescEN," & vbCrLf &
"O.Renverse"
        ' Footer row for the same report. It keeps the 23 columns of SelectColumnsValue in the
        ' same order and under the same aliases, with a blank string wherever the detail list has
        ' a plain value and the same five SUM expressions where it has totals. Both lists must
        ' therefore change together, at the same position. RaisonDesc, DateOp and DateEff are
        ' aliased without AS, which SQL accepts as an implicit alias, so they still line up by
        ' name. Only the spacing around * differs from the detail sums; the arithmetic, including
        ' IFNULL on Honoraire alone, is identical.
        Dim FooterSumValue As String = "'' AS FKCodeSousCode," & vbCrLf &
"'' AS FKClient," & vbCrLf &
"'' AS Client_Nom," & vbCrLf &
"'' AS Client_NomInvert," & vbCrLf &
"'' AS Ci_NomCourtFR," & vbCrLf &
"'' AS Ci_NomCourtEN," & vbCrLf &
"'' AS NoIARD," & vbCrLf &
"'' AS FkPolice," & vbCrLf &
"'' AS NumOperation," & vbCrLf &
"'' AS Cl_DescCourtFR," & vbCrLf &
"'' AS Cl_DescCourtEN," & vbCrLf &
"'' RaisonDesc," & vbCrLf &
"'' DateOp," & vbCrLf &
"'' DateEff," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut)) AS MontantBrut," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe)) AS PrimeTx," & vbCrLf &
"SUM(LCSC.DebitCredit * IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf &
"SUM(LCSC.DebitCredit * O.FDMontant) AS FD," & vbCrLf &
"'' AS Prod_Nom," & vbCrLf &
"'' AS LCSC_DescFR," & vbCrLf &
"'' AS LCSC_DescEN," & vbCrLf &
"'' AS Renverse"

        ' Grouping for encaiss, passed as a complete clause that includes the GROUP BY keyword.
        ' The first key depends on Renverse: when it is nonzero, rows are keyed by NumOperation,
        ' so rows with the same operation number for the same client and policy collapse into one
        ' line whose signed sums add together. When it is 0 or NULL, IF takes its third argument
        ' and each PkOperation stays on its own line. For example, two rows with NumOperation 12,
        ' Renverse 1 and signed totals +50 and -50 show as one line of 0, while two rows with
        ' Renverse 0 show separately.
        UpdateRapportTable.UpdateTable("encaiss", GroupByValue, UpdateRapportCol.GroupBy)

        ' ----- Ajout de la colonne renverser dans le SelectColumns
        UpdateRapportTable.UpdateTable("encaiss", SelectColumnsValue, UpdateRapportCol.SelectColumns)
        ' The encaiss report is updated in three calls with the same report key, one per
        ' UpdateRapportCol part: GroupBy first, then SelectColumns, then FooterSum. The detail and
        ' footer lists are written back one after the other, so both finish this block with
        ' matching 23-column layouts. The O.Renverse column placed in the detail list is the same
        ' field the GROUP BY IF expression reads to choose between NumOperation and PkOperation.
        UpdateRapportTable.UpdateTable("encaiss", FooterSumValue, UpdateRapportCol.FooterSum)

        '---------------------------------------
        'JIRA 573
        '------------
        GroupByValue = "GROUP BY IF(O.Renverse,O.NUmOperation,O.PkOperation), O.FKClient, O.FkPolice" 'Nouvelle valeur à la version 
        ' Detail list for the Remboursement report: the same 23 entries as the encaiss list, with
        ' O.Reference inserted just before O.Renverse, for 24 columns. GroupByValue was reassigned
        ' just above to the identical text used for encaiss, so both reports group by the same
        ' IF(Renverse, NumOperation, PkOperation) key plus client and policy. The string is
        ' rebuilt in full rather than appended to, so the order of entries here is exactly the
        ' order the report receives, and the footer below must follow it.
        SelectColumnsValue = "O.FKCodeSousCode," & vbCrLf &
"O.FKClient," & vbCrLf &
"TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom," & vbCrLf &
"TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert," & vbCrLf &
"Ci.NomCourtFR AS Ci_NomCourtFR," & vbCrLf &
"Ci.NomCourtEN AS Ci_NomCourtEN," & vbCrLf &
"O.NoIARD," & vbCrLf &
"O.FkPolice," & vbCrLf &
"O.NumOperation," & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
"O.RaisonDesc," & vbCrLf &
"O.DateOp," & vbCrLf &
"O.DateEff," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx," & vbCrLf &
"SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon," & vbCrLf &
"SUM(LCSC.DebitCredit*(O.FDMontant)) AS FD," & vbCrLf &
"DP.Nom AS Prod_Nom," & vbCrLf &
"LCSC.DescFR AS LCSC_DescFR," & vbCrLf &
"LCSC.DescEN AS LCSC_DescEN," & vbCrLf &
"O.Reference," & vbCrLf &
"O.Renverse"
        ' Matching footer for Remboursement: 24 entries, with '' AS Reference at the same 23rd
        ' position that O.Reference holds in the detail list, just ahead of Renverse. Equal
        ' positions are the rule both footers keep, so any new detail column needs a blank or
        ' summed counterpart here at the same index. The five SUM expressions match the encaiss
        ' footer. For example, DebitCredit +1 with MontantBrut 200, MontantTaxe 18, Honoraire 25
        ' and FDMontant 0 contributes 243 to MontantTotal, 200 to MontantBrut, 218 to PrimeTx, 25
        ' to Hon and 0 to FD.
        FooterSumValue = "'' AS FKCodeSousCode," & vbCrLf &
"'' AS FKClient," & vbCrLf &
"'' AS Client_Nom," & vbCrLf &
"'' AS Client_NomInvert," & vbCrLf &
"'' AS Ci_NomCourtFR," & vbCrLf &
"'' AS Ci_NomCourtEN," & vbCrLf &
"'' AS NoIARD," & vbCrLf &
"'' AS FkPolice," & vbCrLf &
"'' AS NumOperation," & vbCrLf &
"'' AS Cl_DescCourtFR," & vbCrLf &
"'' AS Cl_DescCourtEN," & vbCrLf &
"'' RaisonDesc," & vbCrLf &
"'' DateOp," & vbCrLf &
"'' DateEff," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut)) AS MontantBrut," & vbCrLf &
"SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe)) AS PrimeTx," & vbCrLf &
"SUM(LCSC.DebitCredit * IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf &
"SUM(LCSC.DebitCredit * O.FDMontant) AS FD," & vbCrLf &
"'' AS Prod_Nom," & vbCrLf &
"'' AS LCSC_DescFR," & vbCrLf &
"'' AS LCSC_DescEN," & vbCrLf &
"'' AS Reference," & vbCrLf &
"'' AS Renverse"

        '----- ON SONDE L'AUTRE RAPPORT AFIN DE LUI METTRE A JOUR LA CLAUSE GROUP BY
        UpdateRapportTable.UpdateTable("Remboursement", GroupByValue, UpdateRapportCol.GroupBy)

        ' ----- Ajout de la colonne renverser dans le SelectColumns
        UpdateRapportTable.UpdateTable("Remboursement", SelectColumnsValue, UpdateRapportCol.SelectColumns)
        ' Last of the three Remboursement updates, in the same GroupBy, SelectColumns, FooterSum
        ' order as for encaiss. The statement after it redefines Operation.Renverse with CHANGE,
        ' which requires the column to exist already, as TINYINT(1) DEFAULT 0 NULL with a
        ' descriptive comment. Rows inserted without a value then get 0. A NULL that remains
        ' behaves like 0 in both reports' GROUP BY, since IF treats NULL as false and falls back
        ' to PkOperation. The backslash before the apostrophe in the COMMENT text escapes it
        ' inside the single-quoted MySQL literal.
        UpdateRapportTable.UpdateTable("Remboursement", FooterSumValue, UpdateRapportCol.FooterSum)

        '-----------------------------------
        'JIRA 570
        '------------
        G_DBConnection.AlterColumnToTable("Operation", "Renverse", "TINYINT(1)", "ALTER TABLE `Operation` CHANGE `Renverse` `Renverse` TINYINT(1) DEFAULT 0  NULL  COMMENT '1 si l\'operation a ete renverse.';", False)

        '------------------------------------
        'JIRA 567
        '------------
        Dim r1 As Routine
        ' The first stored-procedure definition is assembled field by field on the Routine r1 and
        ' handed over only at AddToDictio below, so every field, including this ChangeTab flag,
        ' must be set before that call. r2 later in the method is a separate variable, so the two
        ' definitions share no state.
        r1.ChangeTab = False
        ' Marks the definition as a stored procedure rather than a view. The body below relies on
        ' this, because DECLARE, SET, IF and PREPARE/EXECUTE are allowed only inside a MySQL
        ' stored program, and a view could not take the four parameters.
        r1.RoutineType = e_RoutineType.StoredProc 'e_RoutineType.View, e_RoutineType.StoredProc
        ' Parameter list in declaration order pWhere, pOrder, pChamps, pGroup, which is the order
        ' callers pass arguments; the body concatenates them as SELECT fields FROM ... pWhere
        ' pGroup pOrder. Each is inserted verbatim with only a space around it, so callers supply
        ' whole clauses with their keywords, such as 'WHERE FC.PKFicheClient = 42', or an empty
        ' string to omit one. A NULL argument does not count as empty: CONCAT returns NULL and the
        ' statement text becomes NULL. For pChamps, TRIM(NULL) = "" is NULL too, so the ELSE
        ' branch is taken.
        r1.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Builds one SELECT over FicheClient and runs it with PREPARE/EXECUTE. pChampsDefault
        ' holds the default column list, and pRequete holds a FROM clause made only of LEFT JOINs,
        ' so a FicheClient row is kept even when its client, insured, employee, branch or lookup
        ' rows are missing. CLI_CodeBancaire is LPAD(PKFicheClient,5,'0'), so 42 gives '00042',
        ' and CLI_CodeBancaireSuc prefixes S.Code. Cli_Conj_NomComplet inserts ' & ' only when a
        ' Con row with FKRelIndividu 3 matched. Owner joins on ABS(FKEmployerOuvertPar), so a
        ' negative value still finds the employee and only adds a fixed suffix to Owner_Name.
        r1.RoutineDefinition = "BEGIN" & vbCrLf &
" DECLARE pRequete TEXT;" & vbCrLf &
" DECLARE pChampsDefault TEXT;" & vbCrLf &
" " & vbCrLf &
" SET pChampsDefault =""`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`," & vbTab & "   " & vbCrLf &
"       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`," & vbCrLf &
"       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`," & vbCrLf &
"       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`," & vbCrLf &
"       `FC`.`FKModule`                                                                                         AS `FC_FKModule`," & vbCrLf &
"       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`," & vbCrLf &
"       `FC`.`FKClient`                                                                                         AS `FC_FKClient`," & vbCrLf &
"       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`," & vbCrLf &
"       `FC`.`Reference`                                                                                        AS `FC_Reference`," & vbCrLf &
"       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`," & vbCrLf &
"       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`," & vbCrLf &
"       `FC`.`Interet`                                                                                          AS `FC_Interet`," & vbCrLf &
"       `FC`.`HonProf`                                                                                          AS `FC_HonProf`," & vbCrLf &
"       `FC`.`TPA`                                                                                              AS `FC_TPA`," & vbCrLf &
"       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`," & vbCrLf &
vbTab & "   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj," & vbCrLf &
vbTab & "   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet," & vbCrLf &
vbTab & "   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR," & vbCrLf &
vbTab & "   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN," & vbCrLf &
vbTab & "   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "AS CLI_CodeBancaireSuc," & vbCrLf &
vbTab & "   LPAD(FC.PKFicheClient,5,'0') " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "AS CLI_CodeBancaire," & vbCrLf &
"       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`," & vbCrLf &
"       `C`.`PKClient`                                                                                          AS `Cli_PKClient`," & vbCrLf &
"       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`," & vbCrLf &
"       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`," & vbCrLf &
"       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`," & vbCrLf &
"       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`," & vbCrLf &
"       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`," & vbCrLf &
"       `C`.`Nom`                                                                                               AS `Cli_Nom`," & vbCrLf &
"       `C`.`Prenom`                                                                                            AS `Cli_Prenom`," & vbCrLf &
"       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`," & vbCrLf &
"       `C`.`TelCell`                                                                                           AS `Cli_TelCell`," & vbCrLf &
"       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`," & vbCrLf &
"       `C`.`Telephone`                                                                                         AS `Cli_Telephone`," & vbCrLf &
"       `C`.`Sexe`                                                                                              AS `Cli_Sexe`," & vbCrLf &
"       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`," & vbCrLf &
"       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`," & vbCrLf &
"       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`," & vbCrLf &
"       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`," & vbCrLf &
"       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`," & vbCrLf &
"       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`," & vbCrLf &
"       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`," & vbCrLf &
"       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`," & vbCrLf &
"       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`," & vbCrLf &
"       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`," & vbCrLf &
"       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`," & vbCrLf &
"       `C`.`Occupation`                                                                                        AS `Cli_Occupation`," & vbCrLf &
"       `C`.`Employeur`                                                                                         AS `Cli_Employeur`," & vbCrLf &
"       `C`.`Adresse`                                                                                           AS `Cli_Adresse`," & vbCrLf &
"       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                              " & vbCrLf &
"       AS `Cli_Rue`," & vbCrLf &
"       `C`.`App`                                                                                               AS `Cli_App`," & vbCrLf &
"       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`," & vbCrLf &
"       `C`.`Ville`                                                                                             AS `Cli_Ville`," & vbCrLf &
"       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`," & vbCrLf &
"       `C`.`Province`                                                                                          AS `Cli_Province`," & vbCrLf &
"       `C`.`Pays`                                                                                              AS `Cli_Pays`," & vbCrLf &
"       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`," & vbCrLf &
"       `C`.`Courriel`                                                                                          AS `Cli_Courriel`," & vbCrLf &
"       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`," & vbCrLf &
"       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`," & vbCrLf &
"       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`," & vbCrLf &
"       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`," & vbCrLf &
"       `C`.`Contrat`                                                                                           AS `Cli_Contrat`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`," & vbCrLf &
"       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`," & vbCrLf &
"       `C`.`Annule`                                                                                            AS `Cli_Annule`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`," & vbCrLf &
"       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`," & vbCrLf &
"       `C`.`Consentement`                                                                                      AS `Cli_Consentement`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`," & vbCrLf &
"       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & vbCrLf &
"        FROM   `EvrorenPublic`.`CodeNonCSIO`" & vbCrLf &
"        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & vbCrLf &
"                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`," & vbCrLf &
"       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`," & vbCrLf &
"       `C`.`AttDe`                                                                                             AS `Cli_AttDe`," & vbCrLf &
"       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`," & vbCrLf &
"       `C`.`Remarque`                                                                                          AS `Cli_Remarque`," & vbCrLf &
"       `A`.`PKClient`                                                                                          AS `ASS_PKClient`," & vbCrLf &
"       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`," & vbCrLf &
"       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`," & vbCrLf &
"       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`," & vbCrLf &
"       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`," & vbCrLf &
"       `A`.`Nom`                                                                                               AS `ASS_Nom`,       " & vbCrLf &
"       `A`.`Prenom`                                                                                            AS `ASS_Prenom`," & vbCrLf &
"       `A`.`TelCell`                                                                                           AS `ASS_TelCell`," & vbCrLf &
"       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`," & vbCrLf &
"       `A`.`Telephone`                                                                                         AS `ASS_Telephone`," & vbCrLf &
"       `A`.`Sexe`                                                                                              AS `ASS_Sexe`," & vbCrLf &
"       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`," & vbCrLf &
"       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`," & vbCrLf &
"       `A`.`Occupation`                                                                                        AS `ASS_Occupation`," & vbCrLf &
"       `A`.`Employeur`                                                                                         AS `ASS_Employeur`," & vbCrLf &
"       `A`.`Adresse`                                                                                           AS `ASS_Adresse`," & vbCrLf &
"       `A`.`Rue`                                                                                               AS `ASS_Rue`," & vbCrLf &
"       `A`.`App`                                                                                               AS `ASS_App`," & vbCrLf &
"       `A`.`Ville`                                                                                             AS `ASS_Ville`," & vbCrLf &
"       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`," & vbCrLf &
"       `A`.`Province`                                                                                          AS `ASS_Province`," & vbCrLf &
"       `A`.`Pays`                                                                                              AS `ASS_Pays`," & vbCrLf &
"       `A`.`Courriel`                                                                                          AS `ASS_Courriel`," & vbCrLf &
"       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`," & vbCrLf &
"       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`," & vbCrLf &
"       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`," & vbCrLf &
"       `A`.`Contrat`                                                                                           AS `ASS_Contrat`," & vbCrLf &
"       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`," & vbCrLf &
"       `A`.`Annule`                                                                                            AS `ASS_Annule`," & vbCrLf &
"       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`," & vbCrLf &
"       `A`.`Consentement`                                                                                      AS `ASS_Consentement`," & vbCrLf &
"       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`," & vbCrLf &
"       `A`.`AttDe`                                                                                             AS `ASS_AttDe`," & vbCrLf &
"       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`," & vbCrLf &
"       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`," & vbCrLf &
"       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`," & vbCrLf &
"       `E`.`Prenom`                                                                                            AS `E_Prenom`," & vbCrLf &
"       `E`.`Nom`                                                                                               AS `E_Nom`," & vbCrLf &
"       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`," & vbCrLf &
"       `E`.`Image`                                                                                             AS `E_Image`," & vbCrLf &
"       `E`.`Langue`                                                                                            AS `E_Langue`," & vbCrLf &
"       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`," & vbCrLf &
"       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`," & vbCrLf &
"       `E`.`Email`                                                                                             AS `E_Email`," & vbCrLf &
"       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`," & vbCrLf &
"       `M`.`PkModule`                                                                                          AS `M_PkModule`," & vbCrLf &
"       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`," & vbCrLf &
"       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`," & vbCrLf &
"       `M`.`CodeModule`                                                                                        AS `M_CodeModule`," & vbCrLf &
"       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`," & vbCrLf &
"       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`," & vbCrLf &
"       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`," & vbCrLf &
"       `S`.`ID`                                                                                                AS `Suc_ID`," & vbCrLf &
"       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`," & vbCrLf &
"       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`," & vbCrLf &
"       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`," & vbCrLf &
"       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`," & vbCrLf &
"       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`," & vbCrLf &
"       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  " & vbCrLf &
"       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  " & vbCrLf &
"       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`," & vbCrLf &
"       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`," & vbCrLf &
"       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`," & vbCrLf &
"       `S`.`TelFax`                                                                                            AS `Suc_TelFax`," & vbCrLf &
"       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`," & vbCrLf &
"       `S`.`Courriel`                                                                                          AS `Suc_Courriel`," & vbCrLf &
"       `S`.`Website`                                                                                           AS `Suc_Website`," & vbCrLf &
"       `S`.`Code`                                                                                              AS `Suc_Code`," & vbCrLf &
"       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`," & vbCrLf &
"       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`," & vbCrLf &
"       `Cab`.`ID`                                                                                              AS `Cab_ID`," & vbCrLf &
"       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`," & vbCrLf &
"       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`," & vbCrLf &
"       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`," & vbCrLf &
"       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`," & vbCrLf &
"       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`," & vbCrLf &
"       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`," & vbCrLf &
"       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`," & vbCrLf &
"       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`," & vbCrLf &
"       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`," & vbCrLf &
"       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`," & vbCrLf &
"       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`," & vbCrLf &
"       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`," & vbCrLf &
"       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`," & vbCrLf &
"       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`," & vbCrLf &
"       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`," & vbCrLf &
"       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`," & vbCrLf &
"       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`," & vbCrLf &
"       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`," & vbCrLf &
"       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`," & vbCrLf &
"       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`," & vbCrLf &
"       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`," & vbCrLf &
"       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`," & vbCrLf &
"       `Cat`.`Code`                                                                                            AS `Cat_Code`," & vbCrLf &
"       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`," & vbCrLf &
"       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`," & vbCrLf &
"       `Cat`.`System`                                                                                          AS `Cat_System`," & vbCrLf &
"       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`," & vbCrLf &
"       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`," & vbCrLf &
"       `Cat`.`Active`                                                                                          AS `Cat_Active`," & vbCrLf &
"       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`," & vbCrLf &
"       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`," & vbCrLf &
"       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`," & vbCrLf &
"       `Profil`.`Code`                                                                                         AS `Profil_Code`," & vbCrLf &
"       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`," & vbCrLf &
"       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`," & vbCrLf &
"       `Profil`.`System`                                                                                       AS `Profil_System`," & vbCrLf &
"       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`," & vbCrLf &
"       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`," & vbCrLf &
"       `Profil`.`Active`                                                                                       AS `Profil_Active`," & vbCrLf &
"       `Langue`.`Code`                                                                                         AS `Langue_Code`," & vbCrLf &
"       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR," & vbCrLf &
"       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN," & vbCrLf &
"       (SELECT COUNT(0) AS `COUNT(*)`" & vbCrLf &
"        FROM   `FilesSansPapier` `FSP`" & vbCrLf &
"        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" & vbCrLf &
"                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" & vbCrLf &
"                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" & vbCrLf &
"                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`," & vbCrLf &
"       IF(( (SELECT COUNT(0) AS `COUNT(*)`" & vbCrLf &
"             FROM   `FilesSansPapier` `FSP`" & vbCrLf &
"             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" & vbCrLf &
"                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" & vbCrLf &
"                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" & vbCrLf &
"                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`," & vbCrLf &
"       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`" & vbCrLf &
"        FROM   `Clients` `Rel`" & vbCrLf &
"        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )" & vbCrLf &
"                 AND ( `Rel`.`FKRelIndividu` = 3 ) )" & vbCrLf &
"        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";" & vbCrLf &
"        " & vbCrLf &
"        SET pRequete = ""FROM   `FicheClient` `FC`" & vbCrLf &
"                        LEFT JOIN `Clients` `C`" & vbCrLf &
"                          ON `FC`.`FKClient` = `C`.`PKClient`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Clients` `A`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `FC`.`FKAssure` = `A`.`PKClient`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Clients` AS Con" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON FC.PKFicheClient = Con.FKFicheClient" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  AND Con.FKRelIndividu = 3" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Employers` `E`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `E`.`PKEmployer` = `FC`.`FKEmploye`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Modules` `M`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `M`.`PkModule` = `FC`.`FKModule`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Succursales` `S`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `S`.`ID` = `FC`.`FKSucc`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Cabinets` `Cab`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Cab`.`ID` = `FC`.`FKCabinet`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `LstProffession` `P_Cli`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `P_Cli`.`PKProfession` = `C`.`Occupation`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `LstSalutation` `Sa_Cli`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Sa_Cli`.`Code` = `C`.`CodeSalut`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `LstSalutation` `Sa_Con`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Sa_Con`.`Code` = `Con`.`CodeSalut`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `LstStatut` `St_Cli`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `St_Cli`.`Code` = `C`.`CodeStatut`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Langues` `Langue`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `FC`.`FKLangue` = `Langue`.`PKLangue`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Employers` `Owner`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`)" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Categories` `Cat`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Profils` `Profil`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON `Profil`.`PKProfil` = `FC`.`FKProfil`" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "LEFT JOIN `Solicitation` Sol" & vbCrLf &
vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  ON Sol.PKSolicitation = FC.`Solicitation`"";" & vbCrLf &
"                   " & vbCrLf &
"IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
"        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf &
"        END IF;" & vbCrLf &
"          " & vbCrLf &
"  PREPARE stmt FROM @pRequete;" & vbCrLf &
"  EXECUTE stmt;" & vbCrLf &
"END"
        ' Passes the finished r1 to AddToDictio under the name SP_V_FicheClientDetail.
        ' Suc_Adresse1 and Suc_Adresse2 are built from Rue/App and from Ville/Province/CodePostal,
        ' and fall back to the stored Adresse1/Adresse2 only when the built text trims to an empty
        ' string. NbImages counts FilesSansPapier rows for the same cabinet, branch and fiche with
        ' Assigned 'FKFicheClient', and ImageBackColor picks its first string when that count is
        ' above 0. The YN and YNNA subqueries read French and English descriptions from
        ' CodeNonCSIO and give NULL when no code matches.
        AddToDictio("SP_V_FicheClientDetail", r1)
        '---------------------------------------------

        '------------------------------------
        'JIRA 576
        '------------
        G_DBConnection.AddColumnToTable("AutoConducteurs", "CodeProfDownload", "ALTER TABLE `AutoConducteurs` ADD COLUMN `CodeProfDownload` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `CondProfession`;", True, "DATABASE()")
        ' Follows the same pattern as the AutoConducteurs line above, which adds CodeProfDownload
        ' after CondProfession. Here one ALTER adds two nullable VARCHAR(5) utf8 columns to
        ' HabiProp: CodeProf1Download after Profess1 and CodeProf2Download after Profess2. AFTER
        ' requires the named column to exist, so Profess1, Profess2 and CondProfession must be
        ' present when these statements run. Only CodeProf1Download is passed as the column name
        ' for this call, while the single statement creates both columns together.
        G_DBConnection.AddColumnToTable("HabiProp", "CodeProf1Download", "ALTER TABLE `HabiProp` ADD COLUMN `CodeProf1Download` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Profess1`, ADD COLUMN `CodeProf2Download` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Profess2`;", True, "DATABASE()")
        '---------------------------------------------

        Dim r2 As Routine 'JIRA 577
        ' Second definition, built the same way on a fresh Routine r2. ChangeTab, RoutineType and
        ' RoutineVariables take the same values as for r1, so callers of both procedures pass
        ' arguments in the same pWhere, pOrder, pChamps, pGroup order.
        r2.ChangeTab = False
        ' Again a stored procedure, needed for the DECLARE, SET and PREPARE/EXECUTE statements in
        ' its body. The pattern matches r1: a default column list plus a fixed FROM clause, joined
        ' with caller-supplied WHERE, GROUP BY and ORDER BY text.
        r2.RoutineType = e_RoutineType.StoredProc 'e_RoutineType.View, e_RoutineType.StoredProc
        ' Same four TEXT parameters as r1. Here the body compares TRIM(pChamps) with '' using
        ' single quotes, so a blank or whitespace-only pChamps selects the default columns, while
        ' a NULL one takes the ELSE branch and makes the whole statement NULL. The default list
        ' contains no aggregate, so any total per pGroup group comes only from expressions passed
        ' in pChamps.
        r2.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Builds one SELECT over Operation. Unlike r1, several joins are inner: Polices on both
        ' PoliceNum = FkPolice and FKFicheClient = FKClient, plus Classes, Genres, CieDetails,
        ' Modules, Employers and LstCodeSousCodes, so an operation lacking any of these matches is
        ' left out. Cli and Ass are reached through the policy, not the operation.
        ' DroitProducteurs is a LEFT JOIN with DP.Actif in its ON clause, so an inactive producer
        ' row leaves the DP columns NULL instead of dropping the operation. LCP, AAC, GLFC, GC and
        ' VMTF are not in the default list and are reachable only through the caller's clauses.
        r2.RoutineDefinition = "BEGIN" & vbCrLf &
"     DECLARE pRequete TEXT;" & vbCrLf &
"     DECLARE pChampsDefault TEXT;" & vbCrLf &
"     SET pChampsDefault =""`O`.`PkOperation`  AS `O_PkOperation`," & vbCrLf &
"     `O`.`FKSuccursale`                       AS `O_FKSuccursale`," & vbCrLf &
"     `O`.`FKCabinet`                          AS `O_FKCabinet`," & vbCrLf &
"     `O`.`FKClient`                           AS `O_FKClient`," & vbCrLf &
"     `O`.`FKClasse`                           AS `O_FKClasse`," & vbCrLf &
"     `O`.`FKGenre`                            AS `O_FKGenre`," & vbCrLf &
"     `O`.`FKCie`                              AS `O_FKCie`," & vbCrLf &
"     `O`.`FkPolice`                           AS `O_FkPolice`," & vbCrLf &
"     `O`.`NumOperation`                       AS `O_NumOperation`," & vbCrLf &
"     `O`.`FKModule`                           AS `O_FKModule`," & vbCrLf &
"     `O`.`TypePol`                            AS `O_TypePol`," & vbCrLf &
"     `O`.`NoIARD`                             AS `O_NoIARD`," & vbCrLf &
"     `O`.`NoFacture`                          AS `O_NoFacture`," & vbCrLf &
"     `O`.`DateOp`                             AS `O_DateOp`," & vbCrLf &
"     `O`.`DateEff`                            AS `O_DateEff`," & vbCrLf &
"     `O`.`DatePeriode`                        AS `O_DatePeriode`," & vbCrLf &
"     `O`.`Code`                               AS `O_Code`," & vbCrLf &
"     `O`.`SousCode`                           AS `O_SousCode`," & vbCrLf &
"     `O`.`MontantBrut`                        AS `O_MontantBrut`," & vbCrLf &
"     `O`.`MontantComiComp`                    AS `O_MontantComiComp`," & vbCrLf &
"     `O`.`TauxComiComp`                       AS `O_TauxComiComp`," & vbCrLf &
"     `O`.`NonTaxable`                         AS `O_NonTaxable`," & vbCrLf &
"     `O`.`MontantTaxe`                        AS `O_MontantTaxe`," & vbCrLf &
"     `O`.`TauxTaxe`                           AS `O_TauxTaxe`," & vbCrLf &
"     `O`.`PkProducteur`                       AS `O_PkProducteur`," & vbCrLf &
"     `O`.`TauxComiProd`                       AS `O_TauxComiProd`," & vbCrLf &
"     `O`.`MontantComiProd`                    AS `O_MontantComiProd`," & vbCrLf &
"     `O`.`PKUser`                             AS `O_PKUser`," & vbCrLf &
"     `O`.`TauxComiUser`                       AS `O_TauxComiUser`," & vbCrLf &
"     `O`.`MontantComiUser`                    AS `O_MontantComiUser`," & vbCrLf &
"     `O`.`RaisonCode`                         AS `O_RaisonCode`," & vbCrLf &
"     `O`.`RaisonDesc`                         AS `O_RaisonDesc`," & vbCrLf &
"     `O`.`Honoraire`                          AS `O_Honoraire`," & vbCrLf &
"     `O`.`Hon1Type`                           AS `O_Hon1Type`," & vbCrLf &
"     `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," & vbCrLf &
"     `O`.`Hon1Montant`                        AS `O_Hon1Montant`," & vbCrLf &
"     `O`.`Hon2Type`                           AS `O_Hon2Type`," & vbCrLf &
"     `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," & vbCrLf &
"     `O`.`Hon2Montant`                        AS `O_Hon2Montant`," & vbCrLf &
"     `O`.`Hon3Type`                           AS `O_Hon3Type`," & vbCrLf &
"     `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," & vbCrLf &
"     `O`.`Hon3Montant`                        AS `O_Hon3Montant`," & vbCrLf &
"     `O`.`FDMontant`                          AS `O_FDMontant`," & vbCrLf &
"     `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," & vbCrLf &
"     `O`.`Reference`                          AS `O_Reference`," & vbCrLf &
"     `O`.`FkDownload`                         AS `O_FkDownload`," & vbCrLf &
"     `O`.`UpdateDate`                         AS `O_UpdateDate`," & vbCrLf &
"     `C`.`NomCourtFR`                         AS `C_NomCourtFR`," & vbCrLf &
"     `C`.`NomCourtEN`                         AS `C_NomCourtEN`," & vbCrLf &
"     `C`.`NomLongFR`                          AS `C_NomLongFR`," & vbCrLf &
"     `C`.`NomLongEN`                          AS `C_NomLongEN`," & vbCrLf &
"     `C`.`Adresse1`                           AS `C_Adresse1`," & vbCrLf &
"     `C`.`Adresse2`                           AS `C_Adresse2`," & vbCrLf &
"     `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," & vbCrLf &
"     `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," & vbCrLf &
"     `C`.`TelBurreau`                         AS `C_TelBurreau`," & vbCrLf &
"     `C`.`TelFax`                             AS `C_TelFax`," & vbCrLf &
"     `C`.`TelSansFrais`                       AS `C_TelSansFrais`," & vbCrLf &
"     `C`.`Courriel`                           AS `C_Courriel`," & vbCrLf &
"     `C`.`Website`                            AS `C_Website`," & vbCrLf &
"     `S`.`NomCourtFR`                         AS `S_NomCourtFR`," & vbCrLf &
"     `S`.`NomCourtEN`                         AS `S_NomCourtEN`," & vbCrLf &
"     `S`.`NomLongFR`                          AS `S_NomLongFR`," & vbCrLf &
"     `S`.`NomLongEN`                          AS `S_NomLongEN`," & vbCrLf &
"     `S`.`Adresse1`                           AS `S_Adresse1`," & vbCrLf &
"     `S`.`Adresse2`                           AS `S_Adresse2`," & vbCrLf &
"     `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," & vbCrLf &
"     `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," & vbCrLf &
"     `S`.`TelBurreau`                         AS `S_TelBurreau`," & vbCrLf &
"     `S`.`TelFax`                             AS `S_TelFax`," & vbCrLf &
"     `S`.`TelSansFrais`                       AS `S_TelSansFrais`," & vbCrLf &
"     `S`.`Courriel`                           AS `S_Courriel`," & vbCrLf &
"     `S`.`Website`                            AS `S_Website`," & vbCrLf &
"     `S`.`Code`                               AS `S_Code`," & vbCrLf &
"     `S`.`CodeGL`                             AS `S_CodeGL`," & vbCrLf &
"     `S`.`Proprietaire`                       AS `S_Proprietaire`," & vbCrLf &
"     `S`.`TauxInteret`                        AS `S_TauxInteret`," & vbCrLf &
"     `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," & vbCrLf &
"     `Cli`.`TypeClient`                       AS `Cli_TypeClient`," & vbCrLf &
"     `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," & vbCrLf &
"     `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," & vbCrLf &
"     `Cli`.`NomSalut`                         AS `Cli_NomSalut`," & vbCrLf &
"     `Cli`.`Nom`                              AS `Cli_Nom`," & vbCrLf &
"     `Cli`.`Prenom`                           AS `Cli_Prenom`," & vbCrLf &
"     CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," & vbCrLf &
"     `Cli`.`TelCell`                          AS `Cli_TelCell`," & vbCrLf &
"     `Cli`.`TelTrav`                          AS `Cli_TelTrav`," & vbCrLf &
"     `Cli`.`Telephone`                        AS `Cli_Telephone`," & vbCrLf &
"     `Cli`.`Sexe`                             AS `Cli_Sexe`," & vbCrLf &
"     `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," & vbCrLf &
"     `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," & vbCrLf &
"     `Cli`.`Occupation`                       AS `Cli_Occupation`," & vbCrLf &
"     `Cli`.`Employeur`                        AS `Cli_Employeur`," & vbCrLf &
"     `Cli`.`Adresse`                          AS `Cli_Adresse`," & vbCrLf &
"     `Cli`.`Rue`                              AS `Cli_Rue`," & vbCrLf &
"     `Cli`.`App`                              AS `Cli_App`," & vbCrLf &
"     `Cli`.`Ville`                            AS `Cli_Ville`," & vbCrLf &
"     `Cli`.`CodePostal`                       AS `Cli_CodePostal`," & vbCrLf &
"     `Cli`.`Province`                         AS `Cli_Province`," & vbCrLf &
"     `Cli`.`Pays`                             AS `Cli_Pays`," & vbCrLf &
"     `Cli`.`Courriel`                         AS `Cli_Courriel`," & vbCrLf &
"     `Cli`.`Antecedents`                      AS `Cli_Antecedents`," & vbCrLf &
"     `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," & vbCrLf &
"     `Cli`.`Contrat`                          AS `Cli_Contrat`," & vbCrLf &
"     `Cli`.`ContratNote`                      AS `Cli_ContratNote`," & vbCrLf &
"     `Cli`.`Annule`                           AS `Cli_Annule`," & vbCrLf &
"     `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," & vbCrLf &
"     `Cli`.`Consentement`                     AS `Cli_Consentement`," & vbCrLf &
"     `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & vbCrLf &
"     `Cli`.`AttDe`                            AS `Cli_AttDe`," & vbCrLf &
"     `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & vbCrLf &
"     `Ass`.`TypeClient`                       AS `Ass_TypeClient`," & vbCrLf &
"     `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & vbCrLf &
"     `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & vbCrLf &
"     `Ass`.`NomSalut`                         AS `Ass_NomSalut`," & vbCrLf &
"     `Ass`.`Nom`                              AS `Ass_Nom`," & vbCrLf &
"     `Ass`.`Prenom`                           AS `Ass_Prenom`," & vbCrLf &
"     CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & vbCrLf &
"     `Ass`.`TelCell`                          AS `Ass_TelCell`," & vbCrLf &
"     `Ass`.`TelTrav`                          AS `Ass_TelTrav`," & vbCrLf &
"     `Ass`.`Telephone`                        AS `Ass_Telephone`," & vbCrLf &
"     `Ass`.`Sexe`                             AS `Ass_Sexe`," & vbCrLf &
"     `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & vbCrLf &
"     `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & vbCrLf &
"     `Ass`.`Occupation`                       AS `Ass_Occupation`," & vbCrLf &
"     `Ass`.`Employeur`                        AS `Ass_Employeur`," & vbCrLf &
"     `Ass`.`Adresse`                          AS `Ass_Adresse`," & vbCrLf &
"     `Ass`.`Rue`                              AS `Ass_Rue`," & vbCrLf &
"     `Ass`.`App`                              AS `Ass_App`," & vbCrLf &
"     `Ass`.`Ville`                            AS `Ass_Ville`," & vbCrLf &
"     `Ass`.`CodePostal`                       AS `Ass_CodePostal`," & vbCrLf &
"     `Ass`.`Province`                         AS `Ass_Province`," & vbCrLf &
"     `Ass`.`Pays`                             AS `Ass_Pays`," & vbCrLf &
"     `Ass`.`Courriel`                         AS `Ass_Courriel`," & vbCrLf &
"     `Ass`.`Antecedents`                      AS `Ass_Antecedents`," & vbCrLf &
"     `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & vbCrLf &
"     `Ass`.`Contrat`                          AS `Ass_Contrat`," & vbCrLf &
"     `Ass`.`ContratNote`                      AS `Ass_ContratNote`," & vbCrLf &
"     `Ass`.`Annule`                           AS `Ass_Annule`," & vbCrLf &
"     `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & vbCrLf &
"     `Ass`.`Consentement`                     AS `Ass_Consentement`," & vbCrLf &
"     `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & vbCrLf &
"     `Ass`.`AttDe`                            AS `Ass_AttDe`," & vbCrLf &
"     `Cl`.`Classe`                            AS `Cl_Classe`," & vbCrLf &
"     `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & vbCrLf &
"     `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & vbCrLf &
"     `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & vbCrLf &
"     `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & vbCrLf &
"     `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & vbCrLf &
"     `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & vbCrLf &
"     `G`.`Classe`                             AS `G_Classe`," & vbCrLf &
"     `G`.`Genre`                              AS `G_Genre`," & vbCrLf &
"     `G`.`DescCourtFR`                        AS `G_DescCourtFR`," & vbCrLf &
"     `G`.`DescCourtEN`                        AS `G_DescCourtEN`," & vbCrLf &
"     `G`.`DescLongFR`                         AS `G_DescLongFR`," & vbCrLf &
"     `G`.`DescLongEN`                         AS `G_DescLongEN`," & vbCrLf &
"     `G`.`Orphelin`                           AS `G_Orphelin`," & vbCrLf &
"     `G`.`CodeCSIO`                           AS `G_CodeCSIO`," & vbCrLf &
"     `G`.`CustomOrder`                        AS `G_CustomOrder`," & vbCrLf &
"     `G`.`TauxTaxe`                           AS `G_TauxTaxe`," & vbCrLf &
"     `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & vbCrLf &
"     `Ci`.`FKCie`                             AS `Ci_FKCie`," & vbCrLf &
"     `Ci`.`FKMode`                            AS `Ci_FKMode`," & vbCrLf &
"     `Ci`.`FKLangue`                          AS `Ci_FKLangue`," & vbCrLf &
"     `Ci`.`FKRegroupementDeCies`              AS `Ci_FKRegroupementDeCies`," & vbCrLf &
"     `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & vbCrLf &
"     `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & vbCrLf &
"     `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & vbCrLf &
"     `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & vbCrLf &
"     `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & vbCrLf &
"     `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & vbCrLf &
"     `Ci`.`Code`                              AS `Ci_Code`," & vbCrLf &
"     `Ci`.`CodeAgent`                         AS `Ci_CodeAgent`," & vbCrLf &
"     `Ci`.`Rue`                               AS `Ci_Rue`," & vbCrLf &
"     `Ci`.`Ville`                             AS `Ci_Ville`," & vbCrLf &
"     `Ci`.`CPPostal`                          AS `Ci_CPPostal`," & vbCrLf &
"     `Ci`.`App`                               AS `Ci_App`," & vbCrLf &
"     `Ci`.`Province`                          AS `Ci_Province`," & vbCrLf &
"     `Ci`.`RueSec`                            AS `Ci_RueSec`," & vbCrLf &
"     `Ci`.`VilleSec`                          AS `Ci_VilleSec`," & vbCrLf &
"     `Ci`.`CPPostalSec`                       AS `Ci_CPPostalSec`," & vbCrLf &
"     `Ci`.`AppSec`                            AS `Ci_AppSec`," & vbCrLf &
"     `Ci`.`ProvinceSec`                       AS `Ci_ProvinceSec`," & vbCrLf &
"     `Ci`.`BrovadaNexCenter`                  AS `Ci_BrovadaNexCenter`," & vbCrLf &
"     `Ci`.`AddSecondEmail`                    AS `Ci_AddSecondEmail`," & vbCrLf &
"     `Ci`.`AddSecondFax`                      AS `Ci_AddSecondFax`," & vbCrLf &
"     `Ci`.`AddSecondTel`                      AS `Ci_AddSecondTel`," & vbCrLf &
"     `Ci`.`SinEmail`                          AS `Ci_SinEmail`," & vbCrLf &
"     `Ci`.`SinFax`                            AS `Ci_SinFax`," & vbCrLf &
"     `Ci`.`SinTel`                            AS `Ci_SinTel`," & vbCrLf &
"     `Ci`.`SousEmail`                         AS `Ci_SousEmail`," & vbCrLf &
"     `Ci`.`SousFax`                           AS `Ci_SousFax`," & vbCrLf &
"     `Ci`.`SousTel`                           AS `Ci_SousTel`," & vbCrLf &
"     `Ci`.`AdminEmail`                        AS `Ci_AdminEmail`," & vbCrLf &
"     `Ci`.`AdminFax`                          AS `Ci_AdminFax`," & vbCrLf &
"     `Ci`.`AdminTel`                          AS `Ci_AdminTel`," & vbCrLf &
"     `Ci`.`CodeGL`                            AS `Ci_CodeGL`," & vbCrLf &
"     `Ci`.`PersAutSAAQ`                       AS `Ci_PersAutSAAQ`," & vbCrLf &
"     `Ci`.`Tax`                               AS `Ci_Tax`," & vbCrLf &
"     `M`.`CodeModule`                         AS `M_CodeModule`," & vbCrLf &
"     `M`.`ModuleStart`                        AS `M_ModuleStart`," & vbCrLf &
"     `M`.`ModuleEnd`                          AS `M_ModuleEnd`," & vbCrLf &
"     `DP`.`NoPermi`                           AS `DP_NoPermi`," & vbCrLf &
"     `DP`.`Code`                              AS `DP_Code`," & vbCrLf &
"     `DP`.`Nom`                               AS `DP_Nom`," & vbCrLf &
"     `E`.`PKEmployer`                         AS `E_PKEmployer`," & vbCrLf &
"     `E`.`Prenom`                             AS `E_Prenom`," & vbCrLf &
"     `E`.`Nom`                                AS `E_Nom`," & vbCrLf &
"     CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & vbCrLf &
"     `E`.`EstActif`                           AS `E_EstActif`," & vbCrLf &
"     `E`.`DroitAdmin`                         AS `E_DroitAdmin`," & vbCrLf &
"     `E`.`DroitProd`                          AS `E_DroitProd`," & vbCrLf &
"     `E`.`DroitUtil`                          AS `E_DroitUtil`," & vbCrLf &
"     `E`.`CodeUtil`                           AS `E_CodeUtil`," & vbCrLf &
"     `E`.`Password`                           AS `E_Password`," & vbCrLf &
"     `E`.`Image`                              AS `E_Image`," & vbCrLf &
"     `E`.`Langue`                             AS `E_Langue`," & vbCrLf &
"     `E`.`FKCabinet`                          AS `E_FKCabinet`," & vbCrLf &
"     `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & vbCrLf &
"     `E`.`Email`                              AS `E_Email`," & vbCrLf &
"     `E`.`Telephone`                          AS `E_Telephone`," & vbCrLf &
"     `E`.`TelBur`                             AS `E_TelBur`," & vbCrLf &
"     `E`.`TypeEmployer`                       AS `E_TypeEmployer`," & vbCrLf &
"     `E`.`UpdateDate`                         AS `E_UpdateDate`," & vbCrLf &
"     `P`.`PKPolice`                           AS `P_PKPolice`," & vbCrLf &
"     `P`.`PoliceNum`                          AS `P_PoliceNum`," & vbCrLf &
"     `P`.`FKCabinet`                          AS `P_FKCabinet`," & vbCrLf &
"     `P`.`FKSuccursales`                      AS `P_FKSuccursales`," & vbCrLf &
"     `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & vbCrLf &
"     `P`.`FKFicheClient`                      AS `P_FKFicheClient`," & vbCrLf &
"     `P`.`FKClasse`                           AS `P_FKClasse`," & vbCrLf &
"     `P`.`FKGenre`                            AS `P_FKGenre`," & vbCrLf &
"     `P`.`FKModule`                           AS `P_FKModule`," & vbCrLf &
"     `P`.`FKClient`                           AS `P_FKClient`," & vbCrLf &
"     `P`.`FKAssure`                           AS `P_FKAssure`," & vbCrLf &
"     `P`.`FKEmployer`                         AS `P_FKEmployer`," & vbCrLf &
"     `P`.`FKCie`                              AS `P_FKCie`," & vbCrLf &
"     `P`.`DateEffective`                      AS `P_DateEffective`," & vbCrLf &
"     `P`.`DateEcheance`                       AS `P_DateEcheance`," & vbCrLf &
"     `P`.`DateCreation`                       AS `P_DateCreation`," & vbCrLf &
"     `P`.`FKMode`                             AS `P_FKMode`," & vbCrLf &
"     `P`.`Montant`                            AS `P_Montant`," & vbCrLf &
"     `P`.`PrimeTotal`                         AS `P_PrimeTotal`," & vbCrLf &
"     `P`.`NonTaxable`                         AS `P_NonTaxable`," & vbCrLf &
"     `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & vbCrLf &
"     `P`.`Solde`                              AS `P_Solde`," & vbCrLf &
"     `P`.`Taxe`                               AS `P_Taxe`," & vbCrLf &
"     `P`.`TaxeTaux`                           AS `P_TaxeTaux`," & vbCrLf &
"     `P`.`Honoraire`                          AS `P_Honoraire`," & vbCrLf &
"     `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & vbCrLf &
"     `P`.`CommissionMontant`                  AS `P_CommissionMontant`," & vbCrLf &
"     `P`.`Notes`                              AS `P_Notes`," & vbCrLf &
"     `P`.`Groupe`                             AS `P_Groupe`," & vbCrLf &
"     `P`.`NoPolice`                           AS `P_NoPolice`," & vbCrLf &
"     `P`.`SoldeTax`                           AS `P_SoldeTax`," & vbCrLf &
"     `P`.`SoldeHon`                           AS `P_SoldeHon`," & vbCrLf &
"     `P`.`SoldePrime`                         AS `P_SoldePrime`," & vbCrLf &
"     `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & vbCrLf &
"     `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & vbCrLf &
"     `P`.`UpdateDate`                         AS `P_UpdateDate`," & vbCrLf &
"     `P`.`Hon1Type`                           AS `P_Hon1Type`," & vbCrLf &
"     `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & vbCrLf &
"     `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & vbCrLf &
"     `P`.`Hon1Montant`                        AS `P_Hon1Montant`," & vbCrLf &
"     `P`.`Hon2Type`                           AS `P_Hon2Type`," & vbCrLf &
"     `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & vbCrLf &
"     `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & vbCrLf &
"     `P`.`Hon2Montant`                        AS `P_Hon2Montant`," & vbCrLf &
"     `P`.`Hon3Type`                           AS `P_Hon3Type`," & vbCrLf &
"     `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & vbCrLf &
"     `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & vbCrLf &
"     `P`.`Hon3Montant`                        AS `P_Hon3Montant`," & vbCrLf &
"     `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & vbCrLf &
"     `LCSC`.`Code`                            AS `LCSC_Code`," & vbCrLf &
"     `LCSC`.`SousCode`                        AS `LCSC_SousCode`," & vbCrLf &
"     `LCSC`.`DescFR`                          AS `LCSC_DescFR`," & vbCrLf &
"     `LCSC`.`DescEN`                          AS `LCSC_DescEN`," & vbCrLf &
"     `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & vbCrLf &
"     `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & vbCrLf &
"     `LCSC`.`Actif`                           AS `LCSC_Actif`," & vbCrLf &
"     `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & vbCrLf &
"     `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & vbCrLf &
"     `LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`," & vbCrLf &
"     `LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & vbCrLf &
"     `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";" & vbCrLf &
"     " & vbCrLf &
"     SET pRequete =""FROM `Operation` AS `O`" & vbCrLf &
"     LEFT JOIN `LstCommissionPaye` as LCP" & vbCrLf &
"       ON O.FKLstCommissionPaye = LCP.PKLstCommissionPaye" & vbCrLf &
"     LEFT JOIN `Succursales` `S`" & vbCrLf &
"       ON `S`.`ID` = `O`.`FKSuccursale`" & vbCrLf &
"     LEFT JOIN `Cabinets` `C`" & vbCrLf &
"       ON `O`.`FKCabinet` = `C`.`ID`" & vbCrLf &
"     JOIN `Polices` `P`" & vbCrLf &
"       ON `P`.`PoliceNum` = `O`.`FkPolice` " & vbCrLf &
"       AND `P`.`FKFicheClient` = `O`.`FKClient`" & vbCrLf &
"     LEFT JOIN `Clients` `Cli`" & vbCrLf &
"       ON `Cli`.`PKClient` = `P`.`FKClient`" & vbCrLf &
"     LEFT JOIN `Clients` `Ass`" & vbCrLf &
"       ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf &
"     JOIN `Classes` `Cl`" & vbCrLf &
"       ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf &
"     JOIN `Genres` `G`" & vbCrLf &
"       ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf &
"     JOIN `CieDetails` `Ci`" & vbCrLf &
"       ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf &
"     JOIN `Modules` `M`" & vbCrLf &
"       ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf &
"     LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf &
"       ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & vbCrLf &
"       AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & vbCrLf &
"       AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & vbCrLf &
"       AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf &
"       AND `DP`.Actif" & vbCrLf &
"     JOIN `Employers` `E`" & vbCrLf &
"       ON `E`.`PKEmployer` = `O`.`PKUser`" & vbCrLf &
"     JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf &
"       ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`" & vbCrLf &
"     LEFT JOIN AssoAssuCompt AS AAC" & vbCrLf &
"       ON AAC.FKRegroupementDeCie = Ci.FKRegroupementDeCies" & vbCrLf &
"     LEFT JOIN `GLFournisseurClient` AS GLFC" & vbCrLf &
"       ON GLFC.PKGLFournisseurClient =  AAC.FKGLFournisseurClient" & vbCrLf &
"     LEFT JOIN GLCode AS GC" & vbCrLf &
"       ON GC.PKGLCode = GLFC.`FKGLCodeAsso` " & vbCrLf &
"     LEFT JOIN (SELECT" & vbCrLf &
vbTab & vbTab & "SUM(IF(IFNULL(FKType,0)=0,Montant,0)) AS MtFDAutre," & vbCrLf &
vbTab & vbTab & "SUM(IF(FKType=1,Montant,0)) AS MtFDCabinet," & vbCrLf &
vbTab & vbTab & "SUM(IF(FKType=2,Montant,0)) AS MtFDProd," & vbCrLf &
vbTab & vbTab & "SUM(IF(FKType=3,Montant,0)) AS MtFDUtil," & vbCrLf &
vbTab & vbTab & "SUM(IF(FKType=4,Montant,0)) AS MtFDCie," & vbCrLf &
vbTab & vbTab & "SUM(IF(FKType=5,Montant,0)) AS MtFDSucc," & vbCrLf &
vbTab & vbTab & "SUM(Montant) AS MtFDTotal," & vbCrLf &
vbTab & vbTab & "FKFicheClient,FKOper" & vbCrLf &
vbTab & vbTab & "FROM `Frais` F" & vbCrLf &
vbTab & vbTab & "LEFT JOIN `FraisDivers` FD " & vbCrLf &
vbTab & vbTab & "  ON F.FKTypeFrais = FD.PKFraisDivers " & vbCrLf &
vbTab & vbTab & "WHERE FKType= 4 " & vbCrLf &
vbTab & vbTab & "GROUP BY FKFicheClient,FKOper) AS VMTF " & vbCrLf &
"       ON VMTF.FKOper = O.PKOperation"";" & vbCrLf &
"     IF TRIM(pChamps) = '' THEN SET @pRequete = CONCAT('SELECT ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);" & vbCrLf &
"         ELSE SET @pRequete = CONCAT('SELECT ',pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);" & vbCrLf &
"         END IF;" & vbCrLf &
"         PREPARE stmt FROM @pRequete;" & vbCrLf &
"         EXECUTE stmt;" & vbCrLf &
"END"
        ' Passes r2 to AddToDictio under SP_V_SommaireProductionAssureur. The two column additions
        ' that close the method follow the AddColumnToTable pattern used above.
        ' Employers.ShowCountDown is TINYINT(1) DEFAULT 1 placed AFTER PwdIsCiphered, which must
        ' already exist, and existing employee rows read 1 once it is added.
        ' EmployesPreference.AfficheChatDemarrage is TINYINT(1) DEFAULT 0 with no AFTER clause, so
        ' MySQL appends it as the last column and existing rows read 0.
        AddToDictio("SP_V_SommaireProductionAssureur", r2)


        '---------------------------------------------
        'JIRA 718 723 729 734
        '------------
        G_DBConnection.AddColumnToTable("Employers", "ShowCountDown", "ALTER TABLE `Employers` ADD COLUMN `ShowCountDown` TINYINT(1) DEFAULT 1  NULL AFTER `PwdIsCiphered`;", True, "DATABASE()")

        '------------------------------------
        'JIRA 739
        '------------
        G_DBConnection.AddColumnToTable("EmployesPreference", "AfficheChatDemarrage", "ALTER TABLE `EmployesPreference` ADD COLUMN `AfficheChatDemarrage` TINYINT(1) DEFAULT 0  NULL;", True, "DATABASE()")
        '---------------------------------------------

    End Sub

#End Region

End Module
