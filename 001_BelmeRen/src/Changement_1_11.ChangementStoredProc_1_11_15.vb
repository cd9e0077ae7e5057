Partial Public Module Changement_1_11
    ''' <summary>
    ''' Fills one Routine value per stored procedure and passes each to AddToDictio under its
    ''' procedure name: SP_V_FicheClientDetail first, then SP_V_HistoriqueSomme. Both bodies follow
    ''' the same pattern. A default column list and a fixed FROM/JOIN clause are held in local TEXT
    ''' variables. The caller's arguments are pasted around them, and the assembled text runs as a
    ''' prepared statement. Inside the VB string literals each doubled quote becomes one double
    ''' quote in the SQL, so those mark MySQL string literals while backticks mark identifiers.
    ''' </summary>
    Private Sub ChangementStoredProc_1_11_15()
        ' The same variable is filled for both procedures. Starting from Nothing gives every field
        ' its default value. The variable is reset the same way before the second procedure, so
        ' that procedure inherits no text or settings from the first.
        Dim Routine As mEvroren.Routine = Nothing
        Routine.ChangeTab = False

        ' Marks the text as a stored-procedure body that builds its query at run time. When
        ' pChamps is blank after TRIM, the stored default column list is used. Otherwise the
        ' caller's list replaces it entirely, so a custom list must name its columns through the
        ' aliases of the fixed FROM clause (FC, C, A, E, M, S, Cab and the rest). The assembled
        ' text goes into the session variable @pRequete because PREPARE accepts only a literal or
        ' a user variable, and EXECUTE returns the result set to the caller.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' The four TEXT arguments are pasted verbatim, one space apart, in the order column list,
        ' FROM clause, pWhere, pGroup, pOrder. No keyword is added, so callers include WHERE,
        ' GROUP BY and ORDER BY themselves, and an empty string leaves that part out. Example:
        ' pWhere 'WHERE FC.PKFicheClient = 5' with the other three '' yields 'Select <default
        ' columns> FROM ... WHERE FC.PKFicheClient = 5'. A NULL argument makes CONCAT return NULL,
        ' and a NULL pChamps also fails the TRIM test, so pass empty strings rather than NULL.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Default columns carry a source prefix (FC_, Cli_, ASS_, E_, Suc_, Cab_ and so on) so
        ' same-named fields of different tables stay apart. CCL_Desc* takes DescFR/DescEN when the
        ' client type is 'Personnel', the Comm variants otherwise, and '' when nothing joins.
        ' Owner joins on ABS(FKEmployerOuvertPar), so -12 finds employer 12, and Owner_Name then
        ' gets a fixed suffix. ASS_NomCompletSiDiff is '' when FKClient equals FKAssure.
        ' Cli_Conjoint lists, comma-separated, clients of the same fiche with FKRelIndividu 3.
        ' ImageBackColor is '255,255,255,0' when NbImages is above zero, otherwise
        ' '255,255,255,255'.
        Routine.RoutineDefinition =
           "BEGIN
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
	    IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescFR, CCL.DescCommFR),'')                                    AS `CCL_DescFR`,
	    IFNULL(IF(C.TypeClient = 'Personnel',CCL.DescEN, CCL.DescCommEN),'')									AS `CCL_DescEN`,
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
       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                              
       AS `Cli_Rue`,
       `C`.`App`                                                                                               AS `Cli_App`,
       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`,
       `C`.`Ville`                                                                                             AS `Cli_Ville`,
       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`,
       `C`.`Province`                                                                                          AS `Cli_Province`,
       `C`.`Pays`                                                                                              AS `Cli_Pays`,
       TRIM(CONCAT(TRIM(IFNULL(`C`.`Ville`,'')),' ',TRIM(IFNULL(`C`.`Province`,''))))                          AS `Cli_VilleProv`,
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
						  ON Sol.PKSolicitation = FC.`Solicitation`
						LEFT JOIN ClientCommunicationList AS CCL
						  ON CCL.PKClientCommunicationList = FC.FKClientCommunicationList"";
                   
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        END IF;
          
  PREPARE stmt FROM @pRequete;
  EXECUTE stmt;
