Partial Module Changement_1_19

    ''' <summary>
    ''' Describes a stored procedure that returns client-file rows from FicheClient. Each row
    ''' carries the main client C, the insured A, spouse rows Con (FKRelIndividu = 3), employee,
    ''' module, branch, office, lookups and a count of FilesSansPapier rows. The two phone joins and
    ''' the spouse join multiply rows: a file whose client has 2 active numbers, whose insured has 3
    ''' and which has one spouse yields 6 joined rows, each client number appearing 3 times.
    ''' GROUP_CONCAT(DISTINCT ...) keeps each number once, and the default GROUP BY FC.PKFicheClient
    ''' folds the 6 rows back to one.
    ''' </summary>
    Private Sub UpdateFicheClientDetail()
        ' Built the same way as the policy routine in UpdatePoliceAvecAssur: the instance is
        ' filled completely before AddToDictio receives it on the last line.
        Dim r As New mEvroren.Routine

        ' Same ChangeTab value as UpdatePoliceAvecAssur uses.
        r.ChangeTab = False
        ' A stored procedure, because the body returns the result set of a prepared SELECT, which
        ' a MySQL function cannot do.
        r.RoutineType = e_RoutineType.StoredProc
        ' Positional TEXT parameters as in the policy procedure, pWhere, pOrder, pChamps, pGroup,
        ' each spliced in verbatim, e.g. "WHERE FC.PKFicheClient = 12" and "ORDER BY Cli_Nom".
        ' pWhere is applied before the select list, so it needs table columns, while pOrder may
        ' use select aliases. Only pChamps is trimmed before its blank test, and an empty pGroup
        ' becomes GROUP BY FC.PKFicheClient. A NULL argument makes CONCAT yield NULL, so PREPARE
        ' fails. A custom pChamps that keeps the Cli_Conjoint or Cli_ToutClient subqueries must
        ' also keep FC_PKFicheClient, the alias they correlate through.
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' In the SQL body, each doubled quote in the VB literal stands for one quote.
        ' CLI_CodeBancaire is LPAD(PKFicheClient,5,'0'), so 42 gives '00042' and 123456 is cut to
        ' '12345', and CLI_CodeBancaireSuc puts the branch code in front. Cli_Conj_NomComplet adds
        ' ' & ' only when a spouse row joined, and the outer TRIM drops the trailing space left by
        ' empty spouse parts. Owner is joined on ABS(FKEmployerOuvertPar), and a negative value
        ' appends a fixed suffix to Owner_Name. Each scalar CodeNonCSIO lookup (groups 'YN' and
        ' 'YNNA') must match at most one row, or the query fails.
        r.RoutineDefinition = "BEGIN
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
	   LPAD(FC.PKFicheClient,5,'0') 																				   AS CLI_CodeBancaire,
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
       TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ', TRIM(IFNULL(C.Nom,''))))                                    AS `Cli_NomComplet`,
       GROUP_CONCAT(DISTINCT IF(PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number), NULL)) AS Cli_MainNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 1 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_HomeNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 2 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_FaxNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 3 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_WorkNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 4 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_MobileNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 5 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_PagerNumber,
       GROUP_CONCAT(DISTINCT IF(PNCli.FKPhoneNumberType = 6 AND NOT PNCli.Main, IFNULL(PNCli.NumberFormated,PNCli.Number),NULL)) AS Cli_InternationalNumber,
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
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Rue`,'') ),' ',TRIM(IFNULL(`C`.`App`,''))))                                                      AS `Cli_Rue`,
       `C`.`App`                                                                                               AS `Cli_App`,
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,
       `C`.`Ville`                                                                                             AS `Cli_Ville`,
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,
       `C`.`Province`                                                                                          AS `Cli_Province`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,
	    TRIM(CONCAT(TRIM(IFNULL(`C`.`RueSec`,'')),' ',TRIM(IFNULL(`C`.`AppSec`,''))))                           AS `Cli_RueSec`,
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
       GROUP_CONCAT(DISTINCT IF(PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number), NULL)) AS Assu_MainNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 1 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_HomeNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 2 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_FaxNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 3 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_WorkNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 4 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_MobileNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 5 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_PagerNumber,
       GROUP_CONCAT(DISTINCT IF(PNAssu.FKPhoneNumberType = 6 AND NOT PNAssu.Main, IFNULL(PNAssu.NumberFormated,PNAssu.Number),NULL)) AS Assu_InternationalNumber,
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
       `M`.`Nom`		                                                                                        AS M_Nom, 
       `M`.`Rue`		                                                                                        AS M_Rue, 
       `M`.`Ville`		                                                                                        AS M_Ville, 
       `M`.`CPostal`	                                                                                        AS M_CPostal, 
       `M`.`Province`	                                                                                        AS M_Province, 
       `M`.`Contact`	                                                                                        AS M_Contact, 
       `M`.`Courriel`		                                                                                    AS M_Courriel, 
       `M`.`Telephone`		                                                                                    AS M_Telephone, 
       `M`.`Commentaire`	                                                                                    AS M_Commentaire, 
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
       `S`.`TauxInteret`										                                                AS `Suc_TauxInteret`,
       `S`.`FrequenceInteret`										                                            AS `Suc_FrequenceInteret`,
       `S`.`Seuil`											                                                    AS `Suc_Seuil`,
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
        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`,
       (SELECT GROUP_CONCAT(DISTINCT TRIM(CONCAT(CliT.Prenom, ' ', CliT.Nom)) SEPARATOR ' & ') FROM Clients AS CliT WHERE CliT.Active AND CliT.FKFicheClient=FC_PKFicheClient GROUP BY CliT.FKFicheClient)  AS `Cli_ToutClient`"";

        SET pRequete = ""FROM `FicheClient` `FC`
                        LEFT JOIN `Clients` `C`
                          ON `FC`.`FKClient` = `C`.`PKClient`
						LEFT JOIN PhoneNumber AS PNCli
						  ON PNCli.`FKClient` = C.`PKClient`
						  AND PNCli.`Actif`
						LEFT JOIN PhoneNumberType AS PNTCli
						  ON PNTCli.`PKPhoneNumberType` = PNCli.`FKPhoneNumberType`
                        LEFT JOIN `Clients` `A`
                          ON `FC`.`FKAssure` = `A`.`PKClient`
						LEFT JOIN PhoneNumber AS PNAssu
						  ON PNAssu.`FKClient` = A.`PKClient`
						  AND PNAssu.`Actif`
						LEFT JOIN PhoneNumberType AS PNTAssu
						  ON PNTAssu.`PKPhoneNumberType` = PNAssu.`FKPhoneNumberType`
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
	IF pGroup = """" THEN
		SET pGroup = ""GROUP BY FC.PKFicheClient"";
	END IF;

	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
    ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
    END IF;

  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' The definition starts at BEGIN without a name, so the procedure's name is supplied only
        ' here, passed to AddToDictio together with the routine object.
        AddToDictio("SP_V_FicheClientDetail", r)

    End Sub

End Module
