Partial Public Module Changement_1_09
    Private Sub ChangementStoreProc_1_9_66()
        ' Reused for all three routines. Each block starts with New Routine, so the object already
        ' passed to AddToDictio is never changed by the property assignments of the next block.
        Dim c As Routine

        ' The base table here is FicheClient (alias FC), and every other table is attached with
        ' LEFT JOIN. Each FC row that passes pWhere therefore comes back even when a referenced
        ' row has no match, with NULL in that table's columns. Clients is joined twice: C on
        ' FC.FKClient and A on FC.FKAssure. Employers is also joined twice: E on FC.FKEmploye and
        ' Owner on ABS(FC.FKEmployerOuvertPar). The ABS lets a negative stored value still find
        ' its employee. Both -12 and 12 join employee 12, but only -12 makes Owner_Name add the
        ' parenthesized suffix after the name.
        c = New Routine
        ' Each *_DescFR and *_DescEN column is a correlated subquery on EvrorenPublic.CodeNonCSIO,
        ' matched on Code and on Groupe. Groupe is 'YN' for FC.Interet, HonProf and TPA, and
        ' 'YNNA' for C.Antecedents, Contrat, Annule and Consentement. No match yields NULL. Two
        ' matching rows make the whole statement fail with a "subquery returns more than one row"
        ' error, so each (Groupe, Code) pair has to be unique. NbImages counts FilesSansPapier
        ' rows with the same cabinet, branch and FicheClient and Assigned = 'FKFicheClient'.
        ' ImageBackColor runs the same count again and returns the first string when it is above
        ' zero, the second otherwise.
        c.RoutineType = e_RoutineType.StoredProc
        ' Parameters are declared as pWhere, pOrder, pChamps, pGroup, but the query is assembled
        ' as pChamps, FROM, pWhere, pGroup, pOrder, so a positional CALL must follow the declared
        ' order. Each value is pasted in verbatim with one space on each side, so the caller
        ' writes the WHERE, GROUP BY and ORDER BY keywords itself. Example: ('WHERE
        ' FC.PKFicheClient = 5', 'ORDER BY FC.Reference', '', '') builds "Select <defaults> FROM
        ' ... WHERE FC.PKFicheClient = 5  ORDER BY FC.Reference". A NULL in any of the four makes
        ' CONCAT return NULL, so empty strings are the way to leave a clause out.
        c.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' In this VB string each doubled quote becomes one double quote in SQL. That quote
        ' delimits the text stored in pChampsDefault and pRequete, which MySQL reads as a string
        ' unless ANSI_QUOTES is on. The SQL literals inside use single quotes so they nest. Each
        ' vbTab adds whitespace between fragments, keeping tokens apart where a fragment has no
        ' space at its edge. Derived columns trim and join parts. With S.Rue and S.APP both NULL,
        ' TRIM(CONCAT('',' ','')) is '', so Suc_Adresse1 falls back to S.Adresse1.
        ' ASS_NomCompletSiDiff is '' when FKClient equals FKAssure or either is NULL.
        c.RoutineDefinition = "BEGIN" &
            vbTab & " DECLARE pRequete TEXT;" &
            vbTab & " DECLARE pChampsDefault TEXT;" &
            vbTab & " " &
            vbTab & " SET pChampsDefault =""`FC`.`PKFicheClient`                                                                     AS `FC_PKFicheClient`," &
            vbTab & "       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`," &
            vbTab & "       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`," &
            vbTab & "       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`," &
            vbTab & "       `FC`.`FKModule`                                                                                         AS `FC_FKModule`," &
            vbTab & "       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`," &
            vbTab & "       `FC`.`FKClient`                                                                                         AS `FC_FKClient`," &
            vbTab & "       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`," &
            vbTab & "       `FC`.`Reference`                                                                                        AS `FC_Reference`," &
            vbTab & "       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`," &
            vbTab & "       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`," &
            vbTab & "       `FC`.`Interet`                                                                                          AS `FC_Interet`," &
            vbTab & "       `FC`.`HonProf`                                                                                          AS `FC_HonProf`," &
            vbTab & "       `FC`.`TPA`                                                                                              AS `FC_TPA`," &
            vbTab & "       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`," &
            vbTab & "       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`," &
            vbTab & "       `C`.`PKClient`                                                                                          AS `Cli_PKClient`," &
            vbTab & "       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`," &
            vbTab & "       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`," &
            vbTab & "       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`," &
            vbTab & "       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`," &
            vbTab & "       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`," &
            vbTab & "       `C`.`Nom`                                                                                               AS `Cli_Nom`," &
            vbTab & "       `C`.`Prenom`                                                                                            AS `Cli_Prenom`," &
            vbTab & "       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`," &
            vbTab & "       `C`.`TelCell`                                                                                           AS `Cli_TelCell`," &
            vbTab & "       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`," &
            vbTab & "       `C`.`Telephone`                                                                                         AS `Cli_Telephone`," &
            vbTab & "       `C`.`Sexe`                                                                                              AS `Cli_Sexe`," &
            vbTab & "       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`," &
            vbTab & "       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`," &
            vbTab & "       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`," &
            vbTab & "       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`," &
            vbTab & "       LOWER(CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinF`," &
            vbTab & "       LOWER(CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y'))) AS `Cli_DateNaissanceMinA`," &
            vbTab & "       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`," &
            vbTab & "       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`," &
            vbTab & "       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`," &
            vbTab & "       LOWER(`datedlk`(`C`.`DateNaissance`, 0))                                                                AS `Cli_DateNaissanceMinFR`," &
            vbTab & "       LOWER(`datedlk`(`C`.`DateNaissance`, 1))                                                                AS `Cli_DateNaissanceMinEN`," &
            vbTab & "       `C`.`Occupation`                                                                                        AS `Cli_Occupation`," &
            vbTab & "       `C`.`Employeur`                                                                                         AS `Cli_Employeur`," &
            vbTab & "       `C`.`Adresse`                                                                                           AS `Cli_Adresse`," &
            vbTab & "       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                              " &
            vbTab & "       AS `Cli_Rue`," &
            vbTab & "       `C`.`App`                                                                                               AS `Cli_App`," &
            vbTab & "       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`," &
            vbTab & "       `C`.`Ville`                                                                                             AS `Cli_Ville`," &
            vbTab & "       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`," &
            vbTab & "       `C`.`Province`                                                                                          AS `Cli_Province`," &
            vbTab & "       `C`.`Pays`                                                                                              AS `Cli_Pays`," &
            vbTab & "       TRIM(CONCAT(TRIM(`C`.`Ville` ),', ',TRIM(`C`.`Province`)))                                              AS `Cli_VilleProv`," &
            vbTab & "       `C`.`Courriel`                                                                                          AS `Cli_Courriel`," &
            vbTab & "       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`," &
            vbTab & "       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`," &
            vbTab & "       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`," &
            vbTab & "       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`," &
            vbTab & "       `C`.`Contrat`                                                                                           AS `Cli_Contrat`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`," &
            vbTab & "       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`," &
            vbTab & "       `C`.`Annule`                                                                                            AS `Cli_Annule`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`," &
            vbTab & "       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`," &
            vbTab & "       `C`.`Consentement`                                                                                      AS `Cli_Consentement`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`," &
            vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" &
            vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" &
            vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" &
            vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`," &
            vbTab & "       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`," &
            vbTab & "       `C`.`AttDe`                                                                                             AS `Cli_AttDe`," &
            vbTab & "       `C`.`Remarque`                                                                                             AS `Cli_Remarque`," &
            vbTab & "       `A`.`PKClient`                                                                                          AS `ASS_PKClient`," &
            vbTab & "       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`," &
            vbTab & "       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`," &
            vbTab & "       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`," &
            vbTab & "       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`," &
            vbTab & "       `A`.`Nom`                                                                                               AS `ASS_Nom`,       " &
            vbTab & "       `A`.`Prenom`                                                                                            AS `ASS_Prenom`," &
            vbTab & "       `A`.`TelCell`                                                                                           AS `ASS_TelCell`," &
            vbTab & "       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`," &
            vbTab & "       `A`.`Telephone`                                                                                         AS `ASS_Telephone`," &
            vbTab & "       `A`.`Sexe`                                                                                              AS `ASS_Sexe`," &
            vbTab & "       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`," &
            vbTab & "       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`," &
            vbTab & "       `A`.`Occupation`                                                                                        AS `ASS_Occupation`," &
            vbTab & "       `A`.`Employeur`                                                                                         AS `ASS_Employeur`," &
            vbTab & "       `A`.`Adresse`                                                                                           AS `ASS_Adresse`," &
            vbTab & "       `A`.`Rue`                                                                                               AS `ASS_Rue`," &
            vbTab & "       `A`.`App`                                                                                               AS `ASS_App`," &
            vbTab & "       `A`.`Ville`                                                                                             AS `ASS_Ville`," &
            vbTab & "       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`," &
            vbTab & "       `A`.`Province`                                                                                          AS `ASS_Province`," &
            vbTab & "       `A`.`Pays`                                                                                              AS `ASS_Pays`," &
            vbTab & "       `A`.`Courriel`                                                                                          AS `ASS_Courriel`," &
            vbTab & "       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`," &
            vbTab & "       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`," &
            vbTab & "       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`," &
            vbTab & "       `A`.`Contrat`                                                                                           AS `ASS_Contrat`," &
            vbTab & "       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`," &
            vbTab & "       `A`.`Annule`                                                                                            AS `ASS_Annule`," &
            vbTab & "       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`," &
            vbTab & "       `A`.`Consentement`                                                                                      AS `ASS_Consentement`," &
            vbTab & "       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`," &
            vbTab & "       `A`.`AttDe`                                                                                             AS `ASS_AttDe`," &
            vbTab & "       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`," &
            vbTab & "       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`," &
            vbTab & "       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`," &
            vbTab & "       `E`.`Prenom`                                                                                            AS `E_Prenom`," &
            vbTab & "       `E`.`Nom`                                                                                               AS `E_Nom`," &
            vbTab & "       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`," &
            vbTab & "       `E`.`Image`                                                                                             AS `E_Image`," &
            vbTab & "       `E`.`Langue`                                                                                            AS `E_Langue`," &
            vbTab & "       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`," &
            vbTab & "       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`," &
            vbTab & "       `E`.`Email`                                                                                             AS `E_Email`," &
            vbTab & "       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`," &
            vbTab & "       `M`.`PkModule`                                                                                          AS `M_PkModule`," &
            vbTab & "       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`," &
            vbTab & "       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`," &
            vbTab & "       `M`.`CodeModule`                                                                                        AS `M_CodeModule`," &
            vbTab & "       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`," &
            vbTab & "       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`," &
            vbTab & "       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`," &
            vbTab & "       `S`.`ID`                                                                                                AS `Suc_ID`," &
            vbTab & "       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`," &
            vbTab & "       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`," &
            vbTab & "       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`," &
            vbTab & "       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`," &
            vbTab & "       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`," &
            vbTab & "       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  " &
            vbTab & "       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  " &
            vbTab & "       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`," &
            vbTab & "       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`," &
            vbTab & "       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`," &
            vbTab & "       `S`.`TelFax`                                                                                            AS `Suc_TelFax`," &
            vbTab & "       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`," &
            vbTab & "       `S`.`Courriel`                                                                                          AS `Suc_Courriel`," &
            vbTab & "       `S`.`Website`                                                                                           AS `Suc_Website`," &
            vbTab & "       `S`.`Code`                                                                                              AS `Suc_Code`," &
            vbTab & "       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`," &
            vbTab & "       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`," &
            vbTab & "       `Cab`.`ID`                                                                                              AS `Cab_ID`," &
            vbTab & "       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`," &
            vbTab & "       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`," &
            vbTab & "       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`," &
            vbTab & "       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`," &
            vbTab & "       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`," &
            vbTab & "       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`," &
            vbTab & "       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`," &
            vbTab & "       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`," &
            vbTab & "       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`," &
            vbTab & "       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`," &
            vbTab & "       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`," &
            vbTab & "       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`," &
            vbTab & "       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`," &
            vbTab & "       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`," &
            vbTab & "       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`," &
            vbTab & "       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`," &
            vbTab & "       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`," &
            vbTab & "       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`," &
            vbTab & "       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`," &
            vbTab & "       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`," &
            vbTab & "       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`," &
            vbTab & "       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`," &
            vbTab & "       `Cat`.`Code`                                                                                            AS `Cat_Code`," &
            vbTab & "       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`," &
            vbTab & "       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`," &
            vbTab & "       `Cat`.`System`                                                                                          AS `Cat_System`," &
            vbTab & "       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`," &
            vbTab & "       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`," &
            vbTab & "       `Cat`.`Active`                                                                                          AS `Cat_Active`," &
            vbTab & "       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`," &
            vbTab & "       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`," &
            vbTab & "       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`," &
            vbTab & "       `Profil`.`Code`                                                                                         AS `Profil_Code`," &
            vbTab & "       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`," &
            vbTab & "       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`," &
            vbTab & "       `Profil`.`System`                                                                                       AS `Profil_System`," &
            vbTab & "       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`," &
            vbTab & "       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`," &
            vbTab & "       `Profil`.`Active`                                                                                       AS `Profil_Active`," &
            vbTab & "       `Langue`.`Code`                                                                                         AS `Langue_Code`," &
            vbTab & "       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR," &
            vbTab & "       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN," &
            vbTab & "       (SELECT COUNT(0) AS `COUNT(*)`" &
            vbTab & "        FROM   `FilesSansPapier` `FSP`" &
            vbTab & "        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" &
            vbTab & "                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" &
            vbTab & "                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" &
            vbTab & "                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`," &
            vbTab & "       IF(( (SELECT COUNT(0) AS `COUNT(*)`" &
            vbTab & "             FROM   `FilesSansPapier` `FSP`" &
            vbTab & "             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" &
            vbTab & "                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" &
            vbTab & "                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" &
            vbTab & "                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`," &
            vbTab & "       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`" &
            vbTab & "        FROM   `Clients` `Rel`" &
            vbTab & "        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )" &
            vbTab & "                 AND ( `Rel`.`FKRelIndividu` = 3 ) )" &
            vbTab & "        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";" &
            vbTab & "        " &
            vbTab & "        SET pRequete = ""FROM   (((((((((((((`FicheClient` `FC`" &
            vbTab & "                    LEFT JOIN `Clients` `C`" &
            vbTab & "                      ON(( `FC`.`FKClient` = `C`.`PKClient` )))" &
            vbTab & "                   LEFT JOIN `Clients` `A`" &
            vbTab & "                     ON(( `FC`.`FKAssure` = `A`.`PKClient` )))" &
            vbTab & "                  LEFT JOIN `Employers` `E`" &
            vbTab & "                    ON(( `E`.`PKEmployer` = `FC`.`FKEmploye` )))" &
            vbTab & "                 LEFT JOIN `Modules` `M`" &
            vbTab & "                   ON(( `M`.`PkModule` = `FC`.`FKModule` )))" &
            vbTab & "                LEFT JOIN `Succursales` `S`" &
            vbTab & "                  ON(( `S`.`ID` = `FC`.`FKSucc` )))" &
            vbTab & "               LEFT JOIN `Cabinets` `Cab`" &
            vbTab & "                 ON(( `Cab`.`ID` = `FC`.`FKCabinet` )))" &
            vbTab & "              LEFT JOIN `LstProffession` `P_Cli`" &
            vbTab & "                ON(( `P_Cli`.`PKProfession` = `C`.`Occupation` )))" &
            vbTab & "             LEFT JOIN `LstSalutation` `Sa_Cli`" &
            vbTab & "               ON(( `Sa_Cli`.`Code` = `C`.`CodeSalut` )))" &
            vbTab & "            LEFT JOIN `LstStatut` `St_Cli`" &
            vbTab & "              ON(( `St_Cli`.`Code` = `C`.`CodeStatut` )))" &
            vbTab & "           LEFT JOIN `Langues` `Langue`" &
            vbTab & "             ON(( `FC`.`FKLangue` = `Langue`.`PKLangue` )))" &
            vbTab & "          LEFT JOIN `Employers` `Owner`" &
            vbTab & "            ON(( `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`) )))" &
            vbTab & "         LEFT JOIN `Categories` `Cat`" &
            vbTab & "           ON(( `Cat`.`PKCategorie` = `FC`.`FKCategorie` )))" &
            vbTab & "        LEFT JOIN `Profils` `Profil`" &
            vbTab & "          ON(( `Profil`.`PKProfil` = `FC`.`FKProfil` ))" &
            vbTab & "        LEFT JOIN `Solicitation` Sol" &
            vbTab & "          ON(Sol.PKSolicitation = FC.`Solicitation`))"";" &
            vbTab & "                   " &
            vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
            vbTab & "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
            vbTab & "        END IF;" &
            vbTab & "          " &
            vbTab & "          PREPARE stmt FROM @pRequete;" &
            vbTab & "  EXECUTE stmt;" &
            vbTab & "    END"
        ' ChangeTab is set to True on all three routines in this sub. In the definition just set,
        ' Sol_DescFR and Sol_DescEN fall back to the raw FC.Solicitation value when no
        ' Solicitation row has that key. The Cat and Profil joins use FC.FKCategorie and
        ' FC.FKProfil, which are not among the default columns but can still be named in pWhere as
        ' FC.FKCategorie or FC.FKProfil.
        c.ChangeTab = True
        ' Hands over the completed routine paired with its name string. c is reassigned right
        ' after, so nothing below touches this object.
        AddToDictio("SP_V_FicheClientDetail", c)

        ' The second procedure's base table is PoliceVie (alias PV), with LEFT JOINs to several
        ' tables. ClasseVie (CV) joins on FKClasse. GenreVie is joined twice: GV for the policy's
        ' FKGenre and GVT for VP.GenreTitulaire. Employers (E) joins on FKProducteur and supplies
        ' CodeProd and NomProd. Modules (M) and VieProp (VP) are also joined. VP must match PV on
        ' FKFicheClient and on FKPolice = PV.PoliceNum, with DlSequence = 0. A policy with no such
        ' row still appears, and one with several such rows appears once per row. GVT depends on
        ' the VP match, so it finds nothing whenever VP does not.
        c = New Routine
        ' Same kind as the first routine, so a CALL returns the result set of the SELECT that its
        ' body assembles, here with rows from PoliceVie filtered by pWhere.
        c.RoutineType = e_RoutineType.StoredProc
        ' The parameter list is identical to the other two routines, so callers pass the same four
        ' TEXT values in the order pWhere, pOrder, pChamps, pGroup. Column references in pWhere
        ' and pChamps must use this procedure's aliases (PV, CV, GV, E, M, VP, GVT). Aliases from
        ' the first procedure, such as FC or C, do not exist here. Example: pWhere 'WHERE
        ' PV.FKFicheClient = 5' with the other three empty yields the default columns for
        ' PoliceVie rows with that FKFicheClient.
        c.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Several fragments here have no space at their edges. For example, 'LEFT JOIN GenreVie AS
        ' GV' is followed by 'ON GV...', so the vbTab between them is the only separator; without
        ' it the two would fuse into GVON. The lowercase 'iF' is still the IF statement, because
        ' SQL keywords ignore case. DateEff, DateEch and DateCreation are each returned as a day
        ' number, month text from moisTexte with 0 and 1, a year, and DateDlk forms both plain and
        ' lowercased. A NULL date gives NULL in all of these. VieProp and GVT fields are wrapped
        ' in IFNULL(...,''), so a policy with no VieProp row gets '' rather than NULL.
        c.RoutineDefinition = "BEGIN" &
            vbTab & vbTab & "DECLARE pRequete TEXT;" &
            vbTab & vbTab & "DECLARE pChampsDefault TEXT;" &
            vbTab & vbTab & vbTab & vbTab & "SET pChampsDefault =""PV.`PKPoliceVie` AS PolVieID, " &
            vbTab & vbTab & "CV.`DescLongFR` AS DescClasseFR, " &
            vbTab & vbTab & "CV.`DescLongEN` AS DescClasseEN," &
            vbTab & vbTab & "GV.`DescCompletFR` AS DescGenreFR," &
            vbTab & vbTab & "GV.`DescCompletEN` AS DescGenreEN," &
            vbTab & vbTab & "PV.`NoPolice` AS NoPolVie," &
            vbTab & vbTab & "PV.`MtPrime` AS PrimeVie," &
            vbTab & vbTab & "PV.`PourCom` AS PourComVie," &
            vbTab & vbTab & "PV.`PourBoni` AS PourBoniVie," &
            vbTab & vbTab & "PV.`MtVersement` AS MontantVersVie," &
            vbTab & vbTab & "PV.`MtCom` AS MontantComVie," &
            vbTab & vbTab & "PV.`MontantCumule` AS VieDepot," &
            vbTab & vbTab & "PV.`Volume` AS VolumeVie," &
            vbTab & vbTab & "PV.`MtBoni` AS MontantBoniVie," &
            vbTab & vbTab & "E.`CodeUtil` AS CodeProd," &
            vbTab & vbTab & "CONCAT(E.`Prenom`,' ',E.`Nom`) AS NomProd," &
            vbTab & vbTab & "M.`CodeModule` AS ModuleVie," &
            vbTab & vbTab & "DAY(PV.`DateEff`) AS DateEffDay," &
            vbTab & vbTab & "moisTexte(PV.`DateEff`,0) AS MoisDateEffFR," &
            vbTab & vbTab & "moisTexte(PV.`DateEff`,1) AS MoisDateEffEN," &
            vbTab & vbTab & "YEAR(PV.`DateEff`) AS YearDateEff," &
            vbTab & vbTab & "DateDlk(PV.`DateEff`,0) AS DateEffCompFR," &
            vbTab & vbTab & "DateDlk(PV.`DateEff`,1) AS DateEffCompEN," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateEff`,0)) AS DateEffCompMinFR," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateEff`,1)) AS DateEffCompMinEN," &
            vbTab & vbTab & "DAY(PV.`DateEch`) AS DateEchDay," &
            vbTab & vbTab & "moisTexte(PV.`DateEch`,0) AS MoisDateEchFR," &
            vbTab & vbTab & "moisTexte(PV.`DateEch`,1) AS MoisDateEchEN," &
            vbTab & vbTab & "YEAR(PV.`DateEch`) AS YearDateEch," &
            vbTab & vbTab & "DateDlk(PV.`DateEch`,0) AS DateEchCompFR," &
            vbTab & vbTab & "DateDlk(PV.`DateEch`,1) AS DateEchCompEN," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateEch`,0)) AS DateEchCompMinFR," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateEch`,1)) AS DateEchCompMinEN," &
            vbTab & vbTab & "DAY(PV.`DateCreation`) AS DateCreationDay," &
            vbTab & vbTab & "moisTexte(PV.`DateCreation`,0) AS MoisDateCreationFR," &
            vbTab & vbTab & "moisTexte(PV.`DateCreation`,1) AS MoisDateCreationEN," &
            vbTab & vbTab & "YEAR(PV.`DateCreation`) AS YearDateCreation," &
            vbTab & vbTab & "DateDlk(PV.`DateCreation`,0) AS DateCreationCompFR," &
            vbTab & vbTab & "DateDlk(PV.`DateCreation`,1) AS DateCreationCompEN," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateCreation`,0)) AS DateCreationCompMinFR," &
            vbTab & vbTab & "LOWER(DateDlk(PV.`DateCreation`,1)) AS DateCreationCompMinEN," &
            vbTab & vbTab & "IFNULL(VP.`NomTitulaire`,'') AS NomTitulaire," &
            vbTab & vbTab & "IFNULL(VP.`PrenomTitulaire`,'') AS PrenomTitulaire," &
            vbTab & vbTab & "IFNULL(VP.`VolumeTitulaire`,'') AS VolumeTitulaire," &
            vbTab & vbTab & "IFNULL(VP.`PrimeTitulaire`,'') AS PrimeTitulaire," &
            vbTab & vbTab & "IFNULL(GVT.`DescCompletFR`,'') AS DescGenreTituFR," &
            vbTab & vbTab & "IFNULL(GVT.`DescCompletEN`,'') AS DescGenreTituEN"";" &
            vbTab & "  " &
            vbTab & "  SET pRequete = ""FROM `PoliceVie` AS PV " &
            vbTab & vbTab & vbTab & "LEFT JOIN ClasseVie AS CV " &
            vbTab & vbTab & vbTab & vbTab & "ON CV.`PKClasseVie` = PV.`FKClasse` " &
            vbTab & vbTab & vbTab & "LEFT JOIN GenreVie AS GV" &
            vbTab & vbTab & vbTab & vbTab & "ON GV.`PKGenreVie` = PV.`FKGenre`" &
            vbTab & vbTab & vbTab & "LEFT JOIN Employers AS E" &
            vbTab & vbTab & vbTab & vbTab & "ON E.`PKEmployer` = PV.`FKProducteur`" &
            vbTab & vbTab & vbTab & "LEFT JOIN Modules AS M" &
            vbTab & vbTab & vbTab & vbTab & "ON M.`PkModule` = PV.`FKModule`" &
            vbTab & vbTab & vbTab & "LEFT JOIN VieProp AS VP" &
            vbTab & vbTab & vbTab & vbTab & "ON VP.`FKFicheClient` = PV.`FKFicheClient`" &
            vbTab & vbTab & vbTab & vbTab & "AND VP.`FKPolice` = PV.`PoliceNum`" &
            vbTab & vbTab & vbTab & vbTab & "AND VP.`DlSequence` = 0" &
            vbTab & vbTab & vbTab & "LEFT JOIN GenreVie AS GVT" &
            vbTab & vbTab & vbTab & vbTab & "ON GVT.`PKGenreVie` = VP.`GenreTitulaire`"";" &
            vbTab & vbTab & "iF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
            vbTab & vbTab & "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" &
            vbTab & "         END IF;" &
            vbTab & "          PREPARE stmt FROM @pRequete;" &
            vbTab & vbTab & "  EXECUTE stmt;" &
            vbTab & vbTab & vbTab & vbTab & "END"
        ' ChangeTab is set as for the other two routines. The body just set writes moisTexte and
        ' DateDlk with different letter case from the first procedure (MoisTexte, datedlk). MySQL
        ' function names are not case-sensitive, so these resolve to the same stored functions.
        c.ChangeTab = True
        ' Hands over the second routine paired with its name string before c is replaced by a new
        ' object for the third.
        AddToDictio("SP_V_DetailsPolicesVieAvecAssure", c)

        ' The third procedure's base table is Polices (alias P), with each lookup attached by LEFT
        ' JOIN. CieDetails (CI) must match both P.FKCie and P.FKMode. Cies (Cie) is joined through
        ' CI.FKCie, so Cie_Fax, Cie_Rue and Cie_Ville are NULL whenever no CI row matched that
        ' pair. Clients (C) is joined on P.FKAssure, so every C_ column describes the row named by
        ' FKAssure. DroitProducteurs (DP) matches on employer, cabinet, branch and module
        ' together. If several DP rows share those four values, the policy row repeats once per
        ' match.
        c = New Routine
        ' Besides policy data, the default columns carry the time of execution. Heure is the time,
        ' HeureF uses '%T' (24-hour hh:mm:ss), HeureA uses '%r' (12-hour with AM or PM), and there
        ' are JourTexte weekday forms and several date spellings. NOW() is fixed for the duration
        ' of one statement in MySQL, so every row of a result shows the same value. DateF gives
        ' day, month text (argument 0) and year. DateA gives month text (argument 1), day, a comma
        ' and year. The Min and Maj variants apply LCASE or UCASE to the month text only, not to
        ' the whole string.
        c.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters in the same order as the other two routines. pOrder and pGroup
        ' may name select aliases such as P_DateEffective or PoliceNumOrder, since MySQL resolves
        ' select aliases in ORDER BY and GROUP BY. pWhere is evaluated before the select list, so
        ' it must use table-qualified columns such as P.PoliceNum. A non-blank pChamps replaces
        ' the whole default list, including the computed totals and the NOW() columns.
        c.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' P_MontantTotal picks one Operation group. It takes rows with Code 'R', FKClient equal to
        ' P.FKFicheClient and NoIARD equal to P.NoPolice. These are grouped by FKClient,
        ' NumOperation and DateOp, ordered newest DateOp first with ties broken by higher
        ' NumOperation, and limited to one group. The subquery sums MontantBrut, Honoraire and
        ' MontantTaxe with NULLs counted as 0 and rounds to two places. Example: rows with brut
        ' 100 and 50, honoraire 10 and NULL, and tax 15.004 and NULL give 150 + 10 + 15.004 =
        ' 175.00. With no matching operation, the outer IFNULL returns '' instead of NULL.
        c.RoutineDefinition = "BEGIN" &
            vbTab & "DECLARE pRequete TEXT;" &
            vbTab & "DECLARE pChampsDefault TEXT;" &
            vbTab & "SET pChampsDefault =""`P`.`PKPolice`           AS `P_PKPolice`,  " &
            vbTab & "                     `P`.`PoliceNum`          AS `PoliceNumOrder`,  " &
            vbTab & "                     `P`.`PoliceNum`          AS `P_PoliceNum`,  " &
            vbTab & "                     `P`.`FKCabinet`          AS `P_FKCabinet`,  " &
            vbTab & "                     `P`.`FKSuccursales`      AS `P_FKSuccursales`,  " &
            vbTab & "                     `P`.`FKStatusPolice`     AS `P_FKStatusPolice`,  " &
            vbTab & "                     `P`.`FKFicheClient`      AS `P_FKFicheClient`,  " &
            vbTab & "                     `P`.`FKClasse`           AS `P_FKClasse`,  " &
            vbTab & "                     `P`.`FKGenre`            AS `P_FKGenre`,  " &
            vbTab & "                     `P`.`FKModule`           AS `P_FKModule`,  " &
            vbTab & "                     `P`.`FKClient`           AS `P_FKClient`,  " &
            vbTab & "                     `P`.`FKAssure`           AS `P_FKAssure`,  " &
            vbTab & "                     `P`.`FKEmployer`         AS `P_FKEmployer`,  " &
            vbTab & "                     `P`.`FKCie`              AS `P_FKCie`,  " &
            vbTab & "                     `P`.`DateEffective`      AS `P_DateEffective`,  " &
            vbTab & "                     " &
            vbTab & "                     CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveF`,  " &
            vbTab & "                     CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveA`,    " &
            vbTab & vbTab & vbTab & "     LOWER(CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinF`,  " &
            vbTab & "                     LOWER(CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinA`,                         " &
            vbTab & "                     DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`,  " &
            vbTab & "                     CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`,  " &
            vbTab & "                     `MoisTexte`(`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`,  " &
            vbTab & "                     YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`,  " &
            vbTab & "                     " &
            vbTab & "                     `DateDlk`(`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`,  " &
            vbTab & "                     `DateDlk`(`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`," &
            vbTab & "                       " &
            vbTab & "                     LOWER(`DateDlk`(`P`.`DateEffective`,0))  AS `P_DateEffectiveMinFR`,  " &
            vbTab & "                     LOWER(`DateDlk`(`P`.`DateEffective`,1))  AS `P_DateEffectiveMinEN`," &
            vbTab & "                     " &
            vbTab & "                     `P`.`DateEcheance`       AS `P_DateEcheance`,  " &
            vbTab & "                     CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceF`,  " &
            vbTab & "                     CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceA`,  " &
            vbTab & "                     LOWER(CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinF`,  " &
            vbTab & "                     LOWER(CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinA`,                       " &
            vbTab & "                     `DateDlk`(`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`,  " &
            vbTab & "                     `DateDlk`(`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`,  " &
            vbTab & "                     LOWER(`DateDlk`(`P`.`DateEcheance`,0))  AS `P_DateEcheanceMinFR`,  " &
            vbTab & "                     LOWER(`DateDlk`(`P`.`DateEcheance`,1))  AS `P_DateEcheanceMinEN`,  " &
            vbTab & "                     `P`.`DateCreation`       AS `P_DateCreation`,  " &
            vbTab & "                     `P`.`FKMode`             AS `P_FKMode`,  " &
            vbTab & "                     `P`.`Montant`            AS `P_Montant`,  " &
            vbTab & "                     ROUND(`P`.`PrimeTotal`,2)         AS `P_PrimeTotal`,  " &
            vbTab & "                     ROUND(`P`.`NonTaxable`,2)         AS `P_NonTaxable`,  " &
            vbTab & "                     `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`,  " &
            vbTab & "                     ROUND(`P`.`Solde`,2)              AS `P_Solde`,  " &
            vbTab & "                     ROUND(`P`.`Taxe`,2)               AS `P_Taxe`,  " &
            vbTab & "                     ROUND(`P`.`TaxeTaux`,2)  AS `P_TaxeTaux`,  " &
            vbTab & "                     ROUND(`P`.`Honoraire`,2)          AS `P_Honoraire`,  " &
            vbTab & "                     `P`.`CommissionPourcent` AS `P_CommissionPourcent`,  " &
            vbTab & "                     `P`.`CommissionMontant`  AS `P_CommissionMontant`,  " &
            vbTab & "                     `P`.`Notes`              AS `P_Notes`,  " &
            vbTab & "                     `P`.`Groupe`             AS `P_Groupe`,  " &
            vbTab & "                     `P`.`NoPolice`           AS `P_NoPolice`,  " &
            vbTab & "                     `P`.`SoldeTax`           AS `P_SoldeTax`,  " &
            vbTab & "                     `P`.`SoldeHon`           AS `P_SoldeHon`,  " &
            vbTab & "                     ROUND(`P`.`SoldePrime`,2)         AS `P_SoldePrime`,  " &
            vbTab & "                     `P`.`SoldeNonTax`        AS `P_SoldeNonTax`,  " &
            vbTab & "                     ROUND((`P`.`PrimeTotal` + `P`.`Honoraire`),2) AS `P_PrimeTotHonoraire`,  " &
            vbTab & "                     ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireTaxe`,  " &
            vbTab & "                     ROUND((`P`.`PrimeTotal` - `P`.`NonTaxable`),2) AS `P_Taxable`,  " &
            vbTab & "                     `SP`.`NomCourtFR`        AS `SP_NomCourtFR`,  " &
            vbTab & "                     `SP`.`NomCourtEN`        AS `SP_NomCourtEN`,  " &
            vbTab & "                     `SP`.`NomLongFR`         AS `SP_NomLongFR`,  " &
            vbTab & "                     `SP`.`NomLongEN`         AS `SP_NomLongEN`,  " &
            vbTab & "                     `SP`.`Code`              AS `SP_Code`,  " &
            vbTab & "                     `CL`.`Classe`            AS `CL_Classe`,  " &
            vbTab & "                     `CL`.`DescCourtFR`       AS `CL_DescCourtFR`,  " &
            vbTab & "                     `CL`.`DescCourtEN`       AS `CL_DescCourtEN`,  " &
            vbTab & "                     `CL`.`DescLongFR`        AS `CL_DescLongFR`,  " &
            vbTab & "                     `CL`.`DescLongEN`        AS `CL_DescLongEN`,  " &
            vbTab & "                     `CI`.`PKCieDetail`       AS `CI_PKCieDetail`,  " &
            vbTab & "                     `CI`.`NomCourtFR`        AS `CI_NomCourtFR`,  " &
            vbTab & "                     `CI`.`NomCourtEN`        AS `CI_NomCourtEN`,  " &
            vbTab & "                     `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,  " &
            vbTab & "                     `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,  " &
            vbTab & "                     `CI`.`NomLongFR`         AS `CI_NomLongFR`,  " &
            vbTab & "                     `CI`.`CodeAgent`         AS `CI_CodeAgent`,  " &
            vbTab & "                     `CI`.`SousFax`           AS `CI_SousFax`,  " &
            vbTab & "                     TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`,  " &
            vbTab & "                     TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`,  " &
            vbTab & "                     `Cie`.`Fax`              AS `Cie_Fax`,  " &
            vbTab & "                     `Cie`.`Rue`              AS `Cie_Rue`,  " &
            vbTab & "                     `Cie`.`Ville`            AS `Cie_Ville`,  " &
            vbTab & "                     `G`.`DescCourtFR`        AS `G_DescCourtFR`,  " &
            vbTab & "                     `G`.`DescCourtEN`        AS `G_DescCourtEN`,  " &
            vbTab & "                     `G`.`DescLongFR`         AS `G_DescLongFR`,  " &
            vbTab & "                     `G`.`DescLongEN`         AS `G_DescLongEN`,  " &
            vbTab & "                     `M`.`TextFR`             AS `M_TextFR`,  " &
            vbTab & "                     `M`.`TextEN`             AS `M_TextEN`,  " &
            vbTab & "                     `M`.`CodeFR`             AS `M_CodeFR`,  " &
            vbTab & "                     `M`.`CodeEN`             AS `M_CodeEN`,  " &
            vbTab & "                     `C`.`PKClient`           AS `C_PKClient`,  " &
            vbTab & "                     `C`.`FKFicheClient`      AS `C_FKFicheClient`,  " &
            vbTab & "                     `C`.`FKRelIndividu`      AS `C_FKRelIndividu`,  " &
            vbTab & "                     `C`.`Nom`                AS `C_Nom`,  " &
            vbTab & "                     `C`.`Prenom`             AS `C_Prenom`,  " &
            vbTab & "                     CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`,  " &
            vbTab & "                     `C`.`Telephone`          AS `C_Telephone`,  " &
            vbTab & "                     `C`.`TelTrav`            AS `C_TelTrav`,  " &
            vbTab & "                     `C`.`TelCell`            AS `C_TelCell`,  " &
            vbTab & "                     `C`.`Sexe`               AS `C_Sexe`,  " &
            vbTab & "                     `C`.`PermisConduire`     AS `C_PermisConduire`,  " &
            vbTab & "                     `C`.`DateNaissance`      AS `C_DateNaissance`,  " &
            vbTab & "                     `C`.`Occupation`         AS `C_Occupation`,  " &
            vbTab & "                     `C`.`Employeur`          AS `C_Employeur`,  " &
            vbTab & "                     `C`.`Adresse`            AS `C_Adresse`,  " &
            vbTab & "                     `C`.`Ville`              AS `C_Ville`,  " &
            vbTab & "                     `C`.`CodePostal`         AS `C_CodePostal`,  " &
            vbTab & "                     `C`.`Rue`                AS `C_Rue`,  " &
            vbTab & "                     `C`.`App`                AS `C_App`,  " &
            vbTab & "                     `C`.`Province`           AS `C_Province`,  " &
            vbTab & "                     GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`,  " &
            vbTab & "                     `C`.`Antecedents`        AS `C_Antecedents`,  " &
            vbTab & "                     `C`.`AntecedentsNote`    AS `C_AntecedentsNote`,  " &
            vbTab & "                     `C`.`Contrat`            AS `C_Contrat`,  " &
            vbTab & "                     `C`.`ContratNote`        AS `C_ContratNote`,  " &
            vbTab & "                     `C`.`Annule`             AS `C_Annule`,  " &
            vbTab & "                     `C`.`AnnuleNote`         AS `C_AnnuleNote`,  " &
            vbTab & "                     `C`.`Consentement`       AS `C_Consentement`,  " &
            vbTab & "                     `C`.`ConsentementNote`   AS `C_ConsentementNote`,  " &
            vbTab & "                     `C`.`AttDe`              AS `C_AttDe`,  " &
            vbTab & "                     `C`.`CodeStatut`         AS `C_CodeStatut`,    " &
            vbTab & "                     `C`.`PermisConduire`     AS `C_PermisConduire`,  " &
            vbTab & "                     `FC`.`PKFicheClient`     AS `FC_PKFicheClient`,  " &
            vbTab & "                     `FC`.`FKLangue`          AS `FC_FKLangue`,  " &
            vbTab & "                     `FC`.`FKCabinet`         AS `FC_FKCabinet`,  " &
            vbTab & "                     `FC`.`FKSucc`            AS `FC_FKSucc`,  " &
            vbTab & "                     `FC`.`FKModule`          AS `FC_FKModule`,  " &
            vbTab & "                     `FC`.`FKEmploye`         AS `FC_FKEmploye`,  " &
            vbTab & "                     `FC`.`FKClient`          AS `FC_FKClient`,  " &
            vbTab & "                     `FC`.`FKAssure`          AS `FC_FKAssure`,  " &
            vbTab & "                     `FC`.`Reference`         AS `FC_Reference`,  " &
            vbTab & "                     `FC`.`Solicitation`      AS `FC_Solicitation`,  " &
            vbTab & "                     `FC`.`LienNoClient`      AS `FC_LienNoClient`,  " &
            vbTab & "                     `FC`.`Interet`           AS `FC_Interet`,  " &
            vbTab & "                     `FC`.`HonProf`           AS `FC_HonProf`,  " &
            vbTab & "                     `FC`.`TPA`               AS `FC_TPA`,  " &
            vbTab & "                     `S`.`ID`                 AS `S_ID`,  " &
            vbTab & "                     `S`.`NomCourtFR`         AS `S_NomCourtFR`,  " &
            vbTab & "                     `S`.`FKCabinet`          AS `S_FKCabinet`,  " &
            vbTab & "                     `S`.`NomCourtEN`         AS `S_NomCourtEN`,  " &
            vbTab & "                     `S`.`NomLongFR`          AS `S_NomLongFR`,  " &
            vbTab & "                     `S`.`NomLongEN`          AS `S_NomLongEN`,  " &
            vbTab & "                     IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`,  " &
            vbTab & "                     IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`,  " &
            vbTab & "                     `S`.`TauxInteret`        AS `S_TauxInteret`,  " &
            vbTab & "                     `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`,  " &
            vbTab & "                     `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`,  " &
            vbTab & "                     `S`.`TelBurreau`         AS `S_TelBurreau`,  " &
            vbTab & "                     `S`.`TelFax`             AS `S_TelFax`,  " &
            vbTab & "                     `S`.`TelSansFrais`       AS `S_TelSansFrais`,  " &
            vbTab & "                     `S`.`Courriel`           AS `S_Courriel`,  " &
            vbTab & "                     `S`.`Website`            AS `S_Website`,  " &
            vbTab & "                     `S`.`Code`               AS `S_Code`,  " &
            vbTab & "                     `S`.`CodeGL`             AS `S_CodeGL`,  " &
            vbTab & "                     `S`.`Proprietaire`       AS `S_Proprietaire`,  " &
            vbTab & "                     `DP`.`Code`              AS `DP_CodeProducteur`,  " &
            vbTab & "                     `DP`.`Nom`               AS `DP_Nom`,     " &
            vbTab & "                     IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)),2) AS `Total`        " &
            vbTab & "                             FROM `Operation`        " &
            vbTab & "                             WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`))        " &
            vbTab & "                             GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp`        " &
            vbTab & "                             ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC" &
            vbTab & "                     LIMIT 1),'') AS `P_MontantTotal`," &
            vbTab & "                     ROUND(`P`.`Solde` + `P`.`Taxe` + `P`.`Honoraire`, 2) AS `P_MontantTotal1`," &
            vbTab & "                     CAST(NOW() AS TIME)      AS `Heure`,  " &
            vbTab & "                     DATE_FORMAT(NOW(),'%T') AS `HeureF`," &
            vbTab & "                     DATE_FORMAT(NOW(),'%r') AS `HeureA`,  " &
            vbTab & "                     `JourTexte`(NOW(),0)   AS `JourFR`," &
            vbTab & "                     `JourTexte`(NOW(),1)   AS `JourEN`,  " &
            vbTab & "                     UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`,  " &
            vbTab & "                     UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`,  " &
            vbTab & "                     LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`,  " &
            vbTab & "                     LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`,  " &
            vbTab & "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`,  " &
            vbTab & "                     CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`,  " &
            vbTab & "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`,  " &
            vbTab & "                     CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`,  " &
            vbTab & "                     `DateDlk`(NOW(),0)     AS `DateFR`,  " &
            vbTab & "                     `DateDlk`(NOW(),1)     AS `DateEN`,  " &
            vbTab & "                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`,  " &
            vbTab & "                     CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`"";  " &
            vbTab & "                     " &
            vbTab & "SET pRequete = ""FROM ((((((((((`Polices` `P`            " &
            vbTab & "                LEFT JOIN `lstStatusPolice` `SP`              " &
            vbTab & "                    ON ((`P`.`FKStatusPolice` = `SP`.`PKStatusPolice`)))           " &
            vbTab & "                LEFT JOIN `Classes` `CL`             " &
            vbTab & "                    ON ((`P`.`FKClasse` = `CL`.`PKClasse`)))          " &
            vbTab & "                LEFT JOIN `CieDetails` `CI`            " &
            vbTab & "                    ON (((`P`.`FKCie` = `CI`.`PKCieDetail`)                 " &
            vbTab & "                    AND (`P`.`FKMode` = `CI`.`FKMode`))))         " &
            vbTab & "                LEFT JOIN `Genres` `G`           " &
            vbTab & "                    ON ((`P`.`FKGenre` = `G`.`PKGenre`)))        " &
            vbTab & "                LEFT JOIN `LstMode` `M`           " &
            vbTab & "                    ON ((`P`.`FKMode` = `M`.`PKMode`)))       " &
            vbTab & "                LEFT JOIN `Clients` `C`         " &
            vbTab & "                    ON ((`P`.`FKAssure` = `C`.`PKClient`)))      " &
            vbTab & "                LEFT JOIN `FicheClient` `FC`        " &
            vbTab & "                    ON ((`P`.`FKFicheClient` = `FC`.`PKFicheClient`)))     " &
            vbTab & "                LEFT JOIN `Succursales` `S`       " &
            vbTab & "                    ON ((`P`.`FKSuccursales` = `S`.`ID`)))    " &
            vbTab & "                LEFT JOIN `DroitProducteurs` `DP`      " &
            vbTab & "                    ON (((`P`.`FKEmployer` = `DP`.`FKEmployer`)           " &
            vbTab & "                    AND (`P`.`FKCabinet` = `DP`.`FKCabinet`)           " &
            vbTab & "                    AND (`P`.`FKSuccursales` = `DP`.`FKSuccursale`)          " &
            vbTab & "                    AND (`P`.`FKModule` = `DP`.`FKModule`))))   " &
            vbTab & "                LEFT JOIN `Cies` `Cie`     " &
            vbTab & "                    ON ((`Cie`.`PKCie` = `CI`.`FKCie`)))"";" &
            vbTab & "                         " &
            vbTab & "IF TRIM(pChamps) = """" THEN " &
            vbTab & "    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);       " &
            vbTab & "ELSE " &
            vbTab & "    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);          " &
            vbTab & "END IF;" &
            vbTab & "          " &
            vbTab & "PREPARE stmt FROM @pRequete;" &
            vbTab & "EXECUTE stmt;    " &
            vbTab & "END"
        ' Amount columns in the definition just set are rounded only in the result, never in the
        ' table. P_PrimeTotHonoraireTaxe adds PrimeTotal, Honoraire and Taxe before rounding:
        ' 1000.456 + 50 + 90 = 1140.456, shown as 1140.46. P_Taxable is PrimeTotal minus
        ' NonTaxable, and P_MontantTotal1 is Solde + Taxe + Honoraire. Neither has an IFNULL, so a
        ' NULL operand makes the result NULL, unlike P_MontantTotal, which falls back to ''.
        ' ChangeTab is then set as for the other two routines.
        c.ChangeTab = True
        ' Hands over the third routine with its name string. This is the last hand-off in the sub,
        ' so c is not reused afterward.
        AddToDictio("SP_V_DetailsPolicesAvecAssure", c)

    End Sub
End Module