END"

        ' Passes the finished routine to AddToDictio as SP_V_FicheClientDetail. In its column
        ' list, the Interet, HonProf and TPA descriptions come from CodeNonCSIO subqueries in
        ' group 'YN', and the Antecedents, Contrat, Annule and Consentement ones from group
        ' 'YNNA'; each is NULL when the code has no row. Suc_Adresse1 falls back to S.Adresse1
        ' only when Rue and APP are both empty or NULL. Sol_Desc* show the raw FC.Solicitation
        ' when no Solicitation row joins. Every join is LEFT, so a fiche with no client, insured
        ' or branch still returns, with those columns NULL.
        AddToDictio("SP_V_FicheClientDetail", Routine)

        ' Clears every field before the second procedure is described, so its RoutineDefinition
        ' and settings start again from defaults instead of keeping the first procedure's values.
        Routine = Nothing
        ' Set again because the reset above returned it to its default.
        Routine.ChangeTab = False

        ' The second procedure has the same kind, the same four-argument signature and the same
        ' run-time assembly. A blank pChamps selects the default list, and pWhere, pGroup and
        ' pOrder are appended verbatim in that order.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' Here pGroup matters more, because the default list mixes SUM and GROUP_CONCAT with plain
        ' Operation columns. The totals therefore cover each group that the caller's GROUP BY
        ' defines, or all matched rows at once when pGroup is empty. TauxComiUsed lists the
        ' distinct rates in a group, taking NewTauxComiComp where set and TauxComiComp otherwise,
        ' so rows whose rates resolve to 5, 5 and 7 give 5 and 7 once each.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Debit and Credit split one signed total T = S + SUM(Honoraire) + SUM(FDMontant). S is
        ' SUM(MontantBrut) + SUM(MontantTaxe), except 0 for excluded rows: TypePol 'D' with Code
        ' N, P, Q, R, X, A or DEP, or Code ACP or PRE. Debit shows T as DECIMAL(12,2) when T is at
        ' least 0.00000001, and Credit shows -T when T is at most -0.00000001. Both are NULL
        ' otherwise, and for Code DUP or excluded rows. Example: Brut 100, Taxe 15, Honoraire 10,
        ' FD 0 gives Debit 125.00; Brut -50, Taxe -7.5 gives Credit 57.50.
        Routine.RoutineDefinition =
           "BEGIN 
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 
 
