Imports MySql.Data.MySqlClient
Imports System.Text.RegularExpressions
Imports System.Data.SqlServerCe

Partial Public Module Changement_1_11

#Region "Patch 06-03-2019"
    ''' <summary>
    ''' Builds ten stored-procedure descriptions and passes each one to AddToDictio under its name.
    ''' Nothing here runs against a database. Every block follows the same order: create a fresh
    ''' Routine, set ChangeTab and RoutineType, set the parameter list, assign the SQL body, then
    ''' register it. All ten share the signature (pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)
    ''' and the same body shape: a default column list, a FROM clause with its joins, and a SELECT
    ''' assembled from the caller's text and run through PREPARE and EXECUTE.
    ''' </summary>
    Private Sub ChangementStoredProc_1_11_36()
        ' One variable serves every block. Each block first points it at a new Routine, so the
        ' property writes in a later block go to the new object and leave the instance already
        ' handed to AddToDictio unchanged. If a block set properties before its New line, it would
        ' overwrite the previous routine's values instead.
        Dim R As mEvroren.Routine

        ' SP_V_DetailsPolicesRapport
        R = New mEvroren.Routine
        ' Set to False here and in each of the other nine blocks of this method. Whatever the flag
        ' controls lives in the Routine type, so check that type before giving one routine a
        ' different value.
        R.ChangeTab = False
        ' Marks the entry as a stored procedure through the e_RoutineType enum. The body assigned
        ' below is written as a BEGIN ... END block to match.
        R.RoutineType = e_RoutineType.StoredProc
        ' Parameter list text, parentheses included. The declared order is pWhere, pOrder,
        ' pChamps, pGroup, but the body places them as pChamps, FROM, pWhere, pGroup, pOrder. A
        ' caller passing arguments by position must therefore follow the declared order. Each part
        ' is raw SQL text: pWhere must carry its own WHERE keyword, pGroup its GROUP BY and pOrder
        ' its ORDER BY, because the body only inserts single spaces between the pieces.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Body for the Polices report. Every join is a LEFT JOIN starting from Polices, so each
        ' Polices row survives even when SP, CL, CI, G, M, C, A, FC, S, E or MD has no match;
        ' their columns are then NULL. Cie is reached through CI.FKCie, so it is NULL whenever CI
        ' is. Clients appears twice, as C through FKClient and as A through FKAssure. Computed
        ' columns, traced: PrimeTotal 1000, Honoraire 50, Taxe 90 and NonTaxable 200 give
        ' P_PrimeTotHonoraire 1050, P_PrimeTotHonoraireTaxe 1140 and P_Taxable 800. A NULL operand
        ' makes that sum NULL.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"    	DECLARE pRequete TEXT;" & vbCrLf & _
"	DECLARE pChampsDefault TEXT;" & vbCrLf & _
"SET pChampsDefault =""  `P`.`PKPolice`           AS `P_PKPolice`," & vbCrLf & _
"  `P`.`PoliceNum`          AS `P_PoliceNum`," & vbCrLf & _
"  `P`.`FKCabinet`          AS `P_FKCabinet`," & vbCrLf & _
"  `P`.`FKSuccursales`      AS `P_FKSuccursales`," & vbCrLf & _
"  `P`.`FKStatusPolice`     AS `P_FKStatusPolice`," & vbCrLf & _
"  `P`.`FKFicheClient`      AS `P_FKFicheClient`," & vbCrLf & _
"  `P`.`FKClasse`           AS `P_FKClasse`," & vbCrLf & _
"  `P`.`FKGenre`            AS `P_FKGenre`," & vbCrLf & _
"  `P`.`FKModule`           AS `P_FKModule`," & vbCrLf & _
"  `P`.`FKClient`           AS `P_FKClient`," & vbCrLf & _
"  `P`.`FKAssure`           AS `P_FKAssure`," & vbCrLf & _
"  `P`.`FKEmployer`         AS `P_FKEmployer`," & vbCrLf & _
"  `P`.`FKCie`              AS `P_FKCie`," & vbCrLf & _
"  `P`.`DateEffective`      AS `P_DateEffective`," & vbCrLf & _
"  DAYOFMONTH(`P`.`DateEffective`) AS `P_DateEffectiveJour`," & vbCrLf & _
"  CAST(`MoisTexte`(`P`.`DateEffective`,0) AS CHAR CHARSET utf8) AS `P_DateEffectiveMoisFR`," & vbCrLf & _
"  `MoisTexte`(" & vbCrLf & _
"`P`.`DateEffective`,1)  AS `P_DateEffectiveMoisEN`," & vbCrLf & _
"  YEAR(`P`.`DateEffective`) AS `P_DateEffectiveAnnee`," & vbCrLf & _
"  `DateDlk`(" & vbCrLf & _
"`P`.`DateEffective`,0)  AS `P_DateEffectiveFR`," & vbCrLf & _
"  `DateDlk`(" & vbCrLf & _
"`P`.`DateEffective`,1)  AS `P_DateEffectiveEN`," & vbCrLf & _
"  `P`.`DateEcheance`       AS `P_DateEcheance`," & vbCrLf & _
"  `DateDlk`(" & vbCrLf & _
"`P`.`DateEcheance`,0)  AS `P_DateEcheanceFR`," & vbCrLf & _
"  `DateDlk`(" & vbCrLf & _
"`P`.`DateEcheance`,1)  AS `P_DateEcheanceEN`," & vbCrLf & _
"  `P`.`DateCreation`       AS `P_DateCreation`," & vbCrLf & _
"  `P`.`FKMode`             AS `P_FKMode`," & vbCrLf & _
"  `P`.`Montant`            AS `P_Montant`," & vbCrLf & _
"  `P`.`PrimeTotal`         AS `P_PrimeTotal`," & vbCrLf & _
"  `P`.`NonTaxable`         AS `P_NonTaxable`," & vbCrLf & _
"  `P`.`PrimeAnnuel`        AS `P_PrimeAnnuel`," & vbCrLf & _
"  `P`.`Solde`              AS `P_Solde`," & vbCrLf & _
"  `P`.`Taxe`               AS `P_Taxe`," & vbCrLf & _
"  `P`.`TaxeTaux`           AS `P_TaxeTaux`," & vbCrLf & _
"  `P`.`Honoraire`          AS `P_Honoraire`," & vbCrLf & _
"  `P`.`CommissionPourcent` AS `P_CommissionPourcent`," & vbCrLf & _
"  `P`.`CommissionMontant`  AS `P_CommissionMontant`," & vbCrLf & _
"  `P`.`Notes`              AS `P_Notes`," & vbCrLf & _
"  `P`.`Groupe`             AS `P_Groupe`," & vbCrLf & _
"  `P`.`NoPolice`           AS `P_NoPolice`," & vbCrLf & _
"  `P`.`SoldeTax`           AS `P_SoldeTax`," & vbCrLf & _
"  `P`.`SoldeHon`           AS `P_SoldeHon`," & vbCrLf & _
"  `P`.`SoldePrime`         AS `P_SoldePrime`," & vbCrLf & _
"  `P`.`SoldeNonTax`        AS `P_SoldeNonTax`," & vbCrLf & _
"  (`P`.`PrimeTotal` + `P`.`Honoraire`) AS `P_PrimeTotHonoraire`," & vbCrLf & _
"  ((`P`.`PrimeTotal` + `P`.`Honoraire`) + `P`.`Taxe`) AS `P_PrimeTotHonoraireTaxe`," & vbCrLf & _
"  (`P`.`PrimeTotal` - `P`.`NonTaxable`) AS `P_Taxable`," & vbCrLf & _
"  `SP`.`NomCourtFR`        AS `SP_NomCourtFR`," & vbCrLf & _
"  `SP`.`NomCourtEN`        AS `SP_NomCourtEN`," & vbCrLf & _
"  `SP`.`NomLongFR`         AS `SP_NomLongFR`," & vbCrLf & _
"  `SP`.`NomLongEN`         AS `SP_NomLongEN`," & vbCrLf & _
"  `SP`.`Code`              AS `SP_Code`," & vbCrLf & _
"  `CL`.`Classe`            AS `CL_Classe`," & vbCrLf & _
"  `CL`.`DescCourtFR`       AS `CL_DescCourtFR`," & vbCrLf & _
"  `CL`.`DescCourtEN`       AS `CL_DescCourtEN`," & vbCrLf & _
"  `CL`.`DescLongFR`        AS `CL_DescLongFR`," & vbCrLf & _
"  `CL`.`DescLongEN`        AS `CL_DescLongEN`," & vbCrLf & _
"  `CI`.`PKCieDetail`       AS `CI_PKCieDetail`," & vbCrLf & _
"  `CI`.`NomCourtFR`        AS `CI_NomCourtFR`," & vbCrLf & _
"  `CI`.`NomCourtEN`        AS `CI_NomCourtEN`," & vbCrLf & _
"  `CI`.`NomMoyenFR`        AS `CI_NomMoyenFR`," & vbCrLf & _
"  `CI`.`NomMoyenEN`        AS `CI_NomMoyenEN`," & vbCrLf & _
"  `CI`.`NomLongFR`         AS `CI_NomLongFR`," & vbCrLf & _
"  `Cie`.`Fax`              AS `Cie_Fax`," & vbCrLf & _
"  `Cie`.`Rue`              AS `Cie_Rue`," & vbCrLf & _
"  `Cie`.`Ville`            AS `Cie_Ville`," & vbCrLf & _
"  `CI`.`CodeAgent`         AS `CI_CodeAgent`," & vbCrLf & _
"  `G`.`DescCourtFR`        AS `G_DescCourtFR`," & vbCrLf & _
"  `G`.`DescCourtEN`        AS `G_DescCourtEN`," & vbCrLf & _
"  `G`.`DescLongFR`         AS `G_DescLongFR`," & vbCrLf & _
"  `G`.`DescLongEN`         AS `G_DescLongEN`," & vbCrLf & _
"  `M`.`TextFR`             AS `M_TextFR`," & vbCrLf & _
"  `M`.`TextEN`             AS `M_TextEN`," & vbCrLf & _
"  `M`.`CodeFR`             AS `M_CodeFR`," & vbCrLf & _
"  `M`.`CodeEN`             AS `M_CodeEN`," & vbCrLf & _
"  `C`.`PKClient`           AS `C_PKClient`," & vbCrLf & _
"  `C`.`FKFicheClient`      AS `C_FKFicheClient`," & vbCrLf & _
"  `C`.`FKRelIndividu`      AS `C_FKRelIndividu`," & vbCrLf & _
"  `C`.`Nom`                AS `C_Nom`," & vbCrLf & _
"  `C`.`Prenom`             AS `C_Prenom`," & vbCrLf & _
"  CAST(CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`) AS CHAR CHARSET utf8) AS `C_NomComplet`," & vbCrLf & _
"  `C`.`Telephone`          AS `C_Telephone`," & vbCrLf & _
"  `C`.`Sexe`               AS `C_Sexe`," & vbCrLf & _
"  `C`.`PermisConduire`     AS `C_PermisConduire`," & vbCrLf & _
"  `C`.`DateNaissance`      AS `C_DateNaissance`," & vbCrLf & _
"  `C`.`Occupation`         AS `C_Occupation`," & vbCrLf & _
"  `C`.`Employeur`          AS `C_Employeur`," & vbCrLf & _
"  `C`.`Adresse`            AS `C_Adresse`," & vbCrLf & _
"  `C`.`Ville`              AS `C_Ville`," & vbCrLf & _
"  `C`.`CodePostal`         AS `C_CodePostal`," & vbCrLf & _
"  `C`.`Courriel`           AS `C_Courriel`," & vbCrLf & _
"  `C`.`Antecedents`        AS `C_Antecedents`," & vbCrLf & _
"  `C`.`AntecedentsNote`    AS `C_AntecedentsNote`," & vbCrLf & _
"  `C`.`Contrat`            AS `C_Contrat`," & vbCrLf & _
"  `C`.`ContratNote`        AS `C_ContratNote`," & vbCrLf & _
"  `C`.`Annule`             AS `C_Annule`," & vbCrLf & _
"  `C`.`AnnuleNote`         AS `C_AnnuleNote`," & vbCrLf & _
"  `C`.`Consentement`       AS `C_Consentement`," & vbCrLf & _
"  `C`.`ConsentementNote`   AS `C_ConsentementNote`," & vbCrLf & _
"  `C`.`AttDe`              AS `C_AttDe`," & vbCrLf & _
"  `A`.`PKClient`           AS `A_PKClient`," & vbCrLf & _
"  `A`.`FKFicheClient`      AS `A_FKFicheClient`," & vbCrLf & _
"  `A`.`FKRelIndividu`      AS `A_FKRelIndividu`," & vbCrLf & _
"  `A`.`CodeSalut`          AS `A_CodeSalut`," & vbCrLf & _
"  `A`.`CodeStatut`         AS `A_CodeStatut`," & vbCrLf & _
"  `A`.`Nom`                AS `A_Nom`," & vbCrLf & _
"  `A`.`Prenom`             AS `A_Prenom`," & vbCrLf & _
"  CAST(CONCAT(`A`.`Prenom`,_utf8' ',`A`.`Nom`) AS CHAR CHARSET utf8) AS `A_NomComplet`," & vbCrLf & _
"  `A`.`TelCell`            AS `A_TelCell`," & vbCrLf & _
"  `A`.`TelTrav`            AS `A_TelTrav`," & vbCrLf & _
"  `A`.`Telephone`          AS `A_Telephone`," & vbCrLf & _
"  `A`.`Sexe`               AS `A_Sexe`," & vbCrLf & _
"  `A`.`PermisConduire`     AS `A_PermisConduire`," & vbCrLf & _
"  `A`.`DateNaissance`      AS `A_DateNaissance`," & vbCrLf & _
"  `A`.`Occupation`         AS `A_Occupation`," & vbCrLf & _
"  `A`.`Employeur`          AS `A_Employeur`," & vbCrLf & _
"  `A`.`Adresse`            AS `A_Adresse`," & vbCrLf & _
"  `A`.`Ville`              AS `A_Ville`," & vbCrLf & _
"  `A`.`CodePostal`         AS `A_CodePostal`," & vbCrLf & _
"  `A`.`Courriel`           AS `A_Courriel`," & vbCrLf & _
"  `A`.`Antecedents`        AS `A_Antecedents`," & vbCrLf & _
"  `A`.`AntecedentsNote`    AS `A_AntecedentsNote`," & vbCrLf & _
"  `A`.`Contrat`            AS `A_Contrat`," & vbCrLf & _
"  `A`.`ContratNote`        AS `A_ContratNote`," & vbCrLf & _
"  `A`.`Annule`             AS `A_Annule`," & vbCrLf & _
"  `A`.`AnnuleNote`         AS `A_AnnuleNote`," & vbCrLf & _
"  `A`.`Consentement`       AS `A_Consentement`," & vbCrLf & _
"  `A`.`ConsentementNote`   AS `A_ConsentementNote`," & vbCrLf & _
"  `A`.`AttDe`              AS `A_AttDe`," & vbCrLf & _
"  `FC`.`PKFicheClient`     AS `FC_PKFicheClient`," & vbCrLf & _
"  `FC`.`FKLangue`          AS `FC_FKLangue`," & vbCrLf & _
"  `FC`.`FKCabinet`         AS `FC_FKCabinet`," & vbCrLf & _
"  `FC`.`FKSucc`            AS `FC_FKSucc`," & vbCrLf & _
"  `FC`.`FKModule`          AS `FC_FKModule`," & vbCrLf & _
"  `FC`.`FKEmploye`         AS `FC_FKEmploye`," & vbCrLf & _
"  `FC`.`FKClient`          AS `FC_FKClient`," & vbCrLf & _
"  `FC`.`FKAssure`          AS `FC_FKAssure`," & vbCrLf & _
"  `FC`.`Reference`         AS `FC_Reference`," & vbCrLf & _
"  `FC`.`Solicitation`      AS `FC_Solicitation`," & vbCrLf & _
"  `FC`.`LienNoClient`      AS `FC_LienNoClient`," & vbCrLf & _
"  `FC`.`Interet`           AS `FC_Interet`," & vbCrLf & _
"  `FC`.`HonProf`           AS `FC_HonProf`," & vbCrLf & _
"  `FC`.`TPA`               AS `FC_TPA`," & vbCrLf & _
"  `S`.`ID`                 AS `S_ID`," & vbCrLf & _
"  `S`.`NomCourtFR`         AS `S_NomCourtFR`," & vbCrLf & _
"  `S`.`FKCabinet`          AS `S_FKCabinet`," & vbCrLf & _
"  `S`.`NomCourtEN`         AS `S_NomCourtEN`," & vbCrLf & _
"  `S`.`NomLongFR`          AS `S_NomLongFR`," & vbCrLf & _
"  `S`.`NomLongEN`          AS `S_NomLongEN`," & vbCrLf & _
"  `S`.`Adresse1`           AS `S_Adresse1`," & vbCrLf & _
"  `S`.`Adresse2`           AS `S_Adresse2`," & vbCrLf & _
"  `S`.`TauxInteret`        AS `S_TauxInteret`," & vbCrLf & _
"  `S`.`MsgEnTeteFR`        AS `S_MsgEnTeteFR`," & vbCrLf & _
"  `S`.`MsgEnTeteEN`        AS `S_MsgEnTeteEN`," & vbCrLf & _
"  `S`.`TelBurreau`         AS `S_TelBurreau`," & vbCrLf & _
"  `S`.`TelFax`             AS `S_TelFax`," & vbCrLf & _
"  `S`.`TelSansFrais`       AS `S_TelSansFrais`," & vbCrLf & _
"  `S`.`Courriel`           AS `S_Courriel`," & vbCrLf & _
"  `S`.`Website`            AS `S_Website`," & vbCrLf & _
"  `S`.`Code`               AS `S_Code`," & vbCrLf & _
"  `S`.`CodeGL`             AS `S_CodeGL`," & vbCrLf & _
"  `S`.`Proprietaire`       AS `S_Proprietaire`," & vbCrLf & _
"  `E`.`PKEmployer`         AS `E_PKEmployer`," & vbCrLf & _
"  `E`.`Prenom`             AS `E_Prenom`," & vbCrLf & _
"  `E`.`Nom`                AS `E_Nom`," & vbCrLf & _
"  CAST(CONCAT(`E`.`Prenom`,_utf8' ',`E`.`Nom`) AS CHAR CHARSET utf8) AS `E_NomComplet`," & vbCrLf & _
"  `E`.`EstActif`           AS `E_EstActif`," & vbCrLf & _
"  `E`.`DroitAdmin`         AS `E_DroitAdmin`," & vbCrLf & _
"  `E`.`DroitProd`          AS `E_DroitProd`," & vbCrLf & _
"  `E`.`DroitUtil`          AS `E_DroitUtil`," & vbCrLf & _
"  `E`.`CodeUtil`           AS `E_CodeUtil`," & vbCrLf & _
"  `E`.`Password`           AS `E_Password`," & vbCrLf & _
"  `E`.`Image`              AS `E_Image`," & vbCrLf & _
"  `E`.`Langue`             AS `E_Langue`," & vbCrLf & _
"  `E`.`FKCabinet`          AS `E_FKCabinet`," & vbCrLf & _
"  `E`.`CurrentlyLoggedIn`  AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"  `E`.`Email`              AS `E_Email`," & vbCrLf & _
"  `E`.`Telephone`          AS `E_Telephone`," & vbCrLf & _
"  `E`.`TelBur`             AS `E_TelBur`," & vbCrLf & _
"  `MD`.`PkModule`          AS `MD_PkModule`," & vbCrLf & _
"  `MD`.`FkCabinet`         AS `MD_FkCabinet`," & vbCrLf & _
"  `MD`.`FkSuccursale`      AS `MD_FkSuccursale`," & vbCrLf & _
"  `MD`.`CodeModule`        AS `MD_CodeModule`," & vbCrLf & _
"  `MD`.`ModuleStart`       AS `MD_ModuleStart`," & vbCrLf & _
"  `MD`.`ModuleEnd`         AS `MD_ModuleEnd`," & vbCrLf & _
"  `MD`.`CustomOrder`       AS `MD_CustomOrder`"";" & vbCrLf & _
"  " & vbCrLf & _
"SET pRequete =""FROM `Polices` `P`" & vbCrLf & _
"			LEFT JOIN `lstStatusPolice` `SP`" & vbCrLf & _
"              ON `P`.`FKStatusPolice` = `SP`.`PKStatusPolice`" & vbCrLf & _
"			LEFT JOIN `Classes` `CL`" & vbCrLf & _
"			  ON `P`.`FKClasse` = `CL`.`PKClasse`" & vbCrLf & _
"			LEFT JOIN `CieDetails` `CI`" & vbCrLf & _
"			  ON `P`.`FKCie` = `CI`.`PKCieDetail`" & vbCrLf & _
"			LEFT JOIN `Genres` `G`" & vbCrLf & _
"			  ON `P`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"			LEFT JOIN `LstMode` `M`" & vbCrLf & _
"			  ON `P`.`FKMode` = `M`.`PKMode`" & vbCrLf & _
"			LEFT JOIN `Clients` `C`" & vbCrLf & _
"			  ON `P`.`FKClient` = `C`.`PKClient`" & vbCrLf & _
"			LEFT JOIN `Clients` `A`" & vbCrLf & _
"			  ON `P`.`FKAssure` = `A`.`PKClient`" & vbCrLf & _
"			LEFT JOIN `FicheClient` `FC`" & vbCrLf & _
"			  ON `P`.`FKFicheClient` = `FC`.`PKFicheClient`" & vbCrLf & _
"			LEFT JOIN `Succursales` `S`" & vbCrLf & _
"			  ON `P`.`FKSuccursales` = `S`.`ID`" & vbCrLf & _
"			LEFT JOIN `Employers` `E`" & vbCrLf & _
"			  ON `P`.`FKEmployer` = `E`.`PKEmployer`" & vbCrLf & _
"			LEFT JOIN `Modules` `MD`" & vbCrLf & _
"			  ON `P`.`FKModule` = `MD`.`PkModule`" & vbCrLf & _
"			LEFT JOIN `Cies` `Cie`" & vbCrLf & _
"			  ON `Cie`.`PKCie` = `CI`.`FKCie`"";" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"          END IF;" & vbCrLf & _
"          " & vbCrLf & _
"          PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	  EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the routine under this key. With default columns there is one row per Polices
        ' row, since each join is a single equality; a repeated key value in a joined table would
        ' repeat the Polices row. Next to the raw DateEffective, the body returns its day-of-month
        ' number and its year. It calls MoisTexte and DateDlk with a second argument of 0 for the
        ' FR-suffixed columns and 1 for the EN-suffixed ones. Only the FR month result is cast to
        ' a utf8 CHAR.
        AddToDictio("SP_V_DetailsPolicesRapport", R)

        ' SP_V_FraisDivers
        R = New mEvroren.Routine
        ' Restated on the new instance rather than inherited, because each block starts from a
        ' freshly created Routine.
        R.ChangeTab = False
        ' Same stored-procedure type. Inside the VB literals below, a doubled quote "" becomes a
        ' single " in the SQL, and """" becomes "" (an empty string literal). That is why the SQL
        ' text appears with doubled quotes throughout.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. Filters may use the aliases O, F, FD, FT, S, C, P, Cli, Ass,
        ' Cl, G, Ci, M, DP, E and LCSC. In this body C is Cabinets, and S is the Succursales row
        ' reached through FD.FKSuccursale, not through the Operation row.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The IF uses pChampsDefault when TRIM(pChamps) is the empty string and pChamps otherwise.
        ' CONCAT then joins "Select ", the columns, pRequete, pWhere, pGroup and pOrder with
        ' single spaces. The text goes into the session variable @pRequete because PREPARE accepts
        ' only a string literal or a user variable, not a DECLAREd local. Example: blank pChamps,
        ' pGroup and pOrder with pWhere "WHERE O.PkOperation = 7" gives "Select <four columns>
        ' FROM `Operation` ... WHERE O.PkOperation = 7" plus trailing spaces. A NULL in any part
        ' makes CONCAT return NULL and PREPARE fail, so unused parts must be empty strings.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT;" & vbCrLf & _
"DECLARE pChampsDefault TEXT;" & vbCrLf & _
"" & vbCrLf & _
"SET pChampsDefault =""`O`.`PkOperation` AS `O_PkOperation`," & vbCrLf & _
"						FT.DescFR AS FT_DescFR," & vbCrLf & _
"						FT.DescEN AS FT_DescEN," & vbCrLf & _
"						F.Montant AS F_Montant"";" & vbCrLf & _
"" & vbCrLf & _
"SET pRequete = ""FROM `Operation` `O`" & vbCrLf & _
"				LEFT JOIN Frais F " & vbCrLf & _
"				  ON F.FKOper = O.PkOperation" & vbCrLf & _
"				LEFT JOIN FraisDivers as FD " & vbCrLf & _
"				  ON FD.PKFraisDivers = F.FKTypeFrais     " & vbCrLf & _
"				LEFT JOIN FraisDiversTypes FT " & vbCrLf & _
"				  ON FD.FKType = FT.PkTypeFraisDivers" & vbCrLf & _
"				LEFT JOIN `Succursales` `S`" & vbCrLf & _
"				  ON `S`.`ID` = FD.FKSuccursale" & vbCrLf & _
"				LEFT JOIN `Cabinets` `C`" & vbCrLf & _
"				  ON `O`.`FKCabinet` = `C`.`ID`" & vbCrLf & _
"				JOIN `Polices` `P`" & vbCrLf & _
"				  ON `P`.`PoliceNum` = `O`.`FkPolice`" & vbCrLf & _
"				  AND `P`.`FKFicheClient` = `O`.`FKClient`" & vbCrLf & _
"				LEFT JOIN `Clients` `Cli`" & vbCrLf & _
"				  ON `Cli`.`PKClient` = `P`.`FKClient`" & vbCrLf & _
"				LEFT JOIN `Clients` `Ass`" & vbCrLf & _
"				  ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf & _
"				JOIN `Classes` `Cl`" & vbCrLf & _
"				  ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf & _
"				JOIN `Genres` `G`" & vbCrLf & _
"				  ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"				JOIN `CieDetails` `Ci`" & vbCrLf & _
"				  ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf & _
"				JOIN `Modules` `M`" & vbCrLf & _
"				  ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf & _
"				JOIN `DroitProducteurs` `DP`" & vbCrLf & _
"				  ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & vbCrLf & _
"				  AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & vbCrLf & _
"				  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & vbCrLf & _
"				  AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf & _
"				JOIN `Employers` `E`" & vbCrLf & _
"				  ON `E`.`PKEmployer` = `O`.`PKUser`" & vbCrLf & _
"				JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf & _
"				  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`"";" & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"		ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	END IF;" & vbCrLf & _
"" & vbCrLf & _
"	PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the Frais listing. By default it returns one row per Frais row linked to an
        ' Operation row, or a single row with NULL F_ and FT_ columns for an Operation row that
        ' has none. The inner joins on Polices, Classes, Genres, CieDetails, Modules,
        ' DroitProducteurs, Employers and LstCodeSousCodes drop any Operation row that lacks a
        ' match in one of them, even though only four columns come back by default.
        AddToDictio("SP_V_FraisDivers", R)

        ' SP_V_ListeCarteRose
        R = New mEvroren.Routine
        ' Kept False as in every block; no routine in this method uses a different value.
        R.ChangeTab = False
        ' Same stored-procedure type. Unlike most bodies here, this one names tables directly
        ' (CarteRose, Polices) and uses the plain aliases Cree and Detruit instead of
        ' backtick-quoted short aliases.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. pWhere and pOrder must refer to columns as CarteRose.X,
        ' Polices.X, Cree.X or Detruit.X, or leave them unqualified only when the name exists in
        ' just one of those tables.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Most default columns are unqualified and resolve against whichever joined table holds
        ' them; a name present in two joined tables would make MySQL reject the query as
        ' ambiguous. The vehicle columns use CONCAT, which returns NULL if any piece is NULL, so a
        ' NULL AutoAnnee2 makes Vehicule2 NULL. Adress uses CONCAT_WS, which skips NULLs: Rue 'R',
        ' App NULL, Ville 'V', Province 'P' and CodePostal 'K' give 'R V P K'. Vehicule1 has no AS
        ' keyword, which MySQL accepts for an alias.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"DECLARE pRequete TEXT; " & vbCrLf & _
