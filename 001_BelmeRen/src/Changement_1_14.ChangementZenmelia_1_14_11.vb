Partial Public Module Changement_1_14

#Region "Version 1.14"

    ''' <summary>
    ''' Runs one sequence of database changes over the shared G_DBConnection. It adds columns to
    ''' PoliceVie and passes new SQL fragments for the NewNQoteSom report and four payable reports
    ''' to UpdateRapportTable.UpdateTable. It also registers a stored-procedure descriptor for
    ''' SP_V_FicheClientDetail, adds LogType 69 when it is absent, and creates two tables. Each
    ''' UpdateTable call names a report, a piece of SQL text and an UpdateRapportCol member saying
    ''' which part of the report the text fills, so one report is built up by several calls. The
    ''' Routine object is fully populated before AddToDictio receives it.
    ''' </summary>
    Private Sub ChangementZenmelia_1_14_11()

        ' Adds a nullable TEXT column, RaisonAnnulation, to PoliceVie with utf8 and
        ' utf8_unicode_ci. The table and column names are passed next to the full ALTER statement,
        ' so all three must be kept in agreement if any of them is edited. AFTER `MontantCumule`
        ' only sets the column's position, but MySQL rejects the statement if PoliceVie has no
        ' MontantCumule column. With NULL allowed and no default, every existing row reads NULL in
        ' the new column until something writes to it.
        G_DBConnection.AddColumnToTable("PoliceVie", "RaisonAnnulation", "ALTER TABLE `PoliceVie` ADD COLUMN `RaisonAnnulation` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `MontantCumule`;", True, "DATABASE()")

        ' Select list for NewNQoteSom. It applies to the outer query of the next call, which
        ' groups by O.FKEmployer, so each output row covers one producer. VenduNum is 1 or 0 per
        ' policy, so 3 sold out of 4 policies gives Vendu 3, NbPolice 4 and TauxVente (3/4)*100 =
        ' 75. PrimeVendu arrives already per policy. A quote Q plus a sale N of 500 gives two O
        ' rows, each joined to the same OO row, so the inner SUM is 1000. Dividing by
        ' COUNT(DISTINCT O.PkOperation) = 2 brings it back to 500 before it is summed here.
        UpdateRapportTable.UpdateTable("NewNQoteSom", "PkOperation,
SUM(PrimePasVendu) AS PrimePasVendu,
SUM(PrimeVendu) AS PrimeVendu,
SUM(VenduNum) AS Vendu,
COUNT(*) AS NbPolice,
(SUM(VenduNum)/COUNT(*))*100 AS TauxVente,
TRIM(CONCAT(TRIM(IFNULL(E.Prenom,'')),' ',TRIM(IFNULL(E.Nom,'')))) AS NomProd", UpdateRapportCol.SelectColumns)


        ' Source for NewNQoteSom. The derived table O keeps one row per (FKClient, FkPolice) among
        ' operations coded Q, P or N. It reaches Polices and lstStatusPolice through inner joins,
        ' so a policy missing either is dropped. OO is any N operation on the same policy whose
        ' SousCode is not 'C'; finding one makes Vendu true and PrimePasVendu 0. OD works as a
        ' filter: a policy with a DUP or DEP operation of SousCode 'P' matches OD and is removed
        ' by OD.PkOperation IS NULL. The same {0} text is substituted into the OO join and the
        ' WHERE, so it must suit both places.
        UpdateRapportTable.UpdateTable("NewNQoteSom",
"(
SELECT O.PkOperation, 
O.FKClient, 
O.FkPolice, 
O.DateOp, 
O.DateEff, 
O.DatePeriode, 
LSP.NomCourtFR AS StatusFR, 
LSP.NomCourtEN AS StatusEN, 
CL.DescCourtFR AS ClasseFR, 
CL.DescCourtEN AS ClasseEN, 
IF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu, 
ROUND(SUM(IFNULL(OO.MontantBrut,0)) / COUNT(DISTINCT O.PkOperation),2) AS PrimeVendu, 
P.DateEffective, 
OO.PkOperation IS NOT NULL AS Vendu, 
IF(OO.PkOperation IS NOT NULL,1,0) AS VenduNum, 
OO.DateOp AS DateVendu, 
CiQ.NomCourtFR AS NomCieQuote, 
CiV.NomCourtFR AS NomCieVendeur,
P.FKEmployer
FROM  Operation AS O 
JOIN Polices AS P 
  ON P.FKFicheClient = O.FKClient 
  AND P.PoliceNum = O.FkPolice 
LEFT JOIN Operation AS OO 
  ON OO.FKClient = O.FKClient 
  AND OO.FkPolice = O.FkPolice 
  AND OO.Code = 'N' 
  AND OO.SousCode <> 'C' 
  AND {0}
LEFT JOIN Operation AS OD 
  ON OD.FKClient = O.FKClient 
  AND OD.FkPolice = O.FkPolice 
  AND OD.Code IN ('DUP','DEP') 
  AND OD.SousCode = 'P' 
JOIN lstStatusPolice AS LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice 
LEFT JOIN `Classes`AS CL ON CL.`PKClasse` = O.FKClasse 
LEFT JOIN CieDetails AS CiQ ON CiQ.PKCieDetail = O.FKCie 
LEFT JOIN CieDetails AS CiV ON CiV.PKCieDetail = OO.FKCie 
WHERE O.Code IN ('Q','P','N') 
   AND OD.PkOperation IS NULL 
   AND {0}
GROUP BY O.FKClient, O.FkPolice 
ORDER BY O.FKClient, O.FkPolice) AS O
JOIN Employers AS E
  ON E.PKEmployer = O.FKEmployer
GROUP BY O.FKEmployer", UpdateRapportCol.Tables)


        ' Detail columns for payable_producteur, one row per source row. Commission is ROUND(base
        ' * PartPaye/100, 2). The base is MontantComiProd when Ci.HisCIME is set; otherwise it is
        ' MontantComiComp when that equals TauxComiComp, or else MontantBrut*TauxComiComp/100, and
        ' in both of those cases it is then multiplied by TauxComiProd/100. With MontantBrut 1000,
        ' rate 12, stored 120, TauxComiProd 50 and PartPaye 100: 1000*12/100 = 120, halved to
        ' 60.00. CommissionCabinet is then 120 - 60 = 60, and TauxResultant is 12*0.5*1 = 6.000.
        ' Payable adds the summed F.Montant and the first honorarium of type 2, checked Hon1,
        ' Hon2, Hon3 in turn.
        UpdateRapportTable.UpdateTable("payable_producteur",
"O.FKClient AS FKFicheClient,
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
(O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND(((O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS CommissionCabinet,
IFNULL(O.Hon1Montant,0) AS HonoraireCabinet,
IFNULL(FCA.Montant, 0) AS FDCabinet,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IFNULL(O.Hon2Montant, 0) AS Hon,
ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF((O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF((O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

        ' Footer for payable_producteur. Every alias of the detail list appears once, with the
        ' descriptive columns set to '' and each money column replaced by the SUM of its per-row
        ' expression, so rounding happens on each row before adding. Recevable is 0 for TypePol
        ' 'D'. Otherwise it is MontantBrut + MontantTaxe + FDMontant + Hon1Montant - Hon2Montant
        ' minus a rounded commission that has no HisCIME branch, for example 1000+150+10+20-25-60
        ' = 1095. Payable and Recevable compare TauxComiComp with ABS(MontantComiComp), so a
        ' stored -12 against a rate of 12 is taken as is. Hon here sums Hon2Montant whatever its
        ' type.
        UpdateRapportTable.UpdateTable("payable_producteur",
"'' AS FKFicheClient,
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
IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IFNULL(O.Hon2Montant, 0)) AS Hon,
SUM(MontantComiComp - ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS CommissionCabinet,
SUM(IFNULL(O.Hon1Montant,0)) AS HonoraireCabinet,
SUM(IFNULL(FCA.Montant, 0)) AS FDCabinet,
SUM(ROUND(
IF(Ci.HisCIME, O.MontantComiProd,
IF((O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - 
ROUND(IF((O.`TauxComiComp`) = ABS(O.MontantComiComp),O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

        ' Detail columns for payable_producteur_Agence. Its Commission, TauxResultant and
        ' Commission5Pourcent expressions match those of payable_producteur, but it has no
        ' MontantTaxe, CommissionCabinet, HonoraireCabinet, FDCabinet or Recevable. Hon here is
        ' the chosen type-2 honorarium, the same value Payable adds. With Hon1Type 1 and Hon2Type
        ' 2 holding 25, Hon is 25; with no type equal to 2, Hon is 0. A type-2 Hon1 whose amount
        ' is NULL gives 0 even if Hon2 is also type 2, because the nested IF stops at the first
        ' match. Payable compares TauxComiComp with MontantComiComp directly, without ABS.
        UpdateRapportTable.UpdateTable("payable_producteur_Agence",
"O.FKClient AS FKFicheClient,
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
(O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND(((O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

        ' Footer for payable_producteur_Agence, parallel to its detail list. Both lists have 25
        ' columns in the same order: 15 descriptive ones, MontantBrut, four rates, then
        ' Commission, FD, Hon, Payable and Commission5Pourcent. The rates become '' because a sum
        ' of percentages means nothing. Since Payable here is SUM(rounded commission) + SUM(FD) +
        ' SUM(chosen honorarium), it equals the total of the detail Payables: rows of 95 and 40
        ' give 135. Commission5Pourcent also sums rounded values, so 1234.57 on three rows gives
        ' 61.73 three times, 185.19.
        UpdateRapportTable.UpdateTable("payable_producteur_Agence",
"'' AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

        ' Detail columns for payable_producteur_Direct; the text is the same as the Agence list,
        ' so a change to a formula in one must be copied by hand into the other. TauxResultant
        ' keeps three decimals: a rate of 11.3 with TauxComiProd 33 and PartPaye 70 gives
        ' 11.3*0.33 = 3.729, then *0.7 = 2.6103, rounded to 2.610. FD is the only aggregate in
        ' this list; for an output row covering F rows of 10 and 5 it gives 15, while the other
        ' columns come from single values.
        UpdateRapportTable.UpdateTable("payable_producteur_Direct",
"O.FKClient AS FKFicheClient,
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
(O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND(((O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent", UpdateRapportCol.SelectColumns)

        ' Footer for payable_producteur_Direct, with the same 25 columns in the same order as its
        ' detail list and the same expressions as the Agence footer. When a column is added to the
        ' detail list, an entry with the same alias, either '' or a SUM, is needed here to keep
        ' the two lists parallel. An empty result makes every SUM NULL rather than 0, since SUM
        ' over no rows returns NULL in MySQL; the '' placeholders are constants either way.
        UpdateRapportTable.UpdateTable("payable_producteur_Direct",
"'' AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable,
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent", UpdateRapportCol.FooterSum)

        ' Detail columns for payable_sous-agents: the Agence and Direct lists without
        ' Commission5Pourcent, 24 columns. When HisCIME is set, the base skips both rate steps:
        ' MontantComiProd 75 with PartPaye 50 gives ROUND(75*0.5, 2) = 37.50, and neither
        ' TauxComiComp nor TauxComiProd is read. When MontantComiComp happens to equal
        ' TauxComiComp, for example 12 and 12, the stored 12 is used as the company amount instead
        ' of MontantBrut*12/100.
        UpdateRapportTable.UpdateTable("payable_sous-agents",
"O.FKClient AS FKFicheClient,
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
(O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND(((O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable", UpdateRapportCol.SelectColumns)

        ' Footer for payable_sous-agents, matching its 24 detail columns in order, again without
        ' Commission5Pourcent. Each money column sums the same per-row expression as the detail
        ' list, so its total agrees with the sum of the rows shown. The four rate columns and
        ' every descriptive column are ''; nothing else needs changing here unless the detail list
        ' gains or loses a column.
        UpdateRapportTable.UpdateTable("payable_sous-agents",
"'' AS FKFicheClient,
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
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(
IF( Ci.HisCIME, O.MontantComiProd,
IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable", UpdateRapportCol.FooterSum)

        ' All four payable reports receive SP_V_PayableProducteur as their Tables part, so they
        ' read from one shared source. That source must expose every alias the column lists above
        ' use: O, Ci, PP, F, Cl, LCSC, Cli and Prod. A column added to the source is not shown
        ' until the lists above name it, and an alias renamed in the source affects each of these
        ' reports at once.
        UpdateRapportTable.UpdateTable("payable_sous-agents", "SP_V_PayableProducteur", UpdateRapportCol.Tables)
        ' The Direct list reads O.Hon1Type to O.Hon3Type and the matching amounts, Ci.HisCIME,
        ' O.MontantComiProd and PP.PartPaye, so the shared source must keep all of these for this
        ' report.
        UpdateRapportTable.UpdateTable("payable_producteur_Direct", "SP_V_PayableProducteur", UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("payable_producteur_Agence", "SP_V_PayableProducteur", UpdateRapportCol.Tables)
        ' payable_producteur needs the most from the shared source. Besides the aliases the others
        ' use, it reads FCA.Montant for FDCabinet, and O.MontantTaxe, O.FDMontant, O.TypePol and
        ' O.Hon1Montant for Recevable.
        UpdateRapportTable.UpdateTable("payable_producteur", "SP_V_PayableProducteur", UpdateRapportCol.Tables)

        ' Descriptor for SP_V_FicheClientDetail. It stays local and is handed over whole at
        ' AddToDictio, so every property must be set before that call.
        Dim newRoutine As Routine
        newRoutine = New Routine
        newRoutine.ChangeTab = False
        ' With StoredProc, RoutineDefinition holds a procedure body running from BEGIN to END, and
        ' the parameter list is kept apart in RoutineVariables.
        newRoutine.RoutineType = e_RoutineType.StoredProc
        ' The four TEXT fragments are joined as SELECT, fields, FROM block, pWhere, pGroup,
        ' pOrder, which is not their declared order. No keywords are added, so callers pass whole
        ' clauses such as 'WHERE FC.PKFicheClient = 42', 'GROUP BY ...' and 'ORDER BY ...'. An
        ' empty string only leaves a blank. MySQL's CONCAT returns NULL when any argument is NULL,
        ' so a NULL clause leaves @pRequete NULL and PREPARE fails; unused clauses take ''.
        newRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body builds one SELECT at run time; VB doubles each quote, so MySQL sees
        ' double-quoted literals. If TRIM(pChamps) is '', the default list is used; otherwise
        ' pChamps replaces it, and a NULL pChamps fails that test and goes to ELSE. The text goes
        ' into the session variable @pRequete because PREPARE takes only a literal or a user
        ' variable. For example, PKFicheClient 42 gives CLI_CodeBancaire '00042', which is
        ' prefixed by S.Code for CLI_CodeBancaireSuc. A negative FKEmployerOuvertPar such as -7
        ' joins Owner 7 and appends a fixed tag. Each conjoint row (FKRelIndividu = 3) adds its
        ' own result row.
        newRoutine.RoutineDefinition =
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
       TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')), ' ', TRIM(IFNULL(C.Nom,''))))                                    AS `Cli_NomComplet`,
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

        ' Passes the finished descriptor to AddToDictio under SP_V_FicheClientDetail. The name
        ' given here and the body and four parameters the object carries must describe the same
        ' procedure.
        AddToDictio("SP_V_FicheClientDetail", newRoutine)

        'FACT : 8984 Ajout du log de changement d'adresse
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 69;", 0) = 0 Then
            ' Runs only when the COUNT(*) check finds no LogType row with key 69, so running this
            ' routine again does not add a second row. The key is written explicitly, so code that
            ' looks this log type up by 69 finds it. Inside the MySQL string, \' is the escaped
            ' apostrophe of the French description; VB passes the backslash through unchanged
            ' because VB strings have no backslash escapes.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) VALUES (69, 'Téléchargement, changement d\'adresse', 'Download, address change', '2017-06-22');")
        End If

        'FACT : 8357 Nouvelles tables CategorieVie et CARCommentaire
        G_DBConnection.CreateTableWhitSql("CategorieVie", "CREATE TABLE `CategorieVie`(  
  `PKCategorieVie` INT(11) NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR(25) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DescEN` VARCHAR(25) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKCategorieVie`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
        ' Adds PoliceVie.FKCategorie as a nullable INT(11) after FKGenre. This matches the type of
        ' PKCategorieVie in CategorieVie, created just above with an auto-increment key and
        ' 25-character DescFR and DescEN. The statement declares no FOREIGN KEY, so the database
        ' does not check that a value names an existing category. Existing rows get NULL. As with
        ' RaisonAnnulation, MySQL rejects the ALTER if FKGenre is missing from PoliceVie.
        G_DBConnection.AddColumnToTable("PoliceVie", "FKCategorie", "ALTER TABLE `PoliceVie` ADD COLUMN `FKCategorie` INT(11) NULL AFTER `FKGenre`;", True, "DATABASE()")

        ' Creates CARCommentaire, with nullable FKFicheClient and FKEmployer INT(11) columns and
        ' no FOREIGN KEY clauses. MontantDue is DECIMAL(12,2), so it holds up to 10 digits before
        ' the point, 9999999999.99 at most, and stores amounts at two decimals. An INSERT that
        ' omits Actif gets 1, and one that omits InsertDate gets the current timestamp.
        ' Commentaire holds at most 255 characters. Engine, charset and collation are the same as
        ' for CategorieVie above.
        G_DBConnection.CreateTableWhitSql("CARCommentaire", "CREATE TABLE `CARCommentaire`(  
  `PKCARCommentaire` INT(11) NOT NULL AUTO_INCREMENT,
  `FKFicheClient` INT(11),
  `FKEmployer` INT(11),
  `Commentaire` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci,
  `MontantDue` DECIMAL(12,2),
  `DateReleve` DATE,
  `Actif` TINYINT(1) DEFAULT 1,
  `InsertDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKCARCommentaire`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    End Sub

#End Region 'Version 1.14


End Module
