Partial Module Changement_1_12

#Region "Changement_36"

    ''' <summary>
    ''' Applies one batch of schema changes: it adds three columns to existing tables and registers
    ''' two stored procedures that build and run SQL from caller-supplied text. Each column change
    ''' goes through G_DBConnection.AddColumnToTable, which receives the table name, the column name
    ''' and the full ALTER TABLE statement. The first column is a TINYINT(1) flag in
    ''' DroitAdministrateurs that defaults to 0. Each procedure is described by a Routine object and
    ''' passed to AddToDictio under its procedure name. The steps run in the order written, and the
    ''' one Rout variable is pointed at a fresh Routine before the second procedure is described.
    ''' </summary>
    Private Sub ChangementMaxime_1_12_30()

        'Note: Ajout de la nouvelle valeur pour le param√®tre D_Gestion--AssoDocFacture dans la table DroitAdministrateurs
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--AssoDocFacture", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--AssoDocFacture` TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--RefAjustement`;", True, "DATABASE()")

        '-----Proc√©dures Stock√©es---------
        '25 - SP_V_SommaireProductionAssureur 
        Dim Rout As Routine
        ' The Routine only describes the procedure, keeping the parameter list and the body as
        ' separate strings, and nothing is executed here. In the VB literal each doubled quote
        ' becomes a single double quote in the MySQL source. That makes the default column list a
        ' double-quoted MySQL string, so the ' ' separators inside its CONCAT calls need no
        ' escaping.
        Rout = New Routine
        Rout.ChangeTab = False
        ' StoredProc is required because the body ends in PREPARE and EXECUTE, which MySQL allows
        ' in stored procedures but not in stored functions or triggers; the rows come back as a
        ' result set rather than a single value.
        Rout.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are TEXT and, with no direction given, IN by MySQL default; they are
        ' spliced in verbatim as SELECT fields FROM ... pWhere pGroup pOrder, with one space
        ' between pieces. Each fragment must therefore carry its own keyword: with pWhere "WHERE
        ' O.FKCabinet = 3", pGroup "" and pOrder "ORDER BY O.DateOp", the statement ends FROM ...
        ' WHERE O.FKCabinet = 3  ORDER BY O.DateOp. Fragments may reference the aliases defined in
        ' the FROM text, such as O, P, Cli, Ass or Ci.
        Rout.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The default list names each output column after its source alias, for example
        ' O_NumOperation or Cli_Nom, so columns that share a name across tables stay distinct.
        ' Plain JOINs on Polices, Classes, Genres, CieDetails, Modules, Employers and
        ' LstCodeSousCodes drop any operation without a match there, while LEFT JOINs keep the
        ' operation and fill NULLs. A policy must match on both PoliceNum and FKFicheClient.
        ' Clients is joined twice: as Cli through P.FKClient and as Ass through P.FKAssure. When
        ' several AssoAssuCompt rows match a company grouping, the operation row repeats once per
        ' match.
        Rout.RoutineDefinition = "BEGIN
     DECLARE pRequete TEXT;
     DECLARE pChampsDefault TEXT;
     SET pChampsDefault =""`O`.`PkOperation`  AS `O_PkOperation`,
     `O`.`FKSuccursale`                       AS `O_FKSuccursale`,
     `O`.`FKCabinet`                          AS `O_FKCabinet`,
     `O`.`FKClient`                           AS `O_FKClient`,
     `O`.`FKClasse`                           AS `O_FKClasse`,
     `O`.`FKGenre`                            AS `O_FKGenre`,
     `O`.`FKCie`                              AS `O_FKCie`,
     `O`.`FkPolice`                           AS `O_FkPolice`,
     `O`.`NumOperation`                       AS `O_NumOperation`,
     `O`.`FKModule`                           AS `O_FKModule`,
     `O`.`TypePol`                            AS `O_TypePol`,
     `O`.`NoIARD`                             AS `O_NoIARD`,
     `O`.`NoFacture`                          AS `O_NoFacture`,
     `O`.`DateOp`                             AS `O_DateOp`,
     `O`.`DateEff`                            AS `O_DateEff`,
     `O`.`DatePeriode`                        AS `O_DatePeriode`,
     `O`.`Code`                               AS `O_Code`,
     `O`.`SousCode`                           AS `O_SousCode`,
     `O`.`MontantBrut`                        AS `O_MontantBrut`,
     `O`.`MontantComiComp`                    AS `O_MontantComiComp`,
     `O`.`TauxComiComp`                       AS `O_TauxComiComp`,
     `O`.`NonTaxable`                         AS `O_NonTaxable`,
     `O`.`MontantTaxe`                        AS `O_MontantTaxe`,
     `O`.`TauxTaxe`                           AS `O_TauxTaxe`,
     `O`.`PkProducteur`                       AS `O_PkProducteur`,
     `O`.`TauxComiProd`                       AS `O_TauxComiProd`,
     `O`.`MontantComiProd`                    AS `O_MontantComiProd`,
     `O`.`PKUser`                             AS `O_PKUser`,
     `O`.`TauxComiUser`                       AS `O_TauxComiUser`,
     `O`.`MontantComiUser`                    AS `O_MontantComiUser`,
     `O`.`RaisonCode`                         AS `O_RaisonCode`,
     `O`.`RaisonDesc`                         AS `O_RaisonDesc`,
     `O`.`Honoraire`                          AS `O_Honoraire`,
     `O`.`Hon1Type`                           AS `O_Hon1Type`,
     `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`,
     `O`.`Hon1Montant`                        AS `O_Hon1Montant`,
     `O`.`Hon2Type`                           AS `O_Hon2Type`,
     `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`,
     `O`.`Hon2Montant`                        AS `O_Hon2Montant`,
     `O`.`Hon3Type`                           AS `O_Hon3Type`,
     `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`,
     `O`.`Hon3Montant`                        AS `O_Hon3Montant`,
     `O`.`FDMontant`                          AS `O_FDMontant`,
     `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`,
     `O`.`Reference`                          AS `O_Reference`,
     `O`.`FkDownload`                         AS `O_FkDownload`,
     `O`.`UpdateDate`                         AS `O_UpdateDate`,
     `C`.`NomCourtFR`                         AS `C_NomCourtFR`,
     `C`.`NomCourtEN`                         AS `C_NomCourtEN`,
     `C`.`NomLongFR`                          AS `C_NomLongFR`,
     `C`.`NomLongEN`                          AS `C_NomLongEN`,
     `C`.`Adresse1`                           AS `C_Adresse1`,
     `C`.`Adresse2`                           AS `C_Adresse2`,
     `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`,
     `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`,
     `C`.`TelBurreau`                         AS `C_TelBurreau`,
     `C`.`TelFax`                             AS `C_TelFax`,
     `C`.`TelSansFrais`                       AS `C_TelSansFrais`,
     `C`.`Courriel`                           AS `C_Courriel`,
     `C`.`Website`                            AS `C_Website`,
     `S`.`NomCourtFR`                         AS `S_NomCourtFR`,
     `S`.`NomCourtEN`                         AS `S_NomCourtEN`,
     `S`.`NomLongFR`                          AS `S_NomLongFR`,
     `S`.`NomLongEN`                          AS `S_NomLongEN`,
     `S`.`Adresse1`                           AS `S_Adresse1`,
     `S`.`Adresse2`                           AS `S_Adresse2`,
     `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`,
     `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`,
     `S`.`TelBurreau`                         AS `S_TelBurreau`,
     `S`.`TelFax`                             AS `S_TelFax`,
     `S`.`TelSansFrais`                       AS `S_TelSansFrais`,
     `S`.`Courriel`                           AS `S_Courriel`,
     `S`.`Website`                            AS `S_Website`,
     `S`.`Code`                               AS `S_Code`,
     `S`.`CodeGL`                             AS `S_CodeGL`,
     `S`.`Proprietaire`                       AS `S_Proprietaire`,
     `S`.`TauxInteret`                        AS `S_TauxInteret`,
     `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`,
     `Cli`.`TypeClient`                       AS `Cli_TypeClient`,
     `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`,
     `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`,
     `Cli`.`NomSalut`                         AS `Cli_NomSalut`,
     `Cli`.`Nom`                              AS `Cli_Nom`,
     `Cli`.`Prenom`                           AS `Cli_Prenom`,
     CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`,
     `Cli`.`TelCell`                          AS `Cli_TelCell`,
     `Cli`.`TelTrav`                          AS `Cli_TelTrav`,
     `Cli`.`Telephone`                        AS `Cli_Telephone`,
     `Cli`.`Sexe`                             AS `Cli_Sexe`,
     `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`,
     `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`,
     `Cli`.`Occupation`                       AS `Cli_Occupation`,
     `Cli`.`Employeur`                        AS `Cli_Employeur`,
     `Cli`.`Adresse`                          AS `Cli_Adresse`,
     `Cli`.`Rue`                              AS `Cli_Rue`,
     `Cli`.`App`                              AS `Cli_App`,
     `Cli`.`Ville`                            AS `Cli_Ville`,
     `Cli`.`CodePostal`                       AS `Cli_CodePostal`,
     `Cli`.`Province`                         AS `Cli_Province`,
     `Cli`.`Pays`                             AS `Cli_Pays`,
     `Cli`.`Courriel`                         AS `Cli_Courriel`,
     `Cli`.`Antecedents`                      AS `Cli_Antecedents`,
     `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`,
     `Cli`.`Contrat`                          AS `Cli_Contrat`,
     `Cli`.`ContratNote`                      AS `Cli_ContratNote`,
     `Cli`.`Annule`                           AS `Cli_Annule`,
     `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`,
     `Cli`.`Consentement`                     AS `Cli_Consentement`,
     `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`,
     `Cli`.`AttDe`                            AS `Cli_AttDe`,
     `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`,
     `Ass`.`TypeClient`                       AS `Ass_TypeClient`,
     `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`,
     `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`,
     `Ass`.`NomSalut`                         AS `Ass_NomSalut`,
     `Ass`.`Nom`                              AS `Ass_Nom`,
     `Ass`.`Prenom`                           AS `Ass_Prenom`,
     CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`,
     `Ass`.`TelCell`                          AS `Ass_TelCell`,
     `Ass`.`TelTrav`                          AS `Ass_TelTrav`,
     `Ass`.`Telephone`                        AS `Ass_Telephone`,
     `Ass`.`Sexe`                             AS `Ass_Sexe`,
     `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`,
     `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`,
     `Ass`.`Occupation`                       AS `Ass_Occupation`,
     `Ass`.`Employeur`                        AS `Ass_Employeur`,
     `Ass`.`Adresse`                          AS `Ass_Adresse`,
     `Ass`.`Rue`                              AS `Ass_Rue`,
     `Ass`.`App`                              AS `Ass_App`,
     `Ass`.`Ville`                            AS `Ass_Ville`,
     `Ass`.`CodePostal`                       AS `Ass_CodePostal`,
     `Ass`.`Province`                         AS `Ass_Province`,
     `Ass`.`Pays`                             AS `Ass_Pays`,
     `Ass`.`Courriel`                         AS `Ass_Courriel`,
     `Ass`.`Antecedents`                      AS `Ass_Antecedents`,
     `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`,
     `Ass`.`Contrat`                          AS `Ass_Contrat`,
     `Ass`.`ContratNote`                      AS `Ass_ContratNote`,
     `Ass`.`Annule`                           AS `Ass_Annule`,
     `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`,
     `Ass`.`Consentement`                     AS `Ass_Consentement`,
     `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`,
     `Ass`.`AttDe`                            AS `Ass_AttDe`,
     `Cl`.`Classe`                            AS `Cl_Classe`,
     `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`,
     `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`,
     `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`,
     `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`,
     `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`,
     `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`,
     `G`.`Classe`                             AS `G_Classe`,
     `G`.`Genre`                              AS `G_Genre`,
     `G`.`DescCourtFR`                        AS `G_DescCourtFR`,
     `G`.`DescCourtEN`                        AS `G_DescCourtEN`,
     `G`.`DescLongFR`                         AS `G_DescLongFR`,
     `G`.`DescLongEN`                         AS `G_DescLongEN`,
     `G`.`Orphelin`                           AS `G_Orphelin`,
     `G`.`CodeCSIO`                           AS `G_CodeCSIO`,
     `G`.`CustomOrder`                        AS `G_CustomOrder`,
     `G`.`TauxTaxe`                           AS `G_TauxTaxe`,
     `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`,
     `Ci`.`FKCie`                             AS `Ci_FKCie`,
     `Ci`.`FKMode`                            AS `Ci_FKMode`,
     `Ci`.`FKLangue`                          AS `Ci_FKLangue`,
     `Ci`.`FKRegroupementDeCies`              AS `Ci_FKRegroupementDeCies`,
     `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`,
     `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`,
     `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`,
     `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`,
     `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`,
     `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`,
     `Ci`.`Code`                              AS `Ci_Code`,
     `Ci`.`CodeAgent`                         AS `Ci_CodeAgent`,
     `Ci`.`Rue`                               AS `Ci_Rue`,
     `Ci`.`Ville`                             AS `Ci_Ville`,
     `Ci`.`CPPostal`                          AS `Ci_CPPostal`,
     `Ci`.`App`                               AS `Ci_App`,
     `Ci`.`Province`                          AS `Ci_Province`,
     `Ci`.`RueSec`                            AS `Ci_RueSec`,
     `Ci`.`VilleSec`                          AS `Ci_VilleSec`,
     `Ci`.`CPPostalSec`                       AS `Ci_CPPostalSec`,
     `Ci`.`AppSec`                            AS `Ci_AppSec`,
     `Ci`.`ProvinceSec`                       AS `Ci_ProvinceSec`,
     `Ci`.`BrovadaNexCenter`                  AS `Ci_BrovadaNexCenter`,
     `Ci`.`AddSecondEmail`                    AS `Ci_AddSecondEmail`,
     `Ci`.`AddSecondFax`                      AS `Ci_AddSecondFax`,
     `Ci`.`AddSecondTel`                      AS `Ci_AddSecondTel`,
     `Ci`.`SinEmail`                          AS `Ci_SinEmail`,
     `Ci`.`SinFax`                            AS `Ci_SinFax`,
     `Ci`.`SinTel`                            AS `Ci_SinTel`,
     `Ci`.`SousEmail`                         AS `Ci_SousEmail`,
     `Ci`.`SousFax`                           AS `Ci_SousFax`,
     `Ci`.`SousTel`                           AS `Ci_SousTel`,
     `Ci`.`AdminEmail`                        AS `Ci_AdminEmail`,
     `Ci`.`AdminFax`                          AS `Ci_AdminFax`,
     `Ci`.`AdminTel`                          AS `Ci_AdminTel`,
     `Ci`.`CodeGL`                            AS `Ci_CodeGL`,
     `Ci`.`PersAutSAAQ`                       AS `Ci_PersAutSAAQ`,
     `Ci`.`Tax`                               AS `Ci_Tax`,
     `M`.`CodeModule`                         AS `M_CodeModule`,
     `M`.`ModuleStart`                        AS `M_ModuleStart`,
     `M`.`ModuleEnd`                          AS `M_ModuleEnd`,
     `DP`.`NoPermi`                           AS `DP_NoPermi`,
     `DP`.`Code`                              AS `DP_Code`,
     `DP`.`Nom`                               AS `DP_Nom`,
     `E`.`PKEmployer`                         AS `E_PKEmployer`,
     `E`.`Prenom`                             AS `E_Prenom`,
     `E`.`Nom`                                AS `E_Nom`,
     CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`,
     `E`.`EstActif`                           AS `E_EstActif`,
     `E`.`DroitAdmin`                         AS `E_DroitAdmin`,
     `E`.`DroitProd`                          AS `E_DroitProd`,
     `E`.`DroitUtil`                          AS `E_DroitUtil`,
     `E`.`CodeUtil`                           AS `E_CodeUtil`,
     `E`.`Password`                           AS `E_Password`,
     `E`.`Image`                              AS `E_Image`,
     `E`.`Langue`                             AS `E_Langue`,
     `E`.`FKCabinet`                          AS `E_FKCabinet`,
     `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`,
     `E`.`Email`                              AS `E_Email`,
     `E`.`Telephone`                          AS `E_Telephone`,
     `E`.`TelBur`                             AS `E_TelBur`,
     `E`.`TypeEmployer`                       AS `E_TypeEmployer`,
     `E`.`UpdateDate`                         AS `E_UpdateDate`,
     `P`.`PKPolice`                           AS `P_PKPolice`,
     `P`.`PoliceNum`                          AS `P_PoliceNum`,
     `P`.`FKCabinet`                          AS `P_FKCabinet`,
     `P`.`FKSuccursales`                      AS `P_FKSuccursales`,
     `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`,
     `P`.`FKFicheClient`                      AS `P_FKFicheClient`,
     `P`.`FKClasse`                           AS `P_FKClasse`,
     `P`.`FKGenre`                            AS `P_FKGenre`,
     `P`.`FKModule`                           AS `P_FKModule`,
     `P`.`FKClient`                           AS `P_FKClient`,
     `P`.`FKAssure`                           AS `P_FKAssure`,
     `P`.`FKEmployer`                         AS `P_FKEmployer`,
     `P`.`FKCie`                              AS `P_FKCie`,
     `P`.`DateEffective`                      AS `P_DateEffective`,
     `P`.`DateEcheance`                       AS `P_DateEcheance`,
     `P`.`DateCreation`                       AS `P_DateCreation`,
     `P`.`FKMode`                             AS `P_FKMode`,
     `P`.`Montant`                            AS `P_Montant`,
     `P`.`PrimeTotal`                         AS `P_PrimeTotal`,
     `P`.`NonTaxable`                         AS `P_NonTaxable`,
     `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`,
     `P`.`Solde`                              AS `P_Solde`,
     `P`.`Taxe`                               AS `P_Taxe`,
     `P`.`TaxeTaux`                           AS `P_TaxeTaux`,
     `P`.`Honoraire`                          AS `P_Honoraire`,
     `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`,
     `P`.`CommissionMontant`                  AS `P_CommissionMontant`,
     `P`.`Notes`                              AS `P_Notes`,
     `P`.`Groupe`                             AS `P_Groupe`,
     `P`.`NoPolice`                           AS `P_NoPolice`,
     `P`.`SoldeTax`                           AS `P_SoldeTax`,
     `P`.`SoldeHon`                           AS `P_SoldeHon`,
     `P`.`SoldePrime`                         AS `P_SoldePrime`,
     `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`,
     `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`,
     `P`.`UpdateDate`                         AS `P_UpdateDate`,
     `P`.`Hon1Type`                           AS `P_Hon1Type`,
     `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`,
     `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`,
     `P`.`Hon1Montant`                        AS `P_Hon1Montant`,
     `P`.`Hon2Type`                           AS `P_Hon2Type`,
     `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`,
     `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`,
     `P`.`Hon2Montant`                        AS `P_Hon2Montant`,
     `P`.`Hon3Type`                           AS `P_Hon3Type`,
     `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`,
     `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`,
     `P`.`Hon3Montant`                        AS `P_Hon3Montant`,
     `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`,
     `LCSC`.`Code`                            AS `LCSC_Code`,
     `LCSC`.`SousCode`                        AS `LCSC_SousCode`,
     `LCSC`.`DescFR`                          AS `LCSC_DescFR`,
     `LCSC`.`DescEN`                          AS `LCSC_DescEN`,
     `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`,
     `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`,
     `LCSC`.`Actif`                           AS `LCSC_Actif`,
     `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`,
     `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`,
     `LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,
     `LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`,
     `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";
     
     SET pRequete =""FROM `Operation` AS `O`
     LEFT JOIN `LstCommissionPaye` as LCP
       ON O.FKLstCommissionPaye = LCP.PKLstCommissionPaye
     LEFT JOIN `Succursales` `S`
       ON `S`.`ID` = `O`.`FKSuccursale`
     LEFT JOIN `Cabinets` `C`
       ON `O`.`FKCabinet` = `C`.`ID`
     JOIN `Polices` `P`
       ON `P`.`PoliceNum` = `O`.`FkPolice` 
       AND `P`.`FKFicheClient` = `O`.`FKClient`
     LEFT JOIN `Clients` `Cli`
       ON `Cli`.`PKClient` = `P`.`FKClient`
     LEFT JOIN `Clients` `Ass`
       ON `Ass`.`PKClient` = `P`.`FKAssure`
     JOIN `Classes` `Cl`
       ON `O`.`FKClasse` = `Cl`.`PKClasse`
     JOIN `Genres` `G`
       ON `O`.`FKGenre` = `G`.`PKGenre`
     JOIN `CieDetails` `Ci`
       ON `Ci`.`PKCieDetail` = `O`.`FKCie`
     JOIN `Modules` `M`
       ON `O`.`FKModule` = `M`.`PkModule`
     LEFT JOIN `DroitProducteurs` `DP`
       ON `DP`.`FKEmployer` = `O`.`PkProducteur`
       AND `DP`.`FKCabinet` = `O`.`FKCabinet`
       AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`
       AND `DP`.`FKModule` = `O`.`FKModule`
     JOIN `Employers` `E`
       ON `E`.`PKEmployer` = `O`.`PKUser`
     JOIN `LstCodeSousCodes` `LCSC`
       ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`
     LEFT JOIN AssoAssuCompt AS AAC
       ON AAC.FKRegroupementDeCie = Ci.FKRegroupementDeCies
     LEFT JOIN `GLFournisseurClient` AS GLFC
       ON GLFC.PKGLFournisseurClient =  AAC.FKGLFournisseurClient
     LEFT JOIN GLCode AS GC
       ON GC.PKGLCode = GLFC.`FKGLCodeAsso` 
     LEFT JOIN (SELECT
		SUM(IF(IFNULL(FKType,0)=0,Montant,0)) AS MtFDAutre,
		SUM(IF(FKType=1,Montant,0)) AS MtFDCabinet,
		SUM(IF(FKType=2,Montant,0)) AS MtFDProd,
		SUM(IF(FKType=3,Montant,0)) AS MtFDUtil,
		SUM(IF(FKType=4,Montant,0)) AS MtFDCie,
		SUM(IF(FKType=5,Montant,0)) AS MtFDSucc,
		SUM(Montant) AS MtFDTotal,
		FKFicheClient,FKOper
		FROM `Frais` F
		LEFT JOIN `FraisDivers` FD 
		  ON F.FKTypeFrais = FD.PKFraisDivers 
		WHERE FKType= 4 
		GROUP BY FKFicheClient,FKOper) AS VMTF 
       ON VMTF.FKOper = O.PKOperation"";
     IF TRIM(pChamps) = '' THEN SET @pRequete = CONCAT('SELECT ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);
         ELSE SET @pRequete = CONCAT('SELECT ',pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);
         END IF;
         PREPARE stmt FROM @pRequete;
         EXECUTE stmt;
END"

        ' When TRIM(pChamps) is empty, the default column list is used; any other text replaces it
        ' entirely, and the caller then chooses every column. MySQL's CONCAT returns NULL if any
        ' argument is NULL, so all four parameters must be strings, empty when unused, or PREPARE
        ' receives NULL. The VMTF subquery totals Frais amounts per FKOper, keeping only FKType 4
        ' rows. Its columns, like those of LCP, AAC, GLFC and GC, appear only when pChamps names
        ' them. The finished Routine is stored under the procedure's name.
        AddToDictio("SP_V_SommaireProductionAssureur", Rout)

        ' Adds a nullable VARCHAR(200) utf8 column to Succursales right after B2B2CPwd. It has no
        ' default, so existing rows hold NULL. Neither procedure in this method reads this column,
        ' so its position between them does not affect them.
        G_DBConnection.AddColumnToTable("Succursales", "B2B2CAddressIP", "ALTER TABLE `Succursales` ADD COLUMN `B2B2CAddressIP` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `B2B2CPwd`;", True, "DATABASE()")
        '31 - SP_V_Resultat
        Rout = New Routine
        ' SP_V_Resultat returns one row per RapportsGroupe entry whose Groupe is 'result'. Each
        ' row holds a transaction count, average and total premium, average and total commission,
        ' a commission percentage and a fee total. Operations reach those rows through the Groupe
        ' value computed in derived table T, joined to RG.PK. A LEFT JOIN keeps a group that has
        ' no matching operations, and it shows zeros.
        Rout.ChangeTab = False
        ' Dynamic SQL again requires a stored procedure, because the single pWhere fragment is
        ' inserted at two places in the statement this body builds.
        Rout.RoutineType = e_RoutineType.StoredProc
        ' pWhere is a condition without the WHERE keyword, appended as " AND (pWhere) " after the
        ' fixed filter of both subqueries. The parentheses stop an OR inside it from loosening
        ' that filter: "O.FKCabinet = 2 OR O.FKCabinet = 3" becomes WHERE GroupForResultat > 0 AND
        ' (O.FKCabinet = 2 OR O.FKCabinet = 3). Because the fragment lands in both T and Honor, it
        ' may reference only the aliases O and LCSC, which both define. A blank or spaces-only
        ' pWhere skips both insertions.
        Rout.RoutineVariables = "(pWhere TEXT)"
        ' T groups operations by NumOperation and FKPolice and turns a zero sum of MontantBrut
        ' into NULL, so HAVING Prime <> 0 drops zero sums and NULL sums alike. Groupe is the LCSC
        ' row's GroupForResultat unless the operation has a nonzero RenversementNumOper. In that
        ' case the procedure counts the distinct reversal numbers for that NumOperation across all
        ' of Operation, ignoring pWhere, and an even count sets Groupe to 5. For example, two
        ' distinct reversal numbers give Groupe 5, while one keeps GroupForResultat. PrimeTaxe is
        ' computed, but the outer select never reads it.
        Rout.RoutineDefinition = "BEGIN 
     
   DECLARE RequeteAvWhere TEXT; 
   DECLARE RequeteApWhere TEXT; 
	DECLARE RequeteLJSelect TEXT;
	DECLARE RequeteLJWhere TEXT;
	DECLARE RequeteAnWhere TEXT;

	SET RequeteAvWhere = "" 
	SELECT `DescFR`,`DescEN`, 
	IF(SUM(T.Prime)IS NULL,0,COUNT(*)) 	AS trns, 
	IF(SUM(T.Prime)IS NULL,0,AVG(T.Prime)) 	AS MoyPrime, 
	IF(SUM(T.Prime)IS NULL,0,SUM(T.Prime)) 	AS Prime, 
	IF(SUM(T.Prime)IS NULL,0,AVG(T.Com)) 	AS MoyCom, 
	IF(SUM(T.Prime)IS NULL,0,SUM(T.Com)) 	AS Com, 
	IF(SUM(T.Prime)IS NULL,0,CAST((SUM(T.Com)/Sum(T.Prime))*100 as decimal(6,4))) 		AS ComPour, 
	Honor.montantHon AS Hon 
	FROM	  
	`RapportsGroupe` RG LEFT JOIN (SELECT  
	IF(SUM(`MontantBrut`)=0,NULL,SUM(`MontantBrut`)) AS Prime, 
	IF(SUM(`MontantBrut` + `MontantTaxe`)=0,NULL,SUM(`MontantBrut` + `MontantTaxe`)) AS PrimeTaxe, 
	SUM(`MontantComiComp`) AS Com, 
	IF(MAX(`RenversementNumOper`) <> 0,IF((SELECT COUNT(DISTINCT(O2.RenversementNumOper)) FROM Operation O2 WHERE O2.NumOperation = O.NumOperation)%2=0,5,GroupForResultat),GroupForResultat)  AS Groupe 
	FROM `Operation` O JOIN `LstCodeSousCodes` LCSC ON O.`FKCodeSousCode` = LCSC.`PKCodeSousCode` WHERE GroupForResultat > 0 "";  

	SET RequeteApWhere = "" GROUP BY `NumOperation`,`FKPolice` HAVING Prime <> 0) AS T  ON T.Groupe = RG.`PK` "";

	SET RequeteLJSelect = "" LEFT JOIN (SELECT SUM(O.Honoraire) AS montantHon, LCSC.GroupForResultat
							FROM Operation AS O
							JOIN LstCodeSousCodes AS LCSC
							  ON LCSC.PKCodeSOusCode = O.FKCodeSousCode
							WHERE LCSC.GroupFacture "";
	
	SET RequeteLJWhere = ""GROUP BY GroupForResultat) AS Honor
						    ON RG.PK = Honor.GroupForResultat"";
 	
	SET RequeteAnWhere = "" WHERE RG.`Groupe`='result' AND ( RG.`PK` = 4 OR RG.`PK` = 5 OR ( RG.`PK` <> 4 AND (T.Prime <> 0 OR T.Prime IS NULL))) GROUP BY RG.`PK` ORDER BY RG.`CustomOrder`;""; 
	  IF TRIM(pWhere) = """" THEN SET @pRequete = CONCAT(RequeteAvWhere,"" "",RequeteApWhere,"" "",RequeteLJSelect, "" "" , RequeteLJWhere, "" "", RequeteAnWhere); 
          ELSE SET @pRequete = CONCAT(RequeteAvWhere,"" AND ("",pWhere,"") "",RequeteApWhere,"" "",RequeteLJSelect, "" AND ("",pWhere,"") "" , RequeteLJWhere, "" "", RequeteAnWhere);
          END IF; 
           
          PREPARE stmt FROM @pRequete; 
	  EXECUTE stmt; 
END"
        ' A RapportsGroupe row whose T.Prime sum is NULL gets 0 in every computed column;
        ' otherwise COUNT(*) would count its single unmatched LEFT JOIN row as 1. ComPour is total
        ' commission over total premium times 100, cast to decimal(6,4): Com 150 over Prime 1000
        ' gives 15.0000, and that type holds at most 99.9999. Hon comes from Honor, which sums
        ' Honoraire per GroupForResultat for codes whose GroupFacture is true, and it stays NULL
        ' where no such group matches. The final WHERE always keeps PK 4 and 5, and rows are
        ' ordered by CustomOrder.
        AddToDictio("SP_V_Resultat", Rout)
        ' ShowInSearch defaults to 1, so every existing client row gets 1 when the column is
        ' added, and it is placed right after ProprioActio.
        G_DBConnection.AddColumnToTable("Clients", "ShowInSearch", "ALTER TABLE `Clients` ADD COLUMN `ShowInSearch` TINYINT(1) DEFAULT 1  NULL AFTER `ProprioActio`;", True, "DATABASE()")
    End Sub

#End Region
End Module
