' Brings a database forward by one set of schema and reference-data changes, all run in order from
' one private routine with no arguments. It first builds a stored procedure definition in a
' Routine value and passes it to AddToDictio under the name SP_V_DetailsPolicesAvecAssure. It then
' rewrites the French and English descriptions of three reports. Next it copies the FusionCommCouv
' display-name and text rows into RC variants and recomputes Polices.TaskDate from open tasks.
' Finally it backs up Factures before changing that table's indexes. The two copy steps and the
' Factures step each check for their own result first, so a second run skips them; the other steps
' carry no such check here.
Partial Public Module Changement_1_13

    ''' <summary>
    ''' Runs its steps strictly top to bottom with no error handling. An exception from any database
    ''' call ends the routine with earlier steps already applied and later ones not run, and nothing
    ''' here groups the steps in a transaction. A rerun after such a failure skips the guarded steps
    ''' that had finished and issues the unguarded calls again. The TaskDate refresh changes no rows
    ''' on a rerun when Taches has not changed, because its UPDATE only touches rows whose value
    ''' differs.
    ''' </summary>
    Private Sub ChangementIxmelix_1_13_17()
        ' Assigning Nothing gives every Routine field its default value, and the fields are then
        ' set one by one on that value, so any field not set below keeps its default.
        Dim cRoutine As mEvroren.Routine : cRoutine = Nothing
        cRoutine.ChangeTab = False
        ' StoredProc fits the body below, which takes parameters, has no RETURNS clause and yields
        ' a result set. The finished SELECT is built as text and run through PREPARE and EXECUTE.
        ' PREPARE accepts only a literal or a user variable, which is why the text ends up in the
        ' session variable @pRequete rather than in the local pRequete. Inside the VB string,
        ' doubled quotes become plain double quotes, which MySQL reads as string delimiters in its
        ' default mode. The handle stmt stays prepared on the session, so each call re-prepares it
        ' under the same name.
        cRoutine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are pasted into the statement as raw SQL. They are joined by single
        ' spaces in the order fields, FROM block, pWhere, pGroup, pOrder, which differs from the
        ' parameter order, so callers pass whole clauses with their keywords. For example, pWhere
        ' 'WHERE P.PKPolice = 5', pGroup '', pOrder 'ORDER BY P.PoliceNum' and pChamps '' give
        ' 'Select <default list> FROM `Polices` ... WHERE P.PKPolice = 5  ORDER BY P.PoliceNum'. A
        ' pChamps of only spaces also selects the default list, because it is trimmed before the
        ' test. MySQL's CONCAT returns NULL when any argument is NULL, so an unused clause needs
        ' an empty string, not NULL.
        cRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each default column carries the prefix of its source alias. Money columns are rounded to
        ' two places: PrimeTotal 100.50, Honoraire 20.25 and Taxe 9.00 give
        ' P_PrimeTotHonoraireTaxe 129.75, and a NULL term makes such a sum NULL. P_MontantTotal
        ' instead sums IFNULL-guarded amounts of Operation rows with Code 'R' for this fiche and
        ' NoPolice, one total per operation, and keeps the latest by DateOp then NumOperation. Two
        ' rows of 50 and 30 with Honoraire 5 and MontantTaxe 4 give 89, and no such operation
        ' gives ''. Address parts go through IFNULL and TRIM, so Ville 'X', Province NULL and
        ' CPPostal 'Y' give 'X  Y'.
        cRoutine.RoutineDefinition =
            "BEGIN" & vbNewLine &
            "   DECLARE pRequete TEXT;" & vbNewLine &
            "   DECLARE pChampsDefault TEXT;" & vbNewLine &
            "SET pChampsDefault =""`P`.`PKPolice`           AS `P_PKPolice`," & vbNewLine &
