Partial Public Module Changement_1_09

#Region "PROC STOCKE"

    ''' <summary>
    ''' Builds the text of two MySQL stored procedures and hands each to AddToDictio under its
    ''' procedure name. The first reads policies with the insured client joined through FKAssure.
    ''' The second reads a client file with its related records. No SQL runs here: each Routine
    ''' value is filled field by field and registered only in the last two lines, so every field
    ''' must be set before those calls. Both procedures follow one pattern: a default column list, a
    ''' fixed FROM clause built from LEFT JOINs, and a SELECT assembled from caller fragments and
    ''' run through PREPARE and EXECUTE.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_5()

        '********************************************************************************************
        ' Ajout  SP : SP_V_DetailsPolicesAvecAssure et SP_V_FicheClientDetail
        '********************************************************************************************
        Dim routine As mEvroren.Routine

        '----------------------------SP_V_DetailsPolicesAvecAssure-----------------------------------

        routine.RoutineType = e_RoutineType.StoredProc

        ' The four TEXT parameters are raw SQL fragments, not values. The body splices them as
        ' Select, then pChamps (or the default list), the FROM clause, pWhere, pGroup and pOrder,
        ' with one space between each. That splice order differs from this declaration order. No
        ' keywords are added, so callers pass whole clauses or empty strings. Example: pChamps '',
        ' pWhere 'WHERE P.PKPolice = 7', pGroup '', pOrder 'ORDER BY P.PoliceNum' gives 'Select
        ' <default columns> FROM ... WHERE P.PKPolice = 7  ORDER BY P.PoliceNum'. A NULL argument
        ' makes the MySQL CONCAT NULL, so omitted clauses are passed as ''.
        routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Continuation adds no whitespace, so each fragment carries its own trailing vbTab or
        ' space to keep tokens apart. Doubled quotes become single double quotes, which makes
        ' pChampsDefault and pRequete double-quoted MySQL literals whose backticks and single
        ' quotes need no escaping. The query goes into @pRequete because PREPARE takes only a
        ' literal or a user variable. P_MontantTotal sums MontantBrut, Honoraire and MontantTaxe
        ' of 'R' operations for the policy's client and NoPolice, grouped per operation. It keeps
        ' only the latest group by DateOp and then NumOperation, and gives '' when there is none.
        ' P_MontantTotal1 is Solde + Taxe + Honoraire rounded, e.g. 100 + 14.98 + 5 = 119.98.
        routine.RoutineDefinition = "BEGIN" & vbTab & _
                vbTab & "DECLARE pRequete TEXT;" & _
                vbTab & "DECLARE pChampsDefault TEXT;" & vbTab & vbTab & _
                "SET pChampsDefault =" & _
                """`P`.`PKPolice`           AS `P_PKPolice`,  " & vbTab & " " & _
                "                    `P`.`PoliceNum`          AS `PoliceNumOrder`,  " & vbTab & " " & _
                "                    `P`.`PoliceNum`          AS `P_PoliceNum`,  " & vbTab & " " & _
                "                    `P`.`FKCabinet`          AS `P_FKCabinet`,  " & vbTab & " " & _
                "                    `P`.`FKSuccursales`      AS `P_FKSuccursales`,  " & vbTab & " " & _
                "                    `P`.`FKStatusPolice`     AS `P_FKStatusPolice`,  " & vbTab & " " & _
                "                    `P`.`FKFicheClient`      AS `P_FKFicheClient`,  " & vbTab & " " & _
                "                    `P`.`FKClasse`           AS `P_FKClasse`,  " & vbTab & " " & _
                "                    `P`.`FKGenre`            AS `P_FKGenre`,  " & vbTab & " " & _
                "                    `P`.`FKModule`           AS `P_FKModule`,  " & vbTab & " " & _
                "                    `P`.`FKClient`           AS `P_FKClient`,  " & vbTab & " " & _
                "                    `P`.`FKAssure`           AS `P_FKAssure`,  " & vbTab & " " & _
                "                    `P`.`FKEmployer`         AS `P_FKEmployer`,  " & vbTab & " " & _
                "                    `P`.`FKCie`              AS `P_FKCie`,  " & vbTab & " " & _
                "                    `P`.`DateEffective`      AS `P_DateEffective`,  " & vbTab & " " & _
                "                    CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveF`,  " & vbTab & " " & _
                "                    CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveA`,    " & vbTab & " " & _
                "                    DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`,  " & vbTab & " " & _
                "                    CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`,  " & vbTab & " " & _
                "                    `MoisTexte`(`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`,  " & vbTab & " " & _
                "                    YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`,  " & vbTab & " " & _
                "                    `DateDlk`(`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`,  " & vbTab & " " & _
                "                    `DateDlk`(`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`,  " & vbTab & " " & _
                "                    `P`.`DateEcheance`       AS `P_DateEcheance`,  " & vbTab & " " & _
                "                    CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceF`,  " & vbTab & " " & _
                "                    CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceA`,  " & vbTab & " " & _
                "                    `DateDlk`(`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`,  " & vbTab & " " & _
                "                    `DateDlk`(`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`,  " & vbTab & " " & _
                "                    `P`.`DateCreation`       AS `P_DateCreation`,  " & vbTab & " " & _
                "                    `P`.`FKMode`             AS `P_FKMode`,  " & vbTab & " " & _
                "                    `P`.`Montant`            AS `P_Montant`,  " & vbTab & " " & _
                "                    ROUND(`P`.`PrimeTotal`,2)         AS `P_PrimeTotal`,  " & vbTab & " " & _
                "                    ROUND(`P`.`NonTaxable`,2)         AS `P_NonTaxable`,  " & vbTab & " " & _
                "                    `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`,  " & vbTab & " " & _
                "                    ROUND(`P`.`Solde`,2)              AS `P_Solde`,  " & vbTab & " " & _
                "                    ROUND(`P`.`Taxe`,2)               AS `P_Taxe`,  " & vbTab & " " & _
                "                    ROUND(`P`.`TaxeTaux`,2)  AS `P_TaxeTaux`,  " & vbTab & " " & _
                "                    ROUND(`P`.`Honoraire`,2)          AS `P_Honoraire`,  " & vbTab & " " & _
                "                    `P`.`CommissionPourcent` AS `P_CommissionPourcent`,  " & vbTab & " " & _
                "                    `P`.`CommissionMontant`  AS `P_CommissionMontant`,  " & vbTab & " " & _
                "                    `P`.`Notes`              AS `P_Notes`,  " & vbTab & " " & _
                "                    `P`.`Groupe`             AS `P_Groupe`,  " & vbTab & " " & _
                "                    `P`.`NoPolice`           AS `P_NoPolice`,  " & vbTab & " " & _
                "                    `P`.`SoldeTax`           AS `P_SoldeTax`,  " & vbTab & " " & _
                "                    `P`.`SoldeHon`           AS `P_SoldeHon`,  " & vbTab & " " & _
                "                    ROUND(`P`.`SoldePrime`,2)         AS `P_SoldePrime`,  " & vbTab & " " & _
                "                    `P`.`SoldeNonTax`        AS `P_SoldeNonTax`,  " & vbTab & " " & _
                "                    ROUND((`P`.`PrimeTotal` + `P`.`Honoraire`),2) AS `P_PrimeTotHonoraire`,  " & vbTab & " " & _
                "                    ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireTaxe`,  " & vbTab & " " & _
                "                    ROUND((`P`.`PrimeTotal` - `P`.`NonTaxable`),2) AS `P_Taxable`,  " & vbTab & " " & _
                "                    `SP`.`NomCourtFR`        AS `SP_NomCourtFR`,  " & vbTab & " " & _
                "                    `SP`.`NomCourtEN`        AS `SP_NomCourtEN`,  " & vbTab & " " & _
                "                    `SP`.`NomLongFR`         AS `SP_NomLongFR`,  " & vbTab & " " & _
                "                    `SP`.`NomLongEN`         AS `SP_NomLongEN`,  " & vbTab & " " & _
                "                    `SP`.`Code`              AS `SP_Code`,  " & vbTab & " " & _
                "                    `CL`.`Classe`            AS `CL_Classe`,  " & vbTab & " " & _
                "                    `CL`.`DescCourtFR`       AS `CL_DescCourtFR`,  " & vbTab & " " & _
                "                    `CL`.`DescCourtEN`       AS `CL_DescCourtEN`,  " & vbTab & " " & _
                "                    `CL`.`DescLongFR`        AS `CL_DescLongFR`,  " & vbTab & " " & _
                "                    `CL`.`DescLongEN`        AS `CL_DescLongEN`,  " & vbTab & " " & _
                "                    `CI`.`PKCieDetail`       AS `CI_PKCieDetail`,  " & vbTab & " " & _
                "                    `CI`.`NomCourtFR`        AS `CI_NomCourtFR`,  " & vbTab & " " & _
                "                    `CI`.`NomCourtEN`        AS `CI_NomCourtEN`,  " & vbTab & " " & _
                "                    `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`,  " & vbTab & " " & _
                "                    `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`,  " & vbTab & " " & _
                "                    `CI`.`NomLongFR`         AS `CI_NomLongFR`,  " & vbTab & " " & _
                "                    `CI`.`CodeAgent`         AS `CI_CodeAgent`,  " & vbTab & " " & _
                "                    `CI`.`SousFax`           AS `CI_SousFax`,  " & vbTab & " " & _
                "                    TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`,  " & vbTab & " " & _
                "                    TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`,  " & vbTab & " " & _
                "                    `Cie`.`Fax`              AS `Cie_Fax`,  " & vbTab & " " & _
                "                    `Cie`.`Rue`              AS `Cie_Rue`,  " & vbTab & " " & _
                "                    `Cie`.`Ville`            AS `Cie_Ville`,  " & vbTab & " " & _
                "                    `G`.`DescCourtFR`        AS `G_DescCourtFR`,  " & vbTab & " " & _
                "                    `G`.`DescCourtEN`        AS `G_DescCourtEN`,  " & vbTab & " " & _
                "                    `G`.`DescLongFR`         AS `G_DescLongFR`,  " & vbTab & " " & _
                "                    `G`.`DescLongEN`         AS `G_DescLongEN`,  " & vbTab & " " & _
                "                    `M`.`TextFR`             AS `M_TextFR`,  " & vbTab & " " & _
                "                    `M`.`TextEN`             AS `M_TextEN`,  " & vbTab & " " & _
                "                    `M`.`CodeFR`             AS `M_CodeFR`,  " & vbTab & " " & _
                "                    `M`.`CodeEN`             AS `M_CodeEN`,  " & vbTab & " " & _
                "                    `C`.`PKClient`           AS `C_PKClient`,  " & vbTab & " " & _
                "                    `C`.`FKFicheClient`      AS `C_FKFicheClient`,  " & vbTab & " " & _
                "                    `C`.`FKRelIndividu`      AS `C_FKRelIndividu`,  " & vbTab & " " & _
                "                    `C`.`Nom`                AS `C_Nom`,  " & vbTab & " " & _
                "                    `C`.`Prenom`             AS `C_Prenom`,  " & vbTab & " " & _
                "                    CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`,  " & vbTab & " " & _
                "                    `C`.`Telephone`          AS `C_Telephone`,  " & vbTab & " " & _
                "                    `C`.`TelTrav`            AS `C_TelTrav`,  " & vbTab & " " & _
                "                    `C`.`TelCell`            AS `C_TelCell`,  " & vbTab & " " & _
                "                    `C`.`Sexe`               AS `C_Sexe`,  " & vbTab & " " & _
                "                    `C`.`PermisConduire`     AS `C_PermisConduire`,  " & vbTab & " " & _
                "                    `C`.`DateNaissance`      AS `C_DateNaissance`,  " & vbTab & " " & _
                "                    `C`.`Occupation`         AS `C_Occupation`,  " & vbTab & " " & _
                "                    `C`.`Employeur`          AS `C_Employeur`,  " & vbTab & " " & _
                "                    `C`.`Adresse`            AS `C_Adresse`,  " & vbTab & " " & _
                "                    `C`.`Ville`              AS `C_Ville`,  " & vbTab & " " & _
                "                    `C`.`CodePostal`         AS `C_CodePostal`,  " & vbTab & " " & _
                "                    `C`.`Rue`                AS `C_Rue`,  " & vbTab & " " & _
                "                    `C`.`App`                AS `C_App`,  " & vbTab & " " & _
                "                    `C`.`Province`           AS `C_Province`,  " & vbTab & " " & _
                "                    GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`,  " & vbTab & " " & _
                "                    `C`.`Antecedents`        AS `C_Antecedents`,  " & vbTab & " " & _
                "                    `C`.`AntecedentsNote`    AS `C_AntecedentsNote`,  " & vbTab & " " & _
                "                    `C`.`Contrat`            AS `C_Contrat`,  " & vbTab & " " & _
                "                    `C`.`ContratNote`        AS `C_ContratNote`,  " & vbTab & " " & _
                "                    `C`.`Annule`             AS `C_Annule`,  " & vbTab & " " & _
                "                    `C`.`AnnuleNote`         AS `C_AnnuleNote`,  " & vbTab & " " & _
                "                    `C`.`Consentement`       AS `C_Consentement`,  " & vbTab & " " & _
                "                    `C`.`ConsentementNote`   AS `C_ConsentementNote`,  " & vbTab & " " & _
                "                    `C`.`AttDe`              AS `C_AttDe`,  " & vbTab & " " & _
                "                    `C`.`CodeStatut`         AS `C_CodeStatut`,    " & vbTab & " " & _
                "                    `C`.`PermisConduire`     AS `C_PermisConduire`,  " & vbTab & " " & _
                "                    `FC`.`PKFicheClient`     AS `FC_PKFicheClient`,  " & vbTab & " " & _
                "                    `FC`.`FKLangue`          AS `FC_FKLangue`,  " & vbTab & " " & _
                "                    `FC`.`FKCabinet`         AS `FC_FKCabinet`,  " & vbTab & " " & _
                "                    `FC`.`FKSucc`            AS `FC_FKSucc`,  " & vbTab & " " & _
                "                    `FC`.`FKModule`          AS `FC_FKModule`,  " & vbTab & " " & _
                "                    `FC`.`FKEmploye`         AS `FC_FKEmploye`,  " & vbTab & " " & _
                "                    `FC`.`FKClient`          AS `FC_FKClient`,  " & vbTab & " " & _
                "                    `FC`.`FKAssure`          AS `FC_FKAssure`,  " & vbTab & " " & _
                "                    `FC`.`Reference`         AS `FC_Reference`,  " & vbTab & " " & _
                "                    `FC`.`Solicitation`      AS `FC_Solicitation`,  " & vbTab & " " & _
                "                    `FC`.`LienNoClient`      AS `FC_LienNoClient`,  " & vbTab & " " & _
                "                    `FC`.`Interet`           AS `FC_Interet`,  " & vbTab & " " & _
                "                    `FC`.`HonProf`           AS `FC_HonProf`,  " & vbTab & " " & _
                "                    `FC`.`TPA`               AS `FC_TPA`,  " & vbTab & " " & _
                "                    `S`.`ID`                 AS `S_ID`,  " & vbTab & " " & _
                "                    `S`.`NomCourtFR`         AS `S_NomCourtFR`,  " & vbTab & " " & _
                "                    `S`.`FKCabinet`          AS `S_FKCabinet`,  " & vbTab & " " & _
                "                    `S`.`NomCourtEN`         AS `S_NomCourtEN`,  " & vbTab & " " & _
                "                    `S`.`NomLongFR`          AS `S_NomLongFR`,  " & vbTab & " " & _
                "                    `S`.`NomLongEN`          AS `S_NomLongEN`,  " & vbTab & " " & _
                "                    IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`,  " & vbTab & " " & _
                "                    IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`,  " & vbTab & " " & _
                "                    `S`.`TauxInteret`        AS `S_TauxInteret`,  " & vbTab & " " & _
                "                    `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`,  " & vbTab & " " & _
                "                    `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`,  " & vbTab & " " & _
                "                    `S`.`TelBurreau`         AS `S_TelBurreau`,  " & vbTab & " " & _
                "                    `S`.`TelFax`             AS `S_TelFax`,  " & vbTab & " " & _
                "                    `S`.`TelSansFrais`       AS `S_TelSansFrais`,  " & vbTab & " " & _
                "                    `S`.`Courriel`           AS `S_Courriel`,  " & vbTab & " " & _
                "                    `S`.`Website`            AS `S_Website`,  " & vbTab & " " & _
                "                    `S`.`Code`               AS `S_Code`,  " & vbTab & " " & _
                "                    `S`.`CodeGL`             AS `S_CodeGL`,  " & vbTab & " " & _
                "                    `S`.`Proprietaire`       AS `S_Proprietaire`,  " & vbTab & " " & _
                "                    `DP`.`Code`              AS `DP_CodeProducteur`,  " & vbTab & " " & _
                "                    `DP`.`Nom`               AS `DP_Nom`,     " & vbTab & " " & _
                "                    IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)),2) AS `Total`        " & vbTab & " " & _
                "                            FROM `Operation`        " & vbTab & " " & _
                "                            WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`))        " & vbTab & " " & _
                "                            GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp`        " & vbTab & " " & _
                "                            ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC" & vbTab & "                     LIMIT 1),'') AS `P_MontantTotal`," & vbTab & " " & _
                "                    ROUND(`P`.`Solde` + `P`.`Taxe` + `P`.`Honoraire`, 2) AS `P_MontantTotal1`," & vbTab & " " & _
                "                    CAST(NOW() AS TIME)      AS `Heure`,  " & vbTab & " " & _
                "                    DATE_FORMAT(NOW(),'%T') AS `HeureF`," & vbTab & " " & _
                "                    DATE_FORMAT(NOW(),'%r') AS `HeureA`,  " & vbTab & " " & _
                "                    `JourTexte`(NOW(),0)   AS `JourFR`," & vbTab & " " & _
                "                    `JourTexte`(NOW(),1)   AS `JourEN`,  " & vbTab & " " & _
                "                    UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`,  " & vbTab & " " & _
                "                    UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`,  " & vbTab & " " & _
                "                    LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`,  " & vbTab & " " & _
                "                    LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`,  " & vbTab & " " & _
                "                    CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`,  " & vbTab & " " & _
                "                    CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`,  " & vbTab & " " & _
                "                    CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`,  " & vbTab & " " & _
                "                    CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`,  " & vbTab & " " & _
                "                    `DateDlk`(NOW(),0)     AS `DateFR`,  " & vbTab & " " & _
                "                    `DateDlk`(NOW(),1)     AS `DateEN`,  " & vbTab & " " & _
                "                    CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`,  " & vbTab & " " & _
                "                    CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`"";  " & vbTab & _
                "                     " & vbTab & "SET pRequete = ""FROM ((((((((((`Polices` `P`            " & vbTab & _
                "                LEFT JOIN `lstStatusPolice` `SP`              " & vbTab & _
                "                    ON ((`P`.`FKStatusPolice` = `SP`.`PKStatusPolice`)))           " & vbTab & _
                "                LEFT JOIN `Classes` `CL`             " & vbTab & _
                "                    ON ((`P`.`FKClasse` = `CL`.`PKClasse`)))          " & vbTab & _
                "                LEFT JOIN `CieDetails` `CI`            " & vbTab & _
                "                    ON (((`P`.`FKCie` = `CI`.`PKCieDetail`)                 " & vbTab & _
                "                    AND (`P`.`FKMode` = `CI`.`FKMode`))))         " & vbTab & _
                "                LEFT JOIN `Genres` `G`           " & vbTab & _
                "                    ON ((`P`.`FKGenre` = `G`.`PKGenre`)))        " & vbTab & _
                "                LEFT JOIN `LstMode` `M`           " & vbTab & _
                "                    ON ((`P`.`FKMode` = `M`.`PKMode`)))       " & vbTab & _
                "                LEFT JOIN `Clients` `C`         " & vbTab & _
                "                    ON ((`P`.`FKAssure` = `C`.`PKClient`)))      " & vbTab & _
                "                LEFT JOIN `FicheClient` `FC`        " & vbTab & _
                "                    ON ((`P`.`FKFicheClient` = `FC`.`PKFicheClient`)))     " & vbTab & _
                "                LEFT JOIN `Succursales` `S`       " & vbTab & _
                "                    ON ((`P`.`FKSuccursales` = `S`.`ID`)))    " & vbTab & _
                "                LEFT JOIN `DroitProducteurs` `DP`      " & vbTab & _
                "                    ON (((`P`.`FKEmployer` = `DP`.`FKEmployer`)           " & vbTab & _
                "                    AND (`P`.`FKCabinet` = `DP`.`FKCabinet`)           " & vbTab & _
                "                    AND (`P`.`FKSuccursales` = `DP`.`FKSuccursale`)          " & vbTab & _
                "                    AND (`P`.`FKModule` = `DP`.`FKModule`))))   " & vbTab & _
                "                LEFT JOIN `Cies` `Cie`     " & vbTab & _
                "                    ON ((`Cie`.`PKCie` = `CI`.`FKCie`)))"";" & vbTab & _
                "                         " & vbTab & "IF TRIM(pChamps) = """" THEN " & vbTab & _
                "    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);       " & vbTab & _
                "ELSE " & vbTab & _
                "    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);          " & vbTab & _
                "END IF;" & vbTab & _
                "          " & vbTab & "PREPARE stmt FROM @pRequete;" & vbTab & vbTab & "EXECUTE stmt;    " & vbTab & "END"


        ' Set after the definition text is complete and before this Routine reaches AddToDictio at
        ' the end of the sub; the second routine gets the same value.
        routine.ChangeTab = True

        '----------------------------SP_V_FicheClientDetail-----------------------------------

        Dim routineFicheClient As mEvroren.Routine

        ' The second procedure uses its own Routine variable, so the first one's fields stay
        ' untouched until both are passed to AddToDictio.
        routineFicheClient.RoutineType = e_RoutineType.StoredProc

        ' Same four-fragment contract as the first procedure, and the body again splices them as
        ' fields, FROM, pWhere, pGroup, pOrder. Fragments must refer to this FROM clause's aliases
        ' (FC, C, A, E, M, S, Cab and the rest), and the default column prefixes differ (Cli_,
        ' ASS_, Suc_, Cab_ instead of C_ and S_).
        routineFicheClient.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"

        ' Here each fragment starts with vbTab instead of ending with one, still keeping tokens
        ' apart. Rows start from FicheClient FC. Owner joins Employers on
        ' ABS(FKEmployerOuvertPar), and Owner_Name adds a parenthesised suffix when that key is
        ' negative: -12 and 12 both name employer 12, and only -12 gets the suffix. Each
        ' CodeNonCSIO lookup is a scalar subquery ('YN' for Interet, HonProf, TPA; 'YNNA' for
        ' Antecedents, Contrat, Annule, Consentement), giving NULL on no match and a query error
        ' on several matches. ImageBackColor repeats the NbImages count and picks '255,255,255,0'
        ' when it is above zero, else '255,255,255,255'.
        routineFicheClient.RoutineDefinition = "BEGIN" & _
                vbTab & " DECLARE pRequete TEXT;" & _
                vbTab & " DECLARE pChampsDefault TEXT;" & _
                vbTab & " " & _
                vbTab & " SET pChampsDefault =" & _
                """`FC`.`PKFicheClient`                                                                     AS `FC_PKFicheClient`," & _
                vbTab & "       `FC`.`FKLangue`                                                                                         AS `FC_FKLangue`," & _
                vbTab & "       `FC`.`FKCabinet`                                                                                        AS `FC_FKCabinet`," & _
                vbTab & "       `FC`.`FKSucc`                                                                                           AS `FC_FKSucc`," & _
                vbTab & "       `FC`.`FKModule`                                                                                         AS `FC_FKModule`," & _
                vbTab & "       `FC`.`FKEmploye`                                                                                        AS `FC_FKEmploye`," & _
                vbTab & "       `FC`.`FKClient`                                                                                         AS `FC_FKClient`," & _
                vbTab & "       `FC`.`FKAssure`                                                                                         AS `FC_FKASsure`," & _
                vbTab & "       `FC`.`Reference`                                                                                        AS `FC_Reference`," & _
                vbTab & "       `FC`.`Solicitation`                                                                                     AS `FC_Solicitation`," & _
                vbTab & "       `FC`.`LienNoClient`                                                                                     AS `FC_LienNoClient`," & _
                vbTab & "       `FC`.`Interet`                                                                                          AS `FC_Interet`," & _
                vbTab & "       `FC`.`HonProf`                                                                                          AS `FC_HonProf`," & _
                vbTab & "       `FC`.`TPA`                                                                                              AS `FC_TPA`," & _
                vbTab & "       `FC`.`FKEmployerOuvertPar`                                                                              AS `FC_FKEmployerOuvertPar`," & _
                vbTab & "       IF(`FC`.`FKEmployerOuvertPar` < 0,CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`, '(VELVOVOLite)'),CONCAT(`Owner`.`Prenom`, ' ', `Owner`.`Nom`)) AS `Owner_Name`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`Interet` ) ))                               AS `Interet_DescEN`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`HonProf` ) ))                               AS `HonProf_DescEN`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YN' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `FC`.`TPA` ) ))                                   AS `TPA_DescEN`," & _
                vbTab & "       `C`.`PKClient`                                                                                          AS `Cli_PKClient`," & _
                vbTab & "       `C`.`FKFicheClient`                                                                                     AS `Cli_FKFicheClient`," & _
                vbTab & "       `C`.`FKRelIndividu`                                                                                     AS `Cli_FKRelIndividu`," & _
                vbTab & "       `C`.`TypeClient`                                                                                        AS `Cli_TypeClient`," & _
                vbTab & "       `C`.`CodeSalut`                                                                                         AS `Cli_CodeSalut`," & _
                vbTab & "       `C`.`CodeStatut`                                                                                        AS `Cli_CodeStatut`," & _
                vbTab & "       `C`.`Nom`                                                                                               AS `Cli_Nom`," & _
                vbTab & "       `C`.`Prenom`                                                                                            AS `Cli_Prenom`," & _
                vbTab & "       CAST(CONCAT(`C`.`Prenom`, ' ', `C`.`Nom`) AS CHAR)                                                      AS `Cli_NomComplet`," & _
                vbTab & "       `C`.`TelCell`                                                                                           AS `Cli_TelCell`," & _
                vbTab & "       `C`.`TelTrav`                                                                                           AS `Cli_TelTrav`," & _
                vbTab & "       `C`.`Telephone`                                                                                         AS `Cli_Telephone`," & _
                vbTab & "       `C`.`Sexe`                                                                                              AS `Cli_Sexe`," & _
                vbTab & "       `C`.`PermisConduire`                                                                                    AS `Cli_PermisConduire`," & _
                vbTab & "       `C`.`DateNaissance`                                                                                     AS `Cli_DateNaissance`," & _
                vbTab & "       CONCAT(DATE_FORMAT(C.DateNaissance,'%d'),' ',`MoisTexte`(C.DateNaissance,0),' ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceF`," & _
                vbTab & "       CONCAT(`MoisTexte`(C.DateNaissance,1),' ',DATE_FORMAT(C.DateNaissance,'%d'),', ',DATE_FORMAT(C.DateNaissance, '%Y')) AS `Cli_DateNaissanceA`," & _
                vbTab & "       `getage`(`C`.`DateNaissance`)                                                                           AS `Cli_Age`," & _
                vbTab & "       `datedlk`(`C`.`DateNaissance`, 0)                                                                       AS `Cli_DateNaissanceFR`," & _
                vbTab & "       `datedlk`(`C`.`DateNaissance`, 1)                                                                       AS `Cli_DateNaissanceEN`," & _
                vbTab & "       `C`.`Occupation`                                                                                        AS `Cli_Occupation`," & _
                vbTab & "       `C`.`Employeur`                                                                                         AS `Cli_Employeur`," & _
                vbTab & "       `C`.`Adresse`                                                                                           AS `Cli_Adresse`," & _
                vbTab & "       TRIM(CONCAT(TRIM(`C`.`Rue` ),' ',TRIM(`C`.`App`)))                                              " & _
                vbTab & "       AS `Cli_Rue`," & _
                vbTab & "       `C`.`App`                                                                                               AS `Cli_App`," & _
                vbTab & "       `C`.`Rue`                                                                                               AS `Cli_RueSansApp`," & _
                vbTab & "       `C`.`Ville`                                                                                             AS `Cli_Ville`," & _
                vbTab & "       `C`.`CodePostal`                                                                                        AS `Cli_CodePostal`," & _
                vbTab & "       `C`.`Province`                                                                                          AS `Cli_Province`," & _
                vbTab & "       `C`.`Pays`                                                                                              AS `Cli_Pays`," & _
                vbTab & "       TRIM(CONCAT(TRIM(`C`.`Ville` ),', ',TRIM(`C`.`Province`)))                                              AS `Cli_VilleProv`," & _
                vbTab & "       `C`.`Courriel`                                                                                          AS `Cli_Courriel`," & _
                vbTab & "       GetEmailsFormated(`C`.`Courriel`)                                                                       AS `Cli_Courriel_Fusion`," & _
                vbTab & "       `C`.`Antecedents`                                                                                       AS `Cli_Antecedents`," & _
                vbTab & "       `C`.`NomSalut`                                                                                          AS `Cli_NomSalut`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Antecedents` ) ))                            AS `Antecedents_DescEN`," & _
                vbTab & "       `C`.`AntecedentsNote`                                                                                   AS `Cli_AntecedentsNote`," & _
                vbTab & "       `C`.`Contrat`                                                                                           AS `Cli_Contrat`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Contrat` ) ))                                AS `Contrat_DescEN`," & _
                vbTab & "       `C`.`ContratNote`                                                                                       AS `Cli_ContratNote`," & _
                vbTab & "       `C`.`Annule`                                                                                            AS `Cli_Annule`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Annule` ) ))                                 AS `Annule_DescEN`," & _
                vbTab & "       `C`.`AnnuleNote`                                                                                        AS `Cli_AnnuleNote`," & _
                vbTab & "       `C`.`Consentement`                                                                                      AS `Cli_Consentement`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescFR` AS `DescFR`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescFR`," & _
                vbTab & "       (SELECT `EvrorenPublic`.`CodeNonCSIO`.`DescEN` AS `DescEN`" & _
                vbTab & "        FROM   `EvrorenPublic`.`CodeNonCSIO`" & _
                vbTab & "        WHERE  ( ( `EvrorenPublic`.`CodeNonCSIO`.`Groupe` = 'YNNA' )" & _
                vbTab & "                 AND ( `EvrorenPublic`.`CodeNonCSIO`.`Code` = `C`.`Consentement` ) ))                           AS `Consentement_DescEN`," & _
                vbTab & "       `C`.`ConsentementNote`                                                                                  AS `Cli_ConsentementNote`," & _
                vbTab & "       `C`.`AttDe`                                                                                             AS `Cli_AttDe`," & _
                vbTab & "       `C`.`Remarque`                                                                                             AS `Cli_Remarque`," & _
                vbTab & "       `A`.`PKClient`                                                                                          AS `ASS_PKClient`," & _
                vbTab & "       `A`.`FKFicheClient`                                                                                     AS `ASS_FKFicheClient`," & _
                vbTab & "       `A`.`FKRelIndividu`                                                                                     AS `ASS_FKRelIndividu`," & _
                vbTab & "       `A`.`CodeSalut`                                                                                         AS `ASS_CodeSalut`," & _
                vbTab & "       `A`.`CodeStatut`                                                                                        AS `ASS_CodeStatut`," & _
                vbTab & "       `A`.`Nom`                                                                                               AS `ASS_Nom`,       " & _
                vbTab & "       `A`.`Prenom`                                                                                            AS `ASS_Prenom`," & _
                vbTab & "       `A`.`TelCell`                                                                                           AS `ASS_TelCell`," & _
                vbTab & "       `A`.`TelTrav`                                                                                           AS `ASS_TelTrav`," & _
                vbTab & "       `A`.`Telephone`                                                                                         AS `ASS_Telephone`," & _
                vbTab & "       `A`.`Sexe`                                                                                              AS `ASS_Sexe`," & _
                vbTab & "       `A`.`PermisConduire`                                                                                    AS `ASS_PermisConduire`," & _
                vbTab & "       `A`.`DateNaissance`                                                                                     AS `ASS_DateNaissance`," & _
                vbTab & "       `A`.`Occupation`                                                                                        AS `ASS_Occupation`," & _
                vbTab & "       `A`.`Employeur`                                                                                         AS `ASS_Employeur`," & _
                vbTab & "       `A`.`Adresse`                                                                                           AS `ASS_Adresse`," & _
                vbTab & "       `A`.`Rue`                                                                                               AS `ASS_Rue`," & _
                vbTab & "       `A`.`App`                                                                                               AS `ASS_App`," & _
                vbTab & "       `A`.`Ville`                                                                                             AS `ASS_Ville`," & _
                vbTab & "       `A`.`CodePostal`                                                                                        AS `ASS_CodePostal`," & _
                vbTab & "       `A`.`Province`                                                                                          AS `ASS_Province`," & _
                vbTab & "       `A`.`Pays`                                                                                              AS `ASS_Pays`," & _
                vbTab & "       `A`.`Courriel`                                                                                          AS `ASS_Courriel`," & _
                vbTab & "       GetEmailsFormated(`A`.`Courriel`)                                                                       AS `ASS_Courriel_Fusion`," & _
                vbTab & "       `A`.`Antecedents`                                                                                       AS `ASS_Antecedents`," & _
                vbTab & "       `A`.`AntecedentsNote`                                                                                   AS `ASS_AntecedentsNote`," & _
                vbTab & "       `A`.`Contrat`                                                                                           AS `ASS_Contrat`," & _
                vbTab & "       `A`.`ContratNote`                                                                                       AS `ASS_ContratNote`," & _
                vbTab & "       `A`.`Annule`                                                                                            AS `ASS_Annule`," & _
                vbTab & "       `A`.`AnnuleNote`                                                                                        AS `ASS_AnnuleNote`," & _
                vbTab & "       `A`.`Consentement`                                                                                      AS `ASS_Consentement`," & _
                vbTab & "       `A`.`ConsentementNote`                                                                                  AS `ASS_ConsentementNote`," & _
                vbTab & "       `A`.`AttDe`                                                                                             AS `ASS_AttDe`," & _
                vbTab & "       CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR)                                                      AS `ASS_NomComplet`," & _
                vbTab & "       IF(FC.FKClient <> FC.FKAssure,CAST(CONCAT(`A`.`Prenom`, ' ', `A`.`Nom`) AS CHAR),'')                    AS `ASS_NomCompletSiDiff`," & _
                vbTab & "       `E`.`PKEmployer`                                                                                        AS `E_PKEmployer`," & _
                vbTab & "       `E`.`Prenom`                                                                                            AS `E_Prenom`," & _
                vbTab & "       `E`.`Nom`                                                                                               AS `E_Nom`," & _
                vbTab & "       CAST(CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`) AS CHAR)                                                      AS `E_NomComplet`," & _
                vbTab & "       `E`.`Image`                                                                                             AS `E_Image`," & _
                vbTab & "       `E`.`Langue`                                                                                            AS `E_Langue`," & _
                vbTab & "       `E`.`FKCabinet`                                                                                         AS `E_FKCabinet`," & _
                vbTab & "       `E`.`CurrentlyLoggedIn`                                                                                 AS `E_CurrentlyLoggedIn`," & _
                vbTab & "       `E`.`Email`                                                                                             AS `E_Email`," & _
                vbTab & "       `E`.`EmailFusion`                                                                                       AS `E_Email_Fusion`," & _
                vbTab & "       `M`.`PkModule`                                                                                          AS `M_PkModule`," & _
                vbTab & "       `M`.`FkCabinet`                                                                                         AS `M_FkCabinet`," & _
                vbTab & "       `M`.`FkSuccursale`                                                                                      AS `M_FkSuccursale`," & _
                vbTab & "       `M`.`CodeModule`                                                                                        AS `M_CodeModule`," & _
                vbTab & "       `M`.`ModuleStart`                                                                                       AS `M_ModuleStart`," & _
                vbTab & "       `M`.`ModuleEnd`                                                                                         AS `M_ModuleEnd`," & _
                vbTab & "       `M`.`CustomOrder`                                                                                       AS `M_CustomOrder`," & _
                vbTab & "       `S`.`ID`                                                                                                AS `Suc_ID`," & _
                vbTab & "       `S`.`NomCourtFR`                                                                                        AS `Suc_NomCourtFR`," & _
                vbTab & "       `S`.`FKCabinet`                                                                                         AS `Suc_FKCabinet`," & _
                vbTab & "       `S`.`NomCourtEN`                                                                                        AS `Suc_NomCourtEN`," & _
                vbTab & "       `S`.`NomLongFR`                                                                                         AS `Suc_NomLongFR`," & _
                vbTab & "       `S`.`NomLongEN`                                                                                         AS `Suc_NomLongEN`," & _
                vbTab & "       IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))  AS `Suc_Adresse1`,  " & _
                vbTab & "       IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))  AS `Suc_Adresse2`,  " & _
                vbTab & "       `S`.`MsgEnTeteFR`                                                                                       AS `Suc_MsgEnTeteFR`," & _
                vbTab & "       `S`.`MsgEnTeteEN`                                                                                       AS `Suc_MsgEnTeteEN`," & _
                vbTab & "       `S`.`TelBurreau`                                                                                        AS `Suc_TelBurreau`," & _
                vbTab & "       `S`.`TelFax`                                                                                            AS `Suc_TelFax`," & _
                vbTab & "       `S`.`TelSansFrais`                                                                                      AS `Suc_TelSansFrais`," & _
                vbTab & "       `S`.`Courriel`                                                                                          AS `Suc_Courriel`," & _
                vbTab & "       `S`.`Website`                                                                                           AS `Suc_Website`," & _
                vbTab & "       `S`.`Code`                                                                                              AS `Suc_Code`," & _
                vbTab & "       `S`.`CodeGL`                                                                                            AS `Suc_CodeGL`," & _
                vbTab & "       `S`.`Proprietaire`                                                                                      AS `Suc_Proprietaire`," & _
                vbTab & "       `Cab`.`ID`                                                                                              AS `Cab_ID`," & _
                vbTab & "       `Cab`.`NomCourtFR`                                                                                      AS `Cab_NomCourtFR`," & _
                vbTab & "       `Cab`.`NomCourtEN`                                                                                      AS `Cab_NomCourtEN`," & _
                vbTab & "       `Cab`.`NomLongFR`                                                                                       AS `Cab_NomLongFR`," & _
                vbTab & "       `Cab`.`NomLongEN`                                                                                       AS `Cab_NomLongEN`," & _
                vbTab & "       `Cab`.`Adresse1`                                                                                        AS `Cab_Adresse1`," & _
                vbTab & "       `Cab`.`Adresse2`                                                                                        AS `Cab_Adresse2`," & _
                vbTab & "       `Cab`.`MsgEnTeteFR`                                                                                     AS `Cab_MsgEnTeteFR`," & _
                vbTab & "       `Cab`.`MsgEnTeteEN`                                                                                     AS `Cab_MsgEnTeteEN`," & _
                vbTab & "       `Cab`.`TelBurreau`                                                                                      AS `Cab_TelBurreau`," & _
                vbTab & "       `Cab`.`TelFax`                                                                                          AS `Cab_TelFax`," & _
                vbTab & "       `Cab`.`TelSansFrais`                                                                                    AS `Cab_TelSansFrais`," & _
                vbTab & "       `Cab`.`Courriel`                                                                                        AS `Cab_Courriel`," & _
                vbTab & "       `Cab`.`Website`                                                                                         AS `Cab_ColumnDisplayNameWebsite`," & _
                vbTab & "       `P_Cli`.`PKProfession`                                                                                  AS `P_Cli_PKProfession`," & _
                vbTab & "       `P_Cli`.`DescFR`                                                                                        AS `P_Cli_DescFR`," & _
                vbTab & "       `P_Cli`.`DescEN`                                                                                        AS `P_Cli_DescEN`," & _
                vbTab & "       `Sa_Cli`.`DescFR`                                                                                       AS `Sa_Cli_DescFR`," & _
                vbTab & "       `Sa_Cli`.`DescEN`                                                                                       AS `Sa_Cli_DescEN`," & _
                vbTab & "       `St_Cli`.`DescFR`                                                                                       AS `St_Cli_DescFR`," & _
                vbTab & "       `St_Cli`.`DescEN`                                                                                       AS `St_Cli_DescEN`," & _
                vbTab & "       `Cat`.`PKCategorie`                                                                                     AS `Cat_PKCategorie`," & _
                vbTab & "       `Cat`.`FKCabinet`                                                                                       AS `Cat_FKCabinet`," & _
                vbTab & "       `Cat`.`Code`                                                                                            AS `Cat_Code`," & _
                vbTab & "       `Cat`.`DescFR`                                                                                          AS `Cat_DescFR`," & _
                vbTab & "       `Cat`.`DescEN`                                                                                          AS `Cat_DescEN`," & _
                vbTab & "       `Cat`.`System`                                                                                          AS `Cat_System`," & _
                vbTab & "       `Cat`.`CustomOrder`                                                                                     AS `Cat_CustomOrder`," & _
                vbTab & "       `Cat`.`BackgroundColor`                                                                                 AS `Cat_BackgroundColor`," & _
                vbTab & "       `Cat`.`Active`                                                                                          AS `Cat_Active`," & _
                vbTab & "       `Cat`.`Avertissement`                                                                                   AS `Cat_Avertissement`," & _
                vbTab & "       `Profil`.`PKProfil`                                                                                     AS `Profil_PKProfil`," & _
                vbTab & "       `Profil`.`FKCabinet`                                                                                    AS `Profil_FKCabinet`," & _
                vbTab & "       `Profil`.`Code`                                                                                         AS `Profil_Code`," & _
                vbTab & "       `Profil`.`DescFR`                                                                                       AS `Profil_DescFR`," & _
                vbTab & "       `Profil`.`DescEN`                                                                                       AS `Profil_DescEN`," & _
                vbTab & "       `Profil`.`System`                                                                                       AS `Profil_System`," & _
                vbTab & "       `Profil`.`CustomOrder`                                                                                  AS `Profil_CustomOrder`," & _
                vbTab & "       `Profil`.`BackgroundColor`                                                                              AS `Profil_BackgroundColor`," & _
                vbTab & "       `Profil`.`Active`                                                                                       AS `Profil_Active`," & _
                vbTab & "       `Langue`.`Code`                                                                                         AS `Langue_Code`," & _
                vbTab & "       IFNULL(Sol.DescFR,FC.Solicitation)                                                                      AS Sol_DescFR," & _
                vbTab & "       IFNULL(Sol.DescEN,FC.Solicitation)                                                                      AS Sol_DescEN," & _
                vbTab & "       (SELECT COUNT(0) AS `COUNT(*)`" & _
                vbTab & "        FROM   `FilesSansPapier` `FSP`" & _
                vbTab & "        WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" & _
                vbTab & "                 AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" & _
                vbTab & "                 AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" & _
                vbTab & "                 AND ( `FSP`.`Assigned` = 'FKFicheClient' ) ))                                                 AS `NbImages`," & _
                vbTab & "       IF(( (SELECT COUNT(0) AS `COUNT(*)`" & _
                vbTab & "             FROM   `FilesSansPapier` `FSP`" & _
                vbTab & "             WHERE  ( ( `FSP`.`FKCabinet` = `FC`.`FKCabinet` )" & _
                vbTab & "                      AND ( `FSP`.`FKSuccursale` = `FC`.`FKSucc` )" & _
                vbTab & "                      AND ( `FSP`.`FKFicheClient` = `FC`.`PKFicheClient` )" & _
                vbTab & "                      AND ( `FSP`.`Assigned` = 'FKFicheClient' ) )) > 0 ), '255,255,255,0', '255,255,255,255') AS `ImageBackColor`," & _
                vbTab & "       (SELECT GROUP_CONCAT(CONCAT(`Rel`.`Prenom`, ' ', `Rel`.`Nom`) SEPARATOR ', ') AS `Cli_Conjoint`" & _
                vbTab & "        FROM   `Clients` `Rel`" & _
                vbTab & "        WHERE  ( ( `Rel`.`FKFicheClient` = `FC_PKFicheClient` )" & _
                vbTab & "                 AND ( `Rel`.`FKRelIndividu` = 3 ) )" & _
                vbTab & "        GROUP  BY `Rel`.`FKRelIndividu`)                                                                       AS `Cli_Conjoint`"";" & _
                vbTab & "        " & _
                vbTab & "        SET pRequete = ""FROM   (((((((((((((`FicheClient` `FC`" & _
                vbTab & "                    LEFT JOIN `Clients` `C`" & _
                vbTab & "                      ON(( `FC`.`FKClient` = `C`.`PKClient` )))" & _
                vbTab & "                   LEFT JOIN `Clients` `A`" & _
                vbTab & "                     ON(( `FC`.`FKAssure` = `A`.`PKClient` )))" & _
                vbTab & "                  LEFT JOIN `Employers` `E`" & _
                vbTab & "                    ON(( `E`.`PKEmployer` = `FC`.`FKEmploye` )))" & _
                vbTab & "                 LEFT JOIN `Modules` `M`" & _
                vbTab & "                   ON(( `M`.`PkModule` = `FC`.`FKModule` )))" & _
                vbTab & "                LEFT JOIN `Succursales` `S`" & _
                vbTab & "                  ON(( `S`.`ID` = `FC`.`FKSucc` )))" & _
                vbTab & "               LEFT JOIN `Cabinets` `Cab`" & _
                vbTab & "                 ON(( `Cab`.`ID` = `FC`.`FKCabinet` )))" & _
                vbTab & "              LEFT JOIN `LstProffession` `P_Cli`" & _
                vbTab & "                ON(( `P_Cli`.`PKProfession` = `C`.`Occupation` )))" & _
                vbTab & "             LEFT JOIN `LstSalutation` `Sa_Cli`" & _
                vbTab & "               ON(( `Sa_Cli`.`Code` = `C`.`CodeSalut` )))" & _
                vbTab & "            LEFT JOIN `LstStatut` `St_Cli`" & _
                vbTab & "              ON(( `St_Cli`.`Code` = `C`.`CodeStatut` )))" & _
                vbTab & "           LEFT JOIN `Langues` `Langue`" & _
                vbTab & "             ON(( `FC`.`FKLangue` = `Langue`.`PKLangue` )))" & _
                vbTab & "          LEFT JOIN `Employers` `Owner`" & _
                vbTab & "            ON(( `Owner`.`PKEmployer` = ABS(`FC`.`FKEmployerOuvertPar`) )))" & _
                vbTab & "         LEFT JOIN `Categories` `Cat`" & _
                vbTab & "           ON(( `Cat`.`PKCategorie` = `FC`.`FKCategorie` )))" & _
                vbTab & "        LEFT JOIN `Profils` `Profil`" & _
                vbTab & "          ON(( `Profil`.`PKProfil` = `FC`.`FKProfil` ))" & _
                vbTab & "        LEFT JOIN `Solicitation` Sol" & _
                vbTab & "          ON(Sol.PKSolicitation = FC.`Solicitation`))"";" & _
                vbTab & "                   " & _
                vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                vbTab & "        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & _
                vbTab & "        END IF;" & _
                vbTab & "          " & _
                vbTab & "          PREPARE stmt FROM @pRequete;" & _
                vbTab & vbTab & "  EXECUTE stmt;" & _
                vbTab & "    END"


        ' Set the same way as the first routine, once the definition string is fully assembled and
        ' before registration.
        routineFicheClient.ChangeTab = True

        ' Registration comes only after both Routine values are complete; the first argument is
        ' the name of the procedure whose body was built in the first half of this sub.
        AddToDictio("SP_V_DetailsPolicesAvecAssure", routine)
        ' The name string and its Routine must stay paired as here, since swapping the variables
        ' would register one body under the other procedure's name.
        AddToDictio("SP_V_FicheClientDetail", routineFicheClient)
    End Sub

#End Region

#Region "TOOLS"
#End Region

End Module
