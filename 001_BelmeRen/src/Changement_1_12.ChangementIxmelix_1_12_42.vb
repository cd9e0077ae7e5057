Imports BelmeRen.mEvroren

Partial Public Module Changement_1_12

#Region "Ixmelix"

    ''' <summary>
    ''' Builds a stored procedure and registers it with AddToDictio under "SP_V_OperationDetail". It
    ''' then hands a column list for "Operation_Nouvelle" to UpdateRapportTable.UpdateTable,
    ''' together with UpdateRapportCol.SelectColumns. The report columns use the aliases O, Cli, Ci,
    ''' Cl, P, Prod, LCSC and OperR, and the procedure's FROM text defines every one of them.
    ''' Renaming an alias or removing a join in the procedure therefore means editing that list as
    ''' well. Prod and OperR are joined in the procedure, but its default field list never reads
    ''' them. Only the report columns or a caller-supplied list use them.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_42()
        ' The Routine is created locally and filled in completely before it is handed to
        ' AddToDictio. Nothing reads or changes it after registration.
        Dim Routine As mEvroren.Routine

        Routine = New mEvroren.Routine

        Routine.ChangeTab = False
        ' The procedure body returns no fixed query. At call time it assembles statement text and
        ' runs it with PREPARE and EXECUTE, so the result columns depend on pChamps and the rows
        ' on the clauses passed in. The text goes through the user variable @pRequete rather than
        ' the local pRequete because MySQL's PREPARE accepts only a string literal or a user
        ' variable. The local pRequete holds only the FROM and JOIN part.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' Each of the four TEXT values is spliced in verbatim, separated by single spaces, in the
        ' order Select, fields, FROM text, pWhere, pGroup, pOrder. Every clause must therefore
        ' carry its own keyword (WHERE, GROUP BY, ORDER BY), and an unused clause is passed as an
        ' empty string. NULL behaves differently. TRIM(NULL) = '' is not true, so the ELSE branch
        ' runs, and CONCAT with any NULL argument returns NULL, which leaves @pRequete NULL for
        ' PREPARE. Example: pChamps '', pWhere 'WHERE O.FKClient = 7', pGroup '', pOrder 'ORDER BY
        ' O.DateOp' yields 'Select <default list> FROM ... WHERE O.FKClient = 7  ORDER BY
        ' O.DateOp'.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Inside these VB literals each doubled quote becomes one double quote in the SQL,
        ' delimiting the default field list and the FROM text as SQL strings. Each default column
        ' is renamed to its table alias plus an underscore, so S.NomCourtFR and Ci.NomCourtFR come
        ' out as S_NomCourtFR and Ci_NomCourtFR and do not collide. The three NomComplet columns
        ' are built from Prenom, a space and Nom. Operation O is the base table. The LEFT JOINs
        ' (S, C, Cli, Ass, Prod, OperR) keep an operation that has no match. Each inner JOIN (P on
        ' two keys, Cl, G, Ci, M, DP on four keys, E, LCSC) drops it. Clients is joined twice: Cli
        ' through P.FKClient and Ass through P.FKAssure.
        Routine.RoutineDefinition = "BEGIN " & vbCrLf &
                                    " " & vbCrLf &
                                    "DECLARE pRequete TEXT; " & vbCrLf &
                                    "DECLARE pChampsDefault TEXT; " & vbCrLf &
                                    " " & vbCrLf &
                                    "SET pChampsDefault = """ &
                                    "`O`.`PkOperation`                      AS `O_PkOperation`, " & vbCrLf &
                        "					`O`.`FKSuccursale`                       AS `O_FKSuccursale`, " & vbCrLf &
                        "					`O`.`FKCabinet`                          AS `O_FKCabinet`, " & vbCrLf &
                        "					`O`.`FKClient`                           AS `O_FKClient`, " & vbCrLf &
                        "					`O`.`FKClasse`                           AS `O_FKClasse`, " & vbCrLf &
                        "					`O`.`FKGenre`                            AS `O_FKGenre`, " & vbCrLf &
                        "					`O`.`FKCie`                              AS `O_FKCie`, " & vbCrLf &
                        "					`O`.`FkPolice`                           AS `O_FkPolice`, " & vbCrLf &
                        "					`O`.`NumOperation`                       AS `O_NumOperation`, " & vbCrLf &
                        "					`O`.`FKModule`                           AS `O_FKModule`, " & vbCrLf &
                        "					`O`.`TypePol`                            AS `O_TypePol`, " & vbCrLf &
                        "					`O`.`NoIARD`                             AS `O_NoIARD`, " & vbCrLf &
                        "					`O`.`NoFacture`                          AS `O_NoFacture`, " & vbCrLf &
                        "					`O`.`DateOp`                             AS `O_DateOp`, " & vbCrLf &
                        "					`O`.`DateEff`                            AS `O_DateEff`, " & vbCrLf &
                        "					`O`.`DatePeriode`                        AS `O_DatePeriode`, " & vbCrLf &
                        "					`O`.`Code`                               AS `O_Code`, " & vbCrLf &
                        "					`O`.`SousCode`                           AS `O_SousCode`, " & vbCrLf &
                        "					`O`.`MontantBrut`                        AS `O_MontantBrut`, " & vbCrLf &
                        "					`O`.`MontantComiComp`                    AS `O_MontantComiComp`, " & vbCrLf &
                        "					`O`.`TauxComiComp`                       AS `O_TauxComiComp`, " & vbCrLf &
                        "					`O`.`NonTaxable`                         AS `O_NonTaxable`, " & vbCrLf &
                        "					`O`.`MontantTaxe`                        AS `O_MontantTaxe`, " & vbCrLf &
                        "					`O`.`TauxTaxe`                           AS `O_TauxTaxe`, " & vbCrLf &
                        "					`O`.`PkProducteur`                       AS `O_PkProducteur`, " & vbCrLf &
                        "					`O`.`TauxComiProd`                       AS `O_TauxComiProd`, " & vbCrLf &
                        "					`O`.`MontantComiProd`                    AS `O_MontantComiProd`, " & vbCrLf &
                        "					`O`.`PKUser`                             AS `O_PKUser`, " & vbCrLf &
                        "					`O`.`TauxComiUser`                       AS `O_TauxComiUser`, " & vbCrLf &
                        "					`O`.`MontantComiUser`                    AS `O_MontantComiUser`, " & vbCrLf &
                        "					`O`.`RaisonCode`                         AS `O_RaisonCode`, " & vbCrLf &
                        "					`O`.`RaisonDesc`                         AS `O_RaisonDesc`, " & vbCrLf &
                        "					`O`.`Honoraire`                          AS `O_Honoraire`, " & vbCrLf &
                        "					`O`.`Hon1Type`                           AS `O_Hon1Type`, " & vbCrLf &
                        "					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`, " & vbCrLf &
                        "					`O`.`Hon1Montant`                        AS `O_Hon1Montant`, " & vbCrLf &
                        "					`O`.`Hon2Type`                           AS `O_Hon2Type`, " & vbCrLf &
                        "					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`, " & vbCrLf &
                        "					`O`.`Hon2Montant`                        AS `O_Hon2Montant`, " & vbCrLf &
                        "					`O`.`Hon3Type`                           AS `O_Hon3Type`, " & vbCrLf &
                        "					`O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`, " & vbCrLf &
                        "					`O`.`Hon3Montant`                        AS `O_Hon3Montant`, " & vbCrLf &
                        "					`O`.`FDMontant`                          AS `O_FDMontant`, " & vbCrLf &
                        "					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`, " & vbCrLf &
                        "					`O`.`Reference`                          AS `O_Reference`, " & vbCrLf &
                        "					`O`.`FkDownload`                         AS `O_FkDownload`, " & vbCrLf &
                        "					`O`.`UpdateDate`                         AS `O_UpdateDate`, " & vbCrLf &
                        "					`C`.`NomCourtFR`                         AS `C_NomCourtFR`, " & vbCrLf &
                        "					`C`.`NomCourtEN`                         AS `C_NomCourtEN`, " & vbCrLf &
                        "					`C`.`NomLongFR`                          AS `C_NomLongFR`, " & vbCrLf &
                        "					`C`.`NomLongEN`                          AS `C_NomLongEN`, " & vbCrLf &
                        "					`C`.`Adresse1`                           AS `C_Adresse1`, " & vbCrLf &
                        "					`C`.`Adresse2`                           AS `C_Adresse2`, " & vbCrLf &
                        "					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`, " & vbCrLf &
                        "					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`, " & vbCrLf &
                        "					`C`.`TelBurreau`                         AS `C_TelBurreau`, " & vbCrLf &
                        "					`C`.`TelFax`                             AS `C_TelFax`, " & vbCrLf &
                        "					`C`.`TelSansFrais`                       AS `C_TelSansFrais`, " & vbCrLf &
                        "					`C`.`Courriel`                           AS `C_Courriel`, " & vbCrLf &
                        "					`C`.`Website`                            AS `C_Website`, " & vbCrLf &
                        "					`S`.`NomCourtFR`                         AS `S_NomCourtFR`, " & vbCrLf &
                        "					`S`.`NomCourtEN`                         AS `S_NomCourtEN`, " & vbCrLf &
                        "					`S`.`NomLongFR`                          AS `S_NomLongFR`, " & vbCrLf &
                        "					`S`.`NomLongEN`                          AS `S_NomLongEN`, " & vbCrLf &
                        "					`S`.`Adresse1`                           AS `S_Adresse1`, " & vbCrLf &
                        "					`S`.`Adresse2`                           AS `S_Adresse2`, " & vbCrLf &
                        "					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`, " & vbCrLf &
                        "					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`, " & vbCrLf &
                        "					`S`.`TelBurreau`                         AS `S_TelBurreau`, " & vbCrLf &
                        "					`S`.`TelFax`                             AS `S_TelFax`, " & vbCrLf &
                        "					`S`.`TelSansFrais`                       AS `S_TelSansFrais`, " & vbCrLf &
                        "					`S`.`Courriel`                           AS `S_Courriel`, " & vbCrLf &
                        "					`S`.`Website`                            AS `S_Website`, " & vbCrLf &
                        "					`S`.`Code`                               AS `S_Code`, " & vbCrLf &
                        "					`S`.`CodeGL`                             AS `S_CodeGL`, " & vbCrLf &
                        "					`S`.`Proprietaire`                       AS `S_Proprietaire`, " & vbCrLf &
                        "					`S`.`TauxInteret`                        AS `S_TauxInteret`, " & vbCrLf &
                        "					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`, " & vbCrLf &
                        "					`Cli`.`TypeClient`                       AS `Cli_TypeClient`, " & vbCrLf &
                        "					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`, " & vbCrLf &
                        "					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`, " & vbCrLf &
                        "					`Cli`.`NomSalut`                         AS `Cli_NomSalut`, " & vbCrLf &
                        "					`Cli`.`Nom`                              AS `Cli_Nom`, " & vbCrLf &
                        "					`Cli`.`Prenom`                           AS `Cli_Prenom`, " & vbCrLf &
                        "					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`, " & vbCrLf &
                        "					`Cli`.`TelCell`                          AS `Cli_TelCell`, " & vbCrLf &
                        "					`Cli`.`TelTrav`                          AS `Cli_TelTrav`, " & vbCrLf &
                        "					`Cli`.`Telephone`                        AS `Cli_Telephone`, " & vbCrLf &
                        "					`Cli`.`Sexe`                             AS `Cli_Sexe`, " & vbCrLf &
                        "					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`, " & vbCrLf &
                        "					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`, " & vbCrLf &
                        "					`Cli`.`Occupation`                       AS `Cli_Occupation`, " & vbCrLf &
                        "					`Cli`.`Employeur`                        AS `Cli_Employeur`, " & vbCrLf &
                        "					`Cli`.`Adresse`                          AS `Cli_Adresse`, " & vbCrLf &
                        "					`Cli`.`Rue`                              AS `Cli_Rue`, " & vbCrLf &
                        "					`Cli`.`App`                              AS `Cli_App`, " & vbCrLf &
                        "					`Cli`.`Ville`                            AS `Cli_Ville`, " & vbCrLf &
                        "					`Cli`.`CodePostal`                       AS `Cli_CodePostal`, " & vbCrLf &
                        "					`Cli`.`Province`                         AS `Cli_Province`, " & vbCrLf &
                        "					`Cli`.`Pays`                             AS `Cli_Pays`, " & vbCrLf &
                        "					`Cli`.`Courriel`                         AS `Cli_Courriel`, " & vbCrLf &
                        "					`Cli`.`Antecedents`                      AS `Cli_Antecedents`, " & vbCrLf &
                        "					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`, " & vbCrLf &
                        "					`Cli`.`Contrat`                          AS `Cli_Contrat`, " & vbCrLf &
                        "					`Cli`.`ContratNote`                      AS `Cli_ContratNote`, " & vbCrLf &
                        "					`Cli`.`Annule`                           AS `Cli_Annule`, " & vbCrLf &
                        "					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`, " & vbCrLf &
                        "					`Cli`.`Consentement`                     AS `Cli_Consentement`, " & vbCrLf &
                        "					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`, " & vbCrLf &
                        "					`Cli`.`AttDe`                            AS `Cli_AttDe`, " & vbCrLf &
                        "					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`, " & vbCrLf &
                        "					`Ass`.`TypeClient`                       AS `Ass_TypeClient`, " & vbCrLf &
                        "					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`, " & vbCrLf &
                        "					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`, " & vbCrLf &
                        "					`Ass`.`NomSalut`                         AS `Ass_NomSalut`, " & vbCrLf &
                        "					`Ass`.`Nom`                              AS `Ass_Nom`, " & vbCrLf &
                        "					`Ass`.`Prenom`                           AS `Ass_Prenom`, " & vbCrLf &
                        "					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`, " & vbCrLf &
                        "					`Ass`.`TelCell`                          AS `Ass_TelCell`, " & vbCrLf &
                        "					`Ass`.`TelTrav`                          AS `Ass_TelTrav`, " & vbCrLf &
                        "					`Ass`.`Telephone`                        AS `Ass_Telephone`, " & vbCrLf &
                        "					`Ass`.`Sexe`                             AS `Ass_Sexe`, " & vbCrLf &
                        "					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`, " & vbCrLf &
                        "					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`, " & vbCrLf &
                        "					`Ass`.`Occupation`                       AS `Ass_Occupation`, " & vbCrLf &
                        "					`Ass`.`Employeur`                        AS `Ass_Employeur`, " & vbCrLf &
                        "					`Ass`.`Adresse`                          AS `Ass_Adresse`, " & vbCrLf &
                        "					`Ass`.`Rue`                              AS `Ass_Rue`, " & vbCrLf &
                        "					`Ass`.`App`                              AS `Ass_App`, " & vbCrLf &
                        "					`Ass`.`Ville`                            AS `Ass_Ville`, " & vbCrLf &
                        "					`Ass`.`CodePostal`                       AS `Ass_CodePostal`, " & vbCrLf &
                        "					`Ass`.`Province`                         AS `Ass_Province`, " & vbCrLf &
                        "					`Ass`.`Pays`                             AS `Ass_Pays`, " & vbCrLf &
                        "					`Ass`.`Courriel`                         AS `Ass_Courriel`, " & vbCrLf &
                        "					`Ass`.`Antecedents`                      AS `Ass_Antecedents`, " & vbCrLf &
                        "					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`, " & vbCrLf &
                        "					`Ass`.`Contrat`                          AS `Ass_Contrat`, " & vbCrLf &
                        "					`Ass`.`ContratNote`                      AS `Ass_ContratNote`, " & vbCrLf &
                        "					`Ass`.`Annule`                           AS `Ass_Annule`, " & vbCrLf &
                        "					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`, " & vbCrLf &
                        "					`Ass`.`Consentement`                     AS `Ass_Consentement`, " & vbCrLf &
                        "					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`, " & vbCrLf &
                        "					`Ass`.`AttDe`                            AS `Ass_AttDe`, " & vbCrLf &
                        "					`Cl`.`Classe`                            AS `Cl_Classe`, " & vbCrLf &
                        "					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`, " & vbCrLf &
                        "					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`, " & vbCrLf &
                        "					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`, " & vbCrLf &
                        "					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`, " & vbCrLf &
                        "					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`, " & vbCrLf &
                        "					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`, " & vbCrLf &
                        "					`G`.`Classe`                             AS `G_Classe`, " & vbCrLf &
                        "					`G`.`Genre`                              AS `G_Genre`, " & vbCrLf &
                        "					`G`.`DescCourtFR`                        AS `G_DescCourtFR`, " & vbCrLf &
                        "					`G`.`DescCourtEN`                        AS `G_DescCourtEN`, " & vbCrLf &
                        "					`G`.`DescLongFR`                         AS `G_DescLongFR`, " & vbCrLf &
                        "					`G`.`DescLongEN`                         AS `G_DescLongEN`, " & vbCrLf &
                        "					`G`.`Orphelin`                           AS `G_Orphelin`, " & vbCrLf &
                        "					`G`.`CodeCSIO`                           AS `G_CodeCSIO`, " & vbCrLf &
                        "					`G`.`CustomOrder`                        AS `G_CustomOrder`, " & vbCrLf &
                        "					`G`.`TauxTaxe`                           AS `G_TauxTaxe`, " & vbCrLf &
                        "					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`, " & vbCrLf &
                        "					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`, " & vbCrLf &
                        "					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`, " & vbCrLf &
                        "					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`, " & vbCrLf &
                        "					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`, " & vbCrLf &
                        "					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`, " & vbCrLf &
                        "					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`, " & vbCrLf &
                        "					`Ci`.`Code`                              AS `Ci_Code`, " & vbCrLf &
                        "					`Ci`.`Rue`                               AS `Ci_Rue`, " & vbCrLf &
                        "					`Ci`.`Ville`                             AS `Ci_Ville`, " & vbCrLf &
                        "					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`, " & vbCrLf &
                        "					`M`.`CodeModule`                         AS `M_CodeModule`, " & vbCrLf &
                        "					`M`.`ModuleStart`                        AS `M_ModuleStart`, " & vbCrLf &
                        "					`M`.`ModuleEnd`                          AS `M_ModuleEnd`, " & vbCrLf &
                        "					`DP`.`NoPermi`                           AS `DP_NoPermi`, " & vbCrLf &
                        "					`DP`.`Code`                              AS `DP_Code`, " & vbCrLf &
                        "					`DP`.`Nom`                               AS `DP_Nom`, " & vbCrLf &
                        "					`E`.`PKEmployer`                         AS `E_PKEmployer`, " & vbCrLf &
                        "					`E`.`Prenom`                             AS `E_Prenom`, " & vbCrLf &
                        "					`E`.`Nom`                                AS `E_Nom`, " & vbCrLf &
                        "					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`, " & vbCrLf &
                        "					`E`.`EstActif`                           AS `E_EstActif`, " & vbCrLf &
                        "					`E`.`DroitAdmin`                         AS `E_DroitAdmin`, " & vbCrLf &
                        "					`E`.`DroitProd`                          AS `E_DroitProd`, " & vbCrLf &
                        "					`E`.`DroitUtil`                          AS `E_DroitUtil`, " & vbCrLf &
                        "					`E`.`CodeUtil`                           AS `E_CodeUtil`, " & vbCrLf &
                        "					`E`.`Password`                           AS `E_Password`, " & vbCrLf &
                        "					`E`.`Image`                              AS `E_Image`, " & vbCrLf &
                        "					`E`.`Langue`                             AS `E_Langue`, " & vbCrLf &
                        "					`E`.`FKCabinet`                          AS `E_FKCabinet`, " & vbCrLf &
                        "					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`, " & vbCrLf &
                        "					`E`.`Email`                              AS `E_Email`, " & vbCrLf &
                        "					`E`.`Telephone`                          AS `E_Telephone`, " & vbCrLf &
                        "					`E`.`TelBur`                             AS `E_TelBur`, " & vbCrLf &
                        "					`E`.`TypeEmployer`                       AS `E_TypeEmployer`, " & vbCrLf &
                        "					`E`.`UpdateDate`                         AS `E_UpdateDate`, " & vbCrLf &
                        "					`P`.`PKPolice`                           AS `P_PKPolice`, " & vbCrLf &
                        "					`P`.`PoliceNum`                          AS `P_PoliceNum`, " & vbCrLf &
                        "					`P`.`FKCabinet`                          AS `P_FKCabinet`, " & vbCrLf &
                        "					`P`.`FKSuccursales`                      AS `P_FKSuccursales`, " & vbCrLf &
                        "					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`, " & vbCrLf &
                        "					`P`.`FKFicheClient`                      AS `P_FKFicheClient`, " & vbCrLf &
                        "					`P`.`FKClasse`                           AS `P_FKClasse`, " & vbCrLf &
                        "					`P`.`FKGenre`                            AS `P_FKGenre`, " & vbCrLf &
                        "					`P`.`FKModule`                           AS `P_FKModule`, " & vbCrLf &
                        "					`P`.`FKClient`                           AS `P_FKClient`, " & vbCrLf &
                        "					`P`.`FKAssure`                           AS `P_FKAssure`, " & vbCrLf &
                        "					`P`.`FKEmployer`                         AS `P_FKEmployer`, " & vbCrLf &
                        "					`P`.`FKCie`                              AS `P_FKCie`, " & vbCrLf &
                        "					`P`.`DateEffective`                      AS `P_DateEffective`, " & vbCrLf &
                        "					`P`.`DateEcheance`                       AS `P_DateEcheance`, " & vbCrLf &
                        "					`P`.`DateCreation`                       AS `P_DateCreation`, " & vbCrLf &
                        "					`P`.`FKMode`                             AS `P_FKMode`, " & vbCrLf &
                        "					`P`.`Montant`                            AS `P_Montant`, " & vbCrLf &
                        "					`P`.`PrimeTotal`                         AS `P_PrimeTotal`, " & vbCrLf &
                        "					`P`.`NonTaxable`                         AS `P_NonTaxable`, " & vbCrLf &
                        "					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`, " & vbCrLf &
                        "					`P`.`Solde`                              AS `P_Solde`, " & vbCrLf &
                        "					`P`.`Taxe`                               AS `P_Taxe`, " & vbCrLf &
                        "					`P`.`TaxeTaux`                           AS `P_TaxeTaux`, " & vbCrLf &
                        "					`P`.`Honoraire`                          AS `P_Honoraire`, " & vbCrLf &
                        "					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`, " & vbCrLf &
                        "					`P`.`CommissionMontant`                  AS `P_CommissionMontant`, " & vbCrLf &
                        "					`P`.`Notes`                              AS `P_Notes`, " & vbCrLf &
                        "					`P`.`Groupe`                             AS `P_Groupe`, " & vbCrLf &
                        "					`P`.`NoPolice`                           AS `P_NoPolice`, " & vbCrLf &
                        "					`P`.`SoldeTax`                           AS `P_SoldeTax`, " & vbCrLf &
                        "					`P`.`SoldeHon`                           AS `P_SoldeHon`, " & vbCrLf &
                        "					`P`.`SoldePrime`                         AS `P_SoldePrime`, " & vbCrLf &
                        "					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`, " & vbCrLf &
                        "					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`, " & vbCrLf &
                        "					`P`.`UpdateDate`                         AS `P_UpdateDate`, " & vbCrLf &
                        "					`P`.`Hon1Type`                           AS `P_Hon1Type`, " & vbCrLf &
                        "					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`, " & vbCrLf &
                        "					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`, " & vbCrLf &
                        "					`P`.`Hon1Montant`                        AS `P_Hon1Montant`, " & vbCrLf &
                        "					`P`.`Hon2Type`                           AS `P_Hon2Type`, " & vbCrLf &
                        "					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`, " & vbCrLf &
                        "					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`, " & vbCrLf &
                        "					`P`.`Hon2Montant`                        AS `P_Hon2Montant`, " & vbCrLf &
                        "					`P`.`Hon3Type`                           AS `P_Hon3Type`, " & vbCrLf &
                        "					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`, " & vbCrLf &
                        "					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`, " & vbCrLf &
                        "					`P`.`Hon3Montant`                        AS `P_Hon3Montant`, " & vbCrLf &
                        "					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`, " & vbCrLf &
                        "					`LCSC`.`Code`                            AS `LCSC_Code`, " & vbCrLf &
                        "					`LCSC`.`SousCode`                        AS `LCSC_SousCode`, " & vbCrLf &
                        "					`LCSC`.`DescFR`                          AS `LCSC_DescFR`, " & vbCrLf &
                        "					`LCSC`.`DescEN`                          AS `LCSC_DescEN`, " & vbCrLf &
                        "					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`, " & vbCrLf &
                        "					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`, " & vbCrLf &
                        "					`LCSC`.`Actif`                           AS `LCSC_Actif`, " & vbCrLf &
                        "					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`, " & vbCrLf &
                        "					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`, " & vbCrLf &
                        "					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,        " & vbCrLf &
                        "					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`, " & vbCrLf &
                        "					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`""; " & vbCrLf &
                        " " & vbCrLf &
                        "	SET pRequete = ""FROM  `Operation` `O` " & vbCrLf &
                        "					LEFT JOIN `Succursales` `S` " & vbCrLf &
                        "					  ON `S`.`ID` = `O`.`FKSuccursale` " & vbCrLf &
                        "					LEFT JOIN `Cabinets` `C` " & vbCrLf &
                        "					  ON `O`.`FKCabinet` = `C`.`ID` " & vbCrLf &
                        "					JOIN `Polices` `P` " & vbCrLf &
                        "					  ON `P`.`PoliceNum` = `O`.`FkPolice` " & vbCrLf &
                        "					  AND `P`.`FKFicheClient` = `O`.`FKClient` " & vbCrLf &
                        "					LEFT JOIN `Clients` `Cli` " & vbCrLf &
                        "					  ON `Cli`.`PKClient` = `P`.`FKClient` " & vbCrLf &
                        "					LEFT JOIN `Clients` `Ass` " & vbCrLf &
                        "					  ON `Ass`.`PKClient` = `P`.`FKAssure` " & vbCrLf &
                        "					JOIN `Classes` `Cl` " & vbCrLf &
                        "					  ON `O`.`FKClasse` = `Cl`.`PKClasse` " & vbCrLf &
                        "					JOIN `Genres` `G` " & vbCrLf &
                        "					  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbCrLf &
                        "					JOIN `CieDetails` `Ci` " & vbCrLf &
                        "					  ON `Ci`.`PKCieDetail` = `O`.`FKCie` " & vbCrLf &
                        "					JOIN `Modules` `M` " & vbCrLf &
                        "					  ON `O`.`FKModule` = `M`.`PkModule` " & vbCrLf &
                        "					JOIN `DroitProducteurs` `DP` " & vbCrLf &
                        "					  ON `DP`.`FKEmployer` = `O`.`PkProducteur` " & vbCrLf &
                        "					  AND `DP`.`FKCabinet` = `O`.`FKCabinet` " & vbCrLf &
                        "					  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale` " & vbCrLf &
                        "					  AND `DP`.`FKModule` = `O`.`FKModule` " & vbCrLf &
                        "					JOIN `Employers` `E` " & vbCrLf &
                        "					  ON `E`.`PKEmployer` = `O`.`PKUser` " & vbCrLf &
                        "					left JOIN `Employers` `Prod` " & vbCrLf &
                        "					  ON Prod.`PKEmployer` = `O`.`PkProducteur` " & vbCrLf &
                        "					JOIN `LstCodeSousCodes` `LCSC` " & vbCrLf &
                        "					  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode` " & vbCrLf &
                        "					LEFT JOIN OperRaisons AS OperR  " & vbCrLf &
                        "					  ON O.RaisonCode = OperR.PKOperRaison""; " & vbCrLf &
                        " " & vbCrLf &
                        "	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
                        "	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf &
                        "	END IF; " & vbCrLf &
                        " " & vbCrLf &
                        "	PREPARE stmt FROM @pRequete; " & vbCrLf &
                        " " & vbCrLf &
                        "	EXECUTE stmt; " & vbCrLf &
                        "END"

        ' Registers the finished Routine under "SP_V_OperationDetail". Every property is set above
        ' this call, so changes to the procedure text or its parameters belong before it. Callers
        ' pass arguments in the declared order pWhere, pOrder, pChamps, pGroup. The body uses them
        ' in a different order: fields, where, group, order.
        AddToDictio("SP_V_OperationDetail", Routine)

        ' FD and Interets split FDMontant + FDMontantTaxe. Take FDMontant 10 and FDMontantTaxe
        ' 1.5. With Code 'DIV' and NSF 0, Interets is 11.5 and FD is 0. With NSF 1 or any other
        ' Code, FD is 11.5 and Interets is 0. With Code 'DIV' and NSF NULL, both conditions are
        ' NULL, so both columns are 0. Neither column uses IFNULL, so a NULL FDMontant makes the
        ' chosen column NULL. MontantTotal instead turns each NULL part into 0, so 100 + 9 + NULL
        ' + 10 + 1.5 gives 120.5. Here E_NomComplet comes from Prod, not from E as in the
        ' procedure's list, and LCSC_DescFR and LCSC_DescEN carry NotesFR and NotesEN.
        UpdateRapportTable.UpdateTable("Operation_Nouvelle",
                                "O.FKClient, " & vbCrLf &
                                " TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom,  " & vbCrLf &
                                " TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert, " & vbCrLf &
                                " Ci.NomCourtFR as Ci_NomCourtFR, " & vbCrLf &
                                " Ci.NomCourtEN as Ci_NomCourtEN, " & vbCrLf &
                                " O.NoIARD, " & vbCrLf &
                                " O.FkPolice, " & vbCrLf &
                                " O.NumOperation, " & vbCrLf &
                                " Cl.DescCourtFR as Cl_DescCourtFR, " & vbCrLf &
                                " Cl.DescCourtEN as Cl_DescCourtEN, " & vbCrLf &
                                " O.RaisonDesc, " & vbCrLf &
                                " O.DateOp, " & vbCrLf &
                                " O.DateEff, " & vbCrLf &
                                " O.Code,  " & vbCrLf &
                                " P.FKStatusPolice, " & vbCrLf &
                                " O.MontantBrut AS MontantBrut, " & vbCrLf &
                                " O.MontantBrut AS MontantReel, " & vbCrLf &
                                " IFNULL(O.Honoraire,0) AS Hon, " & vbCrLf &
                                " if( NOT (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS FD, " & vbCrLf &
                                " if( (O.Code in ('DIV') AND O.NSF = 0),O.FDMontant + O.FDMontantTaxe,0) AS Interets, " & vbCrLf &
                                " `O`.`MontantComiComp` AS `O_MontantComiComp`, " & vbCrLf &
                                " `O`.`TauxComiComp`           AS `O_TauxComiComp`, " & vbCrLf &
                                " `O`.`TauxComiProd`           AS `O_TauxComiProd`, " & vbCrLf &
                                " `O`.`MontantComiProd` AS `O_MontantComiProd`, " & vbCrLf &
                                " `O`.`NonTaxable`            AS `O_NonTaxable`, " & vbCrLf &
                                " `O`.`MontantTaxe` AS `O_MontantTaxe`, " & vbCrLf &
                                " `O`.`MontantTaxe` AS TaxeReel, " & vbCrLf &
                                " `O`.`TauxTaxe`             AS `O_TauxTaxe`, " & vbCrLf &
                                " CONCAT(`Prod`.`Prenom`, ' ', `Prod`.`Nom`)   AS `E_NomComplet`, " & vbCrLf &
                                " `LCSC`.`NotesFR`             AS `LCSC_DescFR`, " & vbCrLf &
                                " `LCSC`.`NotesEN`             AS `LCSC_DescEN`, " & vbCrLf &
                                " (IFNULL(MontantBrut,0) + IFNULL(MontantTaxe,0) + (IFNULL(O.Honoraire,0)) + IFNULL(O.FDMontant,0) + IFNULL(O.FDMontantTaxe,0)) AS MontantTotal, " & vbCrLf &
                                " O.Reference,OperR.DescFR AS OperR_DescFR,OperR.DescEN AS OperR_DescEN,O.RaisonCode",
                                UpdateRapportCol.SelectColumns)
    End Sub

#End Region

End Module
