Imports Deltekpublic
Imports System.Reflection
Imports BelmeRen.mEvroren

Partial Public Module Changement_1_14

  ''' <summary>
  ''' Applies one schema and report upgrade step. Some steps depend on earlier ones. The
  ''' coverage-code updates need the PKCodeCSIOXML key added just before them. The second pair of
  ''' coverage-code updates expects codes already in 'PK-value' form. Moving a step changes which
  ''' rows it can match.
  ''' </summary>
  Private Sub ChangementMaxime_1_14_10()

    ' One ALTER adds all five secondary address columns after Adresse, in this order. They are
    ' nullable, which is why the procedures below wrap them in IFNULL. Lengths: street 300, unit
    ' 10, city 200, postal code 10, province 300.
    G_DBConnection.AddColumnToTable("Clients", "RueSec", "ALTER TABLE `Clients` 
ADD COLUMN `RueSec` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Adresse`,
ADD COLUMN `AppSec` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RueSec`,
ADD COLUMN `VilleSec` VARCHAR(200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `AppSec`,
ADD COLUMN `CodePostalSec` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `VilleSec`,
ADD COLUMN `ProvinceSec` VARCHAR(300) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `CodePostalSec`", True, "DATABASE()")

    ' This Routine object is reused for SP_V_InfoRecu below. A fresh one is created only for
    ' SP_V_ListEmplacementGestionMultimediaFicheClient.
    Dim R As New mEvroren.Routine
    ' Set to False on each of the three Routine objects this method builds. The receipt procedure
    ' gets no assignment of its own and takes this value by reuse of the same object. Changing it
    ' here therefore changes SP_V_InfoRecu as well, while the media-list and invoice procedures
    ' keep their own settings.
    R.ChangeTab = False
    ' Marked as a stored procedure because the body builds its SELECT at run time with PREPARE and
    ' EXECUTE, then hands the result set back to the caller. MySQL allows neither prepared
    ' statements nor result sets returned from a stored function, so the same body would be
    ' rejected as a function.
    R.RoutineType = e_RoutineType.StoredProc
    ' All four arguments are pasted into the statement as they are. pWhere, pGroup and pOrder must
    ' carry their own WHERE, GROUP BY and ORDER BY keywords, or be ''. A NULL argument makes
    ' CONCAT return NULL, and PREPARE then has no statement to run.
    R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
    ' The statement is 'Select ', the columns, the FROM text, pWhere, pGroup and pOrder, joined by
    ' single spaces. A pChamps of only blanks trims to '' and falls back to the default list. Both
    ' long texts are double-quoted SQL literals so their inner single quotes need no escaping,
    ' which relies on ANSI_QUOTES being off. Bank codes pad the file key: 42 gives '00042', or
    ' 'AB00042' with branch code 'AB'. LPAD cuts longer keys, so 123456 gives '12345'. Every join
    ' is a LEFT JOIN, but each client with FKRelIndividu 3 repeats the row.
    R.RoutineDefinition = "BEGIN
 DECLARE pRequete TEXT;
 DECLARE pChampsDefault TEXT;
 
 SET pChampsDefault =""`FC`.`PKFicheClient`                                                                    AS `FC_PKFicheClient`,
       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`,
       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`,
       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`,
       `FC`.`FKModule`                                                                                         AS `FC_FKModule`,
       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`,
       `FC`.`FKClient`                                                                                         AS `FC_FKClient`,
       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`,
       `FC`.`Reference`                                                                                        AS `FC_Reference`,
       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`,
       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`,
       `FC`.`Interet`                                                                                          AS `FC_Interet`,
       `FC`.`HonProf`                                                                                          AS `FC_HonProf`,
       `FC`.`TPA`                                                                                              AS `FC_TPA`,
       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`,
	   TRIM(CONCAT(TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,''))))                                   AS Nom_Conj,
	   TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Cli_Conj_NomComplet,
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescFR,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescFR,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletFR,
	   TRIM(CONCAT(TRIM(IFNULL(Sa_Cli.DescEN,'')),' ',TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')),IF(Con.PKClient IS NULL,'',' & '),TRIM(IFNULL(Sa_Con.DescEN,'')),' ',TRIM(IFNULL(Con.Prenom,'')),' ',TRIM(IFNULL(Con.Nom,'')))) AS Conj_Cli_Sa_NomCompletEN,
	   CONCAT(`S`.`Code`,LPAD(FC.PKFicheClient,5,'0')) 														   AS CLI_CodeBancaireSuc,
	   LPAD(FC.PKFicheClient,5,'0') 																		   AS CLI_CodeBancaire,
       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescEN`,
              (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`SansPapier` ) ))                            AS `SansPapier_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`,
       `C`.`PKClient`                                                                                          AS `Cli_PKClient`,
       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`,
       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`,
       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`,
       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`,
       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`,
       `C`.`Nom`                                                                                               AS `Cli_Nom`,
       `C`.`Prenom`                                                                                            AS `Cli_Prenom`,
       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`,
       `C`.`TelCell`                                                                                           AS `Cli_TelCell`,
       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`,
       `C`.`Telephone`                                                                                         AS `Cli_Telephone`,
       `C`.`Sexe`                                                                                              AS `Cli_Sexe`,
       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`,
       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`,
       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`,
       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`,
       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`,
       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`,
       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`,
       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`,
       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`,
       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`,
       `C`.`Occupation`                                                                                        AS `Cli_Occupation`,
       `C`.`Employeur`                                                                                         AS `Cli_Employeur`,
       `C`.`Adresse`                                                                                           AS `Cli_Adresse`,
       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                                      AS `Cli_Rue`,
       `C`.`App`                                                                                               AS `Cli_App`,
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,
       `C`.`Ville`                                                                                             AS `Cli_Ville`,
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,
       `C`.`Province`                                                                                          AS `Cli_Province`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,
	   TRIM(CONCAT(TRIM(IFNULL(`C`.`RueSec`,'')),' ',TRIM(IFNULL(`C`.`AppSec`,''))))                            AS `Cli_RueSec`,
       IFNULL(`C`.`AppSec`,'')                                                                                 AS `Cli_AppSec`,
       IFNULL(`C`.`RueSec`,'')                                                                                 AS `Cli_RueSansAppSec`,
       IFNULL(`C`.`VilleSec`,'')                                                                               AS `Cli_VilleSec`,
       IFNULL(`C`.`CodePostalSec`,'')                                                                          AS `Cli_CodePostalSec`,
       IFNULL(`C`.`ProvinceSec`,'')                                                                            AS `Cli_ProvinceSec`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`VilleSec`,'')),' ',TRIM(IFNULL(`C`.`ProvinceSec`,''))))                    AS `Cli_VilleProvSec`,
	    `C`.`Pays`                                                                                              AS `Cli_Pays`,
       `C`.`Courriel`                                                                                          AS `Cli_Courriel`,
       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`,
       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`,
       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`,
       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`,
       `C`.`Contrat`                                                                                           AS `Cli_Contrat`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`,
       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`,
       `C`.`Annule`                                                                                            AS `Cli_Annule`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`,
       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`,
       `C`.`Consentement`                                                                                      AS `Cli_Consentement`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`,
       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`
        FROM   `EvrorenPublic`.`CodeNonCSIO`
        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )
                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`,
       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`,
       `C`.`AttDe`                                                                                             AS `Cli_AttDe`,
       `C`.`ProprioActio`                                                                                      AS `Cli_ProActio`,
       `C`.`Remarque`                                                                                          AS `Cli_Remarque`,
       `A`.`PKClient`                                                                                          AS `ASS_PKClient`,
       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`,
       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`,
       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`,
       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`,
       `A`.`Nom`                                                                                               AS `ASS_Nom`,       
       `A`.`Prenom`                                                                                            AS `ASS_Prenom`,
       `A`.`TelCell`                                                                                           AS `ASS_TelCell`,
       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`,
       `A`.`Telephone`                                                                                         AS `ASS_Telephone`,
       `A`.`Sexe`                                                                                              AS `ASS_Sexe`,
       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`,
       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`,
       `A`.`Occupation`                                                                                        AS `ASS_Occupation`,
       `A`.`Employeur`                                                                                         AS `ASS_Employeur`,
       `A`.`Adresse`                                                                                           AS `ASS_Adresse`,
       `A`.`Rue`                                                                                               AS `ASS_Rue`,
       `A`.`App`                                                                                               AS `ASS_App`,
       `A`.`Ville`                                                                                             AS `ASS_Ville`,
       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`,
       `A`.`Province`                                                                                          AS `ASS_Province`,
       `A`.`Pays`                                                                                              AS `ASS_Pays`,
       `A`.`Courriel`                                                                                          AS `ASS_Courriel`,
       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`,
       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`,
       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`,
       `A`.`Contrat`                                                                                           AS `ASS_Contrat`,
       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`,
       `A`.`Annule`                                                                                            AS `ASS_Annule`,
       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`,
       `A`.`Consentement`                                                                                      AS `ASS_Consentement`,
       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`,
       `A`.`AttDe`                                                                                             AS `ASS_AttDe`,
       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`,
       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`,
       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`,
       `E`.`Prenom`                                                                                            AS `E_Prenom`,
       `E`.`Nom`                                                                                               AS `E_Nom`,
       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`,
       `E`.`Image`                                                                                             AS `E_Image`,
       `E`.`Langue`                                                                                            AS `E_Langue`,
       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`,
       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`,
       `E`.`Email`                                                                                             AS `E_Email`,
       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`,
       `M`.`PkModule`                                                                                          AS `M_PkModule`,
       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`,
       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`,
       `M`.`CodeModule`                                                                                        AS `M_CodeModule`,
       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`,
       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`,
       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`,
       `S`.`ID`                                                                                                AS `Suc_ID`,
       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`,
       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`,
       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`,
       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`,
       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`,
       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  
       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  
       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`,
       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`,
       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`,
       `S`.`TelFax`                                                                                            AS `Suc_TelFax`,
       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`,
       `S`.`Courriel`                                                                                          AS `Suc_Courriel`,
       `S`.`Website`                                                                                           AS `Suc_Website`,
       `S`.`Code`                                                                                              AS `Suc_Code`,
       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`,
       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`,
       `Cab`.`ID`                                                                                              AS `Cab_ID`,
       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`,
       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`,
       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`,
       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`,
       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`,
       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`,
       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`,
       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`,
       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`,
       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`,
       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`,
       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`,
       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`,
       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`,
       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`,
       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`,
       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`,
       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`,
       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`,
       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`,
       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`,
       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`,
       `Cat`.`Code`                                                                                            AS `Cat_Code`,
       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`,
       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`,
       `Cat`.`System`                                                                                          AS `Cat_System`,
       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`,
       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`,
       `Cat`.`Active`                                                                                          AS `Cat_Active`,
       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`,
       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`,
       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`,
       `Profil`.`Code`                                                                                         AS `Profil_Code`,
       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`,
       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`,
       `Profil`.`System`                                                                                       AS `Profil_System`,
       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`,
       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`,
       `Profil`.`Active`                                                                                       AS `Profil_Active`,
       `Langue`.`Code`                                                                                         AS `Langue_Code`,
       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR,
       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN,
       (SELECT COUNT(0) AS `COUNT(*)`
        FROM   `FilesSansPapier` `FSP`
        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`,
       IF(( (SELECT COUNT(0) AS `COUNT(*)`
             FROM   `FilesSansPapier` `FSP`
             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )
                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )
                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )
                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`,
       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`
        FROM   `Clients` `Rel`
        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )
                 AND ( `Rel`.`FKRelIndividu` = 3 ) )
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";
        
        SET pRequete = ""FROM   `FicheClient` `FC`
                        LEFT JOIN `Clients` `C`
                          ON `FC`.`FKClient` = `C`.`PKClient`
						LEFT JOIN `Clients` `A`
						  ON `FC`.`FKAssure` = `A`.`PKClient`
						LEFT JOIN `Clients` AS Con
						  ON FC.PKFicheClient = Con.FKFicheClient
						  AND Con.FKRelIndividu = 3
						LEFT JOIN `Employers` `E`
						  ON `E`.`PKEmployer` = `FC`.`FKEmploye`
						LEFT JOIN `Modules` `M`
						  ON `M`.`PkModule` = `FC`.`FKModule`
						LEFT JOIN `Succursales` `S`
						  ON `S`.`ID` = `FC`.`FKSucc`
						LEFT JOIN `Cabinets` `Cab`
						  ON `Cab`.`ID` = `FC`.`FKCabinet`
						LEFT JOIN `LstProffession` `P_Cli`
						  ON `P_Cli`.`PKProfession` = `C`.`Occupation`
						LEFT JOIN `LstSalutation` `Sa_Cli`
						  ON `Sa_Cli`.`Code` = `C`.`CodeSalut`
						LEFT JOIN `LstSalutation` `Sa_Con`
						  ON `Sa_Con`.`Code` = `Con`.`CodeSalut`
						LEFT JOIN `LstStatut` `St_Cli`
						  ON `St_Cli`.`Code` = `C`.`CodeStatut`
						LEFT JOIN `Langues` `Langue`
						  ON `FC`.`FKLangue` = `Langue`.`PKLangue`
						LEFT JOIN `Employers` `Owner`
						  ON `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`)
						LEFT JOIN `Categories` `Cat`
						  ON `Cat`.`PKCategorie` = `FC`.`FKCategorie`
						LEFT JOIN `Profils` `Profil`
						  ON `Profil`.`PKProfil` = `FC`.`FKProfil`
						LEFT JOIN `Solicitation` Sol
						  ON Sol.PKSolicitation = FC.`Solicitation`"";
                   
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        END IF;
          
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

    ' Registers the client-file merge procedure under the name callers use.
    AddToDictio("SP_V_FicheClientDetail", R)

    ' Per-client flags for receipts, invoices, cheques and communications, each defaulting to 0.
    ' FKClient is nullable and has no unique key here, so the definition does not limit a client
    ' to one row.
    G_DBConnection.CreateTableWhitSql("ClientAddressToUse", "CREATE TABLE `ClientAddressToUse`(  
  `PKClientAddressToUse` INT(11) NOT NULL AUTO_INCREMENT,
  `FKClient` INT(11),
  `RecuSec` TINYINT(1) DEFAULT 0,
  `FactureSec` TINYINT(1) DEFAULT 0,
  `ChequeSec` TINYINT(1) DEFAULT 0,
  `CommunicationSec` TINYINT(1) DEFAULT 0,
  PRIMARY KEY (`PKClientAddressToUse`)
);", "0", "DATABASE()")

    ' Only the parameter list and body are replaced here. ChangeTab and RoutineType keep the
    ' values set for SP_V_FicheClientDetail. pWhere is the only input and is appended after the
    ' joins.
    R.RoutineVariables = "(pWhere TEXT)"
    ' Montant is split into groups with modulo and FLOOR, and each group is looked up in
    ' ChiffreEnLettre. A group without a matching row is NULL and drops out. For 1234567.89 this
    ' gives billions 0, millions 1, thousands 234 and hundreds 567. The text after the '.' in
    ' FORMAT gives cents '89'. The French singular forms apply only when that group's key is 1.
    ' The pad length adds each present group's length, suffix and space. A lone 4-character
    ' hundreds text gives GREATEST(55,5), so 51 dashes follow it. ValeurCent adds two cent digits,
    ' or '00' when there is no cents row.
    R.RoutineDefinition = "BEGIN
    DECLARE pRequete TEXT;
    DECLARE pChampsDefault TEXT;
SET pChampsDefault = ""R.FKFicheClient,
                      R.FKNumOperation,
                      FORMAT(R.Montant,2) AS MontantChq,
                      RPAD(TRIM(CONCAT(
                        IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
                        IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
                        IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
                        IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 
                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,
                      RPAD(TRIM(CONCAT(
                        IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
                        IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
                        IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
                        IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,
                      CONCAT(RPAD(TRIM(CONCAT(
                        IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
                        IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
                        IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
                        IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 
                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR ,
                      CONCAT(RPAD(TRIM(CONCAT(
                        IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
                        IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
                        IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
                        IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
                        ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN,
                      SUBSTRING_INDEX(FORMAT(R.Montant,2),'.',-1) AS Cents,
                      IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR, 
                      IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN,
                      R.NoCheque, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),1,1) AS Annee1, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),2,1) AS Annee2, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),3,1) AS Annee3, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%Y'),4,1) AS Annee4,
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%m'),1,1) AS Mois1, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%m'),2,1) AS Mois2, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%d'),1,1) AS Jour1, 
                      SUBSTRING(DATE_FORMAT(R.`DateEffective`,'%d'),2,1) AS Jour2, 
                      DATE_FORMAT(R.`DateEffective`,'%y %m %d') AS DateAMJ, 
                      DATE_FORMAT(R.`DateEffective`,'%d %m %y') AS DateJMA, 
                      DATE_FORMAT(R.`DateEffective`,'%d-%m-%Y') AS DateComplete,
                      C.Nom,
                      C.Prenom,
                      TRIM(CONCAT(IFNULL(C.Rue,''),' ', IFNULL(C.App,''))) AS Rue, 
                      C.Ville,
                      C.Province,
                      C.CodePostal,
                      IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,'')))) AS `S_Adresse1`, 
                      IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,'')))) AS `S_Adresse2`, 
                      TRIM(CONCAT(IFNULL(C.RueSec,''),' ', IFNULL(C.AppSec,''))) AS RueSec, 
                      C.VilleSec,
                      C.ProvinceSec,
                      C.CodePostalSec,
                      S.NomLongFR AS NomSuccFR,
                      S.NomLongEN AS NomSuccEN,
                      LCSC.DescMoyenFR,
                      LCSC.DescMoyenEN,
                      TRIM(CONCAT(IFNULL(E.Prenom,''),' ',IFNULL(E.Nom,''))) AS NomEmployer"";
SET pRequete = ""FROM Recu AS R 
                JOIN Clients AS C
                  ON C.PKClient = R.FKClient
                JOIN Succursales AS S
                  ON S.ID = R.FKSuccursale
                JOIN LstCodeSousCodes AS LCSC
                  ON LCSC.PKCodeSousCode = R.FKCodeSousCode
                JOIN Employers AS E
                  ON E.PKEmployer = R.FKEmployer
                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil
                  ON CELBil.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000000000) / 1000000000)
                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil
                  ON CELMil.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000000) / 1000000)
                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho
                  ON CELTho.`PKChiffreEnLettre` = FLOOR((R.Montant%1000000) / 1000)
                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent
                  ON CELCent.`PKChiffreEnLettre` = FLOOR((R.Montant%1000))
                LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous 
                  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(R.Montant,2),'.',-1)"";
        SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                    
        PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"

    ' Registers the receipt and cheque merge procedure.
    AddToDictio("SP_V_InfoRecu", R)


    '--------------Rapport Revision
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "C.DescLongFR, 
C.DescLongEN,
FC.FKEmploye,
SUM(IF(P.FKMode = 1, P.PrimeAnnuel, 0)) AS Agence, 
SUM(IF(P.FKMode = 1, P.CommissionMontant, 0)) AS CommissionAgence, 
SUM(IF(P.FKMode = 2, P.PrimeAnnuel, 0)) AS Direct,
SUM(IF(P.FKMode = 2, P.CommissionMontant, 0)) AS CommissionDirect,
FALSE AS PutInOne,
'' AS PutInOneText,
FALSE AS NeeToBeBold", UpdateRapportCol.SelectColumns)

    ' Each producer gets three kinds of rows from this union. A heading row has FKEmploye - 0.2
    ' and PutInOne TRUE, with the producer's name in PutInOneText. Detail rows, one per class,
    ' keep FKEmploye as is. A total row has FKEmploye + 0.2 and NeeToBeBold TRUE. With the ORDER
    ' BY below, producer 7 sorts as 6.8 heading, 7 details, then 7.2 total. This works because
    ' employee keys are integers, so 0.2 never reaches the next producer. Every part must list the
    ' same ten columns in the order of the select list set above. The ORDER BY uses the first
    ' part's column names. {0} follows an existing condition in all three parts, so any text put
    ' there must start with AND to filter each part the same way. Only policies whose status code
    ' is N or R and whose status is active are counted. FKMode 1 sums into the Agence columns and
    ' FKMode 2 into the Direct columns.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "Classes AS C
JOIN Polices AS P 
  ON P.FKClasse = C.PKClasse
JOIN CieDetails AS CD
  ON CD.PKCieDetail = P.`FKCie`
JOIN FicheClient AS FC 
  ON FC.PKFicheClient = P.FKFicheClient
JOIN lstStatusPolice LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice
JOIN Employers AS E
  ON E.PKEmployer = FC.FKEmploye
WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1
{0}
GROUP BY C.`PKClasse`, FC.FKEmploye
UNION
SELECT '', '',
FC.FKEmploye -.2,
0,
0,
0,
0,
TRUE AS PutInOne,
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS PutInOneText,
FALSE AS NeeToBeBold
FROM Polices AS P 
JOIN CieDetails AS CD
  ON CD.PKCieDetail = P.`FKCie`
JOIN lstStatusPolice LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice
JOIN FicheClient AS FC 
  ON FC.PKFicheClient = P.FKFicheClient
JOIN Employers AS E
  ON E.PKEmployer = FC.FKEmploye
WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1
{0}
GROUP BY FC.FKEmploye
UNION
SELECT 'Total', 'Total', FC.FKEmploye +0.2, 
SUM(IF(P.FKMode = 1, P.PrimeAnnuel, 0)) AS Agence, 
SUM(IF(P.FKMode = 1, P.CommissionMontant, 0)) AS CommissionAgence, 
SUM(IF(P.FKMode = 2, P.PrimeAnnuel, 0)) AS Direct,
SUM(IF(P.FKMode = 2, P.CommissionMontant, 0)) AS CommissionDirect,
FALSE AS PutInOne,
'' AS PutInOneText,
TRUE AS NeeToBeBold
FROM Classes AS C
JOIN Polices AS P 
  ON P.FKClasse = C.PKClasse
JOIN CieDetails AS CD
  ON CD.PKCieDetail = P.`FKCie`
JOIN FicheClient AS FC 
  ON FC.PKFicheClient = P.FKFicheClient
JOIN lstStatusPolice LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice
JOIN Employers AS E
  ON E.PKEmployer = FC.FKEmploye
WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1
{0}
GROUP BY FC.FKEmploye", UpdateRapportCol.Tables)

    ' Left empty because each part of the union carries its own WHERE.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "", UpdateRapportCol.Where)
    ' Left empty because each part of the union carries its own GROUP BY.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "", UpdateRapportCol.GroupBy)
    ' DesclongFR and FKEmploye are the first part's column names. The LIMIT is the largest BIGINT
    ' UNSIGNED value, so no row is dropped.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "ORDER BY FKEmploye, DesclongFR LIMIT 18446744073709551615", UpdateRapportCol.Order)
    ' FooterSum is given an empty expression for this report. The per-producer totals come instead
    ' from the union's own rows with FKEmploye + 0.2 and NeeToBeBold TRUE. Those rows sum the same
    ' Agence and Direct terms as the detail rows.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "", UpdateRapportCol.FooterSum)
    ' SpecialVisualize receives the literal 'WhereFormatAnd', the last of seven entries written
    ' for somPolVigueurFC in this method. It sits beside the table text whose three {0} slots each
    ' follow a WHERE that already holds conditions.
    UpdateRapportTable.UpdateTable("somPolVigueurFC", "WhereFormatAnd", UpdateRapportCol.SpecialVisualize)

    ' Adds an AUTO_INCREMENT surrogate key, which numbers the existing rows. MySQL requires an
    ' AUTO_INCREMENT column to be a key. So dropping the old primary key and adding the new one
    ' have to stay in this single ALTER. ID stays as a nullable BIGINT that no longer serves as
    ' the key. The text columns and table move to utf8 with utf8_unicode_ci. The table lives in
    ' EvrorenPublic, hence the qualified name and the 'EvrorenPublic' argument.
    G_DBConnection.AddColumnToTable("CodeCSIOXML", "PKCodeCSIOXML", "ALTER TABLE `EvrorenPublic`.`CodeCSIOXML`   
  ADD COLUMN `PKCodeCSIOXML` INT(11) NOT NULL AUTO_INCREMENT FIRST,
  CHANGE `ID` `ID` BIGINT(255) NULL,
  CHANGE `Organization Id` `Organization Id` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Code List Name` `Code List Name` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `SubCode List Name` `SubCode List Name` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `XML CodeValue` `XML CodeValue` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Code Description` `Code Description` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Code Description (French Translation)` `Code Description (French Translation)` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `CSIO Notes` `CSIO Notes` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Code Value Id` `Code Value Id` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Revision #` `Revision #` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL,
  CHANGE `Used By` `Used By` TINYTEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL, 
  DROP PRIMARY KEY,
  ADD PRIMARY KEY (`PKCodeCSIOXML`),
  CHARSET=utf8, COLLATE=utf8_unicode_ci;", False, "'EvrorenPublic'")

    ' Turns bare coverage codes into 'PK-value' form, for example 'ABC' matched to key 125 becomes
    ' '125-ABC'. This needs PKCodeCSIOXML from the ALTER above, so it must run after it. The WHERE
    ' tests columns of the LEFT JOINed table, so codes with no match are not touched. Under the
    ' utf8_unicode_ci collation set above, the LIKE filters ignore case. They keep only rows whose
    ' list name contains 'coverage' and whose sub-list name contains 'comm'. If several such rows
    ' share one XML CodeValue, the statement does not decide which key is written. A code already
    ' prefixed is matched again only if some XML CodeValue equals that whole string.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE CommCouvertures AS CC
LEFT JOIN EvrorenPublic.`CodeCSIOXML` AS CCX
  ON CCX.`XML CodeValue` = CC.`Code`
SET CC.`Code` = CONCAT(CCX.PKCodeCSIOXML,'-',CCX.`XML CodeValue`)
WHERE CCX.`Code List Name` LIKE '%coverage%'
AND CCX.`SubCode List Name` LIKE '%comm%'
AND CCX.`XML CodeValue` IS NOT NULL;")

    ' Same prefixing for CommCouvertureType.CodeXML, with the same filters and the same dependency
    ' on PKCodeCSIOXML.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE CommCouvertureType AS CC
LEFT JOIN EvrorenPublic.`CodeCSIOXML` AS CCX
  ON CCX.`XML CodeValue` = CC.CodeXML
SET CC.CodeXML = CONCAT(CCX.PKCodeCSIOXML,'-',CCX.`XML CodeValue`)
WHERE CCX.`Code List Name` LIKE '%coverage%'
AND CCX.`SubCode List Name` LIKE '%comm%'
AND CCX.`XML CodeValue` IS NOT NULL")

    ' A new Routine, so the settings of the receipt procedure do not carry over.
    R = New mEvroren.Routine
    ' Set to False, as on the other two Routine objects built in this method.
    R.ChangeTab = False
    ' A procedure again, since the body assembles one UNION statement in @pRequete, prepares it
    ' and returns its rows to the caller.
    R.RoutineType = e_RoutineType.StoredProc
    ' A single TEXT parameter, pasted in three places in the built statement. A NULL pWhere turns
    ' the whole CONCAT into NULL, leaving PREPARE nothing to run.
    R.RoutineVariables = "(pWhere TEXT)"
    ' The three SELECTs are joined with UNION, and the same pWhere text goes after each of them.
    ' So its conditions must resolve in all three FROM clauses: Polices with Classes, Sinistres,
    ' and PoliceVie AS PV with ClasseVie. The claims part appends ' AND DlSequence <= -1 AND Actif
    ' <> 0' right after pWhere. That means pWhere must be a WHERE clause and can never be empty.
    ' Life policies reuse PKPoliceVie as PoliceNum and are flagged by FKVie = 1. CurrentChamp is
    ' 'FKPolice' for both policy kinds and 'FKSin' for claims. In the claims part, a missing
    ' cabinet or branch reads as 0 and a missing date as '??'. Policy numbers are padded to 3
    ' digits: 7 gives '007'. UNION also removes identical rows across the three parts.
    R.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT;
DECLARE pRequete2 TEXT;
DECLARE pRequete3 TEXT;

SET pRequete = ""SELECT
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtFR`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtEN`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                `Polices`.`FKCabinet` AS `FKCabinet`, 
                `Polices`.`FKSuccursales` AS `FKSuccursales`, 
                `Polices`.`FKFicheClient` AS `FKFicheClient`, 
                `Polices`.`PoliceNum` AS `PoliceNum`, 
                0 AS `FKVie`, 
                0 AS `FKFaceHabi`, 
                0 AS `FKFaceAuto`, 
                0 AS `FKSin`, 
                _utf8 'FKPolice' AS `CurrentChamp`  
                FROM `Polices`  
                JOIN `Classes` ON (`Classes`.`PKClasse` = `Polices`.`FKClasse`)"";   

SET pRequete2 = ""SELECT
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 0),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 1),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 IFNULL(`Sinistres`.`FKCabinet`,0) AS `FKCabinet`, 
                 IFNULL(`Sinistres`.`FKSuccursales`,0) AS `FKSuccursales`, 
                 `Sinistres`.`FKFicheClient` AS `FKFicheClient`, 
                 `Sinistres`.`NoPolice` AS `PoliceNum`, 
                 0 as `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 `Sinistres`.`PKSinistre` AS `FKSin`, 
                 _utf8 'FKSin' AS `CurrentChamp`  
                 FROM `Sinistres`""; 

SET pRequete3 = ""SELECT
                 CAST(CONCAT(_utf8 'Vie Pol-',LPAD(PV.`PoliceNum`,3,_utf8 '0'),_utf8 '-',CV.`DescCourtFR`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Life Pol-',LPAD(PV.`PoliceNum`,3,_utf8 '0'),_utf8 '-',CV.`DescCourtEN`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 PV.`FKCabinet` AS `FKCabinet`, 
                 PV.`FKSuccursales` AS `FKSuccursales`, 
                 PV.`FKFicheClient` AS `FKFicheClient`, 
                 PV.`PKPoliceVie` AS `PoliceNum`, 
                 1 AS `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 0 AS `FKSin`, 
                 _utf8 'FKPolice' AS `CurrentChamp` 
                 FROM `PoliceVie` AS PV 
                 JOIN `ClasseVie` AS CV ON (CV.`PKClasseVie` = PV.`FKClasse`)""; 