SET pChampsDefault = ""  
`O`.`PkOperation`         AS `PkOperation`, 
`O`.`FKClient`            AS `FKClient`, 
`O`.`Reference`           AS `Reference`, 
`O`.`FKCabinet`		  AS `FKCabinet`,
`O`.`FKClasse`		  AS `FKClasse`,
`O`.`FKGenre`		  AS `FKGenre`,
`O`.`FKCie`		  AS `FKCie`,
`O`.`FKFinancier`	  AS `FKFinancier`,
`O`.`Periode`		  AS `Periode`,
SUM(`O`.`MontantBrut`)    AS `MontantBrut`, 
SUM(`O`.`MontantTaxe`)    AS `MontantTaxe`, 
`O`.`NumOperation`        AS `NumOperation`, 
`O`.`PkProducteur`        AS `PkProducteur`, 
`O`.`RenversementNumOper` AS `RenversementNumOper`, 
`O`.`Renverse`            AS `Renverse`, 
`O`.`Code`                AS `Code`, 
`O`.`SousCode`            AS `SousCode`, 
`O`.`FKTAF`               AS `FKTAF`, 
`O`.`FKSuccursale`        AS `Succursale`, 
`O`.`FKModule`            AS `Module`, 
`O`.`RaisonCode`          AS `RaisonCode`,
GROUP_CONCAT(DISTINCT IFNULL(O.NewTauxComiComp,O.TauxComiComp)) AS TauxComiUsed, 
`LCS`.`DescFR`            AS `DescFR`, 
`LCS`.`DescEN`            AS `DescEN`, 
CAST(`O`.`DateEff` AS DATE) AS `DateEff`, 
`O`.`NoFacture`           AS `Fact/Ojc`, 
CAST(`O`.`DateOp` AS DATE) AS `DateOp`, 
`O`.`NoIARD`              AS `Police`, 
`O`.`FkPolice`            AS `Num`, 
CONCAT(`C`.`DescCourtFR`,'-',`G`.`DescCourtFR`) AS `GenreFR`, 
CONCAT(`C`.`DescCourtEN`,'-',`G`.`DescCourtEN`) AS `GenreEN`, 
CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescFR`) AS `TransactionFR`, 
CONCAT(LPAD(CAST(`O`.`NumOperation` AS CHAR CHARSET utf8),4,'0'),' ',`LCS`.`DescEN`) AS `TransactionEN`, 
SUM(`O`.`NonTaxable`)     AS `NonTaxable`, 
SUM(`O`.`Honoraire`)      AS `Honoraire`, 
SUM(`O`.`FDMontant`)      AS `FDMontant`, 
IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) < 0.00000001) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) AS DECIMAL(12,2))) AS `Debit`, 
IF(((((((IF((`O`.`TypePol` = 'D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) > -(0.00000001)) OR `O`.`Code`='DUP' OR (`O`.`TypePol`='D' AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),NULL,CAST(((((((IF((`O`.`TypePol` = 'D'  AND O.Code IN ('N', 'P', 'Q', 'R', 'X', 'A','DEP')) OR O.Code IN ('ACP','PRE'),0,(SUM(`O`.`MontantBrut`) + SUM(`O`.`MontantTaxe`))) + SUM(`O`.`Honoraire`))))) + SUM(`O`.`FDMontant`)) * -(1)) AS DECIMAL(12,2))) AS `Credit`,
`O`.`TypePol`             AS `TypePol`, 
E.CodeUtil  AS E_Code,
CONCAT(IFNULL(E.Nom,''),', ', IFNULL(E.Prenom,'')) AS E_NomPrenom,
P.CodeUtil  AS P_Code,
CONCAT(IFNULL(P.Nom,''),', ', IFNULL(P.Prenom,'')) AS P_NomPrenom,
IF(NOT ISNULL(`O`.`FkDownload`) OR NOT ISNULL(`O`.`FKFinancementTransfertDetails`),'#','') AS `#` ""; 

SET pRequete = "" 
FROM `Operation` `O` 
LEFT JOIN `Genres` `G` 
  ON `O`.`FKGenre` = `G`.`PKGenre` 
LEFT JOIN `Classes` `C` 
  ON `O`.`FKClasse` = `C`.`PKClasse`
LEFT JOIN `LstCodeSousCodes` `LCS` 
  ON `O`.`Code` = `LCS`.`Code` 
  AND `O`.`SousCode` = `LCS`.`SousCode`
LEFT JOIN Employers AS E 
  ON E.PKEmployer = O.PKUser
LEFT JOIN Employers AS P 
  ON P.PKEmployer = O.PkProducteur"";

 IF TRIM(pChamps) = """" THEN 
  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 ELSE 
  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
 END IF;                     
 
 PREPARE stmt FROM @pRequete; 
 EXECUTE stmt; 
 END"

        ' Passes the second routine to AddToDictio as SP_V_HistoriqueSomme. TransactionFR/EN
        ' left-pad NumOperation with zeros to four characters before the description, so 7 becomes
        ' '0007 ' plus the text, and LPAD cuts longer numbers to their first four characters.
        ' GenreFR/EN and the Transaction labels become NULL when a joined description is missing,
        ' since CONCAT yields NULL on any NULL part. LCS must match on both Code and SousCode. E_
        ' columns describe the employer in PKUser and P_ columns the one in PkProducteur, giving
        ' ', ' when none joins. The '#' column holds '#' when FkDownload or
        ' FKFinancementTransfertDetails is set.
        AddToDictio("SP_V_HistoriqueSomme", Routine)

    End Sub
End Module
