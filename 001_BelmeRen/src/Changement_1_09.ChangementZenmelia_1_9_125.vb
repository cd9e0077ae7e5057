' Upgrades a MySQL database by one step of the program's schema changes. It adds and retypes
' columns through G_DBConnection.AddColumnToTable, and it rewrites the column lists that the
' Rapports table stores for several payable reports. It also registers the text of a stored
' procedure with AddToDictio. All of this work happens in ChangementZenmelia_1_9_125, which runs
' its steps in a fixed order so that columns exist before report formulas read them. Each report
' rewrite first compares the stored text with the new text and writes only when they differ, so a
' repeated run leaves matching rows untouched.
Partial Public Module Changement_1_09

    ''' <summary>
    ''' Runs six steps in order: add CieDetails.HisCIME, retype Polices amount columns and add
    ''' CommissionProd, rewrite the producer payable reports, register
    ''' SP_V_SommaireProductionAssureur, rewrite Payable_Ass, then add sixteen code columns to
    ''' Succursales. Adding HisCIME must come before the producer report rewrite, because the new
    ''' Commission and Payable formulas read Ci.HisCIME. Running those reports against a database
    ''' without that column would fail on an unknown column. The last step is independent of the
    ''' others and could move without affecting the report texts.
    ''' </summary>
    Private Sub ChangementZenmelia_1_9_125()
        ' HisCIME is a one-byte flag that defaults to 0 and may be NULL. The producer report
        ' formulas use it as the condition of IF(Ci.HisCIME, ...). Any nonzero value takes the
        ' stored O.MontantComiProd. Both 0 and NULL fall through to the computed commission, since
        ' MySQL's IF treats NULL as false. So existing companies keep the computed commission
        ' until the flag is set on them. The column name passed as the second argument is the one
        ' the ALTER creates, and the statement places it right after NomLongEN.
        G_DBConnection.AddColumnToTable("CieDetails", "HisCIME", _
"ALTER TABLE `CieDetails` ADD COLUMN `HisCIME` TINYINT(1) DEFAULT 0 NULL AFTER `NomLongEN`;", True, "DATABASE()")
        ' Only CommissionProd is new here, and it is the column name passed as the second
        ' argument. Every other clause is a CHANGE that keeps the column's name and redefines its
        ' type and default. Amount columns become DECIMAL(12,2), which allows ten integer digits
        ' and two decimals, e.g. up to 9999999999.99. CommissionPourcent becomes DECIMAL(8,5), up
        ' to 999.99999. TaxeTaux and the Hon1/Hon2 rate and percent columns become DECIMAL(7,5),
        ' up to 99.99999. The Hon1 and Hon2 columns become NOT NULL with zero defaults, and
        ' Hon2Type becomes INT(11).
        G_DBConnection.AddColumnToTable("Polices", "CommissionProd", _
"ALTER TABLE `Polices` CHANGE `Montant` `Montant` DECIMAL(12,2) DEFAULT 0.000 NULL,CHANGE `PrimeTotal` `PrimeTotal` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `NonTaxable` `NonTaxable` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `PrimeAnnuel` `PrimeAnnuel` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `Solde` `Solde` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `SoldePrime` `SoldePrime` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `SoldeNonTax` `SoldeNonTax` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `SoldeTax` `SoldeTax` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `SoldeHon` `SoldeHon` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `CommissionPourcent` `CommissionPourcent` DECIMAL(8,5) DEFAULT 0.00000 NULL,CHANGE `CommissionMontant` `CommissionMontant` DECIMAL(12,2) DEFAULT 0.00 NULL,ADD COLUMN `CommissionProd` DECIMAL(12,2) DEFAULT 0.00 NULL AFTER `CommissionMontant`,CHANGE `Honoraire` `Honoraire` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `Taxe` `Taxe` DECIMAL(12,2) DEFAULT 0.00 NULL,CHANGE `TaxeTaux` `TaxeTaux` DECIMAL(7,5) DEFAULT 0.00000 NULL,CHANGE `Hon1TauxTaxe` `Hon1TauxTaxe` DECIMAL(7,5) DEFAULT 0.00000 NOT NULL,CHANGE `Hon1Pourcent` `Hon1Pourcent` DECIMAL(7,5) DEFAULT 0.00000 NOT NULL,CHANGE `Hon1Montant` `Hon1Montant` DECIMAL(12,2) DEFAULT 0.00 NOT NULL,CHANGE `Hon2Type` `Hon2Type` INT(11) DEFAULT 0 NOT NULL,CHANGE `Hon2TauxTaxe` `Hon2TauxTaxe` DECIMAL(7,5) DEFAULT 0.00000 NOT NULL,CHANGE `Hon2Pourcent` `Hon2Pourcent` DECIMAL(7,5) DEFAULT 0.00000 NOT NULL,CHANGE `Hon2Montant` `Hon2Montant` DECIMAL(12,2) DEFAULT 0.00 NOT NULL;", True, "DATABASE()")

        ' Reads the SelectColumns of the Payable_producteur row and compares it character for
        ' character with the new text, including line breaks and spacing. If this literal ever
        ' drifts from the value written under SelectColumns below, even by whitespace, the check
        ' never matches and the rewrite runs on every pass. Only this one row is read, yet the
        ' update below writes four report rows. When this row already matches, the other three are
        ' left as they are, whatever their current text.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Payable_producteur'") <> "O.FKClient AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable" Then
            ' Keys are Rapports column names and values are their new contents; the dictionary
            ' goes to G_DBConnection.Update together with a condition on Ident. SelectColumns
            ' holds the per-row column list and FooterSum holds the totals row. Both are written
            ' in the same call, so the rows and their totals always come from the same version of
            ' the formulas.
            Dim man As New Dictionary(Of String, String)
            ' TauxResultant multiplies the company rate (NewTauxComiComp when not NULL, else
            ' TauxComiComp) by TauxComiProd/100 and PartPaye/100, e.g. 15 × 0.40 × 0.50 = 3.000.
            ' Commission, rounded to cents, is MontantComiProd × PartPaye/100 when Ci.HisCIME is
            ' set. Otherwise it takes a base of MontantComiComp when TauxComiComp equals
            ' MontantComiComp, else MontantBrut × rate/100, then multiplies by TauxComiProd/100
            ' and PartPaye/100. With MontantBrut 1000, rate 15, MontantComiComp 150, TauxComiProd
            ' 40 and PartPaye 50: 1000 × 15/100 = 150, × 0.40 = 60, × 0.50 = 30.00. With HisCIME
            ' set and MontantComiProd 80: 80 × 0.50 = 40.00.
            man.Add("SelectColumns", "O.FKClient AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable")
            ' In the row list, Hon is the amount of the first of Hon1, Hon2, Hon3 whose type is 2,
            ' or 0 when none is. Payable adds Commission, the FD sum and Hon, e.g. 30.00 + 5.00 +
            ' 25.00 = 60.00. The totals row repeats every alias in the same order, with '' for
            ' names, dates and rates and SUM for amounts. Commission is rounded inside SUM, row by
            ' row, so the footer equals the sum of the displayed commissions. Two rows of 0.005
            ' each total 0.02 this way, where rounding the raw sum once would give 0.01.
            man.Add("FooterSum", "'' AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + (SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))))) AS Payable")
            ' All four idents listed receive the same two column texts in one call. The rewrite is
            ' therefore applied to them as a group, even though only the Payable_producteur row
            ' was checked above.
            G_DBConnection.Update("Rapports", man, "Ident IN ('payable_producteur','payable_producteur_Agence','payable_producteur_Direct','payable_sous-agents')", False)
        End If

        ' Registers, under the key SP_V_SommaireProductionAssureur, a stored procedure taking four
        ' TEXT parameters. The body uses pChampsDefault, a fixed list of aliased columns from the
        ' operation and its joined tables, when TRIM(pChamps) is empty, and the caller's pChamps
        ' otherwise. It concatenates SELECT, the columns, the FROM and joins, pWhere, pGroup and
        ' pOrder with single spaces and adds no keywords. Callers therefore pass whole clauses
        ' such as WHERE ..., GROUP BY ... or ORDER BY ..., or '' to omit one. A NULL argument
        ' makes CONCAT return NULL. The text goes through @pRequete because PREPARE takes only a
        ' literal or user variable.
        AddToDictio("SP_V_SommaireProductionAssureur", New Routine With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
            .RoutineDefinition = "BEGIN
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
     JOIN `Clients` `Cli`
       ON `Cli`.`PKClient` = `P`.`FKClient`
     JOIN `Clients` `Ass`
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
        })

        ' Payable_Ass is checked and written on its own, unlike the producer group above. As
        ' there, this literal must stay identical to the SelectColumns value below, whitespace
        ' included, or the update repeats on every run. The Cli_NomComplet and
        ' Cli_NomCompletInvert aliases here are built from the Ass alias (Prenom and Nom of the
        ' insured client joined as Ass), not from Cli.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Payable_Ass'") <> "Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut`-`MontantComiComp`, 0) AS Payable,
IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0 ) + `MontantComiComp` + O.Honoraire, 0) AS Recevable,
Ci.NomCourtFR, 
Ci.NomCourtEN" Then
            ' prm carries the same two Rapports columns as man above: SelectColumns for the rows
            ' and FooterSum for the totals line.
            Dim prm As New Dictionary(Of String, String)
            ' Ci.FKMode decides whether a row shows a Payable or a Recevable amount. TPA is
            ' MontantTaxe only when Ci.Tax is 'Assureur'. With FKMode 1, Payable is the MtFDCie
            ' sum (0 when NULL) + TPA + MontantBrut − MontantComiComp, e.g. 25 + 90 + 1000 − 150 =
            ' 965, and Recevable is 0. With FKMode 2, Recevable is the MtFDCabinet + MtFDProd sum,
            ' plus MontantTaxe when Ci.Tax is 'Cabinet', plus MontantComiComp and Honoraire, e.g.
            ' 15 + 90 + 150 + 50 = 305, and Payable is 0. Any other FKMode gives 0 for both.
            prm.Add("SelectColumns", _
"Cli.FKFicheClient,
P.`NoPolice`,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
`G`.`DescCourtFR` AS `G_DescCourtFR`,
`G`.`DescCourtEN` AS `G_DescCourtEN`,
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`,
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`,
`O`.`DateEff`, 
SUM(VMTF.MtFDCie) AS FraisDivers,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA,
`MontantBrut`,
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal,
O.`TauxComiComp` AS TauxComiComp,
`MontantComiComp`,
IF(Ci.FKMode = 1, IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut`-`MontantComiComp`, 0) AS Payable,
IF(Ci.FKMode = 2, IFNULL(SUM(VMTF.MtFDCabinet + VMTF.MtFDProd),0)+IF(Ci.`Tax`='Cabinet', `MontantTaxe`, 0 ) + `MontantComiComp` + O.Honoraire, 0) AS Recevable,
Ci.NomCourtFR, 
Ci.NomCourtEN")
            ' In the totals row, Payable and Recevable apply the same FKMode test to each row and
            ' then sum the results. The fee amounts are wrapped in IFNULL row by row, so a missing
            ' fee counts as 0 instead of making that row's term NULL. For FKMode 2, a row where
            ' either MtFDCabinet or MtFDProd is NULL contributes 0 fees, because the pair adds up
            ' to NULL before IFNULL applies. MontantTotal is the TPA total plus the MontantBrut
            ' total.
            prm.Add("FooterSum", _
"'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS NoPolice,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS G_DescCourtFR,
'' AS G_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateEff,
SUM(VMTF.MtFDCie) AS FraisDivers,
SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA,
SUM(`MontantBrut`) AS MontantBrut,
SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal,
'' AS TauxComiComp,
SUM(`MontantComiComp`) AS MontantComiComp,
SUM(IF(Ci.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable,
SUM(IF(Ci.FKMode = 2, IFNULL(VMTF.MtFDCabinet + VMTF.MtFDProd,0) + IF(Ci.`Tax` = 'Cabinet',`MontantTaxe`,0) + `MontantComiComp` + O.Honoraire,0)) AS Recevable,
'' AS NomCourtFR,
'' AS NomCourtEN")
            ' Writes only the Payable_Ass row, which is the same single row read by the check
            ' above.
            G_DBConnection.Update("Rapports", prm, "Ident = 'Payable_Ass'", False)
        End If

        ' Adds sixteen nullable VARCHAR(9) utf8 columns to Succursales in one statement. Each is
        ' placed AFTER the one before it, so together they form a contiguous run following
        ' VersementEnAnnexe, from SommaireComptableCodeGLCompteARecevoir to
        ' SommaireComptableCodeGLAjstCAR. The column name passed is the first in that chain. To
        ' add another column inside the run, name its predecessor in its AFTER and point the
        ' following column's AFTER at the new one. Each stored code is capped at nine characters.
        G_DBConnection.AddColumnToTable("Succursales", "SommaireComptableCodeGLCompteARecevoir", "ALTER TABLE `Succursales` ADD COLUMN `SommaireComptableCodeGLCompteARecevoir` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `VersementEnAnnexe`, ADD COLUMN `SommaireComptableCodeGLPrimeNettes` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLCompteARecevoir`, ADD COLUMN `SommaireComptableCodeGLCommission` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLPrimeNettes`, ADD COLUMN `SommaireComptableCodeGLTPAPayable` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLCommission`, ADD COLUMN `SommaireComptableCodeGLCompteTPA` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLTPAPayable`, ADD COLUMN `SommaireComptableCodeGLHonProf` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLCompteTPA`, ADD COLUMN `SommaireComptableCodeGLFraisDiver` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLHonProf`, ADD COLUMN `SommaireComptableCodeGLInteretNonGagne` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLFraisDiver`, ADD COLUMN `SommaireComptableCodeGLEnc` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLInteretNonGagne`, ADD COLUMN `SommaireComptableCodeGLEncCAR` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLEnc`, ADD COLUMN `SommaireComptableCodeGLRem` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLEncCAR`, ADD COLUMN `SommaireComptableCodeGLRemCAR` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLRem`, ADD COLUMN `SommaireComptableCodeGLNSF` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLRemCAR`, ADD COLUMN `SommaireComptableCodeGLNSFCAR` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLNSF`, ADD COLUMN `SommaireComptableCodeGLAjst` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLNSFCAR`, ADD COLUMN `SommaireComptableCodeGLAjstCAR` VARCHAR(9) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SommaireComptableCodeGLAjst`;", True, "DATABASE()")
    End Sub

End Module