SET @pRequete = CONCAT(pRequete,"" "",pWhere,"" UNION "",pRequete2,"" "",pWhere, "" AND DlSequence <= -1 AND Actif <> 0"", "" UNION "",pRequete3,"" "",pWhere);
PREPARE stmt FROM @pRequete;
EXECUTE stmt;
END"

    ' Registers the list of places a file's media can be attached to: policies, claims and life
    ' policies.
    AddToDictio("SP_V_ListEmplacementGestionMultimediaFicheClient", R)
    ' Index on B2B2C.UniqueID, named after the column.
    G_DBConnection.AddIndexToTable("B2B2C", "UniqueID", "UniqueID")
    ' Composite index in this column order. Lookups by file alone, or by file and policy, can use
    ' its leading columns. A lookup by Code alone cannot.
    G_DBConnection.AddIndexToTable("CommCouvertures", "CommCouverturesFusion", "FKFicheClient, NoPolice, Code, DlSequence")

    ' DECIMAL(5,2) holds values up to 999.99 with two decimals, and NULL stays allowed.
    G_DBConnection.AlterColumnToTable("Succursales", "B2B2CMonthBeforeTrf", "DECIMAL(5,2)", "ALTER TABLE `Succursales` CHANGE `B2B2CMonthBeforeTrf` `B2B2CMonthBeforeTrf` DECIMAL(5,2) NULL;", False)

    ' The ALTER and the data move travel in one string. For rows with FKRegroupementDeCies = 0,
    ' the old FKType value is copied into the new FKGenre and FKType is set to 1. Other rows keep
    ' FKType and get a NULL FKGenre. The UPDATE must take effect once only. A second pass would
    ' copy the already reset FKType of 1 into FKGenre.
    G_DBConnection.AddColumnToTable("SurchargeTauxProd", "FKGenre", "ALTER TABLE `SurchargeTauxProd` ADD COLUMN `FKGenre` INT(11) NULL AFTER `FKType`;
UPDATE SurchargeTauxProd
SET FKGenre = FKType,
    FKType = 1
WHERE FKRegroupementDeCies = 0;", True, "DATABASE()")

    ' TauxComiComp shows NewTauxComiComp when set, otherwise the stored rate. TauxResultant is
    ' rate × producer % × paid share, rounded to 3 decimals: 15 × 0.60 × 0.50 = 4.5. Commission
    ' depends on HisCIME. When it is set, Commission is MontantComiProd × share. Otherwise it is
    ' base × producer % × share, where the base is MontantComiComp when the rate equals it, else
    ' gross × rate / 100. With gross 1000, rate 15, producer 60 and share 50: 150 × 0.6 × 0.5 =
    ' 45.00. CommissionCabinet is MontantComiComp minus that commission. Payable adds the summed
    ' fees F and the first honorarium whose type is 2, checking Hon1, then Hon2, then Hon3.
    ' Recevable is 0 for TypePol 'D'. Otherwise it is gross + tax + FDMontant + Hon1 - Hon2 -
    ' commission. Commission5Pourcent is gross × 0.05 rounded to 2: 1000 gives 50.00.
    UpdateRapportTable.UpdateTable("payable_producteur", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,
IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,
IFNULL(FCA.Montant, 0) AS FDCabinet,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IFNULL(O.Hon2Montant, 0) AS Hon,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

    ' The footer puts '' in every text column. The money columns sum each row's already rounded
    ' commission. So the footer equals the sum of the printed rows instead of a rounding of the
    ' raw total.
    UpdateRapportTable.UpdateTable("payable_producteur", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
SUM(O.MontantTaxe) AS MontantTaxe,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IFNULL(O.Hon2Montant, 0)) AS Hon,
SUM(MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,
SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,
SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF(IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

    ' In this variant MontantBrut and Payable are negated, while FD and Hon keep their stored
    ' sign. Commission here is gross × rounded resultant rate / 100, plus fees and the type-2
    ' honorarium, cast to DECIMAL(12,2). With a rate of 4.5 and gross 1000, that gives 45.00 plus
    ' fees and honorarium. Payable uses the same terms with the unrounded rate, then takes the
    ' negative.
    UpdateRapportTable.UpdateTable("payable_producteur_actuel", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
-1 * (O.MontantBrut) AS MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
-1 * (CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Payable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

    ' Footer for the current-period variant. Its Payable sums each row's DECIMAL(12,2) value and
    ' then negates the sum, matching the sign of the detail rows.
    UpdateRapportTable.UpdateTable("payable_producteur_actuel", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
-1 * (SUM(O.MontantBrut)) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2))) AS Commission,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
-1 * (SUM(CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.TauxComiComp) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)))) AS Payable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

    ' Same layout as payable_producteur. Here the base test compares the stored TauxComiComp, not
    ' the NewTauxComiComp override, with MontantComiComp. The gross is not negated.
    UpdateRapportTable.UpdateTable("payable_producteur_Agence", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

    ' Footer for the Agence variant. Commission and Hon are sums of the per-row values shown
    ' above.
    UpdateRapportTable.UpdateTable("payable_producteur_Agence", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

    ' Same formulas as the Agence variant, applied to the Direct report.
    UpdateRapportTable.UpdateTable("payable_producteur_Direct", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

    ' Footer for the Direct variant, built the same way as the Agence footer.
    UpdateRapportTable.UpdateTable("payable_producteur_Direct", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

    '-----------------SP_V_FactureInfo
    G_DBConnection.AddColumnToTable("Factures", "SoldeAnterieur", "ALTER TABLE `Factures` ADD COLUMN `SoldeAnterieur` DECIMAL(12,2) NULL AFTER `NePasCorriger`;", True, "DATABASE()")

    ' Fresh Routine for the invoice merge procedure. Its four parameters follow the same rules as
    ' those of SP_V_FicheClientDetail: keywords included, and never NULL.
    R = New mEvroren.Routine
    ' ChangeTab is False here too, so all three procedures built in this method share that
    ' setting.
    R.ChangeTab = False
    ' Stored procedure, like the others. The body declares locals, builds @pRequete and runs it
    ' with PREPARE and EXECUTE, which MySQL permits only in a procedure.
    R.RoutineType = e_RoutineType.StoredProc
    ' The same four TEXT parameters, in the same order, as SP_V_FicheClientDetail: where, order,
    ' columns, group. MySQL CALL passes arguments by position, so callers must follow this
    ' declared order. It differs from the where, group, order sequence in which the body pastes
    ' them.
    R.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
    ' Most columns are aggregates. Without a GROUP BY in pGroup, MySQL folds every matched invoice
    ' row into one row, and with ONLY_FULL_GROUP_BY off, plain columns such as SoldeAnterieur come
    ' from one of those rows. Discounted amounts are shown gross. Montant 90 with RabaisPourcent
    ' 10 gives 90 / 0.9 = 100.00 in FA_MontantDebit, and 100 × 10 / 100 × -1 = -10.00 in
    ' FA_RabaisDebit. A zero Montant sum lands in the Debit column, while the tax, taxable, fee
    ' and honorarium pairs leave zero blank. FA_TotalAnterieur adds the previous balance: 200 plus
    ' 50 gives 250.00.
    R.RoutineDefinition = "BEGIN
  DECLARE pRequete TEXT ;
  DECLARE pChampsDefault TEXT ;
  SET pChampsDefault = ""
  `Factures`.`PKFacture`              AS `FA_PKFacture`,
  `Factures`.`FKCabinet`              AS `FA_FKCabinet`,
  `Factures`.`FKSucc`                 AS `FA_FKSucc`,
  `Factures`.`NoFacture`              AS `FA_NoFacture`,
  `Factures`.`NoPolice`               AS `FA_NoPolice`,
  `Factures`.`FkFicheClient`          AS `FA_FkFicheClient`,
  `Factures`.`PKUser`                 AS `FA_PKUser`,
  `Factures`.`FKProducteur`           AS `FA_FKProducteur`,
  `Factures`.`PKPolice`               AS `FA_PKPolice`,
  `Factures`.`FKGenre`                AS `FA_FKGenre`,
  `Factures`.`CodeImp`                AS `FA_CodeImp`,	
  `Factures`.`Module`                 AS `FA_Module`,
  `Factures`.`VersementSelectionne`   AS `FA_VersementSelectionne`,
  `Factures`.`ListSelectionVersement` AS `FA_ListSelectionVersement`,
  GROUP_CONCAT(DISTINCT `MD`.`CodeModule` ORDER BY `MD`.`CodeModule` ASC SEPARATOR ' / ') AS `MD_CodeModule`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleStart` ORDER BY `MD`.`ModuleStart` ASC SEPARATOR ' / ') AS `MD_ModuleStart`,
  GROUP_CONCAT(DISTINCT `MD`.`ModuleEnd` ORDER BY `MD`.`ModuleEnd` ASC SEPARATOR ' / ') AS `MD_ModuleEnd`,
  `Factures`.`TypePol`                AS `FA_TypePol`,
  `DateDlk`(`Factures`.`DateEff`,0)   AS `FA_DateEff_FR`,
  `Factures`.`DateEff`                As `FA_DateEff`,
  `DateDlk`(`Factures`.`DateEch`,0)   AS `FA_DateEch_FR`,
  `DateDlk`(`Factures`.`DateFact`,0)  AS `FA_DateFact_FR`,
  `DateDlk`(`Factures`.`DateEff`,1)   AS `FA_DateEff_EN`,
  `DateDlk`(`Factures`.`DateEch`,1)   AS `FA_DateEch_EN`,
  `DateDlk`(`Factures`.`DateFact`,1)  AS `FA_DateFact_EN`,
  `Factures`.`Code`                   AS `FA_Code`,
  `Factures`.`SousCode`               AS `FA_SousCode`,
  `CO`.`DescFR`                       AS `CO_Desc_FR`,
  `CO`.`DescEN`                       AS `CO_Desc_EN`,
  `CO`.`DescMoyenFR`                  AS `CO_DescMoyen_FR`,
  `CO`.`DescMoyenEN`                  AS `CO_DescMoyen_EN`,
  `CO`.`NotesFR`                      AS `CO_Notes_FR`,
  `CO`.`NotesEN`                      AS `CO_Notes_EN`,
  CAST(CONCAT(SUM(IFNULL(`Factures`.`Acompte`,0)),' $') AS CHAR CHARSET utf8) AS `FA_Acompte`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant`),2),' $') AS CHAR CHARSET utf8) AS `FA_Montant`,
  IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantCredit`,
  IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100))),2),' $') AS CHAR CHARSET utf8),'') AS `FA_MontantDebit`,
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Crédit: Fonds de stabilisation -',RabaisPourcent,'%')) AS `RabaisText_FR`,
  IF(IFNULL(RabaisPourcent,0) = 0,'', CONCAT('Credit: Stabilization fund -',RabaisPourcent,'%')) AS `RabaisText_EN`,  
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) < 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisCredit`,
  IF(IFNULL(RabaisPourcent,0) = 0,'',IF(SUM(`Factures`.`Montant`) >= 0 ,CAST(CONCAT(FORMAT(SUM(`Factures`.`Montant` / (1-(IFNULL(RabaisPourcent,0)/100)) * RabaisPourcent / 100 * -1),2),' $') AS CHAR CHARSET utf8),'')) AS `FA_RabaisDebit`,  
  CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeMontan`,
  IF(SUM(`Factures`.`TaxeMontan`) < 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanCredit`,
  IF(SUM(`Factures`.`TaxeMontan`) > 0,CAST(CONCAT(FORMAT(SUM(`Factures`.`TaxeMontan`),2),' $') AS CHAR CHARSET utf8),'') AS `FA_TaxeMontanDedit`,
  GROUP_CONCAT(DISTINCT CONCAT(`Factures`.`TaxeTaux`,' %') SEPARATOR ' / ') AS `FA_TaxeTaux`,
  CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_Taxable`,
  IF(SUM(`Factures`.`Taxable`) < 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableCredit`,
  IF(SUM(`Factures`.`Taxable`) > 0, CAST(IF(SUM(`Factures`.`Taxable`)<>SUM(`Factures`.`Montant`), CONCAT(FORMAT(SUM(`Factures`.`Taxable`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxablelDedit`,
  IF(Factures.SoldeAnterieur IS NULL, '', CONCAT(Factures.SoldeAnterieur, ' $')) AS SoldeAnterieur,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`),2),' $') AS CHAR CHARSET utf8) AS `FA_Total`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total`) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalAnterieur`,  
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompte`,
  CAST(CONCAT(FORMAT(SUM(`Factures`.`Total` + IFNULL(`Factures`.`Acompte`,0)) + IFNULL(Factures.SoldeAnterieur,0),2),' $') AS CHAR CHARSET utf8) AS `FA_TotalNAcompteAnterieur`,
  SUM(`Factures`.`Total`) AS `FA_TotalDec`,
  CAST(CONCAT(FORMAT((`Factures`.`MontantTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_MontantTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxeTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxeTotal`,
  CAST(CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $') AS CHAR CHARSET utf8) AS `FA_TaxableTotal`,
  IF((`Factures`.`TaxableTotal`) < 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalCredit`,
  IF((`Factures`.`TaxableTotal`) > 0, CAST(IF((`Factures`.`TaxableTotal`)<>(`Factures`.`MontantTotal`), CONCAT(FORMAT((`Factures`.`TaxableTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_TaxableTotalDedit`,
  CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_HonTotal`,
  IF(SUM(`Factures`.`HonTotal`) < 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalCredit`,
  IF(SUM(`Factures`.`HonTotal`) > 0, CAST(IF(SUM(`Factures`.`HonTotal`)<>0, CONCAT(FORMAT(SUM(`Factures`.`HonTotal`),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_HonTotalDedit`,
  CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2) <>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8) AS `FA_FDMontant`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) < 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantCredit`,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2) > 0,CAST(IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, CONCAT(FORMAT(ROUND(SUM(`Factures`.`FDMontant`),2),2),' $'),'') AS CHAR CHARSET utf8),'') AS `FA_FDMontantDedit`,
  CAST(CONCAT(SUM(`Factures`.`IntM`),' %') AS CHAR CHARSET utf8) AS `FA_IntMP`,
  CAST(CONCAT(SUM(`Factures`.`IntA`),' %') AS CHAR CHARSET utf8) AS `FA_IntAP`,
  `Factures`.`IntM`                   AS `FA_IntM`,
  `Factures`.`IntA`                   AS `FA_IntA`,
  `Factures`.`DatePremierCheque`      AS `FA_DatePremierCheque`,
  `Factures`.`OptionPaiment`          AS `FA_OptionPaiment`,
  `Factures`.`OptionHon`              AS `FA_OptionHon`,
  `Factures`.`OptionAcompte`          AS `FA_OptionAcompte`,
  `Factures`.`Commentaire`            AS `FA_Commentaire`,
  `Factures`.`Notes`                  AS `FA_Notes`,
  `Factures`.`Memo`                   AS `FA_Memo`,
  `Factures`.`NomCourtier`            AS `FA_NomCourtier`,
  `Factures`.`RueCourtier`            AS `FA_RueCourtier`,
  `Factures`.`VilleCourtier`          AS `FA_VilleCourtier`,
  `Factures`.`MessageEnteteCourtier`  AS `FA_MessageEnteteCourtier`,
  `Factures`.`FaxCourtier`            AS `FA_FaxCourtier`,
  `Factures`.`TelCourtier`            AS `FA_TelCourtier`,
  `Factures`.`TelSansFraisCourtier`   AS `FA_TelSansFraisCourtier`,
  IFNULL(`Factures`.`NePasCorriger`,FALSE)	AS `FA_NePasCorriger`,
  TRIM(`Factures`.`AttDe`)                  AS `FA_AttDe`,
  TRIM(`Factures`.`Nom`)                    AS `FA_Nom`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutClient`,'')),' ',TRIM(`Factures`.`Nom`)))   AS `FA_SalutEtNom`,
  TRIM(`Factures`.`Rue`)                    AS `FA_Rue`,
  TRIM(`Factures`.`Ville`)                  AS `FA_Ville`,
  TRIM(`Factures`.`Province`)               AS `FA_Province`,
  TRIM(CONCAT(TRIM(IFNULL(`Factures`.`Ville`,'')),' ',TRIM(IFNULL(`Factures`.`Province`,'')))) AS `FA_VilleProv`,
  TRIM(`Factures`.`CodePostal`)             AS `FA_CodePostal`,
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, 
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')))),
  TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) AS VilProvCPNorme, 
  IF(CHAR_LENGTH(TRIM(CONCAT(TRIM(IFNULL(Factures.`Ville`,'')),' ',TRIM(IFNULL(Factures.`Province`,'')),' ',TRIM(IFNULL(Factures.`CodePostal`,''))))) > 40, TRIM(IFNULL(Factures.`CodePostal`,'')),'') AS CPNorme, 
  TRIM(`Factures`.`NomAssure`)              AS `FA_NomAssure`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(`Factures`.`NomAssure`))     AS `FA_NomAssureIfDiff`,
  IF(TRIM(Factures.Nom) = TRIM(`Factures`.`NomAssure`),'',TRIM(CONCAT(TRIM(IFNULL(`Factures`.`SalutAssure`,'')),' ',TRIM(`Factures`.`NomAssure`))))   AS `FA_SalutEtNomAssure`,
  CAST(CONCAT('C',`Factures`.`FkFicheClient`,'P',`Factures`.`PKPolice`) AS CHAR CHARSET utf8)            AS `Reference`,
  ''                                  AS `Logo_Facture`,
  ''				                   AS `Logo2_Facture`,
  ''                                  AS `InfoVersementBloc`,
  `Succursales`.`NomCourtFR`          AS `SU_NomCourt_FR`,
  `Succursales`.`NomCourtEN`          AS `SU_NomCourt_EN`,
  `Succursales`.`NomLongFR`           AS `SU_NomLong_FR`,
  `Succursales`.`NomLongEN`           AS `SU_NomLong_EN`,
  `Succursales`.`Adresse1`            AS `SU_Adresse1`,
  `Succursales`.`Adresse2`            AS `SU_Adresse2`,
  `Succursales`.`MsgEnTeteFR`         AS `SU_MsgEnTete_FR`,
  `Succursales`.`MsgEnTeteEN`         AS `SU_MsgEnTete_EN`,
  `Succursales`.`TelBurreau`          AS `SU_TelBurreau`,
  `Succursales`.`TelFax`              AS `SU_TelFax`,
  `Succursales`.`TelSansFrais`        AS `SU_TelSansFrais`,
  `Succursales`.`Courriel`            AS `SU_Courriel`,
  `Succursales`.`Website`             AS `SU_Website`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtFR` ORDER BY `G`.`DescCourtFR` ASC SEPARATOR ' / ') AS `G_DescCourt_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescCourtEN` ORDER BY `G`.`DescCourtEN` ASC SEPARATOR ' / ') AS `G_DescCourt_EN`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongFR` ORDER BY `G`.`DescLongFR` ASC SEPARATOR ' / ') AS `G_DescLong_FR`,
  GROUP_CONCAT(DISTINCT `G`.`DescLongEN` ORDER BY `G`.`DescLongEN` ASC SEPARATOR ' / ') AS `G_DescLong_EN`,
  GROUP_CONCAT(DISTINCT `DP`.`Code` ORDER BY `DP`.`Code` ASC SEPARATOR ' / ') AS `DP_Code`,
  GROUP_CONCAT(DISTINCT `DP`.`Nom` ORDER BY `DP`.`Nom` ASC SEPARATOR ' / ') AS `DP_Nom`,
  GROUP_CONCAT(DISTINCT `TP`.`TextFR` ORDER BY `TP`.`TextFR` ASC SEPARATOR ' / ') AS `TP_Text_FR`,
  GROUP_CONCAT(DISTINCT `TP`.`TextEN` ORDER BY `TP`.`TextEN` ASC SEPARATOR ' / ') AS `TP_Text_EN`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,5,'0')) AS CHAR CHARSET utf8) AS `CodeBank_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,5,'0') AS CHAR CHARSET utf8) AS `CodeBank_Cli`,
  CAST(CONCAT(`Succursales`.`Code`,LPAD(`Factures`.`FkFicheClient`,7,'0')) AS CHAR CHARSET utf8) AS `CodeBank7_SucCli`,
  CAST(LPAD(`Factures`.`FkFicheClient`,7,'0') AS CHAR CHARSET utf8) AS `CodeBank7_Cli`,
  'Police No:' AS str_PolNo_FR,
  'Policy No:' AS str_PolNo_EN,
  'TPA' AS str_TPA_FR,
  'TPA' AS str_TPA_EN,
  'Taxable' AS str_Taxable_FR,
  'Taxable' AS str_Taxable_EN,
  'Annuel' AS str_Annuel_FR,
  'Annual' AS str_Annuel_EN,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonFR,'') AS str_Hon_FR,
  IF(SUM(`Factures`.`HonTotal`)<>0, C.FactHonEN,'') AS str_Hon_EN,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisFR,'') AS str_Frais_FR,
  IF(ROUND(SUM(`Factures`.`FDMontant`),2)<>0, C.FactFraisEN,'') AS str_Frais_EN,
  C.FactNotifFR AS str_Notice_FR,
  C.FactNotifEN AS str_Notice_EN,
  C.OptionVersement_FR,
  C.OptionVersement_EN,
  C.SoldeAnterieurEN AS SoldeAnterieurTexte_EN,
  C.SoldeAnterieurFR AS SoldeAnterieurTexte_FR,
  C.NouveauSoldeEN AS NouveauSoldeTexte_EN,
  C.NouveauSoldeFR AS NouveauSoldeTexte_FR,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenFR` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenFR` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_FR`,
  GROUP_CONCAT(DISTINCT `Cie`.`NomMoyenEN` ORDER BY Pol.IsMaster DESC, `Cie`.`NomMoyenEN` ASC SEPARATOR ' / ') AS `CIE_NomMoyen_EN`,
  Employe.Nom AS EmployerNom,
  Employe.Prenom AS EmployerPrenom,
  CONCAT(Employe.Nom,', ', Employe.Prenom) AS EmployerNomPrenom,
  CONCAT(Employe.Prenom, ' ', Employe.Nom) AS EmployerPrenomNom,
  Producteur.Nom AS ProducteurNom,
  Producteur.Prenom AS ProducteurPrenom,
  CONCAT(Producteur.Nom,', ', Producteur.Prenom) AS ProducteurNomPrenom,
  CONCAT(Producteur.Prenom, ' ', Producteur.Nom) AS ProducteurPrenomNom,
  'Acompte' AS str_Acompte_FR,
  'down payment' AS str_Acompte_EN,  'Code Bancaire' AS str_CodeBank_FR,  'Bank Code' AS str_CodeBank_EN"" ;
  
  SET pRequete = 'FROM `Factures`
        LEFT JOIN `Succursales`
               ON `Factures`.`FKSucc` = `Succursales`.`ID`
        LEFT JOIN `Genres` `G`
               ON `Factures`.`FKGenre` = `G`.`PKGenre`
        LEFT JOIN `DroitProducteurs` `DP`
               ON `Factures`.`FKProducteur` = `DP`.`PKDroitProducteur`
        LEFT JOIN `LstMode` `TP`
               ON `Factures`.`TypePol` = `TP`.`CodeFR`
               OR `Factures`.`TypePol` = `TP`.`PKMode`
        LEFT JOIN `Modules` `MD`
               ON `Factures`.`Module` = `MD`.`PkModule`
        LEFT JOIN `LstCodeSousCodes` `CO`
               ON `Factures`.`Code` = `CO`.`Code`
              AND `Factures`.`SousCode` = `CO`.`SousCode`
        LEFT JOIN Polices AS Pol 
               ON Factures.FkFicheClient = Pol.FKFicheClient
               AND Factures.PKPolice = Pol.PoliceNum
        LEFT JOIN CieDetails AS Cie 
               ON Pol.FKCie = Cie.PKCieDetail
        LEFT JOIN Cabinets AS C
               ON C.ID = Factures.FKCabinet
        LEFT JOIN Employers Employe ON Employe.PKEmployer = Factures.PKUser
        LEFT JOIN Employers Producteur ON Producteur.PKEmployer = Factures.FKProducteur' ;
  IF TRIM(pChamps) = """" 
  THEN SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  ELSE SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;
  END IF ;
  PREPARE stmt FROM @pRequete ;
  EXECUTE stmt ;
END"
    ' Registers the invoice merge procedure.
    AddToDictio("SP_V_FactureInfo", R)

    ' Label texts for the previous and new balance lines. SP_V_FactureInfo reads them through the
    ' Cabinets join on FKCabinet.
    G_DBConnection.AddColumnToTable("Cabinets", "SoldeAnterieurFR", "ALTER TABLE `Cabinets`   
  ADD COLUMN `SoldeAnterieurFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `OptionVersement_EN`,
  ADD COLUMN `SoldeAnterieurEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SoldeAnterieurFR`,
  ADD COLUMN `NouveauSoldeFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SoldeAnterieurEN`,
  ADD COLUMN `NouveauSoldeEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NouveauSoldeFR`;", True, "DATABASE()")

    ' Sets CodeXML to a nullable VARCHAR(50) in utf8 with utf8_unicode_ci.
    G_DBConnection.AlterColumnToTable("CommCouvertureType", "CodeXML", "VARCHAR(50)", "ALTER TABLE `CommCouvertureType` CHANGE `CodeXML` `CodeXML` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

    ' Realigns each 'PK-value' code with the CodeCSIOXML row whose key is the text before the
    ' first dash. For '125-ABC', INSTR gives 4 and SUBSTRING(Code,1,3) gives '125'. If row 125 now
    ' holds 'ABD', the code becomes '125-ABD'. Codes that already agree are excluded by the WHERE.
    ' A code without a dash gives INSTR 0, and SUBSTRING(Code,1,-1) is ''. That compares as 0, so
    ' it matches only a row whose key is 0. The inner JOIN leaves codes with no matching row as
    ' they are.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE `CommCouvertures` AS CC
JOIN EvrorenPublic.`CodeCSIOXML` CCX
  ON CCX.`PKCodeCSIOXML` = SUBSTRING(CC.`Code`,1,INSTR(CC.`Code`,'-')-1)
SET CC.`Code` = CONCAT(CCX.`PKCodeCSIOXML`,'-',CCX.`XML CodeValue`)
WHERE CONCAT(CCX.`PKCodeCSIOXML`,'-',CCX.`XML CodeValue`) <> CC.`Code`;")

    ' Same realignment for CodeXML. Although this is a LEFT JOIN, a code with no matching row
    ' makes CONCAT return NULL. The <> test is then NULL, so that row is not updated either.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE `CommCouvertureType` AS CC
LEFT JOIN EvrorenPublic.`CodeCSIOXML` CCX
  ON CCX.`PKCodeCSIOXML` = SUBSTRING(CC.`CodeXML`,1,INSTR(CC.`CodeXML`,'-')-1)
SET CC.`CodeXML` = CONCAT(CCX.`PKCodeCSIOXML`,'-',CCX.`XML CodeValue`)
WHERE CONCAT(CCX.`PKCodeCSIOXML`,'-',CCX.`XML CodeValue`) <> CC.`CodeXML`;")

  End Sub


End Module