"DECLARE pChampsDefault TEXT; " & vbCrLf & _
" " & vbCrLf & _
"SET pChampsDefault = ""CarteRose.FKFicheClient, " & vbCrLf & _
"						CreerPar, " & vbCrLf & _
"						CONCAT(Cree.Prenom, ' ', Cree.Nom) AS CreeParNom, " & vbCrLf & _
"						CreerLe, DetruitPar, " & vbCrLf & _
"						CONCAT(Detruit.Prenom, ' ', Detruit.Nom) AS DetruitParNom, " & vbCrLf & _
"						DetruitLe, " & vbCrLf & _
"						SuccursaleDisplay, " & vbCrLf & _
"						NomAssure1, " & vbCrLf & _
"						NomAssure2, " & vbCrLf & _
"						CONCAT_WS(' ', CarteRose.Rue, CarteRose.App, CarteRose.Ville, CarteRose.Province, CarteRose.CodePostal) AS Adress, " & vbCrLf & _
"						CarteRose.NoPolice, " & vbCrLf & _
"						DateDebut, " & vbCrLf & _
"						DateFin, " & vbCrLf & _
"						CONCAT(AutoAnnee1, ' ', AutoMarque1, ' ', AutoSerie1, ' ', AutoVhCode1) Vehicule1, " & vbCrLf & _
"						CONCAT(AutoAnnee2, ' ', AutoMarque2, ' ', AutoSerie2, ' ', AutoVhCode2) AS Vehicule2, " & vbCrLf & _
"						CONCAT(AutoAnnee3, ' ', AutoMarque3, ' ', AutoSerie3, ' ', AutoVhCode3) AS Vehicule3, " & vbCrLf & _
"						CONCAT(AutoAnnee4, ' ', AutoMarque4, ' ', AutoSerie4, ' ', AutoVhCode4) AS Vehicule4, " & vbCrLf & _
"						NomCie, " & vbCrLf & _
"						AddresseCie, " & vbCrLf & _
"						SaveType"";" & vbCrLf & _
"SET pRequete = ""FROM CarteRose " & vbCrLf & _
"				LEFT JOIN Polices " & vbCrLf & _
"				  ON Polices.PoliceNum = CarteRose.FKPolice " & vbCrLf & _
"				  AND CarteRose.FKFicheClient = Polices.FKFicheClient " & vbCrLf & _
"				JOIN Employers AS Cree " & vbCrLf & _
"				  ON CarteRose.CreerPar = Cree.PKEmployer " & vbCrLf & _
"				LEFT JOIN Employers AS Detruit " & vbCrLf & _
"				  ON CarteRose.DetruitPar = Detruit.PKEmployer"";" & vbCrLf & _
"" & vbCrLf & _
"IF TRIM(pChamps) = """" THEN " & vbCrLf & _
"  SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);         " & vbCrLf & _
"ELSE " & vbCrLf & _
"  SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);         " & vbCrLf & _
"END IF;                      " & vbCrLf & _
"" & vbCrLf & _
"PREPARE stmt FROM @pRequete;   " & vbCrLf & _
"EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the CarteRose listing. Cree is an inner join, so a CarteRose row whose
        ' CreerPar matches no Employers row is left out. Detruit is a LEFT JOIN, so DetruitParNom
        ' is NULL when DetruitPar matches nothing, NULL included. Polices is joined on FKPolice
        ' and FKFicheClient together, and none of its columns are in the default list. A second
        ' matching Polices row would still repeat the CarteRose row.
        AddToDictio("SP_V_ListeCarteRose", R)

        ' SP_V_LogDetails
        R = New mEvroren.Routine
        ' Same False value as the other blocks; each new Routine gets it set explicitly.
        R.ChangeTab = False
        ' Same stored-procedure type. Like the other bodies, it writes string literals in double
        ' quotes, which MySQL reads as strings only while the ANSI_QUOTES SQL mode is off.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. No aliases are declared, so filters use LogUsers, Employers
        ' and LogType by full name. Select aliases such as Nom or Time can appear in pOrder,
        ' because MySQL lets ORDER BY refer to them, but not in pWhere.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Description has its carriage returns replaced by a space and then its line feeds
        ' replaced by ' | '. So 'a' CR LF 'b' becomes 'a  | b' (the space plus ' | '), and 'a' LF
        ' 'b' becomes 'a | b'. Heure is only the time-of-day part of TimeLog, cast to text, while
        ' Time keeps the full value. pRequete begins with a space, which only adds whitespace
        ' between the column list and FROM.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT;" & vbCrLf & _
"DECLARE pChampsDefault TEXT;" & vbCrLf & _
"" & vbCrLf & _
"SET pChampsDefault = ""`LogUsers`.`TimeLog`     AS `Time`," & vbCrLf & _
"					CAST(TIME(`LogUsers`.`TimeLog`) as char(20))    AS `Heure`," & vbCrLf & _
"					`Employers`.`PKEmployer` AS `FKEmployer`," & vbCrLf & _
"					CONCAT(`Employers`.`Prenom`,_utf8' ',`Employers`.`Nom`) AS `Nom`," & vbCrLf & _
"					`LogUsers`.`FKFiche`     AS `FKFiche`," & vbCrLf & _
"					`LogUsers`.`FKPolice`    AS `FKPolice`," & vbCrLf & _
"					`LogType`.`DescFR`       AS `DescFR`," & vbCrLf & _
"					`LogType`.`DescEN`       AS `DescEN`," & vbCrLf & _
"					REPLACE(REPLACE(`LogUsers`.`Description`,CHAR(13),' '),CHAR(10),' | ') AS `Description`"";" & vbCrLf & _
"" & vbCrLf & _
"SET pRequete = "" FROM `LogUsers`" & vbCrLf & _
"				JOIN `Employers`" & vbCrLf & _
"				  ON `LogUsers`.`FKUser` = `Employers`.`PKEmployer`" & vbCrLf & _
"				LEFT JOIN `LogType`" & vbCrLf & _
"				  ON `LogUsers`.`FKType` = `LogType`.`PKLogType`"";" & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	END IF;" & vbCrLf & _
"          " & vbCrLf & _
"	PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the LogUsers listing. Employers is an inner join on FKUser, so LogUsers rows
        ' whose FKUser matches no employer are dropped. LogType is a LEFT JOIN, leaving DescFR and
        ' DescEN NULL when FKType finds no match. Nom is a CONCAT with a _utf8 space, so it is
        ' NULL whenever Prenom or Nom is NULL.
        AddToDictio("SP_V_LogDetails", R)

        ' SP_V_OperationDetail
        R = New mEvroren.Routine
        ' False again, set on the fresh instance created just above.
        R.ChangeTab = False
        ' Same stored-procedure type. This body is the base that SP_V_OperationDetailFicheClient,
        ' SP_V_OperationDetailFraisDiver and SP_V_OperationInteret vary.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. The available aliases are O, S, C, P, Cli, Ass, Cl, G, Ci, M,
        ' DP, E, LCSC and OperR. Here C means Cabinets, while in SP_V_DetailsPolicesRapport C was
        ' the Clients row reached through FKClient, so filters written for one body do not carry
        ' over blindly.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Polices is matched on both PoliceNum = O.FkPolice and FKFicheClient = O.FKClient, so an
        ' Operation row appears only when one Polices row has that number under that same
        ' FKFicheClient value. DroitProducteurs must match FKEmployer, FKCabinet, FKSuccursale and
        ' FKModule all at once, or the Operation row is dropped. Classes, Genres, CieDetails,
        ' Modules, Employers and LstCodeSousCodes are inner joins too. Cli and Ass come through
        ' the Polices row as LEFT JOINs and may be NULL. OperR adds no default column but can be
        ' named in pChamps or pWhere.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT;" & vbCrLf & _
"DECLARE pChampsDefault TEXT;" & vbCrLf & _
"" & vbCrLf & _
"SET pChampsDefault = ""`O`.`PkOperation`                      AS `O_PkOperation`," & vbCrLf & _
"					`O`.`FKSuccursale`                       AS `O_FKSuccursale`," & vbCrLf & _
"					`O`.`FKCabinet`                          AS `O_FKCabinet`," & vbCrLf & _
"					`O`.`FKClient`                           AS `O_FKClient`," & vbCrLf & _
"					`O`.`FKClasse`                           AS `O_FKClasse`," & vbCrLf & _
"					`O`.`FKGenre`                            AS `O_FKGenre`," & vbCrLf & _
"					`O`.`FKCie`                              AS `O_FKCie`," & vbCrLf & _
"					`O`.`FkPolice`                           AS `O_FkPolice`," & vbCrLf & _
"					`O`.`NumOperation`                       AS `O_NumOperation`," & vbCrLf & _
"					`O`.`FKModule`                           AS `O_FKModule`," & vbCrLf & _
"					`O`.`TypePol`                            AS `O_TypePol`," & vbCrLf & _
"					`O`.`NoIARD`                             AS `O_NoIARD`," & vbCrLf & _
"					`O`.`NoFacture`                          AS `O_NoFacture`," & vbCrLf & _
"					`O`.`DateOp`                             AS `O_DateOp`," & vbCrLf & _
"					`O`.`DateEff`                            AS `O_DateEff`," & vbCrLf & _
"					`O`.`DatePeriode`                        AS `O_DatePeriode`," & vbCrLf & _
"					`O`.`Code`                               AS `O_Code`," & vbCrLf & _
"					`O`.`SousCode`                           AS `O_SousCode`," & vbCrLf & _
"					`O`.`MontantBrut`                        AS `O_MontantBrut`," & vbCrLf & _
"					`O`.`MontantComiComp`                    AS `O_MontantComiComp`," & vbCrLf & _
"					`O`.`TauxComiComp`                       AS `O_TauxComiComp`," & vbCrLf & _
"					`O`.`NonTaxable`                         AS `O_NonTaxable`," & vbCrLf & _
"					`O`.`MontantTaxe`                        AS `O_MontantTaxe`," & vbCrLf & _
"					`O`.`TauxTaxe`                           AS `O_TauxTaxe`," & vbCrLf & _
"					`O`.`PkProducteur`                       AS `O_PkProducteur`," & vbCrLf & _
"					`O`.`TauxComiProd`                       AS `O_TauxComiProd`," & vbCrLf & _
"					`O`.`MontantComiProd`                    AS `O_MontantComiProd`," & vbCrLf & _
"					`O`.`PKUser`                             AS `O_PKUser`," & vbCrLf & _
"					`O`.`TauxComiUser`                       AS `O_TauxComiUser`," & vbCrLf & _
"					`O`.`MontantComiUser`                    AS `O_MontantComiUser`," & vbCrLf & _
"					`O`.`RaisonCode`                         AS `O_RaisonCode`," & vbCrLf & _
"					`O`.`RaisonDesc`                         AS `O_RaisonDesc`," & vbCrLf & _
"					`O`.`Honoraire`                          AS `O_Honoraire`," & vbCrLf & _
"					`O`.`Hon1Type`                           AS `O_Hon1Type`," & vbCrLf & _
"					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," & vbCrLf & _
"					`O`.`Hon1Montant`                        AS `O_Hon1Montant`," & vbCrLf & _
"					`O`.`Hon2Type`                           AS `O_Hon2Type`," & vbCrLf & _
"					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," & vbCrLf & _
"					`O`.`Hon2Montant`                        AS `O_Hon2Montant`," & vbCrLf & _
"					`O`.`Hon3Type`                           AS `O_Hon3Type`," & vbCrLf & _
"					`O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," & vbCrLf & _
"					`O`.`Hon3Montant`                        AS `O_Hon3Montant`," & vbCrLf & _
"					`O`.`FDMontant`                          AS `O_FDMontant`," & vbCrLf & _
"					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," & vbCrLf & _
"					`O`.`Reference`                          AS `O_Reference`," & vbCrLf & _
"					`O`.`FkDownload`                         AS `O_FkDownload`," & vbCrLf & _
"					`O`.`UpdateDate`                         AS `O_UpdateDate`," & vbCrLf & _
"					`C`.`NomCourtFR`                         AS `C_NomCourtFR`," & vbCrLf & _
"					`C`.`NomCourtEN`                         AS `C_NomCourtEN`," & vbCrLf & _
"					`C`.`NomLongFR`                          AS `C_NomLongFR`," & vbCrLf & _
"					`C`.`NomLongEN`                          AS `C_NomLongEN`," & vbCrLf & _
"					`C`.`Adresse1`                           AS `C_Adresse1`," & vbCrLf & _
"					`C`.`Adresse2`                           AS `C_Adresse2`," & vbCrLf & _
"					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," & vbCrLf & _
"					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," & vbCrLf & _
"					`C`.`TelBurreau`                         AS `C_TelBurreau`," & vbCrLf & _
"					`C`.`TelFax`                             AS `C_TelFax`," & vbCrLf & _
"					`C`.`TelSansFrais`                       AS `C_TelSansFrais`," & vbCrLf & _
"					`C`.`Courriel`                           AS `C_Courriel`," & vbCrLf & _
"					`C`.`Website`                            AS `C_Website`," & vbCrLf & _
"					`S`.`NomCourtFR`                         AS `S_NomCourtFR`," & vbCrLf & _
"					`S`.`NomCourtEN`                         AS `S_NomCourtEN`," & vbCrLf & _
"					`S`.`NomLongFR`                          AS `S_NomLongFR`," & vbCrLf & _
"					`S`.`NomLongEN`                          AS `S_NomLongEN`," & vbCrLf & _
"					`S`.`Adresse1`                           AS `S_Adresse1`," & vbCrLf & _
"					`S`.`Adresse2`                           AS `S_Adresse2`," & vbCrLf & _
"					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," & vbCrLf & _
"					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," & vbCrLf & _
"					`S`.`TelBurreau`                         AS `S_TelBurreau`," & vbCrLf & _
"					`S`.`TelFax`                             AS `S_TelFax`," & vbCrLf & _
"					`S`.`TelSansFrais`                       AS `S_TelSansFrais`," & vbCrLf & _
"					`S`.`Courriel`                           AS `S_Courriel`," & vbCrLf & _
"					`S`.`Website`                            AS `S_Website`," & vbCrLf & _
"					`S`.`Code`                               AS `S_Code`," & vbCrLf & _
"					`S`.`CodeGL`                             AS `S_CodeGL`," & vbCrLf & _
"					`S`.`Proprietaire`                       AS `S_Proprietaire`," & vbCrLf & _
"					`S`.`TauxInteret`                        AS `S_TauxInteret`," & vbCrLf & _
"					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," & vbCrLf & _
"					`Cli`.`TypeClient`                       AS `Cli_TypeClient`," & vbCrLf & _
"					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," & vbCrLf & _
"					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," & vbCrLf & _
"					`Cli`.`NomSalut`                         AS `Cli_NomSalut`," & vbCrLf & _
"					`Cli`.`Nom`                              AS `Cli_Nom`," & vbCrLf & _
"					`Cli`.`Prenom`                           AS `Cli_Prenom`," & vbCrLf & _
"					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," & vbCrLf & _
"					`Cli`.`TelCell`                          AS `Cli_TelCell`," & vbCrLf & _
"					`Cli`.`TelTrav`                          AS `Cli_TelTrav`," & vbCrLf & _
"					`Cli`.`Telephone`                        AS `Cli_Telephone`," & vbCrLf & _
"					`Cli`.`Sexe`                             AS `Cli_Sexe`," & vbCrLf & _
"					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," & vbCrLf & _
"					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," & vbCrLf & _
"					`Cli`.`Occupation`                       AS `Cli_Occupation`," & vbCrLf & _
"					`Cli`.`Employeur`                        AS `Cli_Employeur`," & vbCrLf & _
"					`Cli`.`Adresse`                          AS `Cli_Adresse`," & vbCrLf & _
"					`Cli`.`Rue`                              AS `Cli_Rue`," & vbCrLf & _
"					`Cli`.`App`                              AS `Cli_App`," & vbCrLf & _
"					`Cli`.`Ville`                            AS `Cli_Ville`," & vbCrLf & _
"					`Cli`.`CodePostal`                       AS `Cli_CodePostal`," & vbCrLf & _
"					`Cli`.`Province`                         AS `Cli_Province`," & vbCrLf & _
"					`Cli`.`Pays`                             AS `Cli_Pays`," & vbCrLf & _
"					`Cli`.`Courriel`                         AS `Cli_Courriel`," & vbCrLf & _
"					`Cli`.`Antecedents`                      AS `Cli_Antecedents`," & vbCrLf & _
"					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," & vbCrLf & _
"					`Cli`.`Contrat`                          AS `Cli_Contrat`," & vbCrLf & _
"					`Cli`.`ContratNote`                      AS `Cli_ContratNote`," & vbCrLf & _
"					`Cli`.`Annule`                           AS `Cli_Annule`," & vbCrLf & _
"					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," & vbCrLf & _
"					`Cli`.`Consentement`                     AS `Cli_Consentement`," & vbCrLf & _
"					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & vbCrLf & _
"					`Cli`.`AttDe`                            AS `Cli_AttDe`," & vbCrLf & _
"					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & vbCrLf & _
"					`Ass`.`TypeClient`                       AS `Ass_TypeClient`," & vbCrLf & _
"					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & vbCrLf & _
"					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & vbCrLf & _
"					`Ass`.`NomSalut`                         AS `Ass_NomSalut`," & vbCrLf & _
"					`Ass`.`Nom`                              AS `Ass_Nom`," & vbCrLf & _
"					`Ass`.`Prenom`                           AS `Ass_Prenom`," & vbCrLf & _
"					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & vbCrLf & _
"					`Ass`.`TelCell`                          AS `Ass_TelCell`," & vbCrLf & _
"					`Ass`.`TelTrav`                          AS `Ass_TelTrav`," & vbCrLf & _
"					`Ass`.`Telephone`                        AS `Ass_Telephone`," & vbCrLf & _
"					`Ass`.`Sexe`                             AS `Ass_Sexe`," & vbCrLf & _
"					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & vbCrLf & _
"					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & vbCrLf & _
"					`Ass`.`Occupation`                       AS `Ass_Occupation`," & vbCrLf & _
"					`Ass`.`Employeur`                        AS `Ass_Employeur`," & vbCrLf & _
"					`Ass`.`Adresse`                          AS `Ass_Adresse`," & vbCrLf & _
"					`Ass`.`Rue`                              AS `Ass_Rue`," & vbCrLf & _
"					`Ass`.`App`                              AS `Ass_App`," & vbCrLf & _
"					`Ass`.`Ville`                            AS `Ass_Ville`," & vbCrLf & _
"					`Ass`.`CodePostal`                       AS `Ass_CodePostal`," & vbCrLf & _
"					`Ass`.`Province`                         AS `Ass_Province`," & vbCrLf & _
"					`Ass`.`Pays`                             AS `Ass_Pays`," & vbCrLf & _
"					`Ass`.`Courriel`                         AS `Ass_Courriel`," & vbCrLf & _
"					`Ass`.`Antecedents`                      AS `Ass_Antecedents`," & vbCrLf & _
"					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & vbCrLf & _
"					`Ass`.`Contrat`                          AS `Ass_Contrat`," & vbCrLf & _
"					`Ass`.`ContratNote`                      AS `Ass_ContratNote`," & vbCrLf & _
"					`Ass`.`Annule`                           AS `Ass_Annule`," & vbCrLf & _
"					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & vbCrLf & _
"					`Ass`.`Consentement`                     AS `Ass_Consentement`," & vbCrLf & _
"					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & vbCrLf & _
"					`Ass`.`AttDe`                            AS `Ass_AttDe`," & vbCrLf & _
"					`Cl`.`Classe`                            AS `Cl_Classe`," & vbCrLf & _
"					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & vbCrLf & _
"					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & vbCrLf & _
"					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & vbCrLf & _
"					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & vbCrLf & _
"					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & vbCrLf & _
"					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & vbCrLf & _
"					`G`.`Classe`                             AS `G_Classe`," & vbCrLf & _
"					`G`.`Genre`                              AS `G_Genre`," & vbCrLf & _
"					`G`.`DescCourtFR`                        AS `G_DescCourtFR`," & vbCrLf & _
"					`G`.`DescCourtEN`                        AS `G_DescCourtEN`," & vbCrLf & _
"					`G`.`DescLongFR`                         AS `G_DescLongFR`," & vbCrLf & _
"					`G`.`DescLongEN`                         AS `G_DescLongEN`," & vbCrLf & _
"					`G`.`Orphelin`                           AS `G_Orphelin`," & vbCrLf & _
"					`G`.`CodeCSIO`                           AS `G_CodeCSIO`," & vbCrLf & _
"					`G`.`CustomOrder`                        AS `G_CustomOrder`," & vbCrLf & _
"					`G`.`TauxTaxe`                           AS `G_TauxTaxe`," & vbCrLf & _
"					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & vbCrLf & _
"					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & vbCrLf & _
"					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & vbCrLf & _
"					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & vbCrLf & _
"					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & vbCrLf & _
"					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & vbCrLf & _
"					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & vbCrLf & _
"					`Ci`.`Code`                              AS `Ci_Code`," & vbCrLf & _
"					`Ci`.`Rue`                               AS `Ci_Rue`," & vbCrLf & _
"					`Ci`.`Ville`                             AS `Ci_Ville`," & vbCrLf & _
"					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`," & vbCrLf & _
"					`M`.`CodeModule`                         AS `M_CodeModule`," & vbCrLf & _
"					`M`.`ModuleStart`                        AS `M_ModuleStart`," & vbCrLf & _
"					`M`.`ModuleEnd`                          AS `M_ModuleEnd`," & vbCrLf & _
"					`DP`.`NoPermi`                           AS `DP_NoPermi`," & vbCrLf & _
"					`DP`.`Code`                              AS `DP_Code`," & vbCrLf & _
"					`DP`.`Nom`                               AS `DP_Nom`," & vbCrLf & _
"					`E`.`PKEmployer`                         AS `E_PKEmployer`," & vbCrLf & _
"					`E`.`Prenom`                             AS `E_Prenom`," & vbCrLf & _
"					`E`.`Nom`                                AS `E_Nom`," & vbCrLf & _
"					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & vbCrLf & _
"					`E`.`EstActif`                           AS `E_EstActif`," & vbCrLf & _
"					`E`.`DroitAdmin`                         AS `E_DroitAdmin`," & vbCrLf & _
"					`E`.`DroitProd`                          AS `E_DroitProd`," & vbCrLf & _
"					`E`.`DroitUtil`                          AS `E_DroitUtil`," & vbCrLf & _
"					`E`.`CodeUtil`                           AS `E_CodeUtil`," & vbCrLf & _
"					`E`.`Password`                           AS `E_Password`," & vbCrLf & _
"					`E`.`Image`                              AS `E_Image`," & vbCrLf & _
"					`E`.`Langue`                             AS `E_Langue`," & vbCrLf & _
"					`E`.`FKCabinet`                          AS `E_FKCabinet`," & vbCrLf & _
"					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"					`E`.`Email`                              AS `E_Email`," & vbCrLf & _
"					`E`.`Telephone`                          AS `E_Telephone`," & vbCrLf & _
"					`E`.`TelBur`                             AS `E_TelBur`," & vbCrLf & _
"					`E`.`TypeEmployer`                       AS `E_TypeEmployer`," & vbCrLf & _
"					`E`.`UpdateDate`                         AS `E_UpdateDate`," & vbCrLf & _
"					`P`.`PKPolice`                           AS `P_PKPolice`," & vbCrLf & _
"					`P`.`PoliceNum`                          AS `P_PoliceNum`," & vbCrLf & _
"					`P`.`FKCabinet`                          AS `P_FKCabinet`," & vbCrLf & _
"					`P`.`FKSuccursales`                      AS `P_FKSuccursales`," & vbCrLf & _
"					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & vbCrLf & _
"					`P`.`FKFicheClient`                      AS `P_FKFicheClient`," & vbCrLf & _
"					`P`.`FKClasse`                           AS `P_FKClasse`," & vbCrLf & _
"					`P`.`FKGenre`                            AS `P_FKGenre`," & vbCrLf & _
"					`P`.`FKModule`                           AS `P_FKModule`," & vbCrLf & _
"					`P`.`FKClient`                           AS `P_FKClient`," & vbCrLf & _
"					`P`.`FKAssure`                           AS `P_FKAssure`," & vbCrLf & _
"					`P`.`FKEmployer`                         AS `P_FKEmployer`," & vbCrLf & _
"					`P`.`FKCie`                              AS `P_FKCie`," & vbCrLf & _
"					`P`.`DateEffective`                      AS `P_DateEffective`," & vbCrLf & _
"					`P`.`DateEcheance`                       AS `P_DateEcheance`," & vbCrLf & _
"					`P`.`DateCreation`                       AS `P_DateCreation`," & vbCrLf & _
"					`P`.`FKMode`                             AS `P_FKMode`," & vbCrLf & _
"					`P`.`Montant`                            AS `P_Montant`," & vbCrLf & _
"					`P`.`PrimeTotal`                         AS `P_PrimeTotal`," & vbCrLf & _
"					`P`.`NonTaxable`                         AS `P_NonTaxable`," & vbCrLf & _
"					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & vbCrLf & _
"					`P`.`Solde`                              AS `P_Solde`," & vbCrLf & _
"					`P`.`Taxe`                               AS `P_Taxe`," & vbCrLf & _
"					`P`.`TaxeTaux`                           AS `P_TaxeTaux`," & vbCrLf & _
"					`P`.`Honoraire`                          AS `P_Honoraire`," & vbCrLf & _
"					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & vbCrLf & _
"					`P`.`CommissionMontant`                  AS `P_CommissionMontant`," & vbCrLf & _
"					`P`.`Notes`                              AS `P_Notes`," & vbCrLf & _
"					`P`.`Groupe`                             AS `P_Groupe`," & vbCrLf & _
"					`P`.`NoPolice`                           AS `P_NoPolice`," & vbCrLf & _
"					`P`.`SoldeTax`                           AS `P_SoldeTax`," & vbCrLf & _
"					`P`.`SoldeHon`                           AS `P_SoldeHon`," & vbCrLf & _
"					`P`.`SoldePrime`                         AS `P_SoldePrime`," & vbCrLf & _
"					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & vbCrLf & _
"					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & vbCrLf & _
"					`P`.`UpdateDate`                         AS `P_UpdateDate`," & vbCrLf & _
"					`P`.`Hon1Type`                           AS `P_Hon1Type`," & vbCrLf & _
"					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & vbCrLf & _
"					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & vbCrLf & _
"					`P`.`Hon1Montant`                        AS `P_Hon1Montant`," & vbCrLf & _
"					`P`.`Hon2Type`                           AS `P_Hon2Type`," & vbCrLf & _
"					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & vbCrLf & _
"					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & vbCrLf & _
"					`P`.`Hon2Montant`                        AS `P_Hon2Montant`," & vbCrLf & _
"					`P`.`Hon3Type`                           AS `P_Hon3Type`," & vbCrLf & _
"					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & vbCrLf & _
"					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & vbCrLf & _
"					`P`.`Hon3Montant`                        AS `P_Hon3Montant`," & vbCrLf & _
"					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & vbCrLf & _
"					`LCSC`.`Code`                            AS `LCSC_Code`," & vbCrLf & _
"					`LCSC`.`SousCode`                        AS `LCSC_SousCode`," & vbCrLf & _
"					`LCSC`.`DescFR`                          AS `LCSC_DescFR`," & vbCrLf & _
"					`LCSC`.`DescEN`                          AS `LCSC_DescEN`," & vbCrLf & _
"					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & vbCrLf & _
"					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & vbCrLf & _
"					`LCSC`.`Actif`                           AS `LCSC_Actif`," & vbCrLf & _
"					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & vbCrLf & _
"					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & vbCrLf & _
"					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,       " & vbCrLf & _
"					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & vbCrLf & _
"					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";" & vbCrLf & _
"" & vbCrLf & _
"	SET pRequete = ""FROM  `Operation` `O`" & vbCrLf & _
"					LEFT JOIN `Succursales` `S`" & vbCrLf & _
"					  ON `S`.`ID` = `O`.`FKSuccursale`" & vbCrLf & _
"					LEFT JOIN `Cabinets` `C`" & vbCrLf & _
"					  ON `O`.`FKCabinet` = `C`.`ID`" & vbCrLf & _
"					JOIN `Polices` `P`" & vbCrLf & _
"					  ON `P`.`PoliceNum` = `O`.`FkPolice`" & vbCrLf & _
"					  AND `P`.`FKFicheClient` = `O`.`FKClient`" & vbCrLf & _
"					LEFT JOIN `Clients` `Cli`" & vbCrLf & _
"					  ON `Cli`.`PKClient` = `P`.`FKClient`" & vbCrLf & _
"					LEFT JOIN `Clients` `Ass`" & vbCrLf & _
"					  ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf & _
"					JOIN `Classes` `Cl`" & vbCrLf & _
"					  ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf & _
"					JOIN `Genres` `G`" & vbCrLf & _
"					  ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"					JOIN `CieDetails` `Ci`" & vbCrLf & _
"					  ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf & _
"					JOIN `Modules` `M`" & vbCrLf & _
"					  ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf & _
"					JOIN `DroitProducteurs` `DP`" & vbCrLf & _
"					  ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & vbCrLf & _
"					  AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & vbCrLf & _
"					  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & vbCrLf & _
"					  AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf & _
"					JOIN `Employers` `E`" & vbCrLf & _
"					  ON `E`.`PKEmployer` = `O`.`PKUser`" & vbCrLf & _
"					JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf & _
"					  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`" & vbCrLf & _
"					LEFT JOIN OperRaisons AS OperR " & vbCrLf & _
"					  ON O.RaisonCode = OperR.PKOperRaison"";" & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	END IF;" & vbCrLf & _
"" & vbCrLf & _
"	PREPARE stmt FROM @pRequete;" & vbCrLf & _
"" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the routine. By default there is one row per Operation row that passes all the
        ' inner joins. The OperR LEFT JOIN repeats an Operation row if O.RaisonCode matches more
        ' than one OperRaisons row. Cli_NomComplet, Ass_NomComplet and E_NomComplet are plain
        ' CONCATs with a space, NULL when either part is NULL, without the utf8 CAST used in
        ' SP_V_DetailsPolicesRapport.
        AddToDictio("SP_V_OperationDetail", R)

        ' SP_V_OperationDetailFicheClient
        R = New mEvroren.Routine
        ' False, as for every routine built here.
        R.ChangeTab = False
        ' Same stored-procedure type; the body below shares its column list with
        ' SP_V_OperationDetail.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. On top of the aliases of SP_V_OperationDetail, FC
        ' (FicheClient) is available. None of its columns are in the default list, but pWhere can
        ' filter on it, for example "WHERE FC.PKFicheClient = 12".
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The default column list has the same entries as SP_V_OperationDetail; only the FROM
        ' differs. It starts at FicheClient and inner joins Operation on FC.PKFicheClient =
        ' O.FKClient, so an Operation row whose FKClient has no FicheClient row is excluded. The
        ' remaining joins, including the four-column DroitProducteurs match and the OperR LEFT
        ' JOIN, repeat those of SP_V_OperationDetail. Each line here ends with a trailing space
        ' before vbCrLf, which changes nothing in the SQL.
        R.RoutineDefinition = "BEGIN " & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT; " & vbCrLf & _
"DECLARE pChampsDefault TEXT; " & vbCrLf & _
" " & vbCrLf & _
"SET pChampsDefault =""`O`.`PkOperation`                     AS `O_PkOperation`, " & vbCrLf & _
"					`O`.`FKSuccursale`                       AS `O_FKSuccursale`, " & vbCrLf & _
"					`O`.`FKCabinet`                          AS `O_FKCabinet`, " & vbCrLf & _
"					`O`.`FKClient`                           AS `O_FKClient`, " & vbCrLf & _
"					`O`.`FKClasse`                           AS `O_FKClasse`, " & vbCrLf & _
"					`O`.`FKGenre`                            AS `O_FKGenre`, " & vbCrLf & _
"					`O`.`FKCie`                              AS `O_FKCie`, " & vbCrLf & _
"					`O`.`FkPolice`                           AS `O_FkPolice`, " & vbCrLf & _
"					`O`.`NumOperation`                       AS `O_NumOperation`, " & vbCrLf & _
"					`O`.`FKModule`                           AS `O_FKModule`, " & vbCrLf & _
"					`O`.`TypePol`                            AS `O_TypePol`, " & vbCrLf & _
"					`O`.`NoIARD`                             AS `O_NoIARD`, " & vbCrLf & _
"					`O`.`NoFacture`                          AS `O_NoFacture`, " & vbCrLf & _
"					`O`.`DateOp`                             AS `O_DateOp`, " & vbCrLf & _
"					`O`.`DateEff`                            AS `O_DateEff`, " & vbCrLf & _
"					`O`.`DatePeriode`                        AS `O_DatePeriode`, " & vbCrLf & _
"					`O`.`Code`                               AS `O_Code`, " & vbCrLf & _
"					`O`.`SousCode`                           AS `O_SousCode`, " & vbCrLf & _
"					`O`.`MontantBrut`                        AS `O_MontantBrut`, " & vbCrLf & _
"					`O`.`MontantComiComp`                    AS `O_MontantComiComp`, " & vbCrLf & _
"					`O`.`TauxComiComp`                       AS `O_TauxComiComp`, " & vbCrLf & _
"					`O`.`NonTaxable`                         AS `O_NonTaxable`, " & vbCrLf & _
"					`O`.`MontantTaxe`                        AS `O_MontantTaxe`, " & vbCrLf & _
"					`O`.`TauxTaxe`                           AS `O_TauxTaxe`, " & vbCrLf & _
"					`O`.`PkProducteur`                       AS `O_PkProducteur`, " & vbCrLf & _
"					`O`.`TauxComiProd`                       AS `O_TauxComiProd`, " & vbCrLf & _
"					`O`.`MontantComiProd`                    AS `O_MontantComiProd`, " & vbCrLf & _
"					`O`.`PKUser`                             AS `O_PKUser`, " & vbCrLf & _
"					`O`.`TauxComiUser`                       AS `O_TauxComiUser`, " & vbCrLf & _
"					`O`.`MontantComiUser`                    AS `O_MontantComiUser`, " & vbCrLf & _
"					`O`.`RaisonCode`                         AS `O_RaisonCode`, " & vbCrLf & _
"					`O`.`RaisonDesc`                         AS `O_RaisonDesc`, " & vbCrLf & _
"					`O`.`Honoraire`                          AS `O_Honoraire`, " & vbCrLf & _
"					`O`.`Hon1Type`                           AS `O_Hon1Type`, " & vbCrLf & _
"					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`, " & vbCrLf & _
"					`O`.`Hon1Montant`                        AS `O_Hon1Montant`, " & vbCrLf & _
"					`O`.`Hon2Type`                           AS `O_Hon2Type`, " & vbCrLf & _
"					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`, " & vbCrLf & _
"					`O`.`Hon2Montant`                        AS `O_Hon2Montant`, " & vbCrLf & _
"					`O`.`Hon3Type`                           AS `O_Hon3Type`, " & vbCrLf & _
"					`O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`, " & vbCrLf & _
"					`O`.`Hon3Montant`                        AS `O_Hon3Montant`, " & vbCrLf & _
"					`O`.`FDMontant`                          AS `O_FDMontant`, " & vbCrLf & _
"					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`, " & vbCrLf & _
"					`O`.`Reference`                          AS `O_Reference`, " & vbCrLf & _
"					`O`.`FkDownload`                         AS `O_FkDownload`, " & vbCrLf & _
"					`O`.`UpdateDate`                         AS `O_UpdateDate`, " & vbCrLf & _
"					`C`.`NomCourtFR`                         AS `C_NomCourtFR`, " & vbCrLf & _
"					`C`.`NomCourtEN`                         AS `C_NomCourtEN`, " & vbCrLf & _
"					`C`.`NomLongFR`                          AS `C_NomLongFR`, " & vbCrLf & _
"					`C`.`NomLongEN`                          AS `C_NomLongEN`, " & vbCrLf & _
"					`C`.`Adresse1`                           AS `C_Adresse1`, " & vbCrLf & _
"					`C`.`Adresse2`                           AS `C_Adresse2`, " & vbCrLf & _
"					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`, " & vbCrLf & _
"					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`, " & vbCrLf & _
"					`C`.`TelBurreau`                         AS `C_TelBurreau`, " & vbCrLf & _
"					`C`.`TelFax`                             AS `C_TelFax`, " & vbCrLf & _
"					`C`.`TelSansFrais`                       AS `C_TelSansFrais`, " & vbCrLf & _
"					`C`.`Courriel`                           AS `C_Courriel`, " & vbCrLf & _
"					`C`.`Website`                            AS `C_Website`, " & vbCrLf & _
"					`S`.`NomCourtFR`                         AS `S_NomCourtFR`, " & vbCrLf & _
"					`S`.`NomCourtEN`                         AS `S_NomCourtEN`, " & vbCrLf & _
"					`S`.`NomLongFR`                          AS `S_NomLongFR`, " & vbCrLf & _
"					`S`.`NomLongEN`                          AS `S_NomLongEN`, " & vbCrLf & _
"					`S`.`Adresse1`                           AS `S_Adresse1`, " & vbCrLf & _
"					`S`.`Adresse2`                           AS `S_Adresse2`, " & vbCrLf & _
"					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`, " & vbCrLf & _
"					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`, " & vbCrLf & _
"					`S`.`TelBurreau`                         AS `S_TelBurreau`, " & vbCrLf & _
"					`S`.`TelFax`                             AS `S_TelFax`, " & vbCrLf & _
"					`S`.`TelSansFrais`                       AS `S_TelSansFrais`, " & vbCrLf & _
"					`S`.`Courriel`                           AS `S_Courriel`, " & vbCrLf & _
"					`S`.`Website`                            AS `S_Website`, " & vbCrLf & _
"					`S`.`Code`                               AS `S_Code`, " & vbCrLf & _
"					`S`.`CodeGL`                             AS `S_CodeGL`, " & vbCrLf & _
"					`S`.`Proprietaire`                       AS `S_Proprietaire`, " & vbCrLf & _
"					`S`.`TauxInteret`                        AS `S_TauxInteret`, " & vbCrLf & _
"					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`, " & vbCrLf & _
"					`Cli`.`TypeClient`                       AS `Cli_TypeClient`, " & vbCrLf & _
"					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`, " & vbCrLf & _
"					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`, " & vbCrLf & _
"					`Cli`.`NomSalut`                         AS `Cli_NomSalut`, " & vbCrLf & _
"					`Cli`.`Nom`                              AS `Cli_Nom`, " & vbCrLf & _
"					`Cli`.`Prenom`                           AS `Cli_Prenom`, " & vbCrLf & _
"					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`, " & vbCrLf & _
"					`Cli`.`TelCell`                          AS `Cli_TelCell`, " & vbCrLf & _
"					`Cli`.`TelTrav`                          AS `Cli_TelTrav`, " & vbCrLf & _
"					`Cli`.`Telephone`                        AS `Cli_Telephone`, " & vbCrLf & _
"					`Cli`.`Sexe`                             AS `Cli_Sexe`, " & vbCrLf & _
"					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`, " & vbCrLf & _
"					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`, " & vbCrLf & _
"					`Cli`.`Occupation`                       AS `Cli_Occupation`, " & vbCrLf & _
"					`Cli`.`Employeur`                        AS `Cli_Employeur`, " & vbCrLf & _
"					`Cli`.`Adresse`                          AS `Cli_Adresse`, " & vbCrLf & _
"					`Cli`.`Rue`                              AS `Cli_Rue`, " & vbCrLf & _
"					`Cli`.`App`                              AS `Cli_App`, " & vbCrLf & _
"					`Cli`.`Ville`                            AS `Cli_Ville`, " & vbCrLf & _
"					`Cli`.`CodePostal`                       AS `Cli_CodePostal`, " & vbCrLf & _
"					`Cli`.`Province`                         AS `Cli_Province`, " & vbCrLf & _
"					`Cli`.`Pays`                             AS `Cli_Pays`, " & vbCrLf & _
"					`Cli`.`Courriel`                         AS `Cli_Courriel`, " & vbCrLf & _
"					`Cli`.`Antecedents`                      AS `Cli_Antecedents`, " & vbCrLf & _
"					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`, " & vbCrLf & _
"					`Cli`.`Contrat`                          AS `Cli_Contrat`, " & vbCrLf & _
"					`Cli`.`ContratNote`                      AS `Cli_ContratNote`, " & vbCrLf & _
"					`Cli`.`Annule`                           AS `Cli_Annule`, " & vbCrLf & _
"					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`, " & vbCrLf & _
"					`Cli`.`Consentement`                     AS `Cli_Consentement`, " & vbCrLf & _
"					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`, " & vbCrLf & _
"					`Cli`.`AttDe`                            AS `Cli_AttDe`, " & vbCrLf & _
"					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`, " & vbCrLf & _
"					`Ass`.`TypeClient`                       AS `Ass_TypeClient`, " & vbCrLf & _
"					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`, " & vbCrLf & _
"					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`, " & vbCrLf & _
"					`Ass`.`NomSalut`                         AS `Ass_NomSalut`, " & vbCrLf & _
"					`Ass`.`Nom`                              AS `Ass_Nom`, " & vbCrLf & _
"					`Ass`.`Prenom`                           AS `Ass_Prenom`, " & vbCrLf & _
"					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`, " & vbCrLf & _
"					`Ass`.`TelCell`                          AS `Ass_TelCell`, " & vbCrLf & _
"					`Ass`.`TelTrav`                          AS `Ass_TelTrav`, " & vbCrLf & _
"					`Ass`.`Telephone`                        AS `Ass_Telephone`, " & vbCrLf & _
"					`Ass`.`Sexe`                             AS `Ass_Sexe`, " & vbCrLf & _
"					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`, " & vbCrLf & _
"					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`, " & vbCrLf & _
"					`Ass`.`Occupation`                       AS `Ass_Occupation`, " & vbCrLf & _
"					`Ass`.`Employeur`                        AS `Ass_Employeur`, " & vbCrLf & _
"					`Ass`.`Adresse`                          AS `Ass_Adresse`, " & vbCrLf & _
"					`Ass`.`Rue`                              AS `Ass_Rue`, " & vbCrLf & _
"					`Ass`.`App`                              AS `Ass_App`, " & vbCrLf & _
"					`Ass`.`Ville`                            AS `Ass_Ville`, " & vbCrLf & _
"					`Ass`.`CodePostal`                       AS `Ass_CodePostal`, " & vbCrLf & _
"					`Ass`.`Province`                         AS `Ass_Province`, " & vbCrLf & _
"					`Ass`.`Pays`                             AS `Ass_Pays`, " & vbCrLf & _
"					`Ass`.`Courriel`                         AS `Ass_Courriel`, " & vbCrLf & _
"					`Ass`.`Antecedents`                      AS `Ass_Antecedents`, " & vbCrLf & _
"					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`, " & vbCrLf & _
"					`Ass`.`Contrat`                          AS `Ass_Contrat`, " & vbCrLf & _
"					`Ass`.`ContratNote`                      AS `Ass_ContratNote`, " & vbCrLf & _
"					`Ass`.`Annule`                           AS `Ass_Annule`, " & vbCrLf & _
"					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`, " & vbCrLf & _
"					`Ass`.`Consentement`                     AS `Ass_Consentement`, " & vbCrLf & _
"					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`, " & vbCrLf & _
"					`Ass`.`AttDe`                            AS `Ass_AttDe`, " & vbCrLf & _
"					`Cl`.`Classe`                            AS `Cl_Classe`, " & vbCrLf & _
"					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`, " & vbCrLf & _
"					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`, " & vbCrLf & _
"					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`, " & vbCrLf & _
"					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`, " & vbCrLf & _
"					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`, " & vbCrLf & _
"					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`, " & vbCrLf & _
"					`G`.`Classe`                             AS `G_Classe`, " & vbCrLf & _
"					`G`.`Genre`                              AS `G_Genre`, " & vbCrLf & _
"					`G`.`DescCourtFR`                        AS `G_DescCourtFR`, " & vbCrLf & _
"					`G`.`DescCourtEN`                        AS `G_DescCourtEN`, " & vbCrLf & _
"					`G`.`DescLongFR`                         AS `G_DescLongFR`, " & vbCrLf & _
"					`G`.`DescLongEN`                         AS `G_DescLongEN`, " & vbCrLf & _
"					`G`.`Orphelin`                           AS `G_Orphelin`, " & vbCrLf & _
"					`G`.`CodeCSIO`                           AS `G_CodeCSIO`, " & vbCrLf & _
"					`G`.`CustomOrder`                        AS `G_CustomOrder`, " & vbCrLf & _
"					`G`.`TauxTaxe`                           AS `G_TauxTaxe`, " & vbCrLf & _
"					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`, " & vbCrLf & _
"					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`, " & vbCrLf & _
"					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`, " & vbCrLf & _
"					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`, " & vbCrLf & _
"					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`, " & vbCrLf & _
"					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`, " & vbCrLf & _
"					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`, " & vbCrLf & _
"					`Ci`.`Code`                              AS `Ci_Code`, " & vbCrLf & _
"					`Ci`.`Rue`                               AS `Ci_Rue`, " & vbCrLf & _
"					`Ci`.`Ville`                             AS `Ci_Ville`, " & vbCrLf & _
"					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`, " & vbCrLf & _
"					`M`.`CodeModule`                         AS `M_CodeModule`, " & vbCrLf & _
"					`M`.`ModuleStart`                        AS `M_ModuleStart`, " & vbCrLf & _
"					`M`.`ModuleEnd`                          AS `M_ModuleEnd`, " & vbCrLf & _
"					`DP`.`NoPermi`                           AS `DP_NoPermi`, " & vbCrLf & _
"					`DP`.`Code`                              AS `DP_Code`, " & vbCrLf & _
"					`DP`.`Nom`                               AS `DP_Nom`, " & vbCrLf & _
"					`E`.`PKEmployer`                         AS `E_PKEmployer`, " & vbCrLf & _
"					`E`.`Prenom`                             AS `E_Prenom`, " & vbCrLf & _
"					`E`.`Nom`                                AS `E_Nom`, " & vbCrLf & _
"					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`, " & vbCrLf & _
"					`E`.`EstActif`                           AS `E_EstActif`, " & vbCrLf & _
"					`E`.`DroitAdmin`                         AS `E_DroitAdmin`, " & vbCrLf & _
"					`E`.`DroitProd`                          AS `E_DroitProd`, " & vbCrLf & _
"					`E`.`DroitUtil`                          AS `E_DroitUtil`, " & vbCrLf & _
"					`E`.`CodeUtil`                           AS `E_CodeUtil`, " & vbCrLf & _
"					`E`.`Password`                           AS `E_Password`, " & vbCrLf & _
"					`E`.`Image`                              AS `E_Image`, " & vbCrLf & _
"					`E`.`Langue`                             AS `E_Langue`, " & vbCrLf & _
"					`E`.`FKCabinet`                          AS `E_FKCabinet`, " & vbCrLf & _
"					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`, " & vbCrLf & _
"					`E`.`Email`                              AS `E_Email`, " & vbCrLf & _
"					`E`.`Telephone`                          AS `E_Telephone`, " & vbCrLf & _
"					`E`.`TelBur`                             AS `E_TelBur`, " & vbCrLf & _
"					`E`.`TypeEmployer`                       AS `E_TypeEmployer`, " & vbCrLf & _
"					`E`.`UpdateDate`                         AS `E_UpdateDate`, " & vbCrLf & _
"					`P`.`PKPolice`                           AS `P_PKPolice`, " & vbCrLf & _
"					`P`.`PoliceNum`                          AS `P_PoliceNum`, " & vbCrLf & _
"					`P`.`FKCabinet`                          AS `P_FKCabinet`, " & vbCrLf & _
"					`P`.`FKSuccursales`                      AS `P_FKSuccursales`, " & vbCrLf & _
"					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`, " & vbCrLf & _
"					`P`.`FKFicheClient`                      AS `P_FKFicheClient`, " & vbCrLf & _
"					`P`.`FKClasse`                           AS `P_FKClasse`, " & vbCrLf & _
"					`P`.`FKGenre`                            AS `P_FKGenre`, " & vbCrLf & _
"					`P`.`FKModule`                           AS `P_FKModule`, " & vbCrLf & _
"					`P`.`FKClient`                           AS `P_FKClient`, " & vbCrLf & _
"					`P`.`FKAssure`                           AS `P_FKAssure`, " & vbCrLf & _
"					`P`.`FKEmployer`                         AS `P_FKEmployer`, " & vbCrLf & _
"					`P`.`FKCie`                              AS `P_FKCie`, " & vbCrLf & _
"					`P`.`DateEffective`                      AS `P_DateEffective`, " & vbCrLf & _
"					`P`.`DateEcheance`                       AS `P_DateEcheance`, " & vbCrLf & _
"					`P`.`DateCreation`                       AS `P_DateCreation`, " & vbCrLf & _
"					`P`.`FKMode`                             AS `P_FKMode`, " & vbCrLf & _
"					`P`.`Montant`                            AS `P_Montant`, " & vbCrLf & _
"					`P`.`PrimeTotal`                         AS `P_PrimeTotal`, " & vbCrLf & _
"					`P`.`NonTaxable`                         AS `P_NonTaxable`, " & vbCrLf & _
"					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`, " & vbCrLf & _
"					`P`.`Solde`                              AS `P_Solde`, " & vbCrLf & _
"					`P`.`Taxe`                               AS `P_Taxe`, " & vbCrLf & _
"					`P`.`TaxeTaux`                           AS `P_TaxeTaux`, " & vbCrLf & _
"					`P`.`Honoraire`                          AS `P_Honoraire`, " & vbCrLf & _
"					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`, " & vbCrLf & _
"					`P`.`CommissionMontant`                  AS `P_CommissionMontant`, " & vbCrLf & _
"					`P`.`Notes`                              AS `P_Notes`, " & vbCrLf & _
"					`P`.`Groupe`                             AS `P_Groupe`, " & vbCrLf & _
"					`P`.`NoPolice`                           AS `P_NoPolice`, " & vbCrLf & _
"					`P`.`SoldeTax`                           AS `P_SoldeTax`, " & vbCrLf & _
"					`P`.`SoldeHon`                           AS `P_SoldeHon`, " & vbCrLf & _
"					`P`.`SoldePrime`                         AS `P_SoldePrime`, " & vbCrLf & _
"					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`, " & vbCrLf & _
"					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`, " & vbCrLf & _
"					`P`.`UpdateDate`                         AS `P_UpdateDate`, " & vbCrLf & _
"					`P`.`Hon1Type`                           AS `P_Hon1Type`, " & vbCrLf & _
"					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`, " & vbCrLf & _
"					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`, " & vbCrLf & _
"					`P`.`Hon1Montant`                        AS `P_Hon1Montant`, " & vbCrLf & _
"					`P`.`Hon2Type`                           AS `P_Hon2Type`, " & vbCrLf & _
"					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`, " & vbCrLf & _
"					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`, " & vbCrLf & _
"					`P`.`Hon2Montant`                        AS `P_Hon2Montant`, " & vbCrLf & _
"					`P`.`Hon3Type`                           AS `P_Hon3Type`, " & vbCrLf & _
"					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`, " & vbCrLf & _
"					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`, " & vbCrLf & _
"					`P`.`Hon3Montant`                        AS `P_Hon3Montant`, " & vbCrLf & _
"					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`, " & vbCrLf & _
"					`LCSC`.`Code`                            AS `LCSC_Code`, " & vbCrLf & _
"					`LCSC`.`SousCode`                        AS `LCSC_SousCode`, " & vbCrLf & _
"					`LCSC`.`DescFR`                          AS `LCSC_DescFR`, " & vbCrLf & _
"					`LCSC`.`DescEN`                          AS `LCSC_DescEN`, " & vbCrLf & _
"					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`, " & vbCrLf & _
"					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`, " & vbCrLf & _
"					`LCSC`.`Actif`                           AS `LCSC_Actif`, " & vbCrLf & _
"					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`, " & vbCrLf & _
"					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`, " & vbCrLf & _
"					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`,        " & vbCrLf & _
"					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`, " & vbCrLf & _
"					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`""; " & vbCrLf & _
"" & vbCrLf & _
"SET pRequete = ""FROM `FicheClient` `FC` " & vbCrLf & _
"				JOIN `Operation` `O` " & vbCrLf & _
"				  ON `FC`.`PKFicheClient` = `O`.`FKClient` " & vbCrLf & _
"				LEFT JOIN `Succursales` `S` " & vbCrLf & _
"				  ON `S`.`ID` = `O`.`FKSuccursale` " & vbCrLf & _
"				LEFT JOIN `Cabinets` `C` " & vbCrLf & _
"				  ON `O`.`FKCabinet` = `C`.`ID` " & vbCrLf & _
"				JOIN `Polices` `P` " & vbCrLf & _
"				  ON `P`.`PoliceNum` = `O`.`FkPolice` " & vbCrLf & _
"				  AND `P`.`FKFicheClient` = `O`.`FKClient` " & vbCrLf & _
"				LEFT JOIN `Clients` `Cli` " & vbCrLf & _
"				  ON `Cli`.`PKClient` = `P`.`FKClient` " & vbCrLf & _
"				LEFT JOIN `Clients` `Ass` " & vbCrLf & _
"				  ON `Ass`.`PKClient` = `P`.`FKAssure` " & vbCrLf & _
"				JOIN `Classes` `Cl` " & vbCrLf & _
"				  ON `O`.`FKClasse` = `Cl`.`PKClasse` " & vbCrLf & _
"				JOIN `Genres` `G` " & vbCrLf & _
"				  ON `O`.`FKGenre` = `G`.`PKGenre` " & vbCrLf & _
"				JOIN `CieDetails` `Ci` " & vbCrLf & _
"				  ON `Ci`.`PKCieDetail` = `O`.`FKCie` " & vbCrLf & _
"				JOIN `Modules` `M` " & vbCrLf & _
"				  ON `O`.`FKModule` = `M`.`PkModule` " & vbCrLf & _
"				JOIN `DroitProducteurs` `DP` " & vbCrLf & _
"				  ON `DP`.`FKEmployer` = `O`.`PkProducteur` " & vbCrLf & _
"				  AND `DP`.`FKCabinet` = `O`.`FKCabinet` " & vbCrLf & _
"				  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale` " & vbCrLf & _
"				  AND `DP`.`FKModule` = `O`.`FKModule` " & vbCrLf & _
"				JOIN `Employers` `E` " & vbCrLf & _
"				  ON `E`.`PKEmployer` = `O`.`PKUser` " & vbCrLf & _
"				JOIN `LstCodeSousCodes` `LCSC` " & vbCrLf & _
"				  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode` " & vbCrLf & _
"				LEFT JOIN OperRaisons AS OperR  " & vbCrLf & _
"				  ON O.RaisonCode = OperR.PKOperRaison""; " & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf & _
"	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & vbCrLf & _
"	END IF; " & vbCrLf & _
"" & vbCrLf & _
"	PREPARE stmt FROM @pRequete; " & vbCrLf & _
"" & vbCrLf & _
"	EXECUTE stmt; " & vbCrLf & _
"END"
        ' Registers the FicheClient-rooted variant. Any change to the column list or joins of
        ' SP_V_OperationDetail has to be made here separately, because the two bodies are
        ' independent strings.
        AddToDictio("SP_V_OperationDetailFicheClient", R)

        ' SP_V_OperationDetailFraisDiver
        R = New mEvroren.Routine
        ' False, matching the other blocks.
        R.ChangeTab = False
        ' Same stored-procedure type. This body is the only operation variant that returns Frais
        ' columns in its defaults.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. F is available in filters along with the usual operation
        ' aliases, for example "WHERE F.FKTypeFrais = 3" to keep one kind of Frais row.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The joins are those of SP_V_OperationDetail with two differences: DroitProducteurs
        ' becomes a LEFT JOIN, and OperRaisons is replaced by LEFT JOIN Frais on O.PkOperation =
        ' F.FKOper. Eleven F_ columns are appended to the defaults. An Operation row with three
        ' Frais rows yields three result rows with the O_ columns repeated, and one with none
        ' yields a single row with NULL F_ columns. Summing O_MontantBrut over this result
        ' therefore counts an operation once per Frais row.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT;" & vbCrLf & _
"DECLARE pChampsDefault TEXT;" & vbCrLf & _
"" & vbCrLf & _
"SET pChampsDefault =""`O`.`PkOperation`                     AS `O_PkOperation`," & vbCrLf & _
"					`O`.`FKSuccursale`                      AS `O_FKSuccursale`," & vbCrLf & _
"					`O`.`FKCabinet`                         AS `O_FKCabinet`," & vbCrLf & _
"					`O`.`FKClient`                          AS `O_FKClient`," & vbCrLf & _
"					`O`.`FKClasse`                          AS `O_FKClasse`," & vbCrLf & _
"					`O`.`FKGenre`                           AS `O_FKGenre`," & vbCrLf & _
"					`O`.`FKCie`                             AS `O_FKCie`," & vbCrLf & _
"					`O`.`FkPolice`                          AS `O_FkPolice`," & vbCrLf & _
"					`O`.`NumOperation`                      AS `O_NumOperation`," & vbCrLf & _
"					`O`.`FKModule`                          AS `O_FKModule`," & vbCrLf & _
"					`O`.`TypePol`                           AS `O_TypePol`," & vbCrLf & _
"					`O`.`NoIARD`                            AS `O_NoIARD`," & vbCrLf & _
"					`O`.`NoFacture`                         AS `O_NoFacture`," & vbCrLf & _
"					`O`.`DateOp`                            AS `O_DateOp`," & vbCrLf & _
"					`O`.`DateEff`                           AS `O_DateEff`," & vbCrLf & _
"					`O`.`DatePeriode`                       AS `O_DatePeriode`," & vbCrLf & _
"					`O`.`Code`                              AS `O_Code`," & vbCrLf & _
"					`O`.`SousCode`                          AS `O_SousCode`," & vbCrLf & _
"					`O`.`MontantBrut`                       AS `O_MontantBrut`," & vbCrLf & _
"					`O`.`MontantComiComp`                   AS `O_MontantComiComp`," & vbCrLf & _
"					`O`.`TauxComiComp`                      AS `O_TauxComiComp`," & vbCrLf & _
"					`O`.`NonTaxable`                        AS `O_NonTaxable`," & vbCrLf & _
"					`O`.`MontantTaxe`                       AS `O_MontantTaxe`," & vbCrLf & _
"					`O`.`TauxTaxe`                          AS `O_TauxTaxe`," & vbCrLf & _
"					`O`.`PkProducteur`                      AS `O_PkProducteur`," & vbCrLf & _
"					`O`.`TauxComiProd`                      AS `O_TauxComiProd`," & vbCrLf & _
"					`O`.`MontantComiProd`                   AS `O_MontantComiProd`," & vbCrLf & _
"					`O`.`PKUser`                            AS `O_PKUser`," & vbCrLf & _
"					`O`.`TauxComiUser`                      AS `O_TauxComiUser`," & vbCrLf & _
"					`O`.`MontantComiUser`                   AS `O_MontantComiUser`," & vbCrLf & _
"					`O`.`RaisonCode`                        AS `O_RaisonCode`," & vbCrLf & _
"					`O`.`RaisonDesc`                        AS `O_RaisonDesc`," & vbCrLf & _
"					`O`.`Honoraire`                         AS `O_Honoraire`," & vbCrLf & _
"					`O`.`Hon1Type`                          AS `O_Hon1Type`," & vbCrLf & _
"					`O`.`Hon1TauxTaxe`                      AS `O_Hon1TauxTaxe`," & vbCrLf & _
"					`O`.`Hon1Montant`                       AS `O_Hon1Montant`," & vbCrLf & _
"					`O`.`Hon2Type`                          AS `O_Hon2Type`," & vbCrLf & _
"					`O`.`Hon2TauxTaxe`                      AS `O_Hon2TauxTaxe`," & vbCrLf & _
"					`O`.`Hon2Montant`                       AS `O_Hon2Montant`," & vbCrLf & _
"					`O`.`Hon3Type`                          AS `O_Hon3Type`," & vbCrLf & _
"					`O`.`Hon3TauxTaxe`                      AS `O_Hon3TauxTaxe`," & vbCrLf & _
"					`O`.`Hon3Montant`                       AS `O_Hon3Montant`," & vbCrLf & _
"					`O`.`FDMontant`                         AS `O_FDMontant`," & vbCrLf & _
"					`O`.`FDMontantTaxe`                     AS `O_FDMontantTaxe`," & vbCrLf & _
"					`O`.`Reference`                         AS `O_Reference`," & vbCrLf & _
"					`O`.`FkDownload`                        AS `O_FkDownload`," & vbCrLf & _
"					`O`.`UpdateDate`                        AS `O_UpdateDate`," & vbCrLf & _
"					`C`.`NomCourtFR`                        AS `C_NomCourtFR`," & vbCrLf & _
"					`C`.`NomCourtEN`                        AS `C_NomCourtEN`," & vbCrLf & _
"					`C`.`NomLongFR`                         AS `C_NomLongFR`," & vbCrLf & _
"					`C`.`NomLongEN`                         AS `C_NomLongEN`," & vbCrLf & _
"					`C`.`Adresse1`                          AS `C_Adresse1`," & vbCrLf & _
"					`C`.`Adresse2`                          AS `C_Adresse2`," & vbCrLf & _
"					`C`.`MsgEnTeteFR`                       AS `C_MsgEnTeteFR`," & vbCrLf & _
"					`C`.`MsgEnTeteEN`                       AS `C_MsgEnTeteEN`," & vbCrLf & _
"					`C`.`TelBurreau`                        AS `C_TelBurreau`," & vbCrLf & _
"					`C`.`TelFax`                            AS `C_TelFax`," & vbCrLf & _
"					`C`.`TelSansFrais`                      AS `C_TelSansFrais`," & vbCrLf & _
"					`C`.`Courriel`                          AS `C_Courriel`," & vbCrLf & _
"					`C`.`Website`                           AS `C_Website`," & vbCrLf & _
"					`S`.`NomCourtFR`                        AS `S_NomCourtFR`," & vbCrLf & _
"					`S`.`NomCourtEN`                        AS `S_NomCourtEN`," & vbCrLf & _
"					`S`.`NomLongFR`                         AS `S_NomLongFR`," & vbCrLf & _
"					`S`.`NomLongEN`                         AS `S_NomLongEN`," & vbCrLf & _
"					`S`.`Adresse1`                          AS `S_Adresse1`," & vbCrLf & _
"					`S`.`Adresse2`                          AS `S_Adresse2`," & vbCrLf & _
"					`S`.`MsgEnTeteFR`                       AS `S_MsgEnTeteFR`," & vbCrLf & _
"					`S`.`MsgEnTeteEN`                       AS `S_MsgEnTeteEN`," & vbCrLf & _
"					`S`.`TelBurreau`                        AS `S_TelBurreau`," & vbCrLf & _
"					`S`.`TelFax`                            AS `S_TelFax`," & vbCrLf & _
"					`S`.`TelSansFrais`                      AS `S_TelSansFrais`," & vbCrLf & _
"					`S`.`Courriel`                          AS `S_Courriel`," & vbCrLf & _
"					`S`.`Website`                           AS `S_Website`," & vbCrLf & _
"					`S`.`Code`                              AS `S_Code`," & vbCrLf & _
"					`S`.`CodeGL`                            AS `S_CodeGL`," & vbCrLf & _
"					`S`.`Proprietaire`                      AS `S_Proprietaire`," & vbCrLf & _
"					`S`.`TauxInteret`                       AS `S_TauxInteret`," & vbCrLf & _
"					`Cli`.`FKCategorie`                     AS `Cli_FKCategorie`," & vbCrLf & _
"					`Cli`.`TypeClient`                      AS `Cli_TypeClient`," & vbCrLf & _
"					`Cli`.`CodeSalut`                       AS `Cli_CodeSalut`," & vbCrLf & _
"					`Cli`.`CodeStatut`                      AS `Cli_CodeStatut`," & vbCrLf & _
"					`Cli`.`NomSalut`                        AS `Cli_NomSalut`," & vbCrLf & _
"					`Cli`.`Nom`                             AS `Cli_Nom`," & vbCrLf & _
"					`Cli`.`Prenom`                          AS `Cli_Prenom`," & vbCrLf & _
"					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)AS `Cli_NomComplet`," & vbCrLf & _
"					`Cli`.`TelCell`                         AS `Cli_TelCell`," & vbCrLf & _
"					`Cli`.`TelTrav`                         AS `Cli_TelTrav`," & vbCrLf & _
"					`Cli`.`Telephone`                       AS `Cli_Telephone`," & vbCrLf & _
"					`Cli`.`Sexe`                            AS `Cli_Sexe`," & vbCrLf & _
"					`Cli`.`PermisConduire`                  AS `Cli_PermisConduire`," & vbCrLf & _
"					`Cli`.`DateNaissance`                   AS `Cli_DateNaissance`," & vbCrLf & _
"					`Cli`.`Occupation`                      AS `Cli_Occupation`," & vbCrLf & _
"					`Cli`.`Employeur`                       AS `Cli_Employeur`," & vbCrLf & _
"					`Cli`.`Adresse`                         AS `Cli_Adresse`," & vbCrLf & _
"					`Cli`.`Rue`                             AS `Cli_Rue`," & vbCrLf & _
"					`Cli`.`App`                             AS `Cli_App`," & vbCrLf & _
"					`Cli`.`Ville`                           AS `Cli_Ville`," & vbCrLf & _
"					`Cli`.`CodePostal`                      AS `Cli_CodePostal`," & vbCrLf & _
"					`Cli`.`Province`                        AS `Cli_Province`," & vbCrLf & _
"					`Cli`.`Pays`                            AS `Cli_Pays`," & vbCrLf & _
"					`Cli`.`Courriel`                        AS `Cli_Courriel`," & vbCrLf & _
"					`Cli`.`Antecedents`                     AS `Cli_Antecedents`," & vbCrLf & _
"					`Cli`.`AntecedentsNote`                 AS `Cli_AntecedentsNote`," & vbCrLf & _
"					`Cli`.`Contrat`                         AS `Cli_Contrat`," & vbCrLf & _
"					`Cli`.`ContratNote`                     AS `Cli_ContratNote`," & vbCrLf & _
"					`Cli`.`Annule`                          AS `Cli_Annule`," & vbCrLf & _
"					`Cli`.`AnnuleNote`                      AS `Cli_AnnuleNote`," & vbCrLf & _
"					`Cli`.`Consentement`                     AS `Cli_Consentement`," & vbCrLf & _
"					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & vbCrLf & _
"					`Cli`.`AttDe`                            AS `Cli_AttDe`," & vbCrLf & _
"					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & vbCrLf & _
"					`Ass`.`TypeClient`                       AS `Ass_TypeClient`," & vbCrLf & _
"					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & vbCrLf & _
"					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & vbCrLf & _
"					`Ass`.`NomSalut`                         AS `Ass_NomSalut`," & vbCrLf & _
"					`Ass`.`Nom`                              AS `Ass_Nom`," & vbCrLf & _
"					`Ass`.`Prenom`                           AS `Ass_Prenom`," & vbCrLf & _
"					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & vbCrLf & _
"					`Ass`.`TelCell`                          AS `Ass_TelCell`," & vbCrLf & _
"					`Ass`.`TelTrav`                          AS `Ass_TelTrav`," & vbCrLf & _
"					`Ass`.`Telephone`                        AS `Ass_Telephone`," & vbCrLf & _
"					`Ass`.`Sexe`                             AS `Ass_Sexe`," & vbCrLf & _
"					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & vbCrLf & _
"					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & vbCrLf & _
"					`Ass`.`Occupation`                       AS `Ass_Occupation`," & vbCrLf & _
"					`Ass`.`Employeur`                        AS `Ass_Employeur`," & vbCrLf & _
"					`Ass`.`Adresse`                          AS `Ass_Adresse`," & vbCrLf & _
"					`Ass`.`Rue`                              AS `Ass_Rue`," & vbCrLf & _
"					`Ass`.`App`                              AS `Ass_App`," & vbCrLf & _
"					`Ass`.`Ville`                            AS `Ass_Ville`," & vbCrLf & _
"					`Ass`.`CodePostal`                       AS `Ass_CodePostal`," & vbCrLf & _
"					`Ass`.`Province`                         AS `Ass_Province`," & vbCrLf & _
"					`Ass`.`Pays`                             AS `Ass_Pays`," & vbCrLf & _
"					`Ass`.`Courriel`                         AS `Ass_Courriel`," & vbCrLf & _
"					`Ass`.`Antecedents`                      AS `Ass_Antecedents`," & vbCrLf & _
"					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & vbCrLf & _
"					`Ass`.`Contrat`                          AS `Ass_Contrat`," & vbCrLf & _
"					`Ass`.`ContratNote`                      AS `Ass_ContratNote`," & vbCrLf & _
"					`Ass`.`Annule`                           AS `Ass_Annule`," & vbCrLf & _
"					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & vbCrLf & _
"					`Ass`.`Consentement`                     AS `Ass_Consentement`," & vbCrLf & _
"					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & vbCrLf & _
"					`Ass`.`AttDe`                            AS `Ass_AttDe`," & vbCrLf & _
"					`Cl`.`Classe`                            AS `Cl_Classe`," & vbCrLf & _
"					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & vbCrLf & _
"					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & vbCrLf & _
"					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & vbCrLf & _
"					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & vbCrLf & _
"					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & vbCrLf & _
"					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & vbCrLf & _
"					`G`.`Classe`                             AS `G_Classe`," & vbCrLf & _
"					`G`.`Genre`                              AS `G_Genre`," & vbCrLf & _
"					`G`.`DescCourtFR`                        AS `G_DescCourtFR`," & vbCrLf & _
"					`G`.`DescCourtEN`                        AS `G_DescCourtEN`," & vbCrLf & _
"					`G`.`DescLongFR`                         AS `G_DescLongFR`," & vbCrLf & _
"					`G`.`DescLongEN`                         AS `G_DescLongEN`," & vbCrLf & _
"					`G`.`Orphelin`                           AS `G_Orphelin`," & vbCrLf & _
"					`G`.`CodeCSIO`                           AS `G_CodeCSIO`," & vbCrLf & _
"					`G`.`CustomOrder`                        AS `G_CustomOrder`," & vbCrLf & _
"					`G`.`TauxTaxe`                           AS `G_TauxTaxe`," & vbCrLf & _
"					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & vbCrLf & _
"					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & vbCrLf & _
"					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & vbCrLf & _
"					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & vbCrLf & _
"					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & vbCrLf & _
"					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & vbCrLf & _
"					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & vbCrLf & _
"					`Ci`.`Code`                              AS `Ci_Code`," & vbCrLf & _
"					`Ci`.`Rue`                               AS `Ci_Rue`," & vbCrLf & _
"					`Ci`.`Ville`                             AS `Ci_Ville`," & vbCrLf & _
"					`Ci`.`UpdateDate`                        AS `Ci_UpdateDate`," & vbCrLf & _
"					`M`.`CodeModule`                         AS `M_CodeModule`," & vbCrLf & _
"					`M`.`ModuleStart`                        AS `M_ModuleStart`," & vbCrLf & _
"					`M`.`ModuleEnd`                          AS `M_ModuleEnd`," & vbCrLf & _
"					`DP`.`NoPermi`                           AS `DP_NoPermi`," & vbCrLf & _
"					`DP`.`Code`                              AS `DP_Code`," & vbCrLf & _
"					`DP`.`Nom`                               AS `DP_Nom`," & vbCrLf & _
"					`E`.`PKEmployer`                         AS `E_PKEmployer`," & vbCrLf & _
"					`E`.`Prenom`                             AS `E_Prenom`," & vbCrLf & _
"					`E`.`Nom`                                AS `E_Nom`," & vbCrLf & _
"					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & vbCrLf & _
"					`E`.`EstActif`                           AS `E_EstActif`," & vbCrLf & _
"					`E`.`DroitAdmin`                         AS `E_DroitAdmin`," & vbCrLf & _
"					`E`.`DroitProd`                          AS `E_DroitProd`," & vbCrLf & _
"					`E`.`DroitUtil`                          AS `E_DroitUtil`," & vbCrLf & _
"					`E`.`CodeUtil`                           AS `E_CodeUtil`," & vbCrLf & _
"					`E`.`Password`                           AS `E_Password`," & vbCrLf & _
"					`E`.`Image`                              AS `E_Image`," & vbCrLf & _
"					`E`.`Langue`                             AS `E_Langue`," & vbCrLf & _
"					`E`.`FKCabinet`                          AS `E_FKCabinet`," & vbCrLf & _
"					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"					`E`.`Email`                              AS `E_Email`," & vbCrLf & _
"					`E`.`Telephone`                          AS `E_Telephone`," & vbCrLf & _
"					`E`.`TelBur`                             AS `E_TelBur`," & vbCrLf & _
"					`E`.`TypeEmployer`                       AS `E_TypeEmployer`," & vbCrLf & _
"					`E`.`UpdateDate`                         AS `E_UpdateDate`," & vbCrLf & _
"					`P`.`PKPolice`                           AS `P_PKPolice`," & vbCrLf & _
"					`P`.`PoliceNum`                          AS `P_PoliceNum`," & vbCrLf & _
"					`P`.`FKCabinet`                          AS `P_FKCabinet`," & vbCrLf & _
"					`P`.`FKSuccursales`                      AS `P_FKSuccursales`," & vbCrLf & _
"					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & vbCrLf & _
"					`P`.`FKFicheClient`                      AS `P_FKFicheClient`," & vbCrLf & _
"					`P`.`FKClasse`                           AS `P_FKClasse`," & vbCrLf & _
"					`P`.`FKGenre`                            AS `P_FKGenre`," & vbCrLf & _
"					`P`.`FKModule`                           AS `P_FKModule`," & vbCrLf & _
"					`P`.`FKClient`                           AS `P_FKClient`," & vbCrLf & _
"					`P`.`FKAssure`                           AS `P_FKAssure`," & vbCrLf & _
"					`P`.`FKEmployer`                         AS `P_FKEmployer`," & vbCrLf & _
"					`P`.`FKCie`                              AS `P_FKCie`," & vbCrLf & _
"					`P`.`DateEffective`                      AS `P_DateEffective`," & vbCrLf & _
"					`P`.`DateEcheance`                       AS `P_DateEcheance`," & vbCrLf & _
"					`P`.`DateCreation`                       AS `P_DateCreation`," & vbCrLf & _
"					`P`.`FKMode`                             AS `P_FKMode`," & vbCrLf & _
"					`P`.`Montant`                            AS `P_Montant`," & vbCrLf & _
"					`P`.`PrimeTotal`                         AS `P_PrimeTotal`," & vbCrLf & _
"					`P`.`NonTaxable`                         AS `P_NonTaxable`," & vbCrLf & _
"					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & vbCrLf & _
"					`P`.`Solde`                              AS `P_Solde`," & vbCrLf & _
"					`P`.`Taxe`                               AS `P_Taxe`," & vbCrLf & _
"					`P`.`TaxeTaux`                           AS `P_TaxeTaux`," & vbCrLf & _
"					`P`.`Honoraire`                          AS `P_Honoraire`," & vbCrLf & _
"					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & vbCrLf & _
"					`P`.`CommissionMontant`                  AS `P_CommissionMontant`," & vbCrLf & _
"					`P`.`Notes`                              AS `P_Notes`," & vbCrLf & _
"					`P`.`Groupe`                             AS `P_Groupe`," & vbCrLf & _
"					`P`.`NoPolice`                           AS `P_NoPolice`," & vbCrLf & _
"					`P`.`SoldeTax`                           AS `P_SoldeTax`," & vbCrLf & _
"					`P`.`SoldeHon`                           AS `P_SoldeHon`," & vbCrLf & _
"					`P`.`SoldePrime`                         AS `P_SoldePrime`," & vbCrLf & _
"					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & vbCrLf & _
"					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & vbCrLf & _
"					`P`.`UpdateDate`                         AS `P_UpdateDate`," & vbCrLf & _
"					`P`.`Hon1Type`                           AS `P_Hon1Type`," & vbCrLf & _
"					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & vbCrLf & _
"					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & vbCrLf & _
"					`P`.`Hon1Montant`                        AS `P_Hon1Montant`," & vbCrLf & _
"					`P`.`Hon2Type`                           AS `P_Hon2Type`," & vbCrLf & _
"					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & vbCrLf & _
"					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & vbCrLf & _
"					`P`.`Hon2Montant`                        AS `P_Hon2Montant`," & vbCrLf & _
"					`P`.`Hon3Type`                           AS `P_Hon3Type`," & vbCrLf & _
"					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & vbCrLf & _
"					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & vbCrLf & _
"					`P`.`Hon3Montant`                        AS `P_Hon3Montant`," & vbCrLf & _
"					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & vbCrLf & _
"					`LCSC`.`Code`                            AS `LCSC_Code`," & vbCrLf & _
"					`LCSC`.`SousCode`                        AS `LCSC_SousCode`," & vbCrLf & _
"					`LCSC`.`DescFR`                          AS `LCSC_DescFR`," & vbCrLf & _
"					`LCSC`.`DescEN`                          AS `LCSC_DescEN`," & vbCrLf & _
"					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & vbCrLf & _
"					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & vbCrLf & _
"					`LCSC`.`Actif`                           AS `LCSC_Actif`," & vbCrLf & _
"					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & vbCrLf & _
"					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & vbCrLf & _
"					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`," & vbCrLf & _
"					`LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & vbCrLf & _
"					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`," & vbCrLf & _
"					`F`.`PKFrais`                            AS `F_PKFrais`," & vbCrLf & _
"					`F`.`FKCabinet`                          AS `F_FKCabinet`," & vbCrLf & _
"					`F`.`FKFicheClient`                      AS `F_FKFicheClient`," & vbCrLf & _
"					`F`.`FKPolice`                           AS `F_FKPolice`," & vbCrLf & _
"					`F`.`FKOper`                             AS `F_FKOper`," & vbCrLf & _
"					`F`.`FKFacture`                          AS `F_FKFacture`," & vbCrLf & _
"					`F`.`FKTypeFrais`                        AS `F_FKTypeFrais`," & vbCrLf & _
"					`F`.`Montant`                            AS `F_Montant`," & vbCrLf & _
"					`F`.`Pourcent`                           AS `F_Pourcent`," & vbCrLf & _
"					`F`.`Taxe`                               AS `F_Taxe`," & vbCrLf & _
"					`F`.`DateEff`                            AS `F_DateEff`"";" & vbCrLf & _
"" & vbCrLf & _
"SET pRequete ="" FROM   `Operation` `O`" & vbCrLf & _
"				LEFT JOIN `Succursales` `S`" & vbCrLf & _
"				  ON `S`.`ID` = `O`.`FKSuccursale`" & vbCrLf & _
"				LEFT JOIN `Cabinets` `C`" & vbCrLf & _
"				  ON `O`.`FKCabinet` = `C`.`ID` " & vbCrLf & _
"				JOIN `Polices` `P`" & vbCrLf & _
"				  ON `P`.`PoliceNum` = `O`.`FkPolice`" & vbCrLf & _
"				  AND `P`.`FKFicheClient` = `O`.`FKClient`" & vbCrLf & _
"				LEFT JOIN `Clients` `Cli`" & vbCrLf & _
"				  ON `Cli`.`PKClient` = `P`.`FKClient` " & vbCrLf & _
"				LEFT JOIN `Clients` `Ass`" & vbCrLf & _
"				  ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf & _
"				JOIN `Classes` `Cl`" & vbCrLf & _
"				  ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf & _
"				JOIN `Genres` `G`" & vbCrLf & _
"				  ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"				JOIN `CieDetails` `Ci`" & vbCrLf & _
"				  ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf & _
"				JOIN `Modules` `M`" & vbCrLf & _
"				  ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf & _
"				LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf & _
"				  ON `DP`.`FKEmployer` = `O`.`PkProducteur` " & vbCrLf & _
"				  AND `DP`.`FKCabinet` = `O`.`FKCabinet` " & vbCrLf & _
"				  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale` " & vbCrLf & _
"				  AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf & _
"				JOIN `Employers` `E`" & vbCrLf & _
"				  ON `E`.`PKEmployer` = `O`.`PKUser`" & vbCrLf & _
"				JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf & _
"				  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`  " & vbCrLf & _
"				LEFT JOIN `Frais` F " & vbCrLf & _
"				  ON O.`PkOperation`=F.`FKOper`"";" & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN " & vbCrLf & _
"		SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	ELSE " & vbCrLf & _
"		SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	END IF;" & vbCrLf & _
"" & vbCrLf & _
"	PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the routine. Because DroitProducteurs is a LEFT JOIN here, an Operation row
        ' whose PkProducteur has no DroitProducteurs row for its FKCabinet, FKSuccursale and
        ' FKModule stays in the result, with DP_NoPermi, DP_Code and DP_Nom NULL.
        ' SP_V_OperationDetail drops that same row.
        AddToDictio("SP_V_OperationDetailFraisDiver", R)

        ' SP_V_OperationInteret
        R = New mEvroren.Routine
        ' False as in the other blocks.
        R.ChangeTab = False
        ' Same stored-procedure type. The default columns follow SP_V_OperationDetail except for a
        ' wider Ci_ set.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. OI (OperationInterest) can be referenced in pChamps, pWhere,
        ' pGroup and pOrder along with the usual operation aliases.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The joins match SP_V_OperationDetail, DroitProducteurs inner join included, plus LEFT
        ' JOIN OperationInterest OI on OI.FKOper = O.PKOperation. MySQL column names are
        ' case-insensitive, so PKOperation and PkOperation name the same column. No OI column is
        ' in the defaults, so OI values come back only through pChamps, yet each matching OI row
        ' repeats the Operation row. The Ci_ list adds the address, contact, CodeGL, PersAutSAAQ
        ' and Tax columns of CieDetails and leaves out Ci_UpdateDate.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"" & vbCrLf & _
"DECLARE pRequete TEXT;" & vbCrLf & _
"DECLARE pChampsDefault TEXT;" & vbCrLf & _
"" & vbCrLf & _
"SET pChampsDefault =""`O`.`PkOperation`                        AS `O_PkOperation`," & vbCrLf & _
"					`O`.`FKSuccursale`                       AS `O_FKSuccursale`," & vbCrLf & _
"					`O`.`FKCabinet`                          AS `O_FKCabinet`," & vbCrLf & _
"					`O`.`FKClient`                           AS `O_FKClient`," & vbCrLf & _
"					`O`.`FKClasse`                           AS `O_FKClasse`," & vbCrLf & _
"					`O`.`FKGenre`                            AS `O_FKGenre`," & vbCrLf & _
"					`O`.`FKCie`                              AS `O_FKCie`," & vbCrLf & _
"					`O`.`FkPolice`                           AS `O_FkPolice`," & vbCrLf & _
"					`O`.`NumOperation`                       AS `O_NumOperation`," & vbCrLf & _
"					`O`.`FKModule`                           AS `O_FKModule`," & vbCrLf & _
"					`O`.`TypePol`                            AS `O_TypePol`," & vbCrLf & _
"					`O`.`NoIARD`                             AS `O_NoIARD`," & vbCrLf & _
"					`O`.`NoFacture`                          AS `O_NoFacture`," & vbCrLf & _
"					`O`.`DateOp`                             AS `O_DateOp`," & vbCrLf & _
"					`O`.`DateEff`                            AS `O_DateEff`," & vbCrLf & _
"					`O`.`DatePeriode`                        AS `O_DatePeriode`," & vbCrLf & _
"					`O`.`Code`                               AS `O_Code`," & vbCrLf & _
"					`O`.`SousCode`                           AS `O_SousCode`," & vbCrLf & _
"					`O`.`MontantBrut`                        AS `O_MontantBrut`," & vbCrLf & _
"					`O`.`MontantComiComp`                    AS `O_MontantComiComp`," & vbCrLf & _
"					`O`.`TauxComiComp`                       AS `O_TauxComiComp`," & vbCrLf & _
"					`O`.`NonTaxable`                         AS `O_NonTaxable`," & vbCrLf & _
"					`O`.`MontantTaxe`                        AS `O_MontantTaxe`," & vbCrLf & _
"					`O`.`TauxTaxe`                           AS `O_TauxTaxe`," & vbCrLf & _
"					`O`.`PkProducteur`                       AS `O_PkProducteur`," & vbCrLf & _
"					`O`.`TauxComiProd`                       AS `O_TauxComiProd`," & vbCrLf & _
"					`O`.`MontantComiProd`                    AS `O_MontantComiProd`," & vbCrLf & _
"					`O`.`PKUser`                             AS `O_PKUser`," & vbCrLf & _
"					`O`.`TauxComiUser`                       AS `O_TauxComiUser`," & vbCrLf & _
"					`O`.`MontantComiUser`                    AS `O_MontantComiUser`," & vbCrLf & _
"					`O`.`RaisonCode`                         AS `O_RaisonCode`," & vbCrLf & _
"					`O`.`RaisonDesc`                         AS `O_RaisonDesc`," & vbCrLf & _
"					`O`.`Honoraire`                          AS `O_Honoraire`," & vbCrLf & _
"					`O`.`Hon1Type`                           AS `O_Hon1Type`," & vbCrLf & _
"					`O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," & vbCrLf & _
"					`O`.`Hon1Montant`                        AS `O_Hon1Montant`," & vbCrLf & _
"					`O`.`Hon2Type`                           AS `O_Hon2Type`," & vbCrLf & _
"					`O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," & vbCrLf & _
"					`O`.`Hon2Montant`                        AS `O_Hon2Montant`," & vbCrLf & _
"					`O`.`Hon3Type`                           AS `O_Hon3Type`," & vbCrLf & _
"					`O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," & vbCrLf & _
"					`O`.`Hon3Montant`                        AS `O_Hon3Montant`," & vbCrLf & _
"					`O`.`FDMontant`                          AS `O_FDMontant`," & vbCrLf & _
"					`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," & vbCrLf & _
"					`O`.`Reference`                          AS `O_Reference`," & vbCrLf & _
"					`O`.`FkDownload`                         AS `O_FkDownload`," & vbCrLf & _
"					`O`.`UpdateDate`                         AS `O_UpdateDate`," & vbCrLf & _
"					`C`.`NomCourtFR`                         AS `C_NomCourtFR`," & vbCrLf & _
"					`C`.`NomCourtEN`                         AS `C_NomCourtEN`," & vbCrLf & _
"					`C`.`NomLongFR`                          AS `C_NomLongFR`," & vbCrLf & _
"					`C`.`NomLongEN`                          AS `C_NomLongEN`," & vbCrLf & _
"					`C`.`Adresse1`                           AS `C_Adresse1`," & vbCrLf & _
"					`C`.`Adresse2`                           AS `C_Adresse2`," & vbCrLf & _
"					`C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," & vbCrLf & _
"					`C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," & vbCrLf & _
"					`C`.`TelBurreau`                         AS `C_TelBurreau`," & vbCrLf & _
"					`C`.`TelFax`                             AS `C_TelFax`," & vbCrLf & _
"					`C`.`TelSansFrais`                       AS `C_TelSansFrais`," & vbCrLf & _
"					`C`.`Courriel`                           AS `C_Courriel`," & vbCrLf & _
"					`C`.`Website`                            AS `C_Website`," & vbCrLf & _
"					`S`.`NomCourtFR`                         AS `S_NomCourtFR`," & vbCrLf & _
"					`S`.`NomCourtEN`                         AS `S_NomCourtEN`," & vbCrLf & _
"					`S`.`NomLongFR`                          AS `S_NomLongFR`," & vbCrLf & _
"					`S`.`NomLongEN`                          AS `S_NomLongEN`," & vbCrLf & _
"					`S`.`Adresse1`                           AS `S_Adresse1`," & vbCrLf & _
"					`S`.`Adresse2`                           AS `S_Adresse2`," & vbCrLf & _
"					`S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," & vbCrLf & _
"					`S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," & vbCrLf & _
"					`S`.`TelBurreau`                         AS `S_TelBurreau`," & vbCrLf & _
"					`S`.`TelFax`                             AS `S_TelFax`," & vbCrLf & _
"					`S`.`TelSansFrais`                       AS `S_TelSansFrais`," & vbCrLf & _
"					`S`.`Courriel`                           AS `S_Courriel`," & vbCrLf & _
"					`S`.`Website`                            AS `S_Website`," & vbCrLf & _
"					`S`.`Code`                               AS `S_Code`," & vbCrLf & _
"					`S`.`CodeGL`                             AS `S_CodeGL`," & vbCrLf & _
"					`S`.`Proprietaire`                       AS `S_Proprietaire`," & vbCrLf & _
"					`S`.`TauxInteret`                        AS `S_TauxInteret`," & vbCrLf & _
"					`Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," & vbCrLf & _
"					`Cli`.`TypeClient`                       AS `Cli_TypeClient`," & vbCrLf & _
"					`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," & vbCrLf & _
"					`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," & vbCrLf & _
"					`Cli`.`NomSalut`                         AS `Cli_NomSalut`," & vbCrLf & _
"					`Cli`.`Nom`                              AS `Cli_Nom`," & vbCrLf & _
"					`Cli`.`Prenom`                           AS `Cli_Prenom`," & vbCrLf & _
"					CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," & vbCrLf & _
"					`Cli`.`TelCell`                          AS `Cli_TelCell`," & vbCrLf & _
"					`Cli`.`TelTrav`                          AS `Cli_TelTrav`," & vbCrLf & _
"					`Cli`.`Telephone`                        AS `Cli_Telephone`," & vbCrLf & _
"					`Cli`.`Sexe`                             AS `Cli_Sexe`," & vbCrLf & _
"					`Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," & vbCrLf & _
"					`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," & vbCrLf & _
"					`Cli`.`Occupation`                       AS `Cli_Occupation`," & vbCrLf & _
"					`Cli`.`Employeur`                        AS `Cli_Employeur`," & vbCrLf & _
"					`Cli`.`Adresse`                          AS `Cli_Adresse`," & vbCrLf & _
"					`Cli`.`Rue`                              AS `Cli_Rue`," & vbCrLf & _
"					`Cli`.`App`                              AS `Cli_App`," & vbCrLf & _
"					`Cli`.`Ville`                            AS `Cli_Ville`," & vbCrLf & _
"					`Cli`.`CodePostal`                       AS `Cli_CodePostal`," & vbCrLf & _
"					`Cli`.`Province`                         AS `Cli_Province`," & vbCrLf & _
"					`Cli`.`Pays`                             AS `Cli_Pays`," & vbCrLf & _
"					`Cli`.`Courriel`                         AS `Cli_Courriel`," & vbCrLf & _
"					`Cli`.`Antecedents`                      AS `Cli_Antecedents`," & vbCrLf & _
"					`Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," & vbCrLf & _
"					`Cli`.`Contrat`                          AS `Cli_Contrat`," & vbCrLf & _
"					`Cli`.`ContratNote`                      AS `Cli_ContratNote`," & vbCrLf & _
"					`Cli`.`Annule`                           AS `Cli_Annule`," & vbCrLf & _
"					`Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," & vbCrLf & _
"					`Cli`.`Consentement`                     AS `Cli_Consentement`," & vbCrLf & _
"					`Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & vbCrLf & _
"					`Cli`.`AttDe`                            AS `Cli_AttDe`," & vbCrLf & _
"					`Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & vbCrLf & _
"					`Ass`.`TypeClient`                       AS `Ass_TypeClient`," & vbCrLf & _
"					`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & vbCrLf & _
"					`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & vbCrLf & _
"					`Ass`.`NomSalut`                         AS `Ass_NomSalut`," & vbCrLf & _
"					`Ass`.`Nom`                              AS `Ass_Nom`," & vbCrLf & _
"					`Ass`.`Prenom`                           AS `Ass_Prenom`," & vbCrLf & _
"					CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & vbCrLf & _
"					`Ass`.`TelCell`                          AS `Ass_TelCell`," & vbCrLf & _
"					`Ass`.`TelTrav`                          AS `Ass_TelTrav`," & vbCrLf & _
"					`Ass`.`Telephone`                        AS `Ass_Telephone`," & vbCrLf & _
"					`Ass`.`Sexe`                             AS `Ass_Sexe`," & vbCrLf & _
"					`Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & vbCrLf & _
"					`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & vbCrLf & _
"					`Ass`.`Occupation`                       AS `Ass_Occupation`," & vbCrLf & _
"					`Ass`.`Employeur`                        AS `Ass_Employeur`," & vbCrLf & _
"					`Ass`.`Adresse`                          AS `Ass_Adresse`," & vbCrLf & _
"					`Ass`.`Rue`                              AS `Ass_Rue`," & vbCrLf & _
"					`Ass`.`App`                              AS `Ass_App`," & vbCrLf & _
"					`Ass`.`Ville`                            AS `Ass_Ville`," & vbCrLf & _
"					`Ass`.`CodePostal`                       AS `Ass_CodePostal`," & vbCrLf & _
"					`Ass`.`Province`                         AS `Ass_Province`," & vbCrLf & _
"					`Ass`.`Pays`                             AS `Ass_Pays`," & vbCrLf & _
"					`Ass`.`Courriel`                         AS `Ass_Courriel`," & vbCrLf & _
"					`Ass`.`Antecedents`                      AS `Ass_Antecedents`," & vbCrLf & _
"					`Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & vbCrLf & _
"					`Ass`.`Contrat`                          AS `Ass_Contrat`," & vbCrLf & _
"					`Ass`.`ContratNote`                      AS `Ass_ContratNote`," & vbCrLf & _
"					`Ass`.`Annule`                           AS `Ass_Annule`," & vbCrLf & _
"					`Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & vbCrLf & _
"					`Ass`.`Consentement`                     AS `Ass_Consentement`," & vbCrLf & _
"					`Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & vbCrLf & _
"					`Ass`.`AttDe`                            AS `Ass_AttDe`," & vbCrLf & _
"					`Cl`.`Classe`                            AS `Cl_Classe`," & vbCrLf & _
"					`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & vbCrLf & _
"					`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & vbCrLf & _
"					`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & vbCrLf & _
"					`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & vbCrLf & _
"					`Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & vbCrLf & _
"					`Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & vbCrLf & _
"					`G`.`Classe`                             AS `G_Classe`," & vbCrLf & _
"					`G`.`Genre`                              AS `G_Genre`," & vbCrLf & _
"					`G`.`DescCourtFR`                        AS `G_DescCourtFR`," & vbCrLf & _
"					`G`.`DescCourtEN`                        AS `G_DescCourtEN`," & vbCrLf & _
"					`G`.`DescLongFR`                         AS `G_DescLongFR`," & vbCrLf & _
"					`G`.`DescLongEN`                         AS `G_DescLongEN`," & vbCrLf & _
"					`G`.`Orphelin`                           AS `G_Orphelin`," & vbCrLf & _
"					`G`.`CodeCSIO`                           AS `G_CodeCSIO`," & vbCrLf & _
"					`G`.`CustomOrder`                        AS `G_CustomOrder`," & vbCrLf & _
"					`G`.`TauxTaxe`                           AS `G_TauxTaxe`," & vbCrLf & _
"					`G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & vbCrLf & _
"					`Ci`.`FKCie`                             AS `Ci_FKCie`," & vbCrLf & _
"					`Ci`.`FKMode`                            AS `Ci_FKMode`," & vbCrLf & _
"					`Ci`.`FKLangue`                          AS `Ci_FKLangue`," & vbCrLf & _
"					`Ci`.`FKRegroupementDeCies`              AS `Ci_FKRegroupementDeCies`," & vbCrLf & _
"					`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & vbCrLf & _
"					`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & vbCrLf & _
"					`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & vbCrLf & _
"					`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & vbCrLf & _
"					`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & vbCrLf & _
"					`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & vbCrLf & _
"					`Ci`.`Code`                              AS `Ci_Code`," & vbCrLf & _
"					`Ci`.`CodeAgent`                         AS `Ci_CodeAgent`," & vbCrLf & _
"					`Ci`.`Rue`                               AS `Ci_Rue`," & vbCrLf & _
"					`Ci`.`Ville`                             AS `Ci_Ville`," & vbCrLf & _
"					`Ci`.`CPPostal`                          AS `Ci_CPPostal`," & vbCrLf & _
"					`Ci`.`App`                               AS `Ci_App`," & vbCrLf & _
"					`Ci`.`Province`                          AS `Ci_Province`," & vbCrLf & _
"					`Ci`.`RueSec`                            AS `Ci_RueSec`," & vbCrLf & _
"					`Ci`.`VilleSec`                          AS `Ci_VilleSec`," & vbCrLf & _
"					`Ci`.`CPPostalSec`                       AS `Ci_CPPostalSec`," & vbCrLf & _
"					`Ci`.`AppSec`                            AS `Ci_AppSec`," & vbCrLf & _
"					`Ci`.`ProvinceSec`                       AS `Ci_ProvinceSec`," & vbCrLf & _
"					`Ci`.`BrovadaNexCenter`                  AS `Ci_BrovadaNexCenter`," & vbCrLf & _
"					`Ci`.`AddSecondEmail`                    AS `Ci_AddSecondEmail`," & vbCrLf & _
"					`Ci`.`AddSecondFax`                      AS `Ci_AddSecondFax`," & vbCrLf & _
"					`Ci`.`AddSecondTel`                      AS `Ci_AddSecondTel`," & vbCrLf & _
"					`Ci`.`SinEmail`                          AS `Ci_SinEmail`," & vbCrLf & _
"					`Ci`.`SinFax`                            AS `Ci_SinFax`," & vbCrLf & _
"					`Ci`.`SinTel`                            AS `Ci_SinTel`," & vbCrLf & _
"					`Ci`.`SousEmail`                         AS `Ci_SousEmail`," & vbCrLf & _
"					`Ci`.`SousFax`                           AS `Ci_SousFax`," & vbCrLf & _
"					`Ci`.`SousTel`                           AS `Ci_SousTel`," & vbCrLf & _
"					`Ci`.`AdminEmail`                        AS `Ci_AdminEmail`," & vbCrLf & _
"					`Ci`.`AdminFax`                          AS `Ci_AdminFax`," & vbCrLf & _
"					`Ci`.`AdminTel`                          AS `Ci_AdminTel`," & vbCrLf & _
"					`Ci`.`CodeGL`                            AS `Ci_CodeGL`," & vbCrLf & _
"					`Ci`.`PersAutSAAQ`                       AS `Ci_PersAutSAAQ`," & vbCrLf & _
"					`Ci`.`Tax`                               AS `Ci_Tax`," & vbCrLf & _
"					`M`.`CodeModule`                         AS `M_CodeModule`," & vbCrLf & _
"					`M`.`ModuleStart`                        AS `M_ModuleStart`," & vbCrLf & _
"					`M`.`ModuleEnd`                          AS `M_ModuleEnd`," & vbCrLf & _
"					`DP`.`NoPermi`                           AS `DP_NoPermi`," & vbCrLf & _
"					`DP`.`Code`                              AS `DP_Code`," & vbCrLf & _
"					`DP`.`Nom`                               AS `DP_Nom`," & vbCrLf & _
"					`E`.`PKEmployer`                         AS `E_PKEmployer`," & vbCrLf & _
"					`E`.`Prenom`                             AS `E_Prenom`," & vbCrLf & _
"					`E`.`Nom`                                AS `E_Nom`," & vbCrLf & _
"					CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & vbCrLf & _
"					`E`.`EstActif`                           AS `E_EstActif`," & vbCrLf & _
"					`E`.`DroitAdmin`                         AS `E_DroitAdmin`," & vbCrLf & _
"					`E`.`DroitProd`                          AS `E_DroitProd`," & vbCrLf & _
"					`E`.`DroitUtil`                          AS `E_DroitUtil`," & vbCrLf & _
"					`E`.`CodeUtil`                           AS `E_CodeUtil`," & vbCrLf & _
"					`E`.`Password`                           AS `E_Password`," & vbCrLf & _
"					`E`.`Image`                              AS `E_Image`," & vbCrLf & _
"					`E`.`Langue`                             AS `E_Langue`," & vbCrLf & _
"					`E`.`FKCabinet`                          AS `E_FKCabinet`," & vbCrLf & _
"					`E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"					`E`.`Email`                              AS `E_Email`," & vbCrLf & _
"					`E`.`Telephone`                          AS `E_Telephone`," & vbCrLf & _
"					`E`.`TelBur`                             AS `E_TelBur`," & vbCrLf & _
"					`E`.`TypeEmployer`                       AS `E_TypeEmployer`," & vbCrLf & _
"					`E`.`UpdateDate`                         AS `E_UpdateDate`," & vbCrLf & _
"					`P`.`PKPolice`                           AS `P_PKPolice`," & vbCrLf & _
"					`P`.`PoliceNum`                          AS `P_PoliceNum`," & vbCrLf & _
"					`P`.`FKCabinet`                          AS `P_FKCabinet`," & vbCrLf & _
"					`P`.`FKSuccursales`                      AS `P_FKSuccursales`," & vbCrLf & _
"					`P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & vbCrLf & _
"					`P`.`FKFicheClient`                      AS `P_FKFicheClient`," & vbCrLf & _
"					`P`.`FKClasse`                           AS `P_FKClasse`," & vbCrLf & _
"					`P`.`FKGenre`                            AS `P_FKGenre`," & vbCrLf & _
"					`P`.`FKModule`                           AS `P_FKModule`," & vbCrLf & _
"					`P`.`FKClient`                           AS `P_FKClient`," & vbCrLf & _
"					`P`.`FKAssure`                           AS `P_FKAssure`," & vbCrLf & _
"					`P`.`FKEmployer`                         AS `P_FKEmployer`," & vbCrLf & _
"					`P`.`FKCie`                              AS `P_FKCie`," & vbCrLf & _
"					`P`.`DateEffective`                      AS `P_DateEffective`," & vbCrLf & _
"					`P`.`DateEcheance`                       AS `P_DateEcheance`," & vbCrLf & _
"					`P`.`DateCreation`                       AS `P_DateCreation`," & vbCrLf & _
"					`P`.`FKMode`                             AS `P_FKMode`," & vbCrLf & _
"					`P`.`Montant`                            AS `P_Montant`," & vbCrLf & _
"					`P`.`PrimeTotal`                         AS `P_PrimeTotal`," & vbCrLf & _
"					`P`.`NonTaxable`                         AS `P_NonTaxable`," & vbCrLf & _
"					`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & vbCrLf & _
"					`P`.`Solde`                              AS `P_Solde`," & vbCrLf & _
"					`P`.`Taxe`                               AS `P_Taxe`," & vbCrLf & _
"					`P`.`TaxeTaux`                           AS `P_TaxeTaux`," & vbCrLf & _
"					`P`.`Honoraire`                          AS `P_Honoraire`," & vbCrLf & _
"					`P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & vbCrLf & _
"					`P`.`CommissionMontant`                  AS `P_CommissionMontant`," & vbCrLf & _
"					`P`.`Notes`                              AS `P_Notes`," & vbCrLf & _
"					`P`.`Groupe`                             AS `P_Groupe`," & vbCrLf & _
"					`P`.`NoPolice`                           AS `P_NoPolice`," & vbCrLf & _
"					`P`.`SoldeTax`                           AS `P_SoldeTax`," & vbCrLf & _
"					`P`.`SoldeHon`                           AS `P_SoldeHon`," & vbCrLf & _
"					`P`.`SoldePrime`                         AS `P_SoldePrime`," & vbCrLf & _
"					`P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & vbCrLf & _
"					`P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & vbCrLf & _
"					`P`.`UpdateDate`                         AS `P_UpdateDate`," & vbCrLf & _
"					`P`.`Hon1Type`                           AS `P_Hon1Type`," & vbCrLf & _
"					`P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & vbCrLf & _
"					`P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & vbCrLf & _
"					`P`.`Hon1Montant`                        AS `P_Hon1Montant`," & vbCrLf & _
"					`P`.`Hon2Type`                           AS `P_Hon2Type`," & vbCrLf & _
"					`P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & vbCrLf & _
"					`P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & vbCrLf & _
"					`P`.`Hon2Montant`                        AS `P_Hon2Montant`," & vbCrLf & _
"					`P`.`Hon3Type`                           AS `P_Hon3Type`," & vbCrLf & _
"					`P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & vbCrLf & _
"					`P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & vbCrLf & _
"					`P`.`Hon3Montant`                        AS `P_Hon3Montant`," & vbCrLf & _
"					`LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & vbCrLf & _
"					`LCSC`.`Code`                            AS `LCSC_Code`," & vbCrLf & _
"					`LCSC`.`SousCode`                        AS `LCSC_SousCode`," & vbCrLf & _
"					`LCSC`.`DescFR`                          AS `LCSC_DescFR`," & vbCrLf & _
"					`LCSC`.`DescEN`                          AS `LCSC_DescEN`," & vbCrLf & _
"					`LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & vbCrLf & _
"					`LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & vbCrLf & _
"					`LCSC`.`Actif`                           AS `LCSC_Actif`," & vbCrLf & _
"					`LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & vbCrLf & _
"					`LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & vbCrLf & _
"					`LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`," & vbCrLf & _
"					`LCSC`.`GroupeDescEN`					 AS `LCSC_GroupeDescEN`," & vbCrLf & _
"					`LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";" & vbCrLf & _
"" & vbCrLf & _
"SET pRequete = ""FROM `Operation` `O`" & vbCrLf & _
"				LEFT JOIN `Succursales` `S`" & vbCrLf & _
"				  ON `S`.`ID` = `O`.`FKSuccursale`" & vbCrLf & _
"				LEFT JOIN `Cabinets` `C`" & vbCrLf & _
"				  ON `O`.`FKCabinet` = `C`.`ID`" & vbCrLf & _
"				JOIN `Polices` `P`" & vbCrLf & _
"				  ON `P`.`PoliceNum` = `O`.`FkPolice`" & vbCrLf & _
"				  AND  `P`.`FKFicheClient` = `O`.`FKClient` " & vbCrLf & _
"				LEFT JOIN `Clients` `Cli`" & vbCrLf & _
"				  ON `Cli`.`PKClient` = `P`.`FKClient`" & vbCrLf & _
"				LEFT JOIN `Clients` `Ass`" & vbCrLf & _
"				  ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf & _
"				JOIN `Classes` `Cl`" & vbCrLf & _
"				  ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf & _
"				JOIN `Genres` `G`" & vbCrLf & _
"				  ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"				JOIN `CieDetails` `Ci`" & vbCrLf & _
"				  ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf & _
"				JOIN `Modules` `M`" & vbCrLf & _
"				  ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf & _
"				JOIN `DroitProducteurs` `DP`" & vbCrLf & _
"				  ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & vbCrLf & _
"				  AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & vbCrLf & _
"				  AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & vbCrLf & _
"				  AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf & _
"				JOIN `Employers` `E`" & vbCrLf & _
"				  ON `E`.`PKEmployer` = `O`.`PKUser` " & vbCrLf & _
"				JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf & _
"				  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`" & vbCrLf & _
"				LEFT JOIN OperationInterest AS OI " & vbCrLf & _
"				  ON OI.FKOper = O.PKOperation"";" & vbCrLf & _
"" & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN " & vbCrLf & _
"		SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	ELSE " & vbCrLf & _
"		SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	END IF;" & vbCrLf & _
"" & vbCrLf & _
"	PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the routine. With a blank pChamps, an Operation row with two OperationInterest
        ' rows still comes back twice with identical columns. A caller wanting one row per
        ' operation has to supply pChamps or pGroup accordingly.
        AddToDictio("SP_V_OperationInteret", R)

        ' SP_V_SommaireProductionAssureur
        R = New mEvroren.Routine
        ' False, like every routine in this method.
        R.ChangeTab = False
        ' Same stored-procedure type. This body alone writes its IF test and SELECT prefix with
        ' single-quoted literals, which gives the same query text as the double-quoted form
        ' elsewhere.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. Besides the usual operation aliases, pChamps and pWhere can
        ' reach LCP and the VMTF columns MtFDAutre, MtFDCabinet, MtFDProd, MtFDUtil, MtFDCie and
        ' MtFDTotal.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Adds LEFT JOIN LstCommissionPaye LCP on O.FKLstCommissionPaye, and a derived table VMTF.
        ' VMTF sums Frais Montant per FKFicheClient and FKOper into buckets by FKType (0 or NULL,
        ' 1 to 5) plus a total. Its inner WHERE FKType = 4 keeps only type-4 rows before grouping.
        ' So Frais of 30 (type 4) and 20 (type 1) on one operation give MtFDCie 30, MtFDTotal 30
        ' and 0 in every other bucket, and Frais with no FraisDivers match are excluded too.
        ' Neither LCP nor VMTF feeds the default columns.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"     DECLARE pRequete TEXT;" & vbCrLf & _
"     DECLARE pChampsDefault TEXT;" & vbCrLf & _
"     SET pChampsDefault =""`O`.`PkOperation`  AS `O_PkOperation`," & vbCrLf & _
"     `O`.`FKSuccursale`                       AS `O_FKSuccursale`," & vbCrLf & _
"     `O`.`FKCabinet`                          AS `O_FKCabinet`," & vbCrLf & _
"     `O`.`FKClient`                           AS `O_FKClient`," & vbCrLf & _
"     `O`.`FKClasse`                           AS `O_FKClasse`," & vbCrLf & _
"     `O`.`FKGenre`                            AS `O_FKGenre`," & vbCrLf & _
"     `O`.`FKCie`                              AS `O_FKCie`," & vbCrLf & _
"     `O`.`FkPolice`                           AS `O_FkPolice`," & vbCrLf & _
"     `O`.`NumOperation`                       AS `O_NumOperation`," & vbCrLf & _
"     `O`.`FKModule`                           AS `O_FKModule`," & vbCrLf & _
"     `O`.`TypePol`                            AS `O_TypePol`," & vbCrLf & _
"     `O`.`NoIARD`                             AS `O_NoIARD`," & vbCrLf & _
"     `O`.`NoFacture`                          AS `O_NoFacture`," & vbCrLf & _
"     `O`.`DateOp`                             AS `O_DateOp`," & vbCrLf & _
"     `O`.`DateEff`                            AS `O_DateEff`," & vbCrLf & _
"     `O`.`DatePeriode`                        AS `O_DatePeriode`," & vbCrLf & _
"     `O`.`Code`                               AS `O_Code`," & vbCrLf & _
"     `O`.`SousCode`                           AS `O_SousCode`," & vbCrLf & _
"     `O`.`MontantBrut`                        AS `O_MontantBrut`," & vbCrLf & _
"     `O`.`MontantComiComp`                    AS `O_MontantComiComp`," & vbCrLf & _
"     `O`.`TauxComiComp`                       AS `O_TauxComiComp`," & vbCrLf & _
"     `O`.`NonTaxable`                         AS `O_NonTaxable`," & vbCrLf & _
"     `O`.`MontantTaxe`                        AS `O_MontantTaxe`," & vbCrLf & _
"     `O`.`TauxTaxe`                           AS `O_TauxTaxe`," & vbCrLf & _
"     `O`.`PkProducteur`                       AS `O_PkProducteur`," & vbCrLf & _
"     `O`.`TauxComiProd`                       AS `O_TauxComiProd`," & vbCrLf & _
"     `O`.`MontantComiProd`                    AS `O_MontantComiProd`," & vbCrLf & _
"     `O`.`PKUser`                             AS `O_PKUser`," & vbCrLf & _
"     `O`.`TauxComiUser`                       AS `O_TauxComiUser`," & vbCrLf & _
"     `O`.`MontantComiUser`                    AS `O_MontantComiUser`," & vbCrLf & _
"     `O`.`RaisonCode`                         AS `O_RaisonCode`," & vbCrLf & _
"     `O`.`RaisonDesc`                         AS `O_RaisonDesc`," & vbCrLf & _
"     `O`.`Honoraire`                          AS `O_Honoraire`," & vbCrLf & _
"     `O`.`Hon1Type`                           AS `O_Hon1Type`," & vbCrLf & _
"     `O`.`Hon1TauxTaxe`                       AS `O_Hon1TauxTaxe`," & vbCrLf & _
"     `O`.`Hon1Montant`                        AS `O_Hon1Montant`," & vbCrLf & _
"     `O`.`Hon2Type`                           AS `O_Hon2Type`," & vbCrLf & _
"     `O`.`Hon2TauxTaxe`                       AS `O_Hon2TauxTaxe`," & vbCrLf & _
"     `O`.`Hon2Montant`                        AS `O_Hon2Montant`," & vbCrLf & _
"     `O`.`Hon3Type`                           AS `O_Hon3Type`," & vbCrLf & _
"     `O`.`Hon3TauxTaxe`                       AS `O_Hon3TauxTaxe`," & vbCrLf & _
"     `O`.`Hon3Montant`                        AS `O_Hon3Montant`," & vbCrLf & _
"     `O`.`FDMontant`                          AS `O_FDMontant`," & vbCrLf & _
"     `O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`," & vbCrLf & _
"     `O`.`Reference`                          AS `O_Reference`," & vbCrLf & _
"     `O`.`FkDownload`                         AS `O_FkDownload`," & vbCrLf & _
"     `O`.`UpdateDate`                         AS `O_UpdateDate`," & vbCrLf & _
"     `C`.`NomCourtFR`                         AS `C_NomCourtFR`," & vbCrLf & _
"     `C`.`NomCourtEN`                         AS `C_NomCourtEN`," & vbCrLf & _
"     `C`.`NomLongFR`                          AS `C_NomLongFR`," & vbCrLf & _
"     `C`.`NomLongEN`                          AS `C_NomLongEN`," & vbCrLf & _
"     `C`.`Adresse1`                           AS `C_Adresse1`," & vbCrLf & _
"     `C`.`Adresse2`                           AS `C_Adresse2`," & vbCrLf & _
"     `C`.`MsgEnTeteFR`                        AS `C_MsgEnTeteFR`," & vbCrLf & _
"     `C`.`MsgEnTeteEN`                        AS `C_MsgEnTeteEN`," & vbCrLf & _
"     `C`.`TelBurreau`                         AS `C_TelBurreau`," & vbCrLf & _
"     `C`.`TelFax`                             AS `C_TelFax`," & vbCrLf & _
"     `C`.`TelSansFrais`                       AS `C_TelSansFrais`," & vbCrLf & _
"     `C`.`Courriel`                           AS `C_Courriel`," & vbCrLf & _
"     `C`.`Website`                            AS `C_Website`," & vbCrLf & _
"     `S`.`NomCourtFR`                         AS `S_NomCourtFR`," & vbCrLf & _
"     `S`.`NomCourtEN`                         AS `S_NomCourtEN`," & vbCrLf & _
"     `S`.`NomLongFR`                          AS `S_NomLongFR`," & vbCrLf & _
"     `S`.`NomLongEN`                          AS `S_NomLongEN`," & vbCrLf & _
"     `S`.`Adresse1`                           AS `S_Adresse1`," & vbCrLf & _
"     `S`.`Adresse2`                           AS `S_Adresse2`," & vbCrLf & _
"     `S`.`MsgEnTeteFR`                        AS `S_MsgEnTeteFR`," & vbCrLf & _
"     `S`.`MsgEnTeteEN`                        AS `S_MsgEnTeteEN`," & vbCrLf & _
"     `S`.`TelBurreau`                         AS `S_TelBurreau`," & vbCrLf & _
"     `S`.`TelFax`                             AS `S_TelFax`," & vbCrLf & _
"     `S`.`TelSansFrais`                       AS `S_TelSansFrais`," & vbCrLf & _
"     `S`.`Courriel`                           AS `S_Courriel`," & vbCrLf & _
"     `S`.`Website`                            AS `S_Website`," & vbCrLf & _
"     `S`.`Code`                               AS `S_Code`," & vbCrLf & _
"     `S`.`CodeGL`                             AS `S_CodeGL`," & vbCrLf & _
"     `S`.`Proprietaire`                       AS `S_Proprietaire`," & vbCrLf & _
"     `S`.`TauxInteret`                        AS `S_TauxInteret`," & vbCrLf & _
"     `Cli`.`FKCategorie`                      AS `Cli_FKCategorie`," & vbCrLf & _
"     `Cli`.`TypeClient`                       AS `Cli_TypeClient`," & vbCrLf & _
"     `Cli`.`CodeSalut`                        AS `Cli_CodeSalut`," & vbCrLf & _
"     `Cli`.`CodeStatut`                       AS `Cli_CodeStatut`," & vbCrLf & _
"     `Cli`.`NomSalut`                         AS `Cli_NomSalut`," & vbCrLf & _
"     `Cli`.`Nom`                              AS `Cli_Nom`," & vbCrLf & _
"     `Cli`.`Prenom`                           AS `Cli_Prenom`," & vbCrLf & _
"     CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`) AS `Cli_NomComplet`," & vbCrLf & _
"     `Cli`.`TelCell`                          AS `Cli_TelCell`," & vbCrLf & _
"     `Cli`.`TelTrav`                          AS `Cli_TelTrav`," & vbCrLf & _
"     `Cli`.`Telephone`                        AS `Cli_Telephone`," & vbCrLf & _
"     `Cli`.`Sexe`                             AS `Cli_Sexe`," & vbCrLf & _
"     `Cli`.`PermisConduire`                   AS `Cli_PermisConduire`," & vbCrLf & _
"     `Cli`.`DateNaissance`                    AS `Cli_DateNaissance`," & vbCrLf & _
"     `Cli`.`Occupation`                       AS `Cli_Occupation`," & vbCrLf & _
"     `Cli`.`Employeur`                        AS `Cli_Employeur`," & vbCrLf & _
"     `Cli`.`Adresse`                          AS `Cli_Adresse`," & vbCrLf & _
"     `Cli`.`Rue`                              AS `Cli_Rue`," & vbCrLf & _
"     `Cli`.`App`                              AS `Cli_App`," & vbCrLf & _
"     `Cli`.`Ville`                            AS `Cli_Ville`," & vbCrLf & _
"     `Cli`.`CodePostal`                       AS `Cli_CodePostal`," & vbCrLf & _
"     `Cli`.`Province`                         AS `Cli_Province`," & vbCrLf & _
"     `Cli`.`Pays`                             AS `Cli_Pays`," & vbCrLf & _
"     `Cli`.`Courriel`                         AS `Cli_Courriel`," & vbCrLf & _
"     `Cli`.`Antecedents`                      AS `Cli_Antecedents`," & vbCrLf & _
"     `Cli`.`AntecedentsNote`                  AS `Cli_AntecedentsNote`," & vbCrLf & _
"     `Cli`.`Contrat`                          AS `Cli_Contrat`," & vbCrLf & _
"     `Cli`.`ContratNote`                      AS `Cli_ContratNote`," & vbCrLf & _
"     `Cli`.`Annule`                           AS `Cli_Annule`," & vbCrLf & _
"     `Cli`.`AnnuleNote`                       AS `Cli_AnnuleNote`," & vbCrLf & _
"     `Cli`.`Consentement`                     AS `Cli_Consentement`," & vbCrLf & _
"     `Cli`.`ConsentementNote`                 AS `Cli_ConsentementNote`," & vbCrLf & _
"     `Cli`.`AttDe`                            AS `Cli_AttDe`," & vbCrLf & _
"     `Ass`.`FKCategorie`                      AS `Ass_FKCategorie`," & vbCrLf & _
"     `Ass`.`TypeClient`                       AS `Ass_TypeClient`," & vbCrLf & _
"     `Ass`.`CodeSalut`                        AS `Ass_CodeSalut`," & vbCrLf & _
"     `Ass`.`CodeStatut`                       AS `Ass_CodeStatut`," & vbCrLf & _
"     `Ass`.`NomSalut`                         AS `Ass_NomSalut`," & vbCrLf & _
"     `Ass`.`Nom`                              AS `Ass_Nom`," & vbCrLf & _
"     `Ass`.`Prenom`                           AS `Ass_Prenom`," & vbCrLf & _
"     CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`) AS `Ass_NomComplet`," & vbCrLf & _
"     `Ass`.`TelCell`                          AS `Ass_TelCell`," & vbCrLf & _
"     `Ass`.`TelTrav`                          AS `Ass_TelTrav`," & vbCrLf & _
"     `Ass`.`Telephone`                        AS `Ass_Telephone`," & vbCrLf & _
"     `Ass`.`Sexe`                             AS `Ass_Sexe`," & vbCrLf & _
"     `Ass`.`PermisConduire`                   AS `Ass_PermisConduire`," & vbCrLf & _
"     `Ass`.`DateNaissance`                    AS `Ass_DateNaissance`," & vbCrLf & _
"     `Ass`.`Occupation`                       AS `Ass_Occupation`," & vbCrLf & _
"     `Ass`.`Employeur`                        AS `Ass_Employeur`," & vbCrLf & _
"     `Ass`.`Adresse`                          AS `Ass_Adresse`," & vbCrLf & _
"     `Ass`.`Rue`                              AS `Ass_Rue`," & vbCrLf & _
"     `Ass`.`App`                              AS `Ass_App`," & vbCrLf & _
"     `Ass`.`Ville`                            AS `Ass_Ville`," & vbCrLf & _
"     `Ass`.`CodePostal`                       AS `Ass_CodePostal`," & vbCrLf & _
"     `Ass`.`Province`                         AS `Ass_Province`," & vbCrLf & _
"     `Ass`.`Pays`                             AS `Ass_Pays`," & vbCrLf & _
"     `Ass`.`Courriel`                         AS `Ass_Courriel`," & vbCrLf & _
"     `Ass`.`Antecedents`                      AS `Ass_Antecedents`," & vbCrLf & _
"     `Ass`.`AntecedentsNote`                  AS `Ass_AntecedentsNote`," & vbCrLf & _
"     `Ass`.`Contrat`                          AS `Ass_Contrat`," & vbCrLf & _
"     `Ass`.`ContratNote`                      AS `Ass_ContratNote`," & vbCrLf & _
"     `Ass`.`Annule`                           AS `Ass_Annule`," & vbCrLf & _
"     `Ass`.`AnnuleNote`                       AS `Ass_AnnuleNote`," & vbCrLf & _
"     `Ass`.`Consentement`                     AS `Ass_Consentement`," & vbCrLf & _
"     `Ass`.`ConsentementNote`                 AS `Ass_ConsentementNote`," & vbCrLf & _
"     `Ass`.`AttDe`                            AS `Ass_AttDe`," & vbCrLf & _
"     `Cl`.`Classe`                            AS `Cl_Classe`," & vbCrLf & _
"     `Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`," & vbCrLf & _
"     `Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`," & vbCrLf & _
"     `Cl`.`DescLongFR`                        AS `Cl_DescLongFR`," & vbCrLf & _
"     `Cl`.`DescLongEN`                        AS `Cl_DescLongEN`," & vbCrLf & _
"     `Cl`.`TauxTaxe`                          AS `Cl_TauxTaxe`," & vbCrLf & _
"     `Cl`.`NomChampTaxeCieDetail`             AS `Cl_NomChampTaxeCieDetail`," & vbCrLf & _
"     `G`.`Classe`                             AS `G_Classe`," & vbCrLf & _
"     `G`.`Genre`                              AS `G_Genre`," & vbCrLf & _
"     `G`.`DescCourtFR`                        AS `G_DescCourtFR`," & vbCrLf & _
"     `G`.`DescCourtEN`                        AS `G_DescCourtEN`," & vbCrLf & _
"     `G`.`DescLongFR`                         AS `G_DescLongFR`," & vbCrLf & _
"     `G`.`DescLongEN`                         AS `G_DescLongEN`," & vbCrLf & _
"     `G`.`Orphelin`                           AS `G_Orphelin`," & vbCrLf & _
"     `G`.`CodeCSIO`                           AS `G_CodeCSIO`," & vbCrLf & _
"     `G`.`CustomOrder`                        AS `G_CustomOrder`," & vbCrLf & _
"     `G`.`TauxTaxe`                           AS `G_TauxTaxe`," & vbCrLf & _
"     `G`.`TauxTaxeHon`                        AS `G_TauxTaxeHon`," & vbCrLf & _
"     `Ci`.`FKCie`                             AS `Ci_FKCie`," & vbCrLf & _
"     `Ci`.`FKMode`                            AS `Ci_FKMode`," & vbCrLf & _
"     `Ci`.`FKLangue`                          AS `Ci_FKLangue`," & vbCrLf & _
"     `Ci`.`FKRegroupementDeCies`              AS `Ci_FKRegroupementDeCies`," & vbCrLf & _
"     `Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`," & vbCrLf & _
"     `Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`," & vbCrLf & _
"     `Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`," & vbCrLf & _
"     `Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`," & vbCrLf & _
"     `Ci`.`NomLongFR`                         AS `Ci_NomLongFR`," & vbCrLf & _
"     `Ci`.`NomLongEN`                         AS `Ci_NomLongEN`," & vbCrLf & _
"     `Ci`.`Code`                              AS `Ci_Code`," & vbCrLf & _
"     `Ci`.`CodeAgent`                         AS `Ci_CodeAgent`," & vbCrLf & _
"     `Ci`.`Rue`                               AS `Ci_Rue`," & vbCrLf & _
"     `Ci`.`Ville`                             AS `Ci_Ville`," & vbCrLf & _
"     `Ci`.`CPPostal`                          AS `Ci_CPPostal`," & vbCrLf & _
"     `Ci`.`App`                               AS `Ci_App`," & vbCrLf & _
"     `Ci`.`Province`                          AS `Ci_Province`," & vbCrLf & _
"     `Ci`.`RueSec`                            AS `Ci_RueSec`," & vbCrLf & _
"     `Ci`.`VilleSec`                          AS `Ci_VilleSec`," & vbCrLf & _
"     `Ci`.`CPPostalSec`                       AS `Ci_CPPostalSec`," & vbCrLf & _
"     `Ci`.`AppSec`                            AS `Ci_AppSec`," & vbCrLf & _
"     `Ci`.`ProvinceSec`                       AS `Ci_ProvinceSec`," & vbCrLf & _
"     `Ci`.`BrovadaNexCenter`                  AS `Ci_BrovadaNexCenter`," & vbCrLf & _
"     `Ci`.`AddSecondEmail`                    AS `Ci_AddSecondEmail`," & vbCrLf & _
"     `Ci`.`AddSecondFax`                      AS `Ci_AddSecondFax`," & vbCrLf & _
"     `Ci`.`AddSecondTel`                      AS `Ci_AddSecondTel`," & vbCrLf & _
"     `Ci`.`SinEmail`                          AS `Ci_SinEmail`," & vbCrLf & _
"     `Ci`.`SinFax`                            AS `Ci_SinFax`," & vbCrLf & _
"     `Ci`.`SinTel`                            AS `Ci_SinTel`," & vbCrLf & _
"     `Ci`.`SousEmail`                         AS `Ci_SousEmail`," & vbCrLf & _
"     `Ci`.`SousFax`                           AS `Ci_SousFax`," & vbCrLf & _
"     `Ci`.`SousTel`                           AS `Ci_SousTel`," & vbCrLf & _
"     `Ci`.`AdminEmail`                        AS `Ci_AdminEmail`," & vbCrLf & _
"     `Ci`.`AdminFax`                          AS `Ci_AdminFax`," & vbCrLf & _
"     `Ci`.`AdminTel`                          AS `Ci_AdminTel`," & vbCrLf & _
"     `Ci`.`CodeGL`                            AS `Ci_CodeGL`," & vbCrLf & _
"     `Ci`.`PersAutSAAQ`                       AS `Ci_PersAutSAAQ`," & vbCrLf & _
"     `Ci`.`Tax`                               AS `Ci_Tax`," & vbCrLf & _
"     `M`.`CodeModule`                         AS `M_CodeModule`," & vbCrLf & _
"     `M`.`ModuleStart`                        AS `M_ModuleStart`," & vbCrLf & _
"     `M`.`ModuleEnd`                          AS `M_ModuleEnd`," & vbCrLf & _
"     `DP`.`NoPermi`                           AS `DP_NoPermi`," & vbCrLf & _
"     `DP`.`Code`                              AS `DP_Code`," & vbCrLf & _
"     `DP`.`Nom`                               AS `DP_Nom`," & vbCrLf & _
"     `E`.`PKEmployer`                         AS `E_PKEmployer`," & vbCrLf & _
"     `E`.`Prenom`                             AS `E_Prenom`," & vbCrLf & _
"     `E`.`Nom`                                AS `E_Nom`," & vbCrLf & _
"     CONCAT(`E`.`Prenom`, ' ', `E`.`Nom`)     AS `E_NomComplet`," & vbCrLf & _
"     `E`.`EstActif`                           AS `E_EstActif`," & vbCrLf & _
"     `E`.`DroitAdmin`                         AS `E_DroitAdmin`," & vbCrLf & _
"     `E`.`DroitProd`                          AS `E_DroitProd`," & vbCrLf & _
"     `E`.`DroitUtil`                          AS `E_DroitUtil`," & vbCrLf & _
"     `E`.`CodeUtil`                           AS `E_CodeUtil`," & vbCrLf & _
"     `E`.`Password`                           AS `E_Password`," & vbCrLf & _
"     `E`.`Image`                              AS `E_Image`," & vbCrLf & _
"     `E`.`Langue`                             AS `E_Langue`," & vbCrLf & _
"     `E`.`FKCabinet`                          AS `E_FKCabinet`," & vbCrLf & _
"     `E`.`CurrentlyLoggedIn`                  AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"     `E`.`Email`                              AS `E_Email`," & vbCrLf & _
"     `E`.`Telephone`                          AS `E_Telephone`," & vbCrLf & _
"     `E`.`TelBur`                             AS `E_TelBur`," & vbCrLf & _
"     `E`.`TypeEmployer`                       AS `E_TypeEmployer`," & vbCrLf & _
"     `E`.`UpdateDate`                         AS `E_UpdateDate`," & vbCrLf & _
"     `P`.`PKPolice`                           AS `P_PKPolice`," & vbCrLf & _
"     `P`.`PoliceNum`                          AS `P_PoliceNum`," & vbCrLf & _
"     `P`.`FKCabinet`                          AS `P_FKCabinet`," & vbCrLf & _
"     `P`.`FKSuccursales`                      AS `P_FKSuccursales`," & vbCrLf & _
"     `P`.`FKStatusPolice`                     AS `P_FKStatusPolice`," & vbCrLf & _
"     `P`.`FKFicheClient`                      AS `P_FKFicheClient`," & vbCrLf & _
"     `P`.`FKClasse`                           AS `P_FKClasse`," & vbCrLf & _
"     `P`.`FKGenre`                            AS `P_FKGenre`," & vbCrLf & _
"     `P`.`FKModule`                           AS `P_FKModule`," & vbCrLf & _
"     `P`.`FKClient`                           AS `P_FKClient`," & vbCrLf & _
"     `P`.`FKAssure`                           AS `P_FKAssure`," & vbCrLf & _
"     `P`.`FKEmployer`                         AS `P_FKEmployer`," & vbCrLf & _
"     `P`.`FKCie`                              AS `P_FKCie`," & vbCrLf & _
"     `P`.`DateEffective`                      AS `P_DateEffective`," & vbCrLf & _
"     `P`.`DateEcheance`                       AS `P_DateEcheance`," & vbCrLf & _
"     `P`.`DateCreation`                       AS `P_DateCreation`," & vbCrLf & _
"     `P`.`FKMode`                             AS `P_FKMode`," & vbCrLf & _
"     `P`.`Montant`                            AS `P_Montant`," & vbCrLf & _
"     `P`.`PrimeTotal`                         AS `P_PrimeTotal`," & vbCrLf & _
"     `P`.`NonTaxable`                         AS `P_NonTaxable`," & vbCrLf & _
"     `P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`," & vbCrLf & _
"     `P`.`Solde`                              AS `P_Solde`," & vbCrLf & _
"     `P`.`Taxe`                               AS `P_Taxe`," & vbCrLf & _
"     `P`.`TaxeTaux`                           AS `P_TaxeTaux`," & vbCrLf & _
"     `P`.`Honoraire`                          AS `P_Honoraire`," & vbCrLf & _
"     `P`.`CommissionPourcent`                 AS `P_CommissionPourcent`," & vbCrLf & _
"     `P`.`CommissionMontant`                  AS `P_CommissionMontant`," & vbCrLf & _
"     `P`.`Notes`                              AS `P_Notes`," & vbCrLf & _
"     `P`.`Groupe`                             AS `P_Groupe`," & vbCrLf & _
"     `P`.`NoPolice`                           AS `P_NoPolice`," & vbCrLf & _
"     `P`.`SoldeTax`                           AS `P_SoldeTax`," & vbCrLf & _
"     `P`.`SoldeHon`                           AS `P_SoldeHon`," & vbCrLf & _
"     `P`.`SoldePrime`                         AS `P_SoldePrime`," & vbCrLf & _
"     `P`.`SoldeFraisDivers`                   AS `P_SoldeFraisDivers`," & vbCrLf & _
"     `P`.`SoldeNonTax`                        AS `P_SoldeNonTax`," & vbCrLf & _
"     `P`.`UpdateDate`                         AS `P_UpdateDate`," & vbCrLf & _
"     `P`.`Hon1Type`                           AS `P_Hon1Type`," & vbCrLf & _
"     `P`.`Hon1TauxTaxe`                       AS `P_Hon1TauxTaxe`," & vbCrLf & _
"     `P`.`Hon1Pourcent`                       AS `P_Hon1Pourcent`," & vbCrLf & _
"     `P`.`Hon1Montant`                        AS `P_Hon1Montant`," & vbCrLf & _
"     `P`.`Hon2Type`                           AS `P_Hon2Type`," & vbCrLf & _
"     `P`.`Hon2TauxTaxe`                       AS `P_Hon2TauxTaxe`," & vbCrLf & _
"     `P`.`Hon2Pourcent`                       AS `P_Hon2Pourcent`," & vbCrLf & _
"     `P`.`Hon2Montant`                        AS `P_Hon2Montant`," & vbCrLf & _
"     `P`.`Hon3Type`                           AS `P_Hon3Type`," & vbCrLf & _
"     `P`.`Hon3TauxTaxe`                       AS `P_Hon3TauxTaxe`," & vbCrLf & _
"     `P`.`Hon3Pourcent`                       AS `P_Hon3Pourcent`," & vbCrLf & _
"     `P`.`Hon3Montant`                        AS `P_Hon3Montant`," & vbCrLf & _
"     `LCSC`.`PKCodeSousCode`                  AS `LCSC_PKCodeSousCode`," & vbCrLf & _
"     `LCSC`.`Code`                            AS `LCSC_Code`," & vbCrLf & _
"     `LCSC`.`SousCode`                        AS `LCSC_SousCode`," & vbCrLf & _
"     `LCSC`.`DescFR`                          AS `LCSC_DescFR`," & vbCrLf & _
"     `LCSC`.`DescEN`                          AS `LCSC_DescEN`," & vbCrLf & _
"     `LCSC`.`NotesEN`                         AS `LCSC_NotesEN`," & vbCrLf & _
"     `LCSC`.`NotesFR`                         AS `LCSC_NotesFR`," & vbCrLf & _
"     `LCSC`.`Actif`                           AS `LCSC_Actif`," & vbCrLf & _
"     `LCSC`.`CodeRemplace`                    AS `LCSC_CodeRemplace`," & vbCrLf & _
"     `LCSC`.`SousCodeRemplace`                AS `LCSC_SousCodeRemplace`," & vbCrLf & _
"     `LCSC`.`GroupeDescFR`                    AS `LCSC_GroupeDescFR`," & vbCrLf & _
"     `LCSC`.`GroupeDescEN`                    AS `LCSC_GroupeDescEN`," & vbCrLf & _
"     `LCSC`.`UpdateDate`                      AS `LCSC_UpdateDate`"";" & vbCrLf & _
"     " & vbCrLf & _
"     SET pRequete =""FROM `Operation` AS `O`" & vbCrLf & _
"     LEFT JOIN `LstCommissionPaye` as LCP" & vbCrLf & _
"       ON O.FKLstCommissionPaye = LCP.PKLstCommissionPaye" & vbCrLf & _
"     LEFT JOIN `Succursales` `S`" & vbCrLf & _
"       ON `S`.`ID` = `O`.`FKSuccursale`" & vbCrLf & _
"     LEFT JOIN `Cabinets` `C`" & vbCrLf & _
"       ON `O`.`FKCabinet` = `C`.`ID`" & vbCrLf & _
"     JOIN `Polices` `P`" & vbCrLf & _
"       ON `P`.`PoliceNum` = `O`.`FkPolice` " & vbCrLf & _
"       AND `P`.`FKFicheClient` = `O`.`FKClient`" & vbCrLf & _
"     LEFT JOIN `Clients` `Cli`" & vbCrLf & _
"       ON `Cli`.`PKClient` = `P`.`FKClient`" & vbCrLf & _
"     LEFT JOIN `Clients` `Ass`" & vbCrLf & _
"       ON `Ass`.`PKClient` = `P`.`FKAssure`" & vbCrLf & _
"     JOIN `Classes` `Cl`" & vbCrLf & _
"       ON `O`.`FKClasse` = `Cl`.`PKClasse`" & vbCrLf & _
"     JOIN `Genres` `G`" & vbCrLf & _
"       ON `O`.`FKGenre` = `G`.`PKGenre`" & vbCrLf & _
"     JOIN `CieDetails` `Ci`" & vbCrLf & _
"       ON `Ci`.`PKCieDetail` = `O`.`FKCie`" & vbCrLf & _
"     JOIN `Modules` `M`" & vbCrLf & _
"       ON `O`.`FKModule` = `M`.`PkModule`" & vbCrLf & _
"     LEFT JOIN `DroitProducteurs` `DP`" & vbCrLf & _
"       ON `DP`.`FKEmployer` = `O`.`PkProducteur`" & vbCrLf & _
"       AND `DP`.`FKCabinet` = `O`.`FKCabinet`" & vbCrLf & _
"       AND `DP`.`FKSuccursale` = `O`.`FKSuccursale`" & vbCrLf & _
"       AND `DP`.`FKModule` = `O`.`FKModule`" & vbCrLf & _
"     JOIN `Employers` `E`" & vbCrLf & _
"       ON `E`.`PKEmployer` = `O`.`PKUser`" & vbCrLf & _
"     JOIN `LstCodeSousCodes` `LCSC`" & vbCrLf & _
"       ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode` " & vbCrLf & _
"     LEFT JOIN (SELECT" & vbCrLf & _
"		SUM(IF(IFNULL(FKType,0)=0,Montant,0)) AS MtFDAutre," & vbCrLf & _
"		SUM(IF(FKType=1,Montant,0)) AS MtFDCabinet," & vbCrLf & _
"		SUM(IF(FKType=2,Montant,0)) AS MtFDProd," & vbCrLf & _
"		SUM(IF(FKType=3,Montant,0)) AS MtFDUtil," & vbCrLf & _
"		SUM(IF(FKType=4,Montant,0)) AS MtFDCie," & vbCrLf & _
"		SUM(IF(FKType=5,Montant,0)) AS MtFDSucc," & vbCrLf & _
"		SUM(Montant) AS MtFDTotal," & vbCrLf & _
"		FKFicheClient,FKOper" & vbCrLf & _
"		FROM `Frais` F" & vbCrLf & _
"		LEFT JOIN `FraisDivers` FD " & vbCrLf & _
"		  ON F.FKTypeFrais = FD.PKFraisDivers " & vbCrLf & _
"		WHERE FKType= 4 " & vbCrLf & _
"		GROUP BY FKFicheClient,FKOper) AS VMTF " & vbCrLf & _
"       ON VMTF.FKOper = O.PKOperation"";" & vbCrLf & _
"     IF TRIM(pChamps) = '' THEN SET @pRequete = CONCAT('SELECT ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);" & vbCrLf & _
"         ELSE SET @pRequete = CONCAT('SELECT ',pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder);" & vbCrLf & _
"         END IF;" & vbCrLf & _
"         PREPARE stmt FROM @pRequete;" & vbCrLf & _
"         EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the routine. DroitProducteurs is a LEFT JOIN here, as in
        ' SP_V_OperationDetailFraisDiver, so an Operation row without a matching DP row remains
        ' with NULL DP_ columns. VMTF is grouped by FKFicheClient and FKOper but joined on FKOper
        ' alone. It therefore repeats an Operation row only when that FKOper has qualifying Frais
        ' under more than one FKFicheClient value.
        AddToDictio("SP_V_SommaireProductionAssureur", R)

        ' SP_V_SomProdEmpl
        R = New mEvroren.Routine
        ' False, as set for each of the ten routines.
        R.ChangeTab = False
        ' Same stored-procedure type. This body has the widest default list, taking nearly every
        ' column of S, C, Cli, Cl, G, Ci, M, E, LCSC, P, PP, DP, Ass, F and FD.
        R.RoutineType = e_RoutineType.StoredProc
        ' Same four TEXT parameters. PP, F and FD join the usual operation aliases, so pWhere can
        ' restrict on values such as PP.FKEmployerPaye or PP.TypeProd.
        R.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The inner join to CommissionPayableProducteurs PP keeps an Operation row only when a PP
        ' row matches its FKSuccursale, FKCabinet, FKModule and PkProducteur, has TypeUser
        ' 'Producteur', and has DateOp between Debut and Fin inclusive. Two PP rows whose ranges
        ' both cover DateOp return the Operation row twice. DroitProducteurs is then matched on
        ' PP.FKEmployerPaye, not O.PkProducteur, so the DP_ columns describe that employee.
        ' Classes becomes a LEFT JOIN, while Clients Ass becomes an inner join, which drops
        ' Operation rows whose Polices row has no matching FKAssure.
        R.RoutineDefinition = "BEGIN" & vbCrLf & _
"	DECLARE pRequete TEXT;" & vbCrLf & _
"	DECLARE pChampsDefault TEXT;" & vbCrLf & _
"	SET pChampsDefault = ""`O`.`PkOperation`                           AS `O_PkOperation`," & vbCrLf & _
"       `O`.`FKSuccursale`                          AS `O_FKSuccursale`," & vbCrLf & _
"       `O`.`FKCabinet`                             AS `O_FKCabinet`," & vbCrLf & _
"       `O`.`FKClient`                              AS `O_FKClient`," & vbCrLf & _
"       `O`.`FKClasse`                              AS `O_FKClasse`," & vbCrLf & _
"       `O`.`FKGenre`                               AS `O_FKGenre`," & vbCrLf & _
"       `O`.`FKCie`                                 AS `O_FKCie`," & vbCrLf & _
"       `O`.`FkPolice`                              AS `O_FkPolice`," & vbCrLf & _
"       `O`.`FKFinancier`                           AS `O_FKFinancier`," & vbCrLf & _
"       `O`.`FKCodeSousCode`                        AS `O_FKCodeSousCode`," & vbCrLf & _
"       `O`.`NumOperation`                          AS `O_NumOperation`," & vbCrLf & _
"       `O`.`RenversementNumOper`                   AS `O_RenversementNumOper`," & vbCrLf & _
"       `O`.`Periode`                               AS `O_Periode`," & vbCrLf & _
"       `O`.`FKModule`                              AS `O_FKModule`," & vbCrLf & _
"       `O`.`TypePol`                               AS `O_TypePol`," & vbCrLf & _
"       `O`.`NoIARD`                                AS `O_NoIARD`," & vbCrLf & _
"       `O`.`NoFacture`                             AS `O_NoFacture`," & vbCrLf & _
"       `O`.`DateOp`                                AS `O_DateOp`," & vbCrLf & _
"       `O`.`DateEff`                               AS `O_DateEff`," & vbCrLf & _
"       `O`.`DatePeriode`                           AS `O_DatePeriode`," & vbCrLf & _
"       `O`.`Code`                                  AS `O_Code`," & vbCrLf & _
"       `O`.`SousCode`                              AS `O_SousCode`," & vbCrLf & _
"       `O`.`MontantBrut`                           AS `O_MontantBrut`," & vbCrLf & _
"       `O`.`MontantComiComp`                       AS `O_MontantComiComp`," & vbCrLf & _
"       `O`.`TauxComiComp`                          AS `O_TauxComiComp`," & vbCrLf & _
"       `O`.`NonTaxable`                            AS `O_NonTaxable`," & vbCrLf & _
"       `O`.`MontantTaxe`                           AS `O_MontantTaxe`," & vbCrLf & _
"       `O`.`TauxTaxe`                              AS `O_TauxTaxe`," & vbCrLf & _
"       `O`.`PkProducteur`                          AS `O_PkProducteur`," & vbCrLf & _
"       `O`.`TauxComiProd`                          AS `O_TauxComiProd`," & vbCrLf & _
"       `O`.`MontantComiProd`                       AS `O_MontantComiProd`," & vbCrLf & _
"       `O`.`PKUser`                                AS `O_PKUser`," & vbCrLf & _
"       `O`.`TauxComiUser`                          AS `O_TauxComiUser`," & vbCrLf & _
"       `O`.`MontantComiUser`                       AS `O_MontantComiUser`," & vbCrLf & _
"       `O`.`RaisonCode`                            AS `O_RaisonCode`," & vbCrLf & _
"       `O`.`RaisonDesc`                            AS `O_RaisonDesc`," & vbCrLf & _
"       `O`.`Honoraire`                             AS `O_Honoraire`," & vbCrLf & _
"       `O`.`Hon1Type`                              AS `O_Hon1Type`," & vbCrLf & _
"       `O`.`Hon1TauxTaxe`                          AS `O_Hon1TauxTaxe`," & vbCrLf & _
"       `O`.`Hon1Montant`                           AS `O_Hon1Montant`," & vbCrLf & _
"       `O`.`Hon1MontantTaxe`                       AS `O_Hon1MontantTaxe`," & vbCrLf & _
"       `O`.`Hon2Type`                              AS `O_Hon2Type`," & vbCrLf & _
"       `O`.`Hon2TauxTaxe`                          AS `O_Hon2TauxTaxe`," & vbCrLf & _
"       `O`.`Hon2Montant`                           AS `O_Hon2Montant`," & vbCrLf & _
"       `O`.`Hon2MontantTaxe`                       AS `O_Hon2MontantTaxe`," & vbCrLf & _
"       `O`.`Hon3Type`                              AS `O_Hon3Type`," & vbCrLf & _
"       `O`.`Hon3TauxTaxe`                          AS `O_Hon3TauxTaxe`," & vbCrLf & _
"       `O`.`Hon3Montant`                           AS `O_Hon3Montant`," & vbCrLf & _
"       `O`.`Hon3MontantTaxe`                       AS `O_Hon3MontantTaxe`," & vbCrLf & _
"       `O`.`FDMontant`                             AS `O_FDMontant`," & vbCrLf & _
"       `O`.`FDMontantTaxe`                         AS `O_FDMontantTaxe`," & vbCrLf & _
"       `O`.`Reference`                             AS `O_Reference`," & vbCrLf & _
"       `O`.`FkDownload`                            AS `O_FkDownload`," & vbCrLf & _
"       `O`.`SoldeTotal`                            AS `O_SoldeTotal`," & vbCrLf & _
"       `O`.`SoldePrime`                            AS `O_SoldePrime`," & vbCrLf & _
"       `O`.`SoldeTax`                              AS `O_SoldeTax`," & vbCrLf & _
"       `O`.`SoldeHon`                              AS `O_SoldeHon`," & vbCrLf & _
"       `O`.`SOldeFD`                               AS `O_SOldeFD`," & vbCrLf & _
"       `O`.`UpdateDate`                            AS `O_UpdateDate`," & vbCrLf & _
"       `O`.`NSF`                                   AS `O_NSF`," & vbCrLf & _
"       `S`.`ID`                                    AS `S_ID`," & vbCrLf & _
"       `S`.`NomCourtFR`                            AS `S_NomCourtFR`," & vbCrLf & _
"       `S`.`FKCabinet`                             AS `S_FKCabinet`," & vbCrLf & _
"       `S`.`NomCourtEN`                            AS `S_NomCourtEN`," & vbCrLf & _
"       `S`.`NomLongFR`                             AS `S_NomLongFR`," & vbCrLf & _
"       `S`.`NomLongEN`                             AS `S_NomLongEN`," & vbCrLf & _
"       `S`.`Adresse1`                              AS `S_Adresse1`," & vbCrLf & _
"       `S`.`Adresse2`                              AS `S_Adresse2`," & vbCrLf & _
"       `S`.`MsgEnTeteFR`                           AS `S_MsgEnTeteFR`," & vbCrLf & _
"       `S`.`MsgEnTeteEN`                           AS `S_MsgEnTeteEN`," & vbCrLf & _
"       `S`.`TelBurreau`                            AS `S_TelBurreau`," & vbCrLf & _
"       `S`.`TelFax`                                AS `S_TelFax`," & vbCrLf & _
"       `S`.`TelSansFrais`                          AS `S_TelSansFrais`," & vbCrLf & _
"       `S`.`Courriel`                              AS `S_Courriel`," & vbCrLf & _
"       `S`.`Website`                               AS `S_Website`," & vbCrLf & _
"       `S`.`Code`                                  AS `S_Code`," & vbCrLf & _
"       `S`.`CodeGL`                                AS `S_CodeGL`," & vbCrLf & _
"       `S`.`Proprietaire`                          AS `S_Proprietaire`," & vbCrLf & _
"       `S`.`TauxInteret`                           AS `S_TauxInteret`," & vbCrLf & _
"       `S`.`FrequenceInteret`                      AS `S_FrequenceInteret`," & vbCrLf & _
"       `S`.`Seuil`                                 AS `S_Seuil`," & vbCrLf & _
"       `S`.`ConfigStatCliNew`                      AS `S_ConfigStatCliNew`," & vbCrLf & _
"       `S`.`ConfigNewStatCliNew`                   AS `S_ConfigNewStatCliNew`," & vbCrLf & _
"       `S`.`ConfigStatCliLost`                     AS `S_ConfigStatCliLost`," & vbCrLf & _
"       `S`.`ConfigLostStatCliLost`                 AS `S_ConfigLostStatCliLost`," & vbCrLf & _
"       `S`.`UpdateDate`                            AS `S_UpdateDate`," & vbCrLf & _
"       `C`.`ID`                                    AS `C_ID`," & vbCrLf & _
"       `C`.`NomCourtFR`                            AS `C_NomCourtFR`," & vbCrLf & _
"       `C`.`NomCourtEN`                            AS `C_NomCourtEN`," & vbCrLf & _
"       `C`.`NomLongFR`                             AS `C_NomLongFR`," & vbCrLf & _
"       `C`.`NomLongEN`                             AS `C_NomLongEN`," & vbCrLf & _
"       `C`.`Adresse1`                              AS `C_Adresse1`," & vbCrLf & _
"       `C`.`Adresse2`                              AS `C_Adresse2`," & vbCrLf & _
"       `C`.`MsgEnTeteFR`                           AS `C_MsgEnTeteFR`," & vbCrLf & _
"       `C`.`MsgEnTeteEN`                           AS `C_MsgEnTeteEN`," & vbCrLf & _
"       `C`.`TelBurreau`                            AS `C_TelBurreau`," & vbCrLf & _
"       `C`.`TelFax`                                AS `C_TelFax`," & vbCrLf & _
"       `C`.`TelSansFrais`                          AS `C_TelSansFrais`," & vbCrLf & _
"       `C`.`Courriel`                              AS `C_Courriel`," & vbCrLf & _
"       `C`.`Website`                               AS `C_Website`," & vbCrLf & _
"       `C`.`UpdateDate`                            AS `C_UpdateDate`," & vbCrLf & _
"       `Cli`.`PKClient`                            AS `Cli_PKClient`," & vbCrLf & _
"       `Cli`.`FKFicheClient`                       AS `Cli_FKFicheClient`," & vbCrLf & _
"       `Cli`.`FKRelIndividu`                       AS `Cli_FKRelIndividu`," & vbCrLf & _
"       `Cli`.`FKCategorie`                         AS `Cli_FKCategorie`," & vbCrLf & _
"       `Cli`.`TypeClient`                          AS `Cli_TypeClient`," & vbCrLf & _
"       `Cli`.`CodeSalut`                           AS `Cli_CodeSalut`," & vbCrLf & _
"       `Cli`.`CodeStatut`                          AS `Cli_CodeStatut`," & vbCrLf & _
"       `Cli`.`NomSalut`                            AS `Cli_NomSalut`," & vbCrLf & _
"       `Cli`.`Nom`                                 AS `Cli_Nom`," & vbCrLf & _
"       `Cli`.`Prenom`                              AS `Cli_Prenom`," & vbCrLf & _
"       `Cli`.`TelCell`                             AS `Cli_TelCell`," & vbCrLf & _
"       `Cli`.`TelTrav`                             AS `Cli_TelTrav`," & vbCrLf & _
"       `Cli`.`Telephone`                           AS `Cli_Telephone`," & vbCrLf & _
"       `Cli`.`Sexe`                                AS `Cli_Sexe`," & vbCrLf & _
"       `Cli`.`PermisConduire`                      AS `Cli_PermisConduire`," & vbCrLf & _
"       `Cli`.`DateNaissance`                       AS `Cli_DateNaissance`," & vbCrLf & _
"       `Cli`.`Occupation`                          AS `Cli_Occupation`," & vbCrLf & _
"       `Cli`.`Employeur`                           AS `Cli_Employeur`," & vbCrLf & _
"       `Cli`.`Adresse`                             AS `Cli_Adresse`," & vbCrLf & _
"       `Cli`.`Rue`                                 AS `Cli_Rue`," & vbCrLf & _
"       `Cli`.`App`                                 AS `Cli_App`," & vbCrLf & _
"       `Cli`.`Ville`                               AS `Cli_Ville`," & vbCrLf & _
"       `Cli`.`CodePostal`                          AS `Cli_CodePostal`," & vbCrLf & _
"       `Cli`.`Province`                            AS `Cli_Province`," & vbCrLf & _
"       `Cli`.`Pays`                                AS `Cli_Pays`," & vbCrLf & _
"       `Cli`.`Courriel`                            AS `Cli_Courriel`," & vbCrLf & _
"       `Cli`.`Antecedents`                         AS `Cli_Antecedents`," & vbCrLf & _
"       `Cli`.`AntecedentsNote`                     AS `Cli_AntecedentsNote`," & vbCrLf & _
"       `Cli`.`Contrat`                             AS `Cli_Contrat`," & vbCrLf & _
"       `Cli`.`ContratNote`                         AS `Cli_ContratNote`," & vbCrLf & _
"       `Cli`.`Annule`                              AS `Cli_Annule`," & vbCrLf & _
"       `Cli`.`AnnuleNote`                          AS `Cli_AnnuleNote`," & vbCrLf & _
"       `Cli`.`Consentement`                        AS `Cli_Consentement`," & vbCrLf & _
"       `Cli`.`ConsentementNote`                    AS `Cli_ConsentementNote`," & vbCrLf & _
"       `Cli`.`AttDe`                               AS `Cli_AttDe`," & vbCrLf & _
"       `Cli`.`UpdateDate`                          AS `Cli_UpdateDate`," & vbCrLf & _
"       `Cl`.`PKClasse`                             AS `Cl_PKClasse`," & vbCrLf & _
"       `Cl`.`Classe`                               AS `Cl_Classe`," & vbCrLf & _
"       `Cl`.`DescCourtFR`                          AS `Cl_DescCourtFR`," & vbCrLf & _
"       `Cl`.`DescCourtEN`                          AS `Cl_DescCourtEN`," & vbCrLf & _
"       `Cl`.`DescLongFR`                           AS `Cl_DescLongFR`," & vbCrLf & _
"       `Cl`.`DescLongEN`                           AS `Cl_DescLongEN`," & vbCrLf & _
"       `Cl`.`TauxTaxe`                             AS `Cl_TauxTaxe`," & vbCrLf & _
"       `Cl`.`NomChampTaxeCieDetail`                AS `Cl_NomChampTaxeCieDetail`," & vbCrLf & _
"       `Cl`.`UpdateDate`                           AS `Cl_UpdateDate`," & vbCrLf & _
"       `G`.`PKGenre`                               AS `G_PKGenre`," & vbCrLf & _
"       `G`.`FKCabinet`                             AS `G_FKCabinet`," & vbCrLf & _
"       `G`.`Classe`                                AS `G_Classe`," & vbCrLf & _
"       `G`.`Genre`                                 AS `G_Genre`," & vbCrLf & _
"       `G`.`DescCourtFR`                           AS `G_DescCourtFR`," & vbCrLf & _
"       `G`.`DescCourtEN`                           AS `G_DescCourtEN`," & vbCrLf & _
"       `G`.`DescLongFR`                            AS `G_DescLongFR`," & vbCrLf & _
"       `G`.`DescLongEN`                            AS `G_DescLongEN`," & vbCrLf & _
"       `G`.`Orphelin`                              AS `G_Orphelin`," & vbCrLf & _
"       `G`.`CodeCSIO`                              AS `G_CodeCSIO`," & vbCrLf & _
"       `G`.`CustomOrder`                           AS `G_CustomOrder`," & vbCrLf & _
"       `G`.`TauxTaxe`                              AS `G_TauxTaxe`," & vbCrLf & _
"       `G`.`TauxTaxeHon`                           AS `G_TauxTaxeHon`," & vbCrLf & _
"       `G`.`Active`                                AS `G_Active`," & vbCrLf & _
"       `G`.`UpdateDate`                            AS `G_UpdateDate`," & vbCrLf & _
"       `Ci`.`PKCieDetail`                          AS `Ci_PKCieDetail`," & vbCrLf & _
"       `Ci`.`FKCabinet`                            AS `Ci_FKCabinet`," & vbCrLf & _
"       `Ci`.`FKSuccursale`                         AS `Ci_FKSuccursale`," & vbCrLf & _
"       `Ci`.`FKCie`                                AS `Ci_FKCie`," & vbCrLf & _
"       `Ci`.`FKMode`                               AS `Ci_FKMode`," & vbCrLf & _
"       `Ci`.`FKLangue`                             AS `Ci_FKLangue`," & vbCrLf & _
"       `Ci`.`FKRegroupementDeCies`                 AS `Ci_FKRegroupementDeCies`," & vbCrLf & _
"       `Ci`.`NomCourtFR`                           AS `Ci_NomCourtFR`," & vbCrLf & _
"       `Ci`.`NomCourtEN`                           AS `Ci_NomCourtEN`," & vbCrLf & _
"       `Ci`.`NomMoyenFR`                           AS `Ci_NomMoyenFR`," & vbCrLf & _
"       `Ci`.`NomMoyenEN`                           AS `Ci_NomMoyenEN`," & vbCrLf & _
"       `Ci`.`NomLongFR`                            AS `Ci_NomLongFR`," & vbCrLf & _
"       `Ci`.`NomLongEN`                            AS `Ci_NomLongEN`," & vbCrLf & _
"       `Ci`.`Code`                                 AS `Ci_Code`," & vbCrLf & _
"       `Ci`.`CodeAgent`                            AS `Ci_CodeAgent`," & vbCrLf & _
"       `Ci`.`Rue`                                  AS `Ci_Rue`," & vbCrLf & _
"       `Ci`.`Ville`                                AS `Ci_Ville`," & vbCrLf & _
"       `Ci`.`CPPostal`                             AS `Ci_CPPostal`," & vbCrLf & _
"       `Ci`.`App`                                  AS `Ci_App`," & vbCrLf & _
"       `Ci`.`Province`                             AS `Ci_Province`," & vbCrLf & _
"       `Ci`.`RueSec`                               AS `Ci_RueSec`," & vbCrLf & _
"       `Ci`.`VilleSec`                             AS `Ci_VilleSec`," & vbCrLf & _
"       `Ci`.`CPPostalSec`                          AS `Ci_CPPostalSec`," & vbCrLf & _
"       `Ci`.`AppSec`                               AS `Ci_AppSec`," & vbCrLf & _
"       `Ci`.`ProvinceSec`                          AS `Ci_ProvinceSec`," & vbCrLf & _
"       `Ci`.`BrovadaNexCenter`                     AS `Ci_BrovadaNexCenter`," & vbCrLf & _
"       `Ci`.`AddSecondEmail`                       AS `Ci_AddSecondEmail`," & vbCrLf & _
"       `Ci`.`AddSecondFax`                         AS `Ci_AddSecondFax`," & vbCrLf & _
"       `Ci`.`AddSecondTel`                         AS `Ci_AddSecondTel`," & vbCrLf & _
"       `Ci`.`SinEmail`                             AS `Ci_SinEmail`," & vbCrLf & _
"       `Ci`.`SinFax`                               AS `Ci_SinFax`," & vbCrLf & _
"       `Ci`.`SinTel`                               AS `Ci_SinTel`," & vbCrLf & _
"       `Ci`.`SousEmail`                            AS `Ci_SousEmail`," & vbCrLf & _
"       `Ci`.`SousFax`                              AS `Ci_SousFax`," & vbCrLf & _
"       `Ci`.`SousTel`                              AS `Ci_SousTel`," & vbCrLf & _
"       `Ci`.`AdminEmail`                           AS `Ci_AdminEmail`," & vbCrLf & _
"       `Ci`.`AdminFax`                             AS `Ci_AdminFax`," & vbCrLf & _
"       `Ci`.`AdminTel`                             AS `Ci_AdminTel`," & vbCrLf & _
"       `Ci`.`CodeGL`                               AS `Ci_CodeGL`," & vbCrLf & _
"       `Ci`.`PersAutSAAQ`                          AS `Ci_PersAutSAAQ`," & vbCrLf & _
"       `Ci`.`TauxAuto`                             AS `Ci_TauxAuto`," & vbCrLf & _
"       `Ci`.`TauxAutoPre`                          AS `Ci_TauxAutoPre`," & vbCrLf & _
"       `Ci`.`TauxCom`                              AS `Ci_TauxCom`," & vbCrLf & _
"       `Ci`.`TauxComPre`                           AS `Ci_TauxComPre`," & vbCrLf & _
"       `Ci`.`TauxHabit`                            AS `Ci_TauxHabit`," & vbCrLf & _
"       `Ci`.`TauxHabitPre`                         AS `Ci_TauxHabitPre`," & vbCrLf & _
"       `Ci`.`UADCreationFicheClient`               AS `Ci_UADCreationFicheClient`," & vbCrLf & _
"       `Ci`.`DefaultHonRenew`                      AS `Ci_DefaultHonRenew`," & vbCrLf & _
"       `Ci`.`DefaultHonNew`                        AS `Ci_DefaultHonNew`," & vbCrLf & _
"       `Ci`.`DefaultHonAnnulCorrant`               AS `Ci_DefaultHonAnnulCorrant`," & vbCrLf & _
"       `Ci`.`DefaultHonAnullFin`                   AS `Ci_DefaultHonAnullFin`," & vbCrLf & _
"       `Ci`.`DefaultHonAnnulRenew`                 AS `Ci_DefaultHonAnnulRenew`," & vbCrLf & _
"       `Ci`.`DefaultHonAvenanPos`                  AS `Ci_DefaultHonAvenanPos`," & vbCrLf & _
"       `Ci`.`DefaultHonAvenanNeg`                  AS `Ci_DefaultHonAvenanNeg`," & vbCrLf & _
"       `Ci`.`ShowInEditor`                         AS `Ci_ShowInEditor`," & vbCrLf & _
"       `Ci`.`Tax`                                  AS `Ci_Tax`," & vbCrLf & _
"       `Ci`.`Active`                               AS `Ci_Active`," & vbCrLf & _
"       `Ci`.`UpdateDate`                           AS `Ci_UpdateDate`," & vbCrLf & _
"       `M`.`PkModule`                              AS `M_PkModule`," & vbCrLf & _
"       `M`.`FkCabinet`                             AS `M_FkCabinet`," & vbCrLf & _
"       `M`.`FkSuccursale`                          AS `M_FkSuccursale`," & vbCrLf & _
"       `M`.`CodeModule`                            AS `M_CodeModule`," & vbCrLf & _
"       `M`.`ModuleStart`                           AS `M_ModuleStart`," & vbCrLf & _
"       `M`.`ModuleEnd`                             AS `M_ModuleEnd`," & vbCrLf & _
"       `M`.`CustomOrder`                           AS `M_CustomOrder`," & vbCrLf & _
"       `M`.`UpdateDate`                            AS `M_UpdateDate`," & vbCrLf & _
"       `E`.`PKEmployer`                            AS `E_PKEmployer`," & vbCrLf & _
"       `E`.`Prenom`                                AS `E_Prenom`," & vbCrLf & _
"       `E`.`Nom`                                   AS `E_Nom`," & vbCrLf & _
"       `E`.`EstActif`                              AS `E_EstActif`," & vbCrLf & _
"       `E`.`DroitAdmin`                            AS `E_DroitAdmin`," & vbCrLf & _
"       `E`.`DroitProd`                             AS `E_DroitProd`," & vbCrLf & _
"       `E`.`DroitUtil`                             AS `E_DroitUtil`," & vbCrLf & _
"       `E`.`CodeUtil`                              AS `E_CodeUtil`," & vbCrLf & _
"       `E`.`Password`                              AS `E_Password`," & vbCrLf & _
"       `E`.`Image`                                 AS `E_Image`," & vbCrLf & _
"       `E`.`Langue`                                AS `E_Langue`," & vbCrLf & _
"       `E`.`FKCabinet`                             AS `E_FKCabinet`," & vbCrLf & _
"       `E`.`CurrentlyLoggedIn`                     AS `E_CurrentlyLoggedIn`," & vbCrLf & _
"       `E`.`TachesSemaine`                         AS `E_TachesSemaine`," & vbCrLf & _
"       `E`.`Email`                                 AS `E_Email`," & vbCrLf & _
"       `E`.`Telephone`                             AS `E_Telephone`," & vbCrLf & _
"       `E`.`TelBur`                                AS `E_TelBur`," & vbCrLf & _
"       `E`.`TypeEmployer`                          AS `E_TypeEmployer`," & vbCrLf & _
"       `E`.`UpdateDate`                            AS `E_UpdateDate`," & vbCrLf & _
"       `LCSC`.`PKCodeSousCode`                     AS `LCSC_PKCodeSousCode`," & vbCrLf & _
"       `LCSC`.`Code`                               AS `LCSC_Code`," & vbCrLf & _
"       `LCSC`.`SousCode`                           AS `LCSC_SousCode`," & vbCrLf & _
"       `LCSC`.`DescFR`                             AS `LCSC_DescFR`," & vbCrLf & _
"       `LCSC`.`DescEN`                             AS `LCSC_DescEN`," & vbCrLf & _
"       `LCSC`.`NotesEN`                            AS `LCSC_NotesEN`," & vbCrLf & _
"       `LCSC`.`NotesFR`                            AS `LCSC_NotesFR`," & vbCrLf & _
"       `LCSC`.`GroupeDescFR`                       AS `LCSC_GroupeDescFR`," & vbCrLf & _
"       `LCSC`.`GroupeDescEN`                       AS `LCSC_GroupeDescEN`," & vbCrLf & _
"       `LCSC`.`Actif`                              AS `LCSC_Actif`," & vbCrLf & _
"       `LCSC`.`AfficherDanslistingTypeTransaction` AS `LCSC_AfficherDanslistingTypeTransaction`," & vbCrLf & _
"       `LCSC`.`CodeRemplace`                       AS `LCSC_CodeRemplace`," & vbCrLf & _
"       `LCSC`.`SousCodeRemplace`                   AS `LCSC_SousCodeRemplace`," & vbCrLf & _
"       `LCSC`.`CodeMettreFraisDivers`              AS `LCSC_CodeMettreFraisDivers`," & vbCrLf & _
"       `LCSC`.`AfficherDansDepotJournalier`        AS `LCSC_AfficherDansDepotJournalier`," & vbCrLf & _
"       `LCSC`.`DebitCredit`                        AS `LCSC_DebitCredit`," & vbCrLf & _
"       `LCSC`.`FKPoliceType`                       AS `LCSC_FKPoliceType`," & vbCrLf & _
"       `LCSC`.`GroupForResultat`                   AS `LCSC_GroupForResultat`," & vbCrLf & _
"       `LCSC`.`GroupFacture`                       AS `LCSC_GroupFacture`," & vbCrLf & _
"       `LCSC`.`GroupEncaisser`                     AS `LCSC_GroupEncaisser`," & vbCrLf & _
"       `LCSC`.`FKTypeCommission`                   AS `LCSC_FKTypeCommission`," & vbCrLf & _
"       `LCSC`.`UpdateDate`                         AS `LCSC_UpdateDate`," & vbCrLf & _
"       `P`.`PKPolice`                              AS `P_PKPolice`," & vbCrLf & _
"       `P`.`PoliceNum`                             AS `P_PoliceNum`," & vbCrLf & _
"       `P`.`FKCabinet`                             AS `P_FKCabinet`," & vbCrLf & _
"       `P`.`FKSuccursales`                         AS `P_FKSuccursales`," & vbCrLf & _
"       `P`.`FKStatusPolice`                        AS `P_FKStatusPolice`," & vbCrLf & _
"       `P`.`FKFicheClient`                         AS `P_FKFicheClient`," & vbCrLf & _
"       `P`.`FKClasse`                              AS `P_FKClasse`," & vbCrLf & _
"       `P`.`FKGenre`                               AS `P_FKGenre`," & vbCrLf & _
"       `P`.`FKModule`                              AS `P_FKModule`," & vbCrLf & _
"       `P`.`FKClient`                              AS `P_FKClient`," & vbCrLf & _
"       `P`.`FKAssure`                              AS `P_FKAssure`," & vbCrLf & _
"       `P`.`FKEmployer`                            AS `P_FKEmployer`," & vbCrLf & _
"       `P`.`FKCie`                                 AS `P_FKCie`," & vbCrLf & _
"       `P`.`FKFinancier`                           AS `P_FKFinancier`," & vbCrLf & _
"       `P`.`DateEffective`                         AS `P_DateEffective`," & vbCrLf & _
"       `P`.`DateEcheance`                          AS `P_DateEcheance`," & vbCrLf & _
"       `P`.`Periode`                               AS `P_Periode`," & vbCrLf & _
"       `P`.`DateCreation`                          AS `P_DateCreation`," & vbCrLf & _
"       `P`.`FKMode`                                AS `P_FKMode`," & vbCrLf & _
"       `P`.`Montant`                               AS `P_Montant`," & vbCrLf & _
"       `P`.`PrimeTotal`                            AS `P_PrimeTotal`," & vbCrLf & _
"       `P`.`NonTaxable`                            AS `P_NonTaxable`," & vbCrLf & _
"       `P`.`PrimeAnnuel`                           AS `P_PrimeAnnuel`," & vbCrLf & _
"       `P`.`Solde`                                 AS `P_Solde`," & vbCrLf & _
"       `P`.`Taxe`                                  AS `P_Taxe`," & vbCrLf & _
"       `P`.`TaxeTaux`                              AS `P_TaxeTaux`," & vbCrLf & _
"       `P`.`Honoraire`                             AS `P_Honoraire`," & vbCrLf & _
"       `P`.`CommissionPourcent`                    AS `P_CommissionPourcent`," & vbCrLf & _
"       `P`.`CommissionMontant`                     AS `P_CommissionMontant`," & vbCrLf & _
"       `P`.`Notes`                                 AS `P_Notes`," & vbCrLf & _
"       `P`.`Groupe`                                AS `P_Groupe`," & vbCrLf & _
"       `P`.`NoPolice`                              AS `P_NoPolice`," & vbCrLf & _
"       `P`.`SoldeTax`                              AS `P_SoldeTax`," & vbCrLf & _
"       `P`.`SoldeHon`                              AS `P_SoldeHon`," & vbCrLf & _
"       `P`.`SoldePrime`                            AS `P_SoldePrime`," & vbCrLf & _
"       `P`.`SoldeFraisDivers`                      AS `P_SoldeFraisDivers`," & vbCrLf & _
"       `P`.`SoldeNonTax`                           AS `P_SoldeNonTax`," & vbCrLf & _
"       `P`.`UpdateDate`                            AS `P_UpdateDate`," & vbCrLf & _
"       `P`.`Hon1Type`                              AS `P_Hon1Type`," & vbCrLf & _
"       `P`.`Hon1TauxTaxe`                          AS `P_Hon1TauxTaxe`," & vbCrLf & _
"       `P`.`Hon1Pourcent`                          AS `P_Hon1Pourcent`," & vbCrLf & _
"       `P`.`Hon1Montant`                           AS `P_Hon1Montant`," & vbCrLf & _
"       `P`.`Hon2Type`                              AS `P_Hon2Type`," & vbCrLf & _
"       `P`.`Hon2TauxTaxe`                          AS `P_Hon2TauxTaxe`," & vbCrLf & _
"       `P`.`Hon2Pourcent`                          AS `P_Hon2Pourcent`," & vbCrLf & _
"       `P`.`Hon2Montant`                           AS `P_Hon2Montant`," & vbCrLf & _
"       `P`.`Hon3Type`                              AS `P_Hon3Type`," & vbCrLf & _
"       `P`.`Hon3TauxTaxe`                          AS `P_Hon3TauxTaxe`," & vbCrLf & _
"       `P`.`Hon3Pourcent`                          AS `P_Hon3Pourcent`," & vbCrLf & _
"       `P`.`Hon3Montant`                           AS `P_Hon3Montant`," & vbCrLf & _
"       `PP`.`PK`                                   AS `PP_PK`," & vbCrLf & _
"       `PP`.`FKCabinet`                            AS `PP_FKCabinet`," & vbCrLf & _
"       `PP`.`FKSuccursale`                         AS `PP_FKSuccursale`," & vbCrLf & _
"       `PP`.`FKModule`                             AS `PP_FKModule`," & vbCrLf & _
"       `PP`.`FKProducteur`                         AS `PP_FKProducteur`," & vbCrLf & _
"       `PP`.`FKEmployerPaye`                       AS `PP_FKEmployerPaye`," & vbCrLf & _
"       `PP`.`PartPaye`                             AS `PP_PartPaye`," & vbCrLf & _
"       `PP`.`TypeUser`                             AS `PP_TypeUser`," & vbCrLf & _
"       `PP`.`TypeProd`                             AS `PP_TypeProd`," & vbCrLf & _
"       `PP`.`FKTypeCommission`                     AS `PP_FKTypeCommission`," & vbCrLf & _
"       `PP`.`FKCodeFact`                           AS `PP_FKCodeFact`," & vbCrLf & _
"       `PP`.`FKCOdeEnc`                            AS `PP_FKCOdeEnc`," & vbCrLf & _
"       `PP`.`TauxCom`                              AS `PP_TauxCom`," & vbCrLf & _
"       `PP`.`Debut`                                AS `PP_Debut`," & vbCrLf & _
"       `PP`.`Fin`                                  AS `PP_Fin`," & vbCrLf & _
"       `DP`.`PKDroitProducteur`                    AS `DP_PKDroitProducteur`," & vbCrLf & _
"       `DP`.`FKCabinet`                            AS `DP_FKCabinet`," & vbCrLf & _
"       `DP`.`FKSuccursale`                         AS `DP_FKSuccursale`," & vbCrLf & _
"       `DP`.`FKModule`                             AS `DP_FKModule`," & vbCrLf & _
"       `DP`.`FKEmployer`                           AS `DP_FKEmployer`," & vbCrLf & _
"       `DP`.`FKTypeProduction`                     AS `DP_FKTypeProduction`," & vbCrLf & _
"       `DP`.`NoPermi`                              AS `DP_NoPermi`," & vbCrLf & _
"       `DP`.`Code`                                 AS `DP_Code`," & vbCrLf & _
"       `DP`.`Nom`                                  AS `DP_Nom`," & vbCrLf & _
"       `DP`.`Telephone`                            AS `DP_Telephone`," & vbCrLf & _
"       `DP`.`Email`                                AS `DP_Email`," & vbCrLf & _
"       `DP`.`FactAvecTaxe`                         AS `DP_FactAvecTaxe`," & vbCrLf & _
"       `DP`.`Actif`                                AS `DP_Actif`," & vbCrLf & _
"       `DP`.`UpdateDate`                           AS `DP_UpdateDate`," & vbCrLf & _
"       `Ass`.`PKClient`                            AS `Ass_PKClient`," & vbCrLf & _
"       `Ass`.`FKFicheClient`                       AS `Ass_FKFicheClient`," & vbCrLf & _
"       `Ass`.`FKRelIndividu`                       AS `Ass_FKRelIndividu`," & vbCrLf & _
"       `Ass`.`FKCategorie`                         AS `Ass_FKCategorie`," & vbCrLf & _
"       `Ass`.`TypeClient`                          AS `Ass_TypeClient`," & vbCrLf & _
"       `Ass`.`CodeSalut`                           AS `Ass_CodeSalut`," & vbCrLf & _
"       `Ass`.`CodeStatut`                          AS `Ass_CodeStatut`," & vbCrLf & _
"       `Ass`.`NomSalut`                            AS `Ass_NomSalut`," & vbCrLf & _
"       `Ass`.`Nom`                                 AS `Ass_Nom`," & vbCrLf & _
"       `Ass`.`Prenom`                              AS `Ass_Prenom`," & vbCrLf & _
"       `Ass`.`TelCell`                             AS `Ass_TelCell`," & vbCrLf & _
"       `Ass`.`TelTrav`                             AS `Ass_TelTrav`," & vbCrLf & _
"       `Ass`.`Telephone`                           AS `Ass_Telephone`," & vbCrLf & _
"       `Ass`.`Sexe`                                AS `Ass_Sexe`," & vbCrLf & _
"       `Ass`.`PermisConduire`                      AS `Ass_PermisConduire`," & vbCrLf & _
"       `Ass`.`DateNaissance`                       AS `Ass_DateNaissance`," & vbCrLf & _
"       `Ass`.`Occupation`                          AS `Ass_Occupation`," & vbCrLf & _
"       `Ass`.`Employeur`                           AS `Ass_Employeur`," & vbCrLf & _
"       `Ass`.`Adresse`                             AS `Ass_Adresse`," & vbCrLf & _
"       `Ass`.`Rue`                                 AS `Ass_Rue`," & vbCrLf & _
"       `Ass`.`App`                                 AS `Ass_App`," & vbCrLf & _
"       `Ass`.`Ville`                               AS `Ass_Ville`," & vbCrLf & _
"       `Ass`.`CodePostal`                          AS `Ass_CodePostal`," & vbCrLf & _
"       `Ass`.`Province`                            AS `Ass_Province`," & vbCrLf & _
"       `Ass`.`Pays`                                AS `Ass_Pays`," & vbCrLf & _
"       `Ass`.`Courriel`                            AS `Ass_Courriel`," & vbCrLf & _
"       `Ass`.`Antecedents`                         AS `Ass_Antecedents`," & vbCrLf & _
"       `Ass`.`AntecedentsNote`                     AS `Ass_AntecedentsNote`," & vbCrLf & _
"       `Ass`.`Contrat`                             AS `Ass_Contrat`," & vbCrLf & _
"       `Ass`.`ContratNote`                         AS `Ass_ContratNote`," & vbCrLf & _
"       `Ass`.`Annule`                              AS `Ass_Annule`," & vbCrLf & _
"       `Ass`.`AnnuleNote`                          AS `Ass_AnnuleNote`," & vbCrLf & _
"       `Ass`.`Consentement`                        AS `Ass_Consentement`," & vbCrLf & _
"       `Ass`.`ConsentementNote`                    AS `Ass_ConsentementNote`," & vbCrLf & _
"       `Ass`.`AttDe`                               AS `Ass_AttDe`," & vbCrLf & _
"       `Ass`.`UpdateDate`                          AS `Ass_UpdateDate`," & vbCrLf & _
"       `F`.`PKFrais`                               AS `F_PKFrais`," & vbCrLf & _
"       `F`.`FKCabinet`                             AS `F_FKCabinet`," & vbCrLf & _
"       `F`.`FKFicheClient`                         AS `F_FKFicheClient`," & vbCrLf & _
"       `F`.`FKPolice`                              AS `F_FKPolice`," & vbCrLf & _
"       `F`.`FKOper`                                AS `F_FKOper`," & vbCrLf & _
"       `F`.`FKFacture`                             AS `F_FKFacture`," & vbCrLf & _
"       `F`.`FKTypeFrais`                           AS `F_FKTypeFrais`," & vbCrLf & _
"       `F`.`Montant`                               AS `F_Montant`," & vbCrLf & _
"       `F`.`Pourcent`                              AS `F_Pourcent`," & vbCrLf & _
"       `F`.`Taxe`                                  AS `F_Taxe`," & vbCrLf & _
"       `F`.`DateEff`                               AS `F_DateEff`," & vbCrLf & _
"       `FD`.`PKFraisDivers`                        AS `FD_PKFraisDivers`," & vbCrLf & _
"       `FD`.`FKType`                               AS `FD_FKType`," & vbCrLf & _
"       `FD`.`FKCabinet`                            AS `FD_FKCabinet`," & vbCrLf & _
"       `FD`.`FKSuccursale`                         AS `FD_FKSuccursale`," & vbCrLf & _
"       `FD`.`DescFR`                               AS `FD_DescFR`," & vbCrLf & _
"       `FD`.`DescEN`                               AS `FD_DescEN`," & vbCrLf & _
"       `FD`.`TauxTax`                              AS `FD_TauxTax`," & vbCrLf & _
"       `FD`.`UpdateDate`                           AS `FD_UpdateDate`"";" & vbCrLf & _
"" & vbCrLf & _
"	SET pRequete = ""FROM `Operation` `O` " & vbCrLf & _
"			LEFT JOIN `Succursales` `S` " & vbCrLf & _
"				ON (`S`.`ID` = `O`.`FKSuccursale`) " & vbCrLf & _
"			LEFT JOIN `Cabinets` `C` " & vbCrLf & _
"				ON (`O`.`FKCabinet` = `C`.`ID`) " & vbCrLf & _
"			JOIN `Polices` `P` " & vbCrLf & _
"				ON (`P`.`PoliceNum` = `O`.`FkPolice`) " & vbCrLf & _
"				AND (`P`.`FKFicheClient` = `O`.`FKClient`) " & vbCrLf & _
"			LEFT JOIN `Clients` `Cli` " & vbCrLf & _
"				ON (`Cli`.`PKClient` = `P`.`FKClient`) " & vbCrLf & _
"			LEFT JOIN `Classes` `Cl` " & vbCrLf & _
"				ON (`O`.`FKClasse` = `Cl`.`PKClasse`) " & vbCrLf & _
"			JOIN `Genres` `G` " & vbCrLf & _
"				ON (`O`.`FKGenre` = `G`.`PKGenre`) " & vbCrLf & _
"			JOIN `CieDetails` `Ci` " & vbCrLf & _
"				ON (`Ci`.`PKCieDetail` = `O`.`FKCie`) " & vbCrLf & _
"			JOIN `Modules` `M` " & vbCrLf & _
"				ON (`O`.`FKModule` = `M`.`PkModule`) " & vbCrLf & _
"			JOIN `Employers` `E` " & vbCrLf & _
"				ON (`E`.`PKEmployer` = `O`.`PKUser`) " & vbCrLf & _
"			JOIN `LstCodeSousCodes` `LCSC` " & vbCrLf & _
"				ON (`LCSC`.`Code` = `O`.`Code`) " & vbCrLf & _
"				AND (`LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`) 			" & vbCrLf & _
"			INNER JOIN `CommissionPayableProducteurs` PP " & vbCrLf & _
"				ON (`O`.`FKSuccursale` = PP.FKSuccursale     " & vbCrLf & _
"				AND `O`.`FKCabinet` = PP.FKCabinet " & vbCrLf & _
"				AND `O`.`FKModule` = PP.FKModule " & vbCrLf & _
"				AND `O`.`PkProducteur` = PP.`FKProducteur` " & vbCrLf & _
"				AND `O`.`DateOp` BETWEEN `Debut` " & vbCrLf & _
"				AND `Fin` " & vbCrLf & _
"				AND `TypeUser` = 'Producteur') " & vbCrLf & _
"			JOIN `DroitProducteurs` `DP` " & vbCrLf & _
"				ON (`DP`.`FKEmployer` = `PP`.`FKEmployerPaye`) " & vbCrLf & _
"				AND (`DP`.`FKCabinet` = `O`.`FKCabinet`) " & vbCrLf & _
"				AND (`DP`.`FKSuccursale` = `O`.`FKSuccursale`) " & vbCrLf & _
"				AND (`DP`.`FKModule` = `O`.`FKModule`) " & vbCrLf & _
"			JOIN `Clients` `Ass` " & vbCrLf & _
"				ON (`Ass`.`PKClient` = `P`.`FKAssure`) " & vbCrLf & _
"			LEFT JOIN (`Frais` F     " & vbCrLf & _
"				INNER JOIN `FraisDivers` FD " & vbCrLf & _
"					ON F.`FKTypeFrais` = FD.`PKFraisDivers`) " & vbCrLf & _
"				ON O.`PkOperation` = F.FKOper"";" & vbCrLf & _
"	  " & vbCrLf & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbCrLf & _
"        END IF;" & vbCrLf & _
"          " & vbCrLf & _
"        PREPARE stmt FROM @pRequete;" & vbCrLf & _
"	EXECUTE stmt;" & vbCrLf & _
"END"
        ' Registers the last routine. Frais is attached through a parenthesised inner join with
        ' FraisDivers inside a LEFT JOIN. A Frais row with no FraisDivers match is left out
        ' entirely, yet the Operation row still appears, with NULL F_ and FD_ columns, when no
        ' matching pair exists. LstCodeSousCodes must match on both Code and PKCodeSousCode.
        ' Unlike the other operation bodies, the defaults have no NomComplet concatenations and
        ' add columns such as O_SoldeTotal and O_NSF.
        AddToDictio("SP_V_SomProdEmpl", R)

    End Sub


#End Region

End Module
