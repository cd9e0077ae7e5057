Partial Public Module Changement_1_09


    ''' <summary>
    ''' Builds the definitions of two MySQL stored procedures, SP_V_OperationDetailFraisDiver and
    ''' SP_V_OperationDetail, and registers each one through AddToDictio. Each block runs in the
    ''' same order: create a Routine, set its type, parameter list and body, set ChangeTab, and
    ''' register it last, so the object is complete when it is handed over. Both procedures build
    ''' their SELECT text at run time from four text arguments and run it with PREPARE and EXECUTE.
    ''' Their result rows therefore depend on what the caller passes as much as on the SQL written
    ''' here.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_24()

        ' The variable is reused for both procedures. Each block has to start with New. If it did
        ' not, the second block's assignments would overwrite fields on the object that was
        ' already passed to AddToDictio for the first procedure.
        Dim R As mEvroren.Routine
        '====================================================================
        'VUE : [SP_V_OperationDetailFraisDiver]
        '====================================================================

        '---
        R = New mEvroren.Routine
        '---
        R.RoutineType = e_RoutineType.StoredProc
        ' Each argument is pasted verbatim into the query, so each one must carry its own keyword.
        ' For example, pWhere = "WHERE `O`.`PkOperation` = 5", pGroup = "", pOrder = "ORDER BY
        ' `O`.`DateOp`" and pChamps = "" produce "Select <default list> FROM ... WHERE
        ' `O`.`PkOperation` = 5  ORDER BY `O`.`DateOp`". Pass empty strings for unused clauses,
        ' not NULL. MySQL CONCAT returns NULL when any argument is NULL, so @pRequete would become
        ' NULL and PREPARE would fail. TRIM(NULL) = "" is also NULL, which sends a NULL pChamps
        ' into the ELSE branch.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' The VB fragments are joined with no separator, so each fragment begins with tabs or
        ' spaces to keep SQL tokens apart. When editing, keep that leading whitespace or adjacent
        ' words will fuse. A doubled quote in VB becomes a single quote character in SQL, so the
        ' literals rely on MySQL reading double-quoted text as strings; backticks quote
        ' identifiers. The local pRequete and the session variable @pRequete are different
        ' variables. PREPARE accepts only a literal or a user variable, which is why the final
        ' text goes into @pRequete. The table-prefixed aliases keep column names distinct, since
        ' Nom and Prenom exist on Cli, Ass and E.
        R.RoutineDefinition = "BEGIN" & _
        "		DECLARE pRequete TEXT;" & _
        "		DECLARE pChampsDefault TEXT;" & _
        "		SET pChampsDefault =""`O`.`PkOperation`                       AS `O_PkOperation`," & _
        "	                     `O`.`FKSuccursale`                      AS `O_FKSuccursale`," & _
        "	                     `O`.`FKCabinet`                         AS `O_FKCabinet`," & _
        "	                     `O`.`FKClient`                          AS `O_FKClient`," & _
        "	                     `O`.`FKClasse`                          AS `O_FKClasse`," & _
        "	                     `O`.`FKGenre`                           AS `O_FKGenre`," & _
        "	                     `O`.`FKCie`                             AS `O_FKCie`," & _
        "	                     `O`.`FkPolice`                           AS `O_FkPolice`," & _
        "	                     `O`.`NumOperation`                      AS `O_NumOperation`," & _
        "	                     `O`.`FKModule`                          AS `O_FKModule`," & _
        "	                     `O`.`TypePol`                           AS `O_TypePol`," & _
        "	                     `O`.`NoIARD`                            AS `O_NoIARD`," & _
        "	                     `O`.`NoFacture`                         AS `O_NoFacture`," & _
        "	                     `O`.`DateOp`                            AS `O_DateOp`," & _
        "	                     `O`.`DateEff`                           AS `O_DateEff`," & _
        "	                     `O`.`DatePeriode`                       AS `O_DatePeriode`," & _
        "	                     `O`.`Code`                              AS `O_Code`," & _
        "	                     `O`.`SousCode`                          AS `O_SousCode`," & _
        "	                     `O`.`MontantBrut`                       AS `O_MontantBrut`," & _
        "	                     `O`.`MontantComiComp`                   AS `O_MontantComiComp`," & _
        "	                     `O`.`TauxComiComp`                      AS `O_TauxComiComp`," & _
        "	                     `O`.`NonTaxable`                        AS `O_NonTaxable`," & _
        "	                     `O`.`MontantTaxe`                       AS `O_MontantTaxe`," & _
        "	                     `O`.`TauxTaxe`                          AS `O_TauxTaxe`," & _
        "	                     `O`.`PkProducteur`                      AS `O_PkProducteur`," & _
        "	                     `O`.`TauxComiProd`                      AS `O_TauxComiProd`," & _
        "	                     `O`.`MontantComiProd`                   AS `O_MontantComiProd`," & _
        "	                     `O`.`PKUser`                            AS `O_PKUser`," & _
        "	                     `O`.`TauxComiUser`                      AS `O_TauxComiUser`," & _
        "	                     `O`.`MontantComiUser`                   AS `O_MontantComiUser`," & _
        "	                     `O`.`RaisonCode`                        AS `O_RaisonCode`," & _
        "	                     `O`.`RaisonDesc`                        AS `O_RaisonDesc`," & _
        "	                     `O`.`Honoraire`                         AS `O_Honoraire`," & _
        "	                     `O`.`Hon1Type`                          AS `O_Hon1Type`," & _
        "	                     `O`.`Hon1TauxTaxe`                      AS `O_Hon1TauxTaxe`," & _
        "	                     `O`.`Hon1Montant`                       AS `O_Hon1Montant`," & _
        "	                     `O`.`Hon2Type`                          AS `O_Hon2Type`," & _
        "	                     `O`.`Hon2TauxTaxe`                      AS `O_Hon2TauxTaxe`," & _
        "	                     `O`.`Hon2Montant`                       AS `O_Hon2Montant`," & _
        "	                     `O`.`Hon3Type`                          AS `O_Hon3Type`," & _
        "	                     `O`.`Hon3TauxTaxe`                      AS `O_Hon3TauxTaxe`," & _
        "	                     `O`.`Hon3Montant`                       AS `O_Hon3Montant`," & _
        "	                     `O`.`FDMontant`                         AS `O_FDMontant`," & _
        "	                     `O`.`FDMontantTaxe`                     AS `O_FDMontantTaxe`," & _
        "	                     `O`.`Reference`                         AS `O_Reference`," & _
        "	                     `O`.`FkDownload`                        AS `O_FkDownload`," & _
        "	                     `O`.`UpdateDate`                        AS `O_UpdateDate`," & _
        "	                     `C`.`NomCourtFR`                        AS `C_NomCourtFR`," & _
        "	                     `C`.`NomCourtEN`                        AS `C_NomCourtEN`," & _
        "	                     `C`.`NomLongFR`                         AS `C_NomLongFR`," & _
        "	                     `C`.`NomLongEN`                         AS `C_NomLongEN`," & _
        "	                     `C`.`Adresse1`                          AS `C_Adresse1`," & _
        "	                     `C`.`Adresse2`                          AS `C_Adresse2`," & _
        "	                     `C`.`MsgEnTeteFR`                       AS `C_MsgEnTeteFR`," & _
        "	                     `C`.`MsgEnTeteEN`                       AS `C_MsgEnTeteEN`," & _
        "	                     `C`.`TelBurreau`                        AS `C_TelBurreau`," & _
        "	                     `C`.`TelFax`                            AS `C_TelFax`," & _
        "	                     `C`.`TelSansFrais`                      AS `C_TelSansFrais`," & _
        "	                     `C`.`Courriel`                          AS `C_Courriel`," & _
        "	                     `C`.`Website`                           AS `C_Website`," & _
        "	                     `S`.`NomCourtFR`                        AS `S_NomCourtFR`," & _
        "	                     `S`.`NomCourtEN`                        AS `S_NomCourtEN`," & _
        "	                     `S`.`NomLongFR`                         AS `S_NomLongFR`," & _
        "	                     `S`.`NomLongEN`                         AS `S_NomLongEN`," & _
        "	                     `S`.`Adresse1`                          AS `S_Adresse1`," & _
        "	                     `S`.`Adresse2`                          AS `S_Adresse2`," & _
        "	                     `S`.`MsgEnTeteFR`                       AS `S_MsgEnTeteFR`," & _
        "	                     `S`.`MsgEnTeteEN`                       AS `S_MsgEnTeteEN`," & _
        "	                     `S`.`TelBurreau`                        AS `S_TelBurreau`," & _
        "	                     `S`.`TelFax`                            AS `S_TelFax`," & _
        "	                     `S`.`TelSansFrais`                      AS `S_TelSansFrais`," & _
        "	                     `S`.`Courriel`                          AS `S_Courriel`," & _
        "	                     `S`.`Website`                           AS `S_Website`," & _
        "	                     `S`.`Code`                              AS `S_Code`," & _
        "	                     `S`.`CodeGL`                            AS `S_CodeGL`," & _
        "	                     `S`.`Proprietaire`                      AS `S_Proprietaire`," & _
        "	                     `S`.`TauxInteret`                       AS `S_TauxInteret`," & _
        "	                     `Cli`.`FKCategorie`                     AS `Cli_FKCategorie`," & _
        "	                     `Cli`.`TypeClient`                      AS `Cli_TypeClient`," & _
        "	                     `Cli`.`CodeSalut`                       AS `Cli_CodeSalut`," & _
        "	                     `Cli`.`CodeStatut`                      AS `Cli_CodeStatut`," & _
        "	                     `Cli`.`NomSalut`                        AS `Cli_NomSalut`," & _
        "	                     `Cli`.`Nom`                             AS `Cli_Nom`," & _
        "	                     `Cli`.`Prenom`                          AS `Cli_Prenom`," & _
        "	                     CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)AS `Cli_NomComplet`," & _
        "	                     `Cli`.`TelCell`                         AS `Cli_TelCell`," & _
        "	                     `Cli`.`TelTrav`                         AS `Cli_TelTrav`," & _
        "	                     `Cli`.`Telephone`                       AS `Cli_Telephone`," & _
        "	                     `Cli`.`Sexe`                            AS `Cli_Sexe`," & _
        "	                     `Cli`.`PermisConduire`                  AS `Cli_PermisConduire`," & _
        "	                     `Cli`.`DateNaissance`                   AS `Cli_DateNaissance`," & _
        "	                     `Cli`.`Occupation`                      AS `Cli_Occupation`," & _
        "	                     `Cli`.`Employeur`                       AS `Cli_Employeur`," & _
        "	                     `Cli`.`Adresse`                         AS `Cli_Adresse`," & _
        "	                     `Cli`.`Rue`                             AS `Cli_Rue`," & _
        "	                     `Cli`.`App`                             AS `Cli_App`," & _
        "	                     `Cli`.`Ville`                           AS `Cli_Ville`," & _
        "	                     `Cli`.`CodePostal`                      AS `Cli_CodePostal`," & _
        "	                     `Cli`.`Province`                        AS `Cli_Province`," & _
        "	                     `Cli`.`Pays`                            AS `Cli_Pays`," & _
        "	                     `Cli`.`Courriel`                        AS `Cli_Courriel`," & _
        "	                     `Cli`.`Antecedents`                     AS `Cli_Antecedents`," & _
        "	                     `Cli`.`AntecedentsNote`                 AS `Cli_AntecedentsNote`," & _
        "	                     `Cli`.`Contrat`                         AS `Cli_Contrat`," & _
        "	                     `Cli`.`ContratNote`                     AS `Cli_ContratNote`," & _
        "	                     `Cli`.`Annule`                          AS `Cli_Annule`," & _
        "	                     `Cli`.`AnnuleNote`                      AS `Cli_AnnuleNote`," & _
        "	                     `Cli`.`Consentement`                     AS `Cli_Consentement`," & _
        "	                     `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & _
        "	                     `Cli`.`AttDe`                            AS `Cli_AttDe`," & _
        "	                     `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & _
        "	                     `Ass`.`TypeClient`                       AS `Ass_TypeClient`," & _
        "	                     `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & _
        "	                     `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & _
        "	                     `Ass`.`NomSalut`                         AS `Ass_NomSalut`," & _
        "	                     `Ass`.`Nom`                              AS `Ass_Nom`," & _
        "	                     `Ass`.`Prenom`                           AS `Ass_Prenom`," & _
        "	                     CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & _
        "	                     `Ass`.`TelCell`                          AS `Ass_TelCell`," & _
        "	                     `Ass`.`TelTrav`                          AS `Ass_TelTrav`," & _
        "	                     `Ass`.`Telephone`                        AS `Ass_Telephone`," & _
        "	                     `Ass`.`Sexe`                             AS `Ass_Sexe`," & _
        "	                     `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & _
        "	                     `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & _
        "	                     `Ass`.`Occupation`                       AS `Ass_Occupation`," & _
        "	                     `Ass`.`Employeur`                        AS `Ass_Employeur`," & _
        "	                     `Ass`.`Adresse`                          AS `Ass_Adresse`," & _
        "	                     `Ass`.`Rue`                              AS `Ass_Rue`," & _
        "	                     `Ass`.`App`                              AS `Ass_App`," & _
        "	                     `Ass`.`Ville`                            AS `Ass_Ville`," & _
        "	                     `Ass`.`CodePostal`                       AS `Ass_CodePostal`," & _
        "	                     `Ass`.`Province`                         AS `Ass_Province`," & _
        "	                     `Ass`.`Pays`                             AS `Ass_Pays`," & _
        "	                     `Ass`.`Courriel`                         AS `Ass_Courriel`," & _
        "	                     `Ass`.`Antecedents`                      AS `Ass_Antecedents`," & _
        "	                     `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & _
        "	                     `Ass`.`Contrat`                          AS `Ass_Contrat`," & _
        "	                     `Ass`.`ContratNote`                      AS `Ass_ContratNote`," & _
        "	                     `Ass`.`Annule`                           AS `Ass_Annule`," & _
        "	                     `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & _
        "	                     `Ass`.`Consentement`                     AS `Ass_Consentement`," & _
        "	                     `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & _
        "	                     `Ass`.`AttDe`                            AS `Ass_AttDe`," & _
        "	                     `Cl`.`Classe`                            AS `Cl_Classe`," & _
        "	                     `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & _
        "	                     `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & _
        "	                     `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & _
        "	                     `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & _
        "	                     `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & _
        "	                     `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & _
        "	                     `G`.`Classe`                             AS `G_Classe`," & _
        "	                     `G`.`Genre`                              AS `G_Genre`," & _
        "	                     `G`.`DescCourtFR`                        AS `G_DescCourtFR`," & _
        "	                     `G`.`DescCourtEN`                        AS `G_DescCourtEN`," & _
        "	                     `G`.`DescLongFR`                         AS `G_DescLongFR`," & _
        "	                     `G`.`DescLongEN`                         AS `G_DescLongEN`," & _
        "	                     `G`.`Orphelin`                           AS `G_Orphelin`," & _
        "	                     `G`.`CodeCSIO`                           AS `G_CodeCSIO`," & _
        "	                     `G`.`CustomOrder`                        AS `G_CustomOrder`," & _
        "	                     `G`.`TauxTaxe`                           AS `G_TauxTaxe`," & _
        "	                     `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & _
        "	                     `Ci`.`FKCie`                             AS `Ci_FKCie`," & _
        "	                     `Ci`.`FKMode`                            AS `Ci_FKMode`," & _
        "	                     `Ci`.`FKLangue`                          AS `Ci_FKLangue`," & _
        "	                     `Ci`.`FKRegroupementDeCies`              AS `Ci_FKRegroupementDeCies`," & _
        "	                     `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & _
        "	                     `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & _
        "	                     `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & _
        "	                     `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & _
        "	                     `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & _
        "	                     `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & _
        "	                     `Ci`.`Code`                              AS `Ci_Code`," & _
        "	                     `Ci`.`CodeAgent`                         AS `Ci_CodeAgent`," & _
        "	                     `Ci`.`Rue`                               AS `Ci_Rue`," & _
        "	                     `Ci`.`Ville`                             AS `Ci_Ville`," & _
        "	                     `Ci`.`CPPostal`                          AS `Ci_CPPostal`," & _
        "	                     `Ci`.`App`                               AS `Ci_App`," & _
        "	                     `Ci`.`Province`                          AS `Ci_Province`," & _
        "	                     `Ci`.`RueSec`                            AS `Ci_RueSec`," & _
        "	                     `Ci`.`VilleSec`                          AS `Ci_VilleSec`," & _
        "	                     `Ci`.`CPPostalSec`                       AS `Ci_CPPostalSec`," & _
        "	                     `Ci`.`AppSec`                            AS `Ci_AppSec`," & _
        "	                     `Ci`.`ProvinceSec`                       AS `Ci_ProvinceSec`," & _
        "	                     `Ci`.`BrovadaNexCenter`                  AS `Ci_BrovadaNexCenter`," & _
        "	                     `Ci`.`AddSecondEmail`                    AS `Ci_AddSecondEmail`," & _
        "	                     `Ci`.`AddSecondFax`                      AS `Ci_AddSecondFax`," & _
        "	                     `Ci`.`AddSecondTel`                      AS `Ci_AddSecondTel`," & _
        "	                     `Ci`.`SinEmail`                          AS `Ci_SinEmail`," & _
        "	                     `Ci`.`SinFax`                            AS `Ci_SinFax`," & _
        "	                     `Ci`.`SinTel`                            AS `Ci_SinTel`," & _
        "	                     `Ci`.`SousEmail`                         AS `Ci_SousEmail`," & _
        "	                     `Ci`.`SousFax`                           AS `Ci_SousFax`," & _
        "	                     `Ci`.`SousTel`                           AS `Ci_SousTel`," & _
        "	                     `Ci`.`AdminEmail`                        AS `Ci_AdminEmail`," & _
        "	                     `Ci`.`AdminFax`                          AS `Ci_AdminFax`," & _
        "	                     `Ci`.`AdminTel`                          AS `Ci_AdminTel`," & _
        "	                     `Ci`.`CodeGL`                            AS `Ci_CodeGL`," & _
        "	                     `Ci`.`PersAutSAAQ`                       AS `Ci_PersAutSAAQ`," & _
        "	                     `Ci`.`Tax`                               AS `Ci_Tax`," & _
        "	                     `M`.`CodeModule`                         AS `M_CodeModule`," & _
        "	                     `M`.`ModuleStart`                        AS `M_ModuleStart`," & _
        "	                     `M`.`ModuleEnd`                          AS `M_ModuleEnd`," & _
        "	                     `DP`.`NoPermi`                           AS `DP_NoPermi`," & _
        "	                     `DP`.`Code`                              AS `DP_Code`," & _
        "	                     `DP`.`Nom`                               AS `DP_Nom`," & _
        "	                     `E`.`PKEmployer`                         AS `E_PKEmployer`," & _
        "	                     `E`.`Prenom`                             AS `E_Prenom`," & _
        "	                     `E`.`Nom`                                AS `E_Nom`," & _
        "	                     CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & _
        "	                     `E`.`EstActif`                           AS `E_EstActif`," & _
        "	                     `E`.`DroitAdmin`                         AS `E_DroitAdmin`," & _
        "	                     `E`.`DroitProd`                          AS `E_DroitProd`," & _
        "	                     `E`.`DroitUtil`                          AS `E_DroitUtil`," & _
        "	                     `E`.`CodeUtil`                           AS `E_CodeUtil`," & _
        "	                     `E`.`Password`                           AS `E_Password`," & _
        "	                     `E`.`Image`                              AS `E_Image`," & _
        "	                     `E`.`Langue`                             AS `E_Langue`," & _
        "	                     `E`.`FKCabinet`                          AS `E_FKCabinet`," & _
        "	                     `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & _
        "	                     `E`.`Email`                              AS `E_Email`," & _
        "	                     `E`.`Telephone`                          AS `E_Telephone`," & _
        "	                     `E`.`TelBur`                             AS `E_TelBur`," & _
        "	                     `E`.`TypeEmployer`                       AS `E_TypeEmployer`," & _
        "	                     `E`.`UpdateDate`                         AS `E_UpdateDate`," & _
        "	                     `P`.`PKPolice`                           AS `P_PKPolice`," & _
        "	                     `P`.`PoliceNum`                          AS `P_PoliceNum`," & _
        "	                     `P`.`FKCabinet`                          AS `P_FKCabinet`," & _
        "	                     `P`.`FKSuccursales`                      AS `P_FKSuccursales`," & _
        "	                     `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & _
        "	                     `P`.`FKFicheClient`                      AS `P_FKFicheClient`," & _
        "	                     `P`.`FKClasse`                           AS `P_FKClasse`," & _
        "	                     `P`.`FKGenre`                            AS `P_FKGenre`," & _
        "	                     `P`.`FKModule`                           AS `P_FKModule`," & _
        "	                     `P`.`FKClient`                           AS `P_FKClient`," & _
        "	                     `P`.`FKAssure`                           AS `P_FKAssure`," & _
        "	                     `P`.`FKEmployer`                         AS `P_FKEmployer`," & _
        "	                     `P`.`FKCie`                              AS `P_FKCie`," & _
        "	                     `P`.`DateEffective`                      AS `P_DateEffective`," & _
        "	                     `P`.`DateEcheance`                       AS `P_DateEcheance`," & _
        "	                     `P`.`DateCreation`                       AS `P_DateCreation`," & _
        "	                     `P`.`FKMode`                             AS `P_FKMode`," & _
        "	                     `P`.`Montant`                            AS `P_Montant`," & _
        "	                     `P`.`PrimeTotal`                         AS `P_PrimeTotal`," & _
        "	                     `P`.`NonTaxable`                         AS `P_NonTaxable`," & _
        "	                     `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & _
        "	                     `P`.`Solde`                              AS `P_Solde`," & _
        "	                     `P`.`Taxe`                               AS `P_Taxe`," & _
        "	                     `P`.`TaxeTaux`                           AS `P_TaxeTaux`," & _
        "	                     `P`.`Honoraire`                          AS `P_Honoraire`," & _
        "	                     `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & _
        "	                     `P`.`CommissionMontant`                  AS `P_CommissionMontant`," & _
        "	                     `P`.`Notes`                              AS `P_Notes`," & _
        "	                     `P`.`Groupe`                             AS `P_Groupe`," & _
        "	                     `P`.`NoPolice`                           AS `P_NoPolice`," & _
        "	                     `P`.`SoldeTax`                           AS `P_SoldeTax`," & _
        "	                     `P`.`SoldeHon`                           AS `P_SoldeHon`," & _
        "	                     `P`.`SoldePrime`                         AS `P_SoldePrime`," & _
        "	                     `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & _
        "	                     `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & _
        "	                     `P`.`UpdateDate`                         AS `P_UpdateDate`," & _
        "	                     `P`.`Hon1Type`                           AS `P_Hon1Type`," & _
        "	                     `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & _
        "	                     `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & _
        "	                     `P`.`Hon1Montant`                        AS `P_Hon1Montant`," & _
        "	                     `P`.`Hon2Type`                           AS `P_Hon2Type`," & _
        "	                     `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & _
        "	                     `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & _
        "	                     `P`.`Hon2Montant`                        AS `P_Hon2Montant`," & _
        "	                     `P`.`Hon3Type`                           AS `P_Hon3Type`," & _
        "	                     `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & _
        "	                     `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & _
        "	                     `P`.`Hon3Montant`                        AS `P_Hon3Montant`," & _
        "	                     `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & _
        "	                     `LCSC`.`Code`                            AS `LCSC_Code`," & _
        "	                     `LCSC`.`SousCode`                        AS `LCSC_SousCode`," & _
        "	                     `LCSC`.`DescFR`                          AS `LCSC_DescFR`," & _
        "	                     `LCSC`.`DescEN`                          AS `LCSC_DescEN`," & _
        "	                     `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & _
        "	                     `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & _
        "	                     `LCSC`.`Actif`                           AS `LCSC_Actif`," & _
        "	                     `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & _
        "	                     `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & _
        "	                     `LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`," & _
        "	                     `LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & _
        "	                     `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`," & _
        "	                     `F`.`PKFrais`                            AS `F_PKFrais`," & _
        "	                     `F`.`FKCabinet`                          AS `F_FKCabinet`," & _
        "	                     `F`.`FKFicheClient`                      AS `F_FKFicheClient`," & _
        "	                     `F`.`FKPolice`                           AS `F_FKPolice`," & _
        "	                     `F`.`FKOper`                             AS `F_FKOper`," & _
        "	                     `F`.`FKFacture`                          AS `F_FKFacture`," & _
        "	                     `F`.`FKTypeFrais`                        AS `F_FKTypeFrais`," & _
        "	                     `F`.`Montant`                            AS `F_Montant`," & _
        "	                     `F`.`Pourcent`                           AS `F_Pourcent`," & _
        "	                     `F`.`Taxe`                               AS `F_Taxe`," & _
        "	                     `F`.`DateEff`                            AS `F_DateEff`""" & _
        ";" & _
        "		SET pRequete =""FROM   `Operation` `O`" & _
        "	               LEFT JOIN `Succursales` `S`" & _
        "	                 ON `S`.`ID` = `O`.`FKSuccursale`" & _
        "	               LEFT JOIN `Cabinets` `C`" & _
        "	                 ON `O`.`FKCabinet` = `C`.`ID` " & _
        "	               JOIN `Polices` `P`" & _
        "	                 ON `P`.`PoliceNum` = `O`.`FkPolice`" & _
        "	                 AND `P`.`FKFicheClient` = `O`.`FKClient`" & _
        "	               JOIN `Clients` `Cli`" & _
        "	                 ON `Cli`.`PKClient` = `P`.`FKClient` " & _
        "	               JOIN `Clients` `Ass`" & _
        "	                 ON `Ass`.`PKClient` = `P`.`FKAssure`" & _
        "	               JOIN `Classes` `Cl`" & _
        "	                 ON `O`.`FKClasse` = `Cl`.`PKClasse`" & _
        "	               JOIN `Genres` `G`" & _
        "	                 ON `O`.`FKGenre` = `G`.`PKGenre`" & _
        "	               JOIN `CieDetails` `Ci`" & _
        "	                 ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & _
        "	               JOIN `Modules` `M`" & _
        "	                 ON `O`.`FKModule` = `M`.`PkModule`" & _
        "	               LEFT JOIN `DroitProducteurs` `DP`" & _
        "	                 ON `DP`.`FKEmployer` = `O`.`PkProducteur` " & _
        "	                 AND `DP`.`FKCabinet` = `O`.`FKCabinet` " & _
        "	                 AND `DP`.`FKSuccursale` = `O`.`FKSuccursale` " & _
        "	                 AND `DP`.`FKModule` = `O`.`FKModule`" & _
        "	               JOIN `Employers` `E`" & _
        "	                 ON `E`.`PKEmployer` = `O`.`PKUser`" & _
        "	               JOIN `LstCodeSousCodes` `LCSC`" & _
        "	                 ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`  " & _
        "	               LEFT JOIN `Frais` F " & _
        "	                 ON O.`PkOperation`=F.`FKOper`"";" & _
        "		IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
        "	        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
        "	        END IF;" & _
        "	        	        " & _
        "	        PREPARE stmt FROM @pRequete;" & _
        "	        EXECUTE stmt;" & _
        "	    END"

        ' The flag is set on the object before it is handed to AddToDictio, so the registered
        ' entry already carries it. The second procedure sets the same value at the same point.
        R.ChangeTab = True

        ' The procedure name appears only in this key. RoutineDefinition starts at BEGIN and
        ' RoutineVariables holds only the parameters, so neither names the procedure. Renaming the
        ' procedure means changing this string. In this procedure, the LEFT JOIN on Frais returns
        ' one row per matching fee row. An operation with three Frais rows yields three rows; an
        ' operation with none yields one row whose F_ columns are NULL. The inner joins (P, Cli,
        ' Ass, Cl, G, Ci, M, E, LCSC) drop any operation that has no match in those tables.
        AddToDictio("SP_V_OperationDetailFraisDiver", R)

        '====================================================================
        'VUE : [SP_V_OperationDetail]
        '====================================================================

        '---
        R = New mEvroren.Routine
        '---
        R.RoutineType = e_RoutineType.StoredProc
        ' The signature matches the first procedure, so the same argument sets work for both. The
        ' argument order (pWhere, pOrder, pChamps, pGroup) differs from the order the pieces are
        ' assembled in (WHERE text, then GROUP text, then ORDER text). Positional callers must
        ' follow the declared order, not the SQL clause order. If pChamps is blank or only spaces,
        ' TRIM reduces it to "" and the default column list is used. Otherwise the caller's list
        ' fully replaces the default. That list may refer to any alias in the FROM text, such as
        ' O, P or OperR.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' This query differs from the first procedure's in its joins. DroitProducteurs is an inner
        ' JOIN here, so an operation with no producer-rights row matching on employer, cabinet,
        ' branch and module is left out instead of showing NULL DP_ columns. Frais is not joined,
        ' so each operation gives at most one row from that side. OperRaisons is LEFT JOINed on
        ' RaisonCode but adds no default column; a caller reaches it by naming OperR in pChamps,
        ' pWhere, pGroup or pOrder. The default Ci list is shorter and adds Ci_UpdateDate.
        R.RoutineDefinition = "BEGIN" & _
        "	    	DECLARE pRequete TEXT;" & _
        "	DECLARE pChampsDefault TEXT;" & _
        "	" & _
        "	SET pChampsDefault =""`O`.`PkOperation`                        AS `O_PkOperation`," & _
        "	       `O`.`FKSuccursale`                       AS `O_FKSuccursale`," & _
        "	       `O`.`FKCabinet`                          AS `O_FKCabinet`," & _
        "	       `O`.`FKClient`                           AS `O_FKClient`," & _
        "	       `O`.`FKClasse`                           AS `O_FKClasse`," & _
        "	       `O`.`FKGenre`                            AS `O_FKGenre`," & _
        "	       `O`.`FKCie`                              AS `O_FKCie`," & _
        "	       `O`.`FkPolice`                           AS `O_FkPolice`," & _
        "	       `O`.`NumOperation`                       AS `O_NumOperation`," & _
        "	       `O`.`FKModule`                           AS `O_FKModule`," & _
        "	       `O`.`TypePol`                            AS `O_TypePol`," & _
        "	       `O`.`NoIARD`                             AS `O_NoIARD`," & _
        "	       `O`.`NoFacture`                          AS `O_NoFacture`," & _
        "	       `O`.`DateOp`                             AS `O_DateOp`," & _
        "	       `O`.`DateEff`                            AS `O_DateEff`," & _
        "	       `O`.`DatePeriode`                        AS `O_DatePeriode`," & _
        "	       `O`.`Code`                               AS `O_Code`," & _
        "	       `O`.`SousCode`                           AS `O_SousCode`," & _
        "	       `O`.`MontantBrut`                        AS `O_MontantBrut`," & _
        "	       `O`.`MontantComiComp`                    AS `O_MontantComiComp`," & _
        "	       `O`.`TauxComiComp`                       AS `O_TauxComiComp`," & _
        "	       `O`.`NonTaxable`                         AS `O_NonTaxable`," & _
        "	       `O`.`MontantTaxe`                        AS `O_MontantTaxe`," & _
        "	       `O`.`TauxTaxe`                           AS `O_TauxTaxe`," & _
        "	       `O`.`PkProducteur`                       AS `O_PkProducteur`," & _
        "	       `O`.`TauxComiProd`                       AS `O_TauxComiProd`," & _
        "	       `O`.`MontantComiProd`                    AS `O_MontantComiProd`," & _
        "	       `O`.`PKUser`                             AS `O_PKUser`," & _
        "	       `O`.`TauxComiUser`                       AS `O_TauxComiUser`," & _
        "	       `O`.`MontantComiUser`                    AS `O_MontantComiUser`," & _
        "	       `O`.`RaisonCode`                         AS `O_RaisonCode`," & _
        "	       `O`.`RaisonDesc`                         AS `O_RaisonDesc`," & _
        "	       `O`.`Honoraire`                          AS `O_Honoraire`," & _
        "	       `O`.`Hon1Type`                           AS `O_Hon1Type`," & _
        "	       `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," & _
        "	       `O`.`Hon1Montant`                        AS `O_Hon1Montant`," & _
        "	       `O`.`Hon2Type`                           AS `O_Hon2Type`," & _
        "	       `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," & _
        "	       `O`.`Hon2Montant`                        AS `O_Hon2Montant`," & _
        "	       `O`.`Hon3Type`                           AS `O_Hon3Type`," & _
        "	       `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," & _
        "	       `O`.`Hon3Montant`                        AS `O_Hon3Montant`," & _
        "	       `O`.`FDMontant`                          AS `O_FDMontant`," & _
        "	       `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," & _
        "	       `O`.`Reference`                          AS `O_Reference`," & _
        "	       `O`.`FkDownload`                         AS `O_FkDownload`," & _
        "	       `O`.`UpdateDate`                         AS `O_UpdateDate`," & _
        "	       `C`.`NomCourtFR`                         AS `C_NomCourtFR`," & _
        "	       `C`.`NomCourtEN`                         AS `C_NomCourtEN`," & _
        "	       `C`.`NomLongFR`                          AS `C_NomLongFR`," & _
        "	       `C`.`NomLongEN`                          AS `C_NomLongEN`," & _
        "	       `C`.`Adresse1`                           AS `C_Adresse1`," & _
        "	       `C`.`Adresse2`                           AS `C_Adresse2`," & _
        "	       `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," & _
        "	       `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," & _
        "	       `C`.`TelBurreau`                         AS `C_TelBurreau`," & _
        "	       `C`.`TelFax`                             AS `C_TelFax`," & _
        "	       `C`.`TelSansFrais`                       AS `C_TelSansFrais`," & _
        "	       `C`.`Courriel`                           AS `C_Courriel`," & _
        "	       `C`.`Website`                            AS `C_Website`," & _
        "	       `S`.`NomCourtFR`                         AS `S_NomCourtFR`," & _
        "	       `S`.`NomCourtEN`                         AS `S_NomCourtEN`," & _
        "	       `S`.`NomLongFR`                          AS `S_NomLongFR`," & _
        "	       `S`.`NomLongEN`                          AS `S_NomLongEN`," & _
        "	       `S`.`Adresse1`                           AS `S_Adresse1`," & _
        "	       `S`.`Adresse2`                           AS `S_Adresse2`," & _
        "	       `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," & _
        "	       `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," & _
        "	       `S`.`TelBurreau`                         AS `S_TelBurreau`," & _
        "	       `S`.`TelFax`                             AS `S_TelFax`," & _
        "	       `S`.`TelSansFrais`                       AS `S_TelSansFrais`," & _
        "	       `S`.`Courriel`                           AS `S_Courriel`," & _
        "	       `S`.`Website`                            AS `S_Website`," & _
        "	       `S`.`Code`                               AS `S_Code`," & _
        "	       `S`.`CodeGL`                             AS `S_CodeGL`," & _
        "	       `S`.`Proprietaire`                       AS `S_Proprietaire`," & _
        "	       `S`.`TauxInteret`                        AS `S_TauxInteret`," & _
        "	       `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," & _
        "	       `Cli`.`TypeClient`                       AS `Cli_TypeClient`," & _
        "	       `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," & _
        "	       `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," & _
        "	       `Cli`.`NomSalut`                         AS `Cli_NomSalut`," & _
        "	       `Cli`.`Nom`                              AS `Cli_Nom`," & _
        "	       `Cli`.`Prenom`                           AS `Cli_Prenom`," & _
        "	       CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," & _
        "	       `Cli`.`TelCell`                          AS `Cli_TelCell`," & _
        "	       `Cli`.`TelTrav`                          AS `Cli_TelTrav`," & _
        "	       `Cli`.`Telephone`                        AS `Cli_Telephone`," & _
        "	       `Cli`.`Sexe`                             AS `Cli_Sexe`," & _
        "	       `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," & _
        "	       `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," & _
        "	       `Cli`.`Occupation`                       AS `Cli_Occupation`," & _
        "	       `Cli`.`Employeur`                        AS `Cli_Employeur`," & _
        "	       `Cli`.`Adresse`                          AS `Cli_Adresse`," & _
        "	       `Cli`.`Rue`                              AS `Cli_Rue`," & _
        "	       `Cli`.`App`                              AS `Cli_App`," & _
        "	       `Cli`.`Ville`                            AS `Cli_Ville`," & _
        "	       `Cli`.`CodePostal`                       AS `Cli_CodePostal`," & _
        "	       `Cli`.`Province`                         AS `Cli_Province`," & _
        "	       `Cli`.`Pays`                             AS `Cli_Pays`," & _
        "	       `Cli`.`Courriel`                         AS `Cli_Courriel`," & _
        "	       `Cli`.`Antecedents`                      AS `Cli_Antecedents`," & _
        "	       `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," & _
        "	       `Cli`.`Contrat`                          AS `Cli_Contrat`," & _
        "	       `Cli`.`ContratNote`                      AS `Cli_ContratNote`," & _
        "	       `Cli`.`Annule`                           AS `Cli_Annule`," & _
        "	       `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," & _
        "	       `Cli`.`Consentement`                     AS `Cli_Consentement`," & _
        "	       `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & _
        "	       `Cli`.`AttDe`                            AS `Cli_AttDe`," & _
        "	       `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & _
        "	       `Ass`.`TypeClient`                       AS `Ass_TypeClient`," & _
        "	       `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & _
        "	       `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & _
        "	       `Ass`.`NomSalut`                         AS `Ass_NomSalut`," & _
        "	       `Ass`.`Nom`                              AS `Ass_Nom`," & _
        "	       `Ass`.`Prenom`                           AS `Ass_Prenom`," & _
        "	       CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & _
        "	       `Ass`.`TelCell`                          AS `Ass_TelCell`," & _
        "	       `Ass`.`TelTrav`                          AS `Ass_TelTrav`," & _
        "	       `Ass`.`Telephone`                        AS `Ass_Telephone`," & _
        "	       `Ass`.`Sexe`                             AS `Ass_Sexe`," & _
        "	       `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & _
        "	       `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & _
        "	       `Ass`.`Occupation`                       AS `Ass_Occupation`," & _
        "	       `Ass`.`Employeur`                        AS `Ass_Employeur`," & _
        "	       `Ass`.`Adresse`                          AS `Ass_Adresse`," & _
        "	       `Ass`.`Rue`                              AS `Ass_Rue`," & _
        "	       `Ass`.`App`                              AS `Ass_App`," & _
        "	       `Ass`.`Ville`                            AS `Ass_Ville`," & _
        "	       `Ass`.`CodePostal`                       AS `Ass_CodePostal`," & _
        "	       `Ass`.`Province`                         AS `Ass_Province`," & _
        "	       `Ass`.`Pays`                             AS `Ass_Pays`," & _
        "	       `Ass`.`Courriel`                         AS `Ass_Courriel`," & _
        "	       `Ass`.`Antecedents`                      AS `Ass_Antecedents`," & _
        "	       `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & _
        "	       `Ass`.`Contrat`                          AS `Ass_Contrat`," & _
        "	       `Ass`.`ContratNote`                      AS `Ass_ContratNote`," & _
        "	       `Ass`.`Annule`                           AS `Ass_Annule`," & _
        "	       `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & _
        "	       `Ass`.`Consentement`                     AS `Ass_Consentement`," & _
        "	       `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & _
        "	       `Ass`.`AttDe`                            AS `Ass_AttDe`," & _
        "	       `Cl`.`Classe`                            AS `Cl_Classe`," & _
        "	       `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & _
        "	       `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & _
        "	       `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & _
        "	       `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & _
        "	       `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & _
        "	       `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & _
        "	       `G`.`Classe`                             AS `G_Classe`," & _
        "	       `G`.`Genre`                              AS `G_Genre`," & _
        "	       `G`.`DescCourtFR`                        AS `G_DescCourtFR`," & _
        "	       `G`.`DescCourtEN`                        AS `G_DescCourtEN`," & _
        "	       `G`.`DescLongFR`                         AS `G_DescLongFR`," & _
        "	       `G`.`DescLongEN`                         AS `G_DescLongEN`," & _
        "	       `G`.`Orphelin`                           AS `G_Orphelin`," & _
        "	       `G`.`CodeCSIO`                           AS `G_CodeCSIO`," & _
        "	       `G`.`CustomOrder`                        AS `G_CustomOrder`," & _
        "	       `G`.`TauxTaxe`                           AS `G_TauxTaxe`," & _
        "	       `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & _
        "	       `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & _
        "	       `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & _
        "	       `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & _
        "	       `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & _
        "	       `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & _
        "	       `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & _
        "	       `Ci`.`Code`                              AS `Ci_Code`," & _
        "	       `Ci`.`Rue`                               AS `Ci_Rue`," & _
        "	       `Ci`.`Ville`                             AS `Ci_Ville`," & _
        "	       `Ci`.`UpdateDate`                        AS `Ci_UpdateDate`," & _
        "	       `M`.`CodeModule`                         AS `M_CodeModule`," & _
        "	       `M`.`ModuleStart`                        AS `M_ModuleStart`," & _
        "	       `M`.`ModuleEnd`                          AS `M_ModuleEnd`," & _
        "	       `DP`.`NoPermi`                           AS `DP_NoPermi`," & _
        "	       `DP`.`Code`                              AS `DP_Code`," & _
        "	       `DP`.`Nom`                               AS `DP_Nom`," & _
        "	       `E`.`PKEmployer`                         AS `E_PKEmployer`," & _
        "	       `E`.`Prenom`                             AS `E_Prenom`," & _
        "	       `E`.`Nom`                                AS `E_Nom`," & _
        "	       CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & _
        "	       `E`.`EstActif`                           AS `E_EstActif`," & _
        "	       `E`.`DroitAdmin`                         AS `E_DroitAdmin`," & _
        "	       `E`.`DroitProd`                          AS `E_DroitProd`," & _
        "	       `E`.`DroitUtil`                          AS `E_DroitUtil`," & _
        "	       `E`.`CodeUtil`                           AS `E_CodeUtil`," & _
        "	       `E`.`Password`                           AS `E_Password`," & _
        "	       `E`.`Image`                              AS `E_Image`," & _
        "	       `E`.`Langue`                             AS `E_Langue`," & _
        "	       `E`.`FKCabinet`                          AS `E_FKCabinet`," & _
        "	       `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & _
        "	       `E`.`Email`                              AS `E_Email`," & _
        "	       `E`.`Telephone`                          AS `E_Telephone`," & _
        "	       `E`.`TelBur`                             AS `E_TelBur`," & _
        "	       `E`.`TypeEmployer`                       AS `E_TypeEmployer`," & _
        "	       `E`.`UpdateDate`                         AS `E_UpdateDate`," & _
        "	       `P`.`PKPolice`                           AS `P_PKPolice`," & _
        "	       `P`.`PoliceNum`                          AS `P_PoliceNum`," & _
        "	       `P`.`FKCabinet`                          AS `P_FKCabinet`," & _
        "	       `P`.`FKSuccursales`                      AS `P_FKSuccursales`," & _
        "	       `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & _
        "	       `P`.`FKFicheClient`                      AS `P_FKFicheClient`," & _
        "	       `P`.`FKClasse`                           AS `P_FKClasse`," & _
        "	       `P`.`FKGenre`                            AS `P_FKGenre`," & _
        "	       `P`.`FKModule`                           AS `P_FKModule`," & _
        "	       `P`.`FKClient`                           AS `P_FKClient`," & _
        "	       `P`.`FKAssure`                           AS `P_FKAssure`," & _
        "	       `P`.`FKEmployer`                         AS `P_FKEmployer`," & _
        "	       `P`.`FKCie`                              AS `P_FKCie`," & _
        "	       `P`.`DateEffective`                      AS `P_DateEffective`," & _
        "	       `P`.`DateEcheance`                       AS `P_DateEcheance`," & _
        "	       `P`.`DateCreation`                       AS `P_DateCreation`," & _
        "	       `P`.`FKMode`                             AS `P_FKMode`," & _
        "	       `P`.`Montant`                            AS `P_Montant`," & _
        "	       `P`.`PrimeTotal`                         AS `P_PrimeTotal`," & _
        "	       `P`.`NonTaxable`                         AS `P_NonTaxable`," & _
        "	       `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & _
        "	       `P`.`Solde`                              AS `P_Solde`," & _
        "	       `P`.`Taxe`                               AS `P_Taxe`," & _
        "	       `P`.`TaxeTaux`                           AS `P_TaxeTaux`," & _
        "	       `P`.`Honoraire`                          AS `P_Honoraire`," & _
        "	       `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & _
        "	       `P`.`CommissionMontant`                  AS `P_CommissionMontant`," & _
        "	       `P`.`Notes`                              AS `P_Notes`," & _
        "	       `P`.`Groupe`                             AS `P_Groupe`," & _
        "	       `P`.`NoPolice`                           AS `P_NoPolice`," & _
        "	       `P`.`SoldeTax`                           AS `P_SoldeTax`," & _
        "	       `P`.`SoldeHon`                           AS `P_SoldeHon`," & _
        "	       `P`.`SoldePrime`                         AS `P_SoldePrime`," & _
        "	       `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & _
        "	       `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & _
        "	       `P`.`UpdateDate`                         AS `P_UpdateDate`," & _
        "	       `P`.`Hon1Type`                           AS `P_Hon1Type`," & _
        "	       `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & _
        "	       `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & _
        "	       `P`.`Hon1Montant`                        AS `P_Hon1Montant`," & _
        "	       `P`.`Hon2Type`                           AS `P_Hon2Type`," & _
        "	       `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & _
        "	       `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & _
        "	       `P`.`Hon2Montant`                        AS `P_Hon2Montant`," & _
        "	       `P`.`Hon3Type`                           AS `P_Hon3Type`," & _
        "	       `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & _
        "	       `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & _
        "	       `P`.`Hon3Montant`                        AS `P_Hon3Montant`," & _
        "	       `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & _
        "	       `LCSC`.`Code`                            AS `LCSC_Code`," & _
        "	       `LCSC`.`SousCode`                        AS `LCSC_SousCode`," & _
        "	       `LCSC`.`DescFR`                          AS `LCSC_DescFR`," & _
        "	       `LCSC`.`DescEN`                          AS `LCSC_DescEN`," & _
        "	       `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & _
        "	       `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & _
        "	       `LCSC`.`Actif`                           AS `LCSC_Actif`," & _
        "	       `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & _
        "	       `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & _
        "	       `LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,       " & _
        "	       `LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & _
        "	       `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`""" & _
        ";" & _
        "	       " & _
        "	       SET pRequete = ""FROM  `Operation` `O`" & _
        "	                       LEFT JOIN `Succursales` `S`" & _
        "	                         ON `S`.`ID` = `O`.`FKSuccursale`" & _
        "	                       LEFT JOIN `Cabinets` `C`" & _
        "	                         ON `O`.`FKCabinet` = `C`.`ID`" & _
        "	                       JOIN `Polices` `P`" & _
        "	                         ON `P`.`PoliceNum` = `O`.`FkPolice`" & _
        "	                         AND `P`.`FKFicheClient` = `O`.`FKClient`" & _
        "	                       JOIN `Clients` `Cli`" & _
        "	                         ON `Cli`.`PKClient` = `P`.`FKClient`" & _
        "	                       JOIN `Clients` `Ass`" & _
        "	                         ON `Ass`.`PKClient` = `P`.`FKAssure`" & _
        "	                       JOIN `Classes` `Cl`" & _
        "	                         ON `O`.`FKClasse` = `Cl`.`PKClasse`" & _
        "	                       JOIN `Genres` `G`" & _
        "	                         ON `O`.`FKGenre` = `G`.`PKGenre`" & _
        "	                       JOIN `CieDetails` `Ci`" & _
        "	                         ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & _
        "	                       JOIN `Modules` `M`" & _
        "	                         ON `O`.`FKModule` = `M`.`PkModule`" & _
        "	                       JOIN `DroitProducteurs` `DP`" & _
        "	                         ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & _
        "	                         AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & _
        "	                         AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & _
        "	                         AND `DP`.`FKModule` = `O`.`FKModule`" & _
        "	                       JOIN `Employers` `E`" & _
        "	                         ON `E`.`PKEmployer` = `O`.`PKUser`" & _
        "	                       JOIN `LstCodeSousCodes` `LCSC`" & _
        "	                         ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`" & _
        "	                       LEFT JOIN OperRaisons AS OperR " & _
        "	                         ON O.RaisonCode = OperR.PKOperRaison"";" & _
        "	                                           " & _
        "	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
        "	        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
        "	          END IF;" & _
        "	          	" & _
        "	          PREPARE stmt FROM @pRequete;" & _
        "		  EXECUTE stmt;" & _
        "	    END"

        ' This is set at the same point as for the first procedure, so both registered entries
        ' carry the same flag when AddToDictio receives them.
        R.ChangeTab = True

        ' This is the last step of the second block. The key differs from the first registration,
        ' so the two definitions are stored under separate names. Because R is not reassigned
        ' after this call, any later code added to this Sub that changes R would be changing the
        ' object just registered here.
        AddToDictio("SP_V_OperationDetail", R)

    End Sub

End Module