"                     `P`.`PoliceNum`          AS `PoliceNumOrder`," & vbNewLine &
"                     `P`.`PoliceNum`          AS `P_PoliceNum`," & vbNewLine &
"                     `P`.`FKCabinet`          AS `P_FKCabinet`," & vbNewLine &
"                     `P`.`FKSuccursales`      AS `P_FKSuccursales`," & vbNewLine &
"                     `P`.`FKStatusPolice`     AS `P_FKStatusPolice`," & vbNewLine &
"                     `P`.`FKFicheClient`      AS `P_FKFicheClient`," & vbNewLine &
"                     `P`.`FKClasse`           AS `P_FKClasse`," & vbNewLine &
"                     `P`.`FKGenre`            AS `P_FKGenre`," & vbNewLine &
"                     `P`.`FKModule`           AS `P_FKModule`," & vbNewLine &
"                     `P`.`FKClient`           AS `P_FKClient`," & vbNewLine &
"                     `P`.`FKAssure`           AS `P_FKAssure`," & vbNewLine &
"                     `P`.`FKEmployer`         AS `P_FKEmployer`," & vbNewLine &
"                     `P`.`FKCie`              AS `P_FKCie`," & vbNewLine &
"                     `P`.`DateEffective`      AS `P_DateEffective`," & vbNewLine &
vbTab & vbTab & vbTab & vbTab & vbTab & " `P`.`PWLien`             AS `P_PWLien`," & vbNewLine &
"                     CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveF`," & vbNewLine &
"                     CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y')) AS `P_DateEffectiveA`," & vbNewLine &
"                     LOWER(CONCAT(DATE_FORMAT(P.DateEffective,'%d'),' ',`MoisTexte`(P.DateEffective,0),' ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinF`," & vbNewLine &
"                     LOWER(CONCAT(`MoisTexte`(P.DateEffective,1),' ',DATE_FORMAT(P.DateEffective,'%d'),', ',DATE_FORMAT(P.DateEffective, '%Y'))) AS `P_DateEffectiveMinA`," & vbNewLine &
"                     DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`," & vbNewLine &
"                     CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`," & vbNewLine &
"                     `MoisTexte`(`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`," & vbNewLine &
"                     YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`," & vbNewLine &
"                     `DateSelberix`(`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`," & vbNewLine &
"                     `DateSelberix`(`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`," & vbNewLine &
"                     LOWER(`DateSelberix`(`P`.`DateEffective`,0))  AS `P_DateEffectiveMinFR`," & vbNewLine &
"                     LOWER(`DateSelberix`(`P`.`DateEffective`,1))  AS `P_DateEffectiveMinEN`," & vbNewLine &
"                     `P`.`DateEcheance`       AS `P_DateEcheance`," & vbNewLine &
"                     CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceF`," & vbNewLine &
"                     CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y')) AS `P_DateEcheanceA`," & vbNewLine &
"                     LOWER(CONCAT(DATE_FORMAT(P.DateEcheance,'%d'),' ',`MoisTexte`(P.DateEcheance,0),' ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinF`," & vbNewLine &
"                     LOWER(CONCAT(`MoisTexte`(P.DateEcheance,1),' ',DATE_FORMAT(P.DateEcheance,'%d'),', ',DATE_FORMAT(P.DateEcheance, '%Y'))) AS `P_DateEcheanceMinA`," & vbNewLine &
"                     `DateSelberix`(`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`," & vbNewLine &
"                     `DateSelberix`(`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`," & vbNewLine &
"                     LOWER(`DateSelberix`(`P`.`DateEcheance`,0))  AS `P_DateEcheanceMinFR`," & vbNewLine &
"                     LOWER(`DateSelberix`(`P`.`DateEcheance`,1))  AS `P_DateEcheanceMinEN`," & vbNewLine &
"                     `P`.`DateCreation`       AS `P_DateCreation`," & vbNewLine &
"                     `P`.`FKMode`             AS `P_FKMode`," & vbNewLine &
"                     `P`.`Montant`            AS `P_Montant`," & vbNewLine &
"                     ROUND(`P`.`PrimeTotal`,2)         AS `P_PrimeTotal`," & vbNewLine &
"                     ROUND(`P`.`NonTaxable`,2)         AS `P_NonTaxable`," & vbNewLine &
"                     `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`," & vbNewLine &
"                     ROUND(`P`.`Solde`,2)              AS `P_Solde`," & vbNewLine &
"                     ROUND(`P`.`Taxe`,2)               AS `P_Taxe`," & vbNewLine &
"                     ROUND(`P`.`TaxeTaux`,2)  AS `P_TaxeTaux`," & vbNewLine &
"                     ROUND(`P`.`Honoraire`,2)          AS `P_Honoraire`," & vbNewLine &
"                     ROUND(`P`.`FraisDivers`,2)          AS `P_FraisDivers`," & vbNewLine &
"                     `P`.`CommissionPourcent` AS `P_CommissionPourcent`," & vbNewLine &
"                     `P`.`CommissionMontant`  AS `P_CommissionMontant`," & vbNewLine &
"                     `P`.`Notes`              AS `P_Notes`," & vbNewLine &
"                     `P`.`Groupe`             AS `P_Groupe`," & vbNewLine &
"                     `P`.`NoPolice`           AS `P_NoPolice`," & vbNewLine &
"                     `P`.`SoldeTax`           AS `P_SoldeTax`," & vbNewLine &
"                     `P`.`SoldeHon`           AS `P_SoldeHon`," & vbNewLine &
"                     ROUND(`P`.`SoldePrime`,2)         AS `P_SoldePrime`," & vbNewLine &
"                     `P`.`SoldeNonTax`        AS `P_SoldeNonTax`," & vbNewLine &
"                     ROUND((`P`.`PrimeTotal` + `P`.`Honoraire`),2) AS `P_PrimeTotHonoraire`," & vbNewLine &
"                     ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireTaxe`," & vbNewLine &
"                     ROUND(((`P`.`PrimeTotal` + `P`.`Honoraire` + P.FraisDivers) + `P`.`Taxe`),2) AS `P_PrimeTotHonoraireFDTaxe`," & vbNewLine &
"                     ROUND((`P`.`PrimeTotal` - `P`.`NonTaxable`),2) AS `P_Taxable`," & vbNewLine &
"                     `SP`.`NomCourtFR`        AS `SP_NomCourtFR`," & vbNewLine &
"                     `SP`.`NomCourtEN`        AS `SP_NomCourtEN`," & vbNewLine &
"                     `SP`.`NomLongFR`         AS `SP_NomLongFR`," & vbNewLine &
"                     `SP`.`NomLongEN`         AS `SP_NomLongEN`," & vbNewLine &
"                     `SP`.`Code`              AS `SP_Code`," & vbNewLine &
"                     `CL`.`Classe`            AS `CL_Classe`," & vbNewLine &
"                     `CL`.`DescCourtFR`       AS `CL_DescCourtFR`," & vbNewLine &
"                     `CL`.`DescCourtEN`       AS `CL_DescCourtEN`," & vbNewLine &
"                     `CL`.`DescLongFR`        AS `CL_DescLongFR`," & vbNewLine &
"                     `CL`.`DescLongEN`        AS `CL_DescLongEN`," & vbNewLine &
"                     `CI`.`PKCieDetail`       AS `CI_PKCieDetail`," & vbNewLine &
"                     `CI`.`NomCourtFR`        AS `CI_NomCourtFR`," & vbNewLine &
"                     `CI`.`NomCourtEN`        AS `CI_NomCourtEN`," & vbNewLine &
"                     `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`," & vbNewLine &
"                     `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`," & vbNewLine &
"                     `CI`.`NomLongFR`         AS `CI_NomLongFR`," & vbNewLine &
"                     `CI`.`CodeAgent`         AS `CI_CodeAgent`," & vbNewLine &
"                     `CI`.`SousFax`           AS `CI_SousFax`," & vbNewLine &
"                     TRIM(CONCAT(IFNULL(`CI`.`Rue`,''), ' ', IFNULL(`CI`.`App`,'')))       AS `CI_RueApp`," & vbNewLine &
"                     TRIM(CONCAT(IFNULL(`CI`.`Ville`,''),' ',IFNULL(`CI`.`Province`,''), ' ', IFNULL(`CI`.`CPPostal`,'')))  AS `CI_VilleProvCP`," & vbNewLine &
vbTab & vbTab & vbTab & vbTab & vbTab & "  TRIM(CONCAT(IFNULL(`CI`.`RueSec`,''), ' ', IFNULL(`CI`.`AppSec`,'')))       AS `CI_RueAppSec`," & vbNewLine &
"                     TRIM(CONCAT(IFNULL(`CI`.`VilleSec`,''),' ',IFNULL(`CI`.`ProvinceSec`,''), ' ', IFNULL(`CI`.`CPPostalSec`,'')))  AS `CI_VilleProvCPSec`," & vbNewLine &
"                     `Cie`.`Fax`              AS `Cie_Fax`," & vbNewLine &
"                     `Cie`.`Rue`              AS `Cie_Rue`," & vbNewLine &
"                     `Cie`.`Ville`            AS `Cie_Ville`," & vbNewLine &
"                     `G`.`DescCourtFR`        AS `G_DescCourtFR`," & vbNewLine &
"                     `G`.`DescCourtEN`        AS `G_DescCourtEN`," & vbNewLine &
"                     `G`.`DescLongFR`         AS `G_DescLongFR`," & vbNewLine &
"                     `G`.`DescLongEN`         AS `G_DescLongEN`," & vbNewLine &
"                     `M`.`TextFR`             AS `M_TextFR`," & vbNewLine &
"                     `M`.`TextEN`             AS `M_TextEN`," & vbNewLine &
"                     `M`.`CodeFR`             AS `M_CodeFR`," & vbNewLine &
"                     `M`.`CodeEN`             AS `M_CodeEN`," & vbNewLine &
"                     `C`.`PKClient`           AS `C_PKClient`," & vbNewLine &
"                     `C`.`FKFicheClient`      AS `C_FKFicheClient`," & vbNewLine &
"                     `C`.`FKRelIndividu`      AS `C_FKRelIndividu`," & vbNewLine &
"                     `C`.`Nom`                AS `C_Nom`," & vbNewLine &
"                     `C`.`Prenom`             AS `C_Prenom`," & vbNewLine &
"                     CAST(CONCAT(`C`.`Prenom`,' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`," & vbNewLine &
"                     `C`.`Telephone`          AS `C_Telephone`," & vbNewLine &
"                     `C`.`TelTrav`            AS `C_TelTrav`," & vbNewLine &
"                     `C`.`TelCell`            AS `C_TelCell`," & vbNewLine &
"                     `C`.`Sexe`               AS `C_Sexe`," & vbNewLine &
"                     `C`.`PermisConduire`     AS `C_PermisConduire`," & vbNewLine &
"                     `C`.`DateNaissance`      AS `C_DateNaissance`," & vbNewLine &
"                     `C`.`Occupation`         AS `C_Occupation`," & vbNewLine &
"                     `C`.`Employeur`          AS `C_Employeur`," & vbNewLine &
"                     `C`.`Adresse`            AS `C_Adresse`," & vbNewLine &
"                     `C`.`Ville`              AS `C_Ville`," & vbNewLine &
"                     `C`.`CodePostal`         AS `C_CodePostal`," & vbNewLine &
"                     `C`.`Rue`                AS `C_Rue`," & vbNewLine &
"                     `C`.`App`                AS `C_App`," & vbNewLine &
"                     `C`.`Province`           AS `C_Province`," & vbNewLine &
"                     GetEmailsFormated(`C`.`Courriel`) AS `C_Courriel`," & vbNewLine &
"                     `C`.`Antecedents`        AS `C_Antecedents`," & vbNewLine &
"                     `C`.`AntecedentsNote`    AS `C_AntecedentsNote`," & vbNewLine &
"                     `C`.`Contrat`            AS `C_Contrat`," & vbNewLine &
"                     `C`.`ContratNote`        AS `C_ContratNote`," & vbNewLine &
"                     `C`.`Annule`             AS `C_Annule`," & vbNewLine &
"                     `C`.`AnnuleNote`         AS `C_AnnuleNote`," & vbNewLine &
"                     `C`.`Consentement`       AS `C_Consentement`," & vbNewLine &
"                     `C`.`ConsentementNote`   AS `C_ConsentementNote`," & vbNewLine &
"                     `C`.`AttDe`              AS `C_AttDe`," & vbNewLine &
"                     `C`.`CodeStatut`         AS `C_CodeStatut`," & vbNewLine &
"                     `C`.`PermisConduire`     AS `C_PermisConduire`," & vbNewLine &
"                     `C`.`NomSalut`           AS `C_NomSalut`," & vbNewLine &
vbTab & vbTab & vbTab & vbTab & vbTab & " `Sa_Cli`.`DescFR`        AS `Sa_Cli_DescFR`," & vbNewLine &
vbTab & vbTab & vbTab & vbTab & vbTab & " `Sa_Cli`.`DescEN`        AS `Sa_Cli_DescEN`," & vbNewLine &
"                     `FC`.`PKFicheClient`     AS `FC_PKFicheClient`," & vbNewLine &
"                     `FC`.`FKLangue`          AS `FC_FKLangue`," & vbNewLine &
"                     `FC`.`FKCabinet`         AS `FC_FKCabinet`," & vbNewLine &
"                     `FC`.`FKSucc`            AS `FC_FKSucc`," & vbNewLine &
"                     `FC`.`FKModule`          AS `FC_FKModule`," & vbNewLine &
"                     `FC`.`FKEmploye`         AS `FC_FKEmploye`," & vbNewLine &
"                     `FC`.`FKClient`          AS `FC_FKClient`," & vbNewLine &
"                     `FC`.`FKAssure`          AS `FC_FKAssure`," & vbNewLine &
"                     `FC`.`Reference`         AS `FC_Reference`," & vbNewLine &
"                     `FC`.`Solicitation`      AS `FC_Solicitation`," & vbNewLine &
"                     `FC`.`LienNoClient`      AS `FC_LienNoClient`," & vbNewLine &
"                     `FC`.`Interet`           AS `FC_Interet`," & vbNewLine &
"                     `FC`.`HonProf`           AS `FC_HonProf`," & vbNewLine &
"                     `FC`.`TPA`               AS `FC_TPA`," & vbNewLine &
"                     `S`.`ID`                 AS `S_ID`," & vbNewLine &
"                     `S`.`NomCourtFR`         AS `S_NomCourtFR`," & vbNewLine &
"                     `S`.`FKCabinet`          AS `S_FKCabinet`," & vbNewLine &
"                     `S`.`NomCourtEN`         AS `S_NomCourtEN`," & vbNewLine &
"                     `S`.`NomLongFR`          AS `S_NomLongFR`," & vbNewLine &
"                     `S`.`NomLongEN`          AS `S_NomLongEN`," & vbNewLine &
"                     IF(TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))) = '',S.Adresse1,TRIM(CONCAT(IFNULL(S.Rue,''),' ',IFNULL(S.APP,''))))                                      AS `S_Adresse1`," & vbNewLine &
"                     IF(TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))) = '',S.Adresse2,TRIM(CONCAT(IFNULL(S.Ville,''),' ',IFNULL(S.Province,''),' ',IFNULL(S.CodePostal,''))))   AS `S_Adresse2`," & vbNewLine &
"                     `S`.`TauxInteret`        AS `S_TauxInteret`," & vbNewLine &
"                     `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`," & vbNewLine &
"                     `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`," & vbNewLine &
"                     `S`.`TelBurreau`         AS `S_TelBurreau`," & vbNewLine &
"                     `S`.`TelFax`             AS `S_TelFax`," & vbNewLine &
"                     `S`.`TelSansFrais`       AS `S_TelSansFrais`," & vbNewLine &
"                     `S`.`Courriel`           AS `S_Courriel`," & vbNewLine &
"                     `S`.`Website`            AS `S_Website`," & vbNewLine &
"                     `S`.`Code`               AS `S_Code`," & vbNewLine &
"                     `S`.`CodeGL`             AS `S_CodeGL`," & vbNewLine &
"                     `S`.`Proprietaire`       AS `S_Proprietaire`," & vbNewLine &
"                     `DP`.`Code`              AS `DP_CodeProducteur`," & vbNewLine &
"                     `DP`.`Nom`               AS `DP_Nom`," & vbNewLine &
"                     IFNULL((SELECT ROUND((SUM(IFNULL(`Operation`.`MontantBrut`,0)) + SUM(ifNULL(`Operation`.`Honoraire`,0))) + SUM(IFNULL(`Operation`.`MontantTaxe`,0)) + SUM(IFNULL(`Operation`.`FDMontant`,0)),2) AS `Total`" & vbNewLine &
"                             FROM `Operation`" & vbNewLine &
"                             WHERE ((`Operation`.`Code` = 'R') AND (`Operation`.`FKClient` = `P`.`FKFicheClient`) AND (`Operation`.`NoIARD` = `P`.`NoPolice`))" & vbNewLine &
"                             GROUP BY `Operation`.`FKClient` , `Operation`.`NumOperation` , `Operation`.`DateOp`" & vbNewLine &
"                             ORDER BY `Operation`.`DateOp` DESC , `Operation`.`NumOperation` DESC" & vbNewLine &
"                     LIMIT 1),'') AS `P_MontantTotal`," & vbNewLine &
"                     ROUND(`P`.`Solde` + `P`.`Taxe` + `P`.`Honoraire`, 2) AS `P_MontantTotal1`," & vbNewLine &
"                     CAST(NOW() AS TIME)      AS `Heure`," & vbNewLine &
"                     DATE_FORMAT(NOW(),'%T') AS `HeureF`," & vbNewLine &
"                     DATE_FORMAT(NOW(),'%r') AS `HeureA`," & vbNewLine &
"                     `JourTexte`(NOW(),0)   AS `JourFR`," & vbNewLine &
"                     `JourTexte`(NOW(),1)   AS `JourEN`," & vbNewLine &
"                     UCASE(`JourTexte`(NOW(),0)) AS `JourMajFR`," & vbNewLine &
"                     UCASE(`JourTexte`(NOW(),1)) AS `JourMajEN`," & vbNewLine &
"                     LCASE(`JourTexte`(NOW(),0)) AS `JourMinFR`," & vbNewLine &
"                     LCASE(`JourTexte`(NOW(),1)) AS `JourMinEN`," & vbNewLine &
"                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',LCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinF`," & vbNewLine &
"                     CONCAT(LCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMinA`," & vbNewLine &
"                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',UCASE(`MoisTexte`(NOW(),0)),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajF`," & vbNewLine &
"                     CONCAT(UCASE(`MoisTexte`(NOW(),1)),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateMajA`," & vbNewLine &
"                     `DateSelberix`(NOW(),0)     AS `DateFR`," & vbNewLine &
"                     `DateSelberix`(NOW(),1)     AS `DateEN`," & vbNewLine &
"                     CONCAT(DATE_FORMAT(NOW(),'%d'),' ',`MoisTexte`(NOW(),0),' ',DATE_FORMAT(NOW(), '%Y')) AS `DateF`," & vbNewLine &
"                     CONCAT(`MoisTexte`(NOW(),1),' ',DATE_FORMAT(NOW(),'%d'),', ',DATE_FORMAT(NOW(), '%Y')) AS `DateA`"";" & vbNewLine &
"" & vbNewLine &
"SET pRequete = ""FROM `Polices` `P`" & vbNewLine &
"                LEFT JOIN `lstStatusPolice` `SP`" & vbNewLine &
"                    ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`" & vbNewLine &
"                LEFT JOIN `Classes` `CL`" & vbNewLine &
"                    ON `P`.`FKClasse` = `CL`.`PKClasse`" & vbNewLine &
"                LEFT JOIN `CieDetails` `CI`" & vbNewLine &
"                    ON `P`.`FKCie` = `CI`.`PKCieDetail`" & vbNewLine &
"                    AND `P`.`FKMode` = `CI`.`FKMode`" & vbNewLine &
"                LEFT JOIN `Genres` `G`" & vbNewLine &
"                    ON `P`.`FKGenre` = `G`.`PKGenre`" & vbNewLine &
"                LEFT JOIN `LstMode` `M`" & vbNewLine &
"                    ON `P`.`FKMode` = `M`.`PKMode`" & vbNewLine &
"                LEFT JOIN `Clients` `C`" & vbNewLine &
"                    ON `P`.`FKAssure` = `C`.`PKClient`" & vbNewLine &
vbTab & vbTab & vbTab & vbTab & " LEFT JOIN `LstSalutation` `Sa_Cli`" & vbNewLine &
vbTab & vbTab & vbTab & vbTab & "    ON `Sa_Cli`.`Code` = `C`.`CodeSalut`" & vbNewLine &
"                LEFT JOIN `FicheClient` `FC`" & vbNewLine &
"                    ON `P`.`FKFicheClient` = `FC`.`PKFicheClient`" & vbNewLine &
"                LEFT JOIN `Succursales` `S`" & vbNewLine &
"                    ON `P`.`FKSuccursales` = `S`.`ID`" & vbNewLine &
"                LEFT JOIN `DroitProducteurs` `DP`" & vbNewLine &
"                    ON `P`.`FKEmployer` = `DP`.`FKEmployer`" & vbNewLine &
"                    AND `P`.`FKCabinet` = `DP`.`FKCabinet`" & vbNewLine &
"                    AND `P`.`FKSuccursales` = `DP`.`FKSuccursale`" & vbNewLine &
"                    AND `P`.`FKModule` = `DP`.`FKModule`" & vbNewLine &
"                LEFT JOIN `Cies` `Cie`" & vbNewLine &
"                    ON `Cie`.`PKCie` = `CI`.`FKCie`"";" & vbNewLine &
"" & vbNewLine &
"IF TRIM(pChamps) = """" THEN" & vbNewLine &
"    SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
"ELSE" & vbNewLine &
"    SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbNewLine &
"END IF;" & vbNewLine &
"" & vbNewLine &
"PREPARE stmt FROM @pRequete;" & vbNewLine &
"EXECUTE stmt;" & vbNewLine &
"END"


        ' Registers the Routine under the procedure's name. Its FROM block uses only LEFT JOINs,
        ' so each policy row is kept even without a match, and the joined columns then come back
        ' NULL. Cie is reached only through CI, which must match on FKCie and FKMode together, so
        ' Cie is NULL whenever CI is. DroitProducteurs matches on four keys, and several matching
        ' rows repeat the policy once each. Clients is joined on FKAssure, so the C_ columns
        ' describe that person rather than the row named by FKClient.
        AddToDictio("SP_V_DetailsPolicesAvecAssure", cRoutine)


        ' Each report key gets four texts: short and long descriptions in French and in English,
        ' with the target column chosen by UpdateRapportCol. For this report the long DescTxt
        ' texts are identical to the short Desc texts.
        UpdateRapportTable.UpdateTable("NouvelEtAnnulDeNouv", "Liste de nouvelles et annulation de nouvelle police", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("NouvelEtAnnulDeNouv", "List of news and cancellation of new policy", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("NouvelEtAnnulDeNouv", "Liste de nouvelles et annulation de nouvelle police", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("NouvelEtAnnulDeNouv", "List of news and cancellation of new policy", UpdateRapportCol.DescTxtEN)

        ' Same four-text pattern for NbPoliceActif, again with identical short and long texts in
        ' each language.
        UpdateRapportTable.UpdateTable("NbPoliceActif", "Police active par assureur par année", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("NbPoliceActif", "Active policy per insurer per year", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("NbPoliceActif", "Police active par assureur par année", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("NbPoliceActif", "Active policy per insurer per year", UpdateRapportCol.DescTxtEN)

        ' Here the DescTxt pair spells out what the shorter Desc pair abbreviates, so the two
        ' texts differ in each language.
        UpdateRapportTable.UpdateTable("resume_SolPoliceNouv", "Résumé des Sollicitations Polices (Fact. nouv.)", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("resume_SolPoliceNouv", "Summary of solicitations polices (New Facts)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("resume_SolPoliceNouv", "Résumé des Sollicitations Polices actuelles (sur facture nouvelle)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("resume_SolPoliceNouv", "Summary of Solicitations Current policies (on new invoice)", UpdateRapportCol.DescTxtEN)

        ' The copy below runs only while no display-name row exists for FusionCommCouvRC. Once any
        ' such row exists, even a single one, the whole copy is skipped, so a partial set is never
        ' topped up. Because the copy writes exactly that table name, a second run finds rows and
        ' skips the step.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionCommCouvRC';", 1) = 0 Then

            ' Clones every display-name row of FusionCommCouv as an RC variant in one INSERT ...
            ' SELECT. TableName gains 'RC', each 'Couv#' in ChampName becomes 'CouvRC#' (so
            ' 'Couv#Montant' turns into 'CouvRC#Montant', while a name without 'Couv#' stays as it
            ' is), and both descriptions gain ' RC', which leaves a NULL description NULL. All
            ' other columns, UpdateDate included, are copied unchanged. Both sides name the
            ' EvrorenPublic schema, so the step does not depend on the connection's current
            ' database.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`ColumnDisplayName` ( " &
                    vbNewLine & "  `TableName`, " &
                    vbNewLine & "  `ChampName`, " &
                    vbNewLine & "  `Display_FR`, " &
                    vbNewLine & "  `Display_EN`, " &
                    vbNewLine & "  `ReadOnly`, " &
                    vbNewLine & "  `Hidden`, " &
                    vbNewLine & "  `VisibleField`, " &
                    vbNewLine & "  `PermetNegatif`, " &
                    vbNewLine & "  `Precision`, " &
                    vbNewLine & "  `Format`, " &
                    vbNewLine & "  `Width`, " &
                    vbNewLine & "  `DropDownWidth`, " &
                    vbNewLine & "  `Ordre`, " &
                    vbNewLine & "  `ShowOnlyInThisLang`, " &
                    vbNewLine & "  `TextAlign`, " &
                    vbNewLine & "  `SpecialType`, " &
                    vbNewLine & "  `Comment`, " &
                    vbNewLine & "  `UpdateDate`, " &
                    vbNewLine & "  `DescFR`, " &
                    vbNewLine & "  `DescEN`, " &
                    vbNewLine & "  `NomBDMod` " &
                    vbNewLine & ") " &
                    vbNewLine & "SELECT " &
                    vbNewLine & "  CONCAT(`TableName`,'RC') AS `TableName`, " &
                    vbNewLine & "  REPLACE(`ChampName`,'Couv#','CouvRC#') AS `ChampName`, " &
                    vbNewLine & "  `Display_FR`, " &
                    vbNewLine & "  `Display_EN`, " &
                    vbNewLine & "  `ReadOnly`, " &
                    vbNewLine & "  `Hidden`, " &
                    vbNewLine & "  `VisibleField`, " &
                    vbNewLine & "  `PermetNegatif`, " &
                    vbNewLine & "  `Precision`, " &
                    vbNewLine & "  `Format`, " &
                    vbNewLine & "  `Width`, " &
                    vbNewLine & "  `DropDownWidth`, " &
                    vbNewLine & "  `Ordre`, " &
                    vbNewLine & "  `ShowOnlyInThisLang`, " &
                    vbNewLine & "  `TextAlign`, " &
                    vbNewLine & "  `SpecialType`, " &
                    vbNewLine & "  `Comment`, " &
                    vbNewLine & "  `UpdateDate`, " &
                    vbNewLine & "  CONCAT(`DescFR`,' RC') AS `DescFR`, " &
                    vbNewLine & "  CONCAT(`DescEN`,' RC') AS `DescEN`, " &
                    vbNewLine & "  `NomBDMod` " &
                    vbNewLine & "FROM " &
                    vbNewLine & "  `EvrorenPublic`.`ColumnDisplayName` WHERE TableName = 'FusionCommCouv';")
        End If

        ' Same once-only rule for the Textes rows. The check looks for the one control name that
        ' the copy below produces from CustomStringFusionCommCouv, so after one successful copy
        ' this step is skipped.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM EvrorenPublic.Textes WHERE NomControl = 'CustomStringFusionCommCouvRC';", 1) = 0 Then
            ' Copies every Textes row whose NomControl contains FusionCommCouv anywhere. It
            ' appends 'RC' to NomControl and ' RC' to both language texts, so 'Texte' becomes
            ' 'Texte RC'. The string pieces join without spaces, giving ')SELECT`NomForm`', which
            ' still parses because the parenthesis and backtick end each token; an edit that
            ' removes those delimiters would run words together.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`Textes` (`NomForm`,`Francais`,`Anglais`,`NomControl`,`UpdateDate`,`NomBDMod`,`ControlType`)" &
            "SELECT" &
            "`NomForm`, CONCAT(`Francais`,' RC') AS `Francais`,CONCAT(`Anglais`,' RC') AS `Anglais`,CONCAT(`NomControl`,'RC') AS `NomControl`,`UpdateDate`,`NomBDMod`,`ControlType`" &
            " FROM `EvrorenPublic`.`Textes`" &
            " WHERE NomControl LIKE '%FusionCommCouv%';")
        End If

        ' Temporary tables belong to one connection, so the drop, create, fill, update and final
        ' drop must all run in this single call. The first drop clears a table left over on the
        ' same connection. For each fiche and policy pair, the earliest DatePour among tasks with
        ' ArchiveTache = 0 becomes TaskDate, so archived tasks never count. For example, two open
        ' tasks due on the 3rd and the 10th give the 3rd. The null-safe comparison treats NULL as
        ' a value, so policies with no open task have their TaskDate cleared, and a NULL
        ' TaskDate is filled in.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("DROP TEMPORARY TABLE IF EXISTS tmpPoliceNewTaskDate; " &
        vbNewLine & "CREATE TEMPORARY TABLE IF NOT EXISTS `tmpPoliceNewTaskDate` ( " &
        vbNewLine & "  `NewTaskDate` DATETIME DEFAULT NULL, " &
        vbNewLine & "  `FKFicheClient` INT(11) DEFAULT '0', " &
        vbNewLine & "  `FKPolice` VARCHAR(10) COLLATE utf8_unicode_ci DEFAULT '0', " &
        vbNewLine & "  KEY `FKFicheClient` (`FKFicheClient`,`FKPolice`) " &
        vbNewLine & ") ENGINE=INNODB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci; " &
        vbNewLine & "INSERT INTO tmpPoliceNewTaskDate SELECT MIN(DatePour) AS NewTaskDate,FKFicheClient,FKPolice FROM Taches WHERE ArchiveTache = 0  GROUP BY FKFicheClient,FKPolice LIMIT 1000000; " &
        vbNewLine & "UPDATE Polices AS PU LEFT JOIN tmpPoliceNewTaskDate AS  ND ON ND.FKFicheClient=PU.FKFicheClient AND ND.`FKPolice`=PU.PoliceNum SET PU.TaskDate = ND.NewTaskDate  WHERE NOT (PU.TaskDate <=> ND.NewTaskDate); " &
        vbNewLine & "DROP TEMPORARY TABLE IF EXISTS tmpPoliceNewTaskDate;")

        ' Factures_BUAvantIndex doubles as the marker for this step. While TableExist reports it
        ' missing, Factures is copied and its indexes are changed; once it exists, the whole block
        ' is skipped. If the copy succeeds but a later index call throws, the next run still skips
        ' the block, because the backup then exists.
        If Not mEvroren.G_DBConnection.TableExist("Factures_BUAvantIndex", "DATABASE()") Then

            ' CREATE TABLE ... LIKE copies the column layout and indexes of Factures. INSERT ...
            ' SELECT * then copies every row, and the columns line up because both tables share
            ' that layout. Both statements go in one call, and the copy is taken before any index
            ' change below.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE Factures_BUAvantIndex LIKE Factures;" &
                                    "INSERT Factures_BUAvantIndex SELECT * FROM Factures;")
            ' Adds a two-column index named FicheClientPolice, ordered FkFicheClient then
            ' PKPolice. Lookups that filter on the fiche alone, or on fiche and policy together,
            ' can use it.
            mEvroren.G_DBConnection.AddIndexToTable("Factures", "FicheClientPolice", "FkFicheClient, PKPolice")
            mEvroren.G_DBConnection.AddIndexToTable("Factures", "NoFacture", "NoFacture")

            '** Remove old index 
            If mEvroren.G_DBConnection.GetDataTable("SHOW INDEX FROM Factures WHERE Key_name = 'NoFacture_2';", False).Rows.Count <> 0 Then
                ' The SHOW INDEX check comes first because ALTER TABLE ... DROP INDEX fails in
                ' MySQL when the named index does not exist. With the check in place, a database
                ' that never had NoFacture_2 passes through this step. The drop also comes after
                ' the new NoFacture index has been added above.
                mEvroren.G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE Factures DROP INDEX `NoFacture_2`;")
            End If
        End If

    End Sub

End Module
