' Registers report definitions in the Rapports table and rewrites SQL stored in existing ones,
' running its calls in a fixed order. addRapport receives a report Ident together with a full
' INSERT statement. UpdateTable receives an Ident, a SQL fragment and an UpdateRapportCol member
' whose names match Rapports columns such as SelectColumns, FooterSum and Tables. Order matters
' twice: CoteNouv is added before its Tables SQL is replaced, and the UPDATE that fills the new
' CodeSousCodeFiltre column targets the ConcilBankEncaissement row registered at the top. Footer
' strings use blank placeholders for text columns and mostly sum amounts.
Partial Public Module Changement_1_16

#Region "Version 1.19"

    'AJOUT 1.16.80 04 Juillet 2018
    '	Ajouter nouvelle facon de faire la table operation
    Private Sub ChangementDavid_1_16_80()
        'AJOUT 1.16.80.00 04 Juillet 2018
        '	Ajouter nouvelle facon de faire la table operation
        mEvroren.G_DBConnection.addRapport("ConcilBankEncaissement",
                                          "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','ConcilBankEncaissement','Conciliation encaissement','Conciliation, collection','Conciliation encaissement','Conciliation, collection','FKClient,FkPolice,DateEff,MontantBrut,TauxComiComp,NoIARD,NomComplet,CommissionPaidDate,ConcilErreur,Concilier,ConsilDesc',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,DatePer,TypePol,TypeAction,Assureur','ChampDateEffName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','ConcilBancaire','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2018-07-04 10:35:35');")
        ' Commercial means a genre with GroupeRapportResultat 7 or 8. Every other row, including
        ' one with no matching genre, counts as personal. Operations with no insurer or no
        ' regroupement are grouped under 0, so the total row WITH ROLLUP adds is the only one whose
        ' FKRegroupementDeCies is NULL. That row is copied to Temp_Total, relabelled Total with
        ' NeeToBeBold=1, then cross-joined to every row for the percentages. Example: 250 premium
        ' out of 1000 gives PourcentPrime 25.0, and the Total row gives 100. A zero total makes
        ' the division NULL. {0} sits inside WHERE, where the alias O is in scope, which is why
        ' the field names later in this row carry the O. prefix.
        mEvroren.G_DBConnection.addRapport("PersoComm",
                                          "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','PersoComm','Personnel VS Commercial','Personnel VS Commercial','Personnel VS Commercial','Personnel VS Commercial','Ci_NomLongFR,Ci_NomLongEN,MontantPrime,MontantPrimeComm,MontantPrimePers,MontantComm,MontantCommComm,MontantCommPers,PourcentPrime,PourcentPrimeComm,PourcentPrimePers,PourcentComm,PourcentCommComm, PourcentCommPers',NULL,NULL,'CREATE TEMPORARY TABLE Temp_Val (FKRegroupementDeCies INT NULL) \r\nSELECT\r\nIFNULL(Ci.`FKRegroupementDeCies`,0) AS FKRegroupementDeCies,\r\nCi.NomLongFR AS Ci_NomLongFR,\r\nCi.NomLongEN AS Ci_NomLongEN,\r\nSUM(O.MontantBrut) AS MontantPrime,\r\nSUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat` = 8,O.MontantBrut,0)) AS MontantPrimeComm,\r\nSUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat` = 8,0,O.MontantBrut)) AS MontantPrimePers,\r\nSUM(O.MontantComiComp) AS MontantComm,\r\nSUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat` = 8,O.MontantComiComp,0)) AS MontantCommComm,\r\nSUM(IF(G.`GroupeRapportResultat` = 7 OR G.`GroupeRapportResultat` = 8,0,O.MontantComiComp)) AS MontantCommPers,\r\n0 AS NeeToBeBold\r\nFROM  `Operation` `O`  \r\n	LEFT JOIN `Classes` `Cl`  \r\n	  ON `O`.`FKClasse` = `Cl`.`PKClasse`  \r\n	LEFT JOIN `Genres` `G`  \r\n	  ON `O`.`FKGenre` = `G`.`PKGenre`  \r\n	LEFT JOIN `CieDetails` `Ci`  \r\n	  ON `Ci`.`PKCieDetail` = `O`.`FKCie`  \r\n	LEFT JOIN `LstCodeSousCodes` `LCSC`  \r\n	  ON `LCSC`.`PKCodeSousCode` = `O`.`FKCodeSousCode`  \r\nWHERE LCSC.GroupFacture AND {0} \r\nGROUP BY IFNULL(Ci.`FKRegroupementDeCies`,0) WITH ROLLUP;\r\nCREATE TEMPORARY TABLE Temp_Total SELECT * FROM Temp_Val WHERE FKRegroupementDeCies IS NULL;\r\nUPDATE Temp_Val SET Ci_NomLongFR=\'Total\', Ci_NomLongEN=\'Total\', NeeToBeBold=1 WHERE FKRegroupementDeCies IS NULL;\r\nSELECT V.*,\r\n	V.MontantPrime/T.MontantPrime*100.0 AS PourcentPrime,\r\n	V.MontantPrimeComm/T.MontantPrimeComm*100.0 AS PourcentPrimeComm,\r\n	V.MontantPrimePers/T.MontantPrimePers*100.0 AS PourcentPrimePers,\r\n	V.MontantComm/T.MontantComm*100.0 AS PourcentComm,\r\n	V.MontantCommComm/T.MontantCommComm*100.0 AS PourcentCommComm,\r\n	V.MontantCommPers/T.MontantCommPers*100.0 AS PourcentCommPers\r\nFROM Temp_Val AS V\r\n	JOIN Temp_Total AS T;\r\nDROP TEMPORARY TABLE Temp_Val;\r\nDROP TEMPORARY TABLE Temp_Total;',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DatePer,Producteur,TypePol,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule\r\n','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-03-04 11:35:24');")


        ' Column list for nanr, with 22 aliases that the footer string below repeats in the same
        ' order. Client names come in both orders, and TRIM removes the stray space when one part
        ' is empty: Prenom '' with Nom 'B' gives 'B'. CONCAT returns NULL when any argument is
        ' NULL, so a NULL Prenom or Nom blanks the whole name, and any NULL phone blanks Tel.
        ' PrimeTotal and Solde carry no table alias, so each must resolve to only one table in the
        ' joined query.
        UpdateRapportTable.UpdateTable("nanr",
                                       "P.FKFicheClient, 
MD.CodeModule AS Module, 
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, 
CI.NomCourtFR  AS CI_NomCourtFR, 
CI.NomCourtEN  AS CI_NomCourtEN, 
M.CodeFR  AS M_CodeFR, 
M.CodeEN  AS M_CodeEN, 
P.NoPolice, 
P.PoliceNum, 
P.DateEffective, 
P.DateEcheance, 
CL.DescCourtFR  AS CL_DescCourtFR, 
CL.DescCourtEN  AS CL_DescCourtEN, 
`M`.`TextFR` AS `M_TextFR`, 
`M`.`TextEN` AS `M_TextEN`, 
PrimeTotal AS Prime, 
Solde AS Solde, 
CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel, 
E.CodeUtil, 
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, 
P.FKEmployer as FKEmplProdPol",
                                       UpdateRapportCol.SelectColumns)

        ' Footer for nanr returns one row whose 22 aliases match the column list above one for
        ' one. Every text, date and key column is an empty string, so the row lines up under the
        ' detail rows, and only Prime and Solde are summed. Example: two policies with PrimeTotal
        ' 500 and 300 and Solde 100 and 0 give Prime 800 and Solde 100. SUM skips NULLs and gives
        ' NULL only when every value is NULL.
        UpdateRapportTable.UpdateTable("nanr",
                                       "'' AS FKFicheClient, 
'' AS Module, 
'' AS Cli_Nom, 
'' AS Cli_NomInvert, 
'' AS CI_NomCourtFR, 
'' AS CI_NomCourtEN, 
'' AS M_CodeFR, 
'' AS M_CodeEN, 
'' AS NoPolice, 
'' AS PoliceNum, 
'' AS DateEffective, 
'' AS DateEcheance, 
'' AS CL_DescCourtFR, 
'' AS CL_DescCourtEN, 
'' AS M_TextFR, 
'' AS M_TextEN, 
SUM(PrimeTotal) AS Prime, 
SUM(Solde) AS Solde, 
'' AS Tel, 
'' AS CodeUtil, 
'' AS E_Nom, 
'' AS FKEmplProdPol 
 
",
UpdateRapportCol.FooterSum)

        ' CoteNouv pairs quotes with sales. It keeps quotes (Code Q) and P or N operations whose
        ' SousCode is not C. The rows are grouped by client, by policy and, for quotes only, by
        ' NumOperation. Each quote therefore stays its own row, while all sales of a policy
        ' collapse into one row under the constant b'0'. Example: two quotes plus a P and an N on
        ' one policy give three rows. The sale row sums both premiums, takes the earliest DateEff
        ' and DateOp, and lists both codes in TypeCode. ORDER BY puts a policy's quotes before its
        ' sale. {0} sits in HAVING, which is why this row's field names are bare select aliases
        ' such as TransDateEff.
        mEvroren.G_DBConnection.addRapport("CoteNouv",
                                      "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','CoteNouv','Cotation VS Nouvelle','Cotation VS Nouvelle','Cotation VS Nouvelle','Cotation VS Nouvelle',NULL,NULL,NULL,'SELECT \r\n	O.FKCLient,\r\n	O.FKPolice,\r\n	TRIM(CONCAT(C.Prenom,\' \',C.Nom)) AS NomClient,\r\n	O.NoIARD,\r\n	MIN(O.DateEff) AS TransDateEff,\r\n	MIN(O.DateOp) AS TransDateOp,\r\n	CD.NomMoyenFR,CD.NomMoyenEN,\r\n	TRIM(CONCAT(EP.Prenom,\' \',EP.Nom)) AS NomProd,\r\n	SUM(O.MontantBrut) AS Prime,\r\n	GROUP_CONCAT(DISTINCT CSC.GroupeDescFR ORDER BY CSC.GroupeDescFR DESC) AS TypeFR,\r\n	GROUP_CONCAT(DISTINCT CSC.GroupeDescEN ORDER BY CSC.GroupeDescEN DESC) AS TypeEN,\r\n	GROUP_CONCAT(DISTINCT CONCAT(O.Code,\'-\',O.SousCode) ORDER BY CONCAT(O.Code,\'-\',O.SousCode) DESC) AS TypeCode,\r\n	P.RefTexte,\r\n	IF(O.Code = \'Q\',TRUE,FALSE) AS ISQuote,\r\n	IF(O.Code = \'Q\',FALSE,TRUE) AS ISVendu,\r\n	O.FKSuccursale,\r\n	O.FKModule,\r\n	O.PkProducteur,\r\n	O.FKCie,\r\n	O.FKGenre,\r\n	O.FKCodeSousCode,\r\n	O.TypePol\r\nFROM Polices AS P \r\n	JOIN Operation AS O ON O.FKClient=P.FKFicheClient AND O.FKPolice=P.PoliceNum\r\n	LEFT JOIN LstCodeSousCodes AS CSC ON O.FKCodeSousCode=CSC.PKCodeSousCode\r\n	LEFT JOIN CieDetails AS CD ON CD.PKCieDetail=O.FKCie\r\n	LEFT JOIN Clients AS C ON C.PKClient=P.FKClient\r\n	LEFT JOIN Employers AS EP ON EP.`PKEmployer`=O.PkProducteur\r\nWHERE P.`RefTexte` <> \'\' AND (O.Code = \'Q\' OR (O.Code IN (\'P\',\'N\') AND O.SousCode <> \'C\')) \r\nGROUP BY O.FKCLient,O.FKPolice,IF(O.Code = \'Q\',O.NumOperation,b\'0\')\r\nhaving {0}\r\nORDER BY FKCLient,FKPolice,IF(O.Code = \'Q\',b\'0\',b\'1\')',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,DateOp,Producteur,Assureur,Module,Succursale','ChampDateEffName','Evroren',NULL,'FKSuccursale','FKModule','TransDateEff',NULL,'TransDateOp',NULL,'PkProducteur',NULL,NULL,NULL,NULL,NULL,'FKCie','FKGenre','FKCodeSousCode','TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-03-14 14:35:40');")


        ' Commission starts from the effective rate, which is NewTauxComiComp when set and
        ' TauxComiComp otherwise. When that rate equals MontantComiComp, the stored amount is used
        ' as is; otherwise the code takes MontantBrut times the rate. The result is scaled by
        ' TauxComiProd, then by PartPaye, and rounded to 2 decimals. For a HisCIME insurer,
        ' MontantComiProd replaces the first two steps, but PartPaye still applies. Example:
        ' MontantBrut 1000, rate 10, MontantComiComp 100, TauxComiProd 50 and PartPaye 80 give
        ' Commission 40.00, CommissionCabinet 60.00 and TauxResultant 4.000. Payable adds the
        ' summed F amounts and the first type-2 honoraire, checked in the order Hon1, Hon2, Hon3.
        ' Recevable is 0 for TypePol D.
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
ROUND(O.MontantBrut * 0.05,2) AS Commission5Pourcent,  
ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2) AS CommN5pour,  
IF(O.`DateEff`<P.`DateFinTauxNouvelle`,5,0) AS PourN5pour, 
ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2) AS CommR2pour,  
IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0,2) AS PourR2pour",
                                       UpdateRapportCol.SelectColumns)


        ' Footer for payable_producteur rounds each row before summing, so the totals equal the
        ' sum of the displayed row values. For example, three rows of 33.333 commission give
        ' 99.99, not 100.00. Rates, PartPaye and TauxResultant are blank, and the two percentage
        ' columns are NULL. CommN5pour and CommR2pour split on P.DateFinTauxNouvelle. A row dated
        ' before it adds 5% of MontantBrut to CommN5pour, and any other row adds 2% to CommR2pour,
        ' so a premium of 1000 adds 50.00 or 20.00. A NULL DateFinTauxNouvelle makes the
        ' comparison NULL, which IF treats as false, so the 2% branch applies.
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
SUM(ROUND(O.MontantBrut * 0.05,2)) AS Commission5Pourcent, 
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.05,0.00),2)) AS CommN5pour, 
null AS PourN5pour, 
SUM(ROUND(O.MontantBrut *IF(O.`DateEff`<P.`DateFinTauxNouvelle`,0.00,0.02),2)) AS CommR2pour, 
null AS PourR2pour",
                                       UpdateRapportCol.FooterSum)



        ' Replaces the Tables SQL of CoteNouv but keeps the same grouping, HAVING slot and
        ' ordering, and keeps every policy whatever its RefTexte. It also LEFT JOINs Classes,
        ' Genres, a second Employers alias for the operation's user, and lstStatusPolice. An
        ' operation lacking any of these still appears, with NULL names. A sale group holds only P
        ' and N rows, so ISQuote reads 0 and ISVendu reads 1 there; a quote group reads the
        ' reverse.
        UpdateRapportTable.UpdateTable("CoteNouv",
                                       "SELECT  
	O.FKCLient, 
	O.FKPolice, 
	TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS NomClient, 
	O.NoIARD, 
	MIN(O.DateEff) AS TransDateEff, 
	MIN(O.DateOp) AS TransDateOp, 
	CD.NomMoyenFR,CD.NomMoyenEN, 
	Cl.`DescCourtFR` AS ClDescCourtFR, Cl.`DescCourtEN` AS ClDescCourtEN, 
	G.`DescCourtFR` AS GDescCourtFR, G.`DescCourtEN` AS GDescCourtEN, 
	TRIM(CONCAT(EP.Prenom,' ',EP.Nom)) AS NomProd, 
	TRIM(CONCAT(EU.Prenom,' ',EU.Nom)) AS NomUser, 
	SUM(O.MontantBrut) AS Prime, 
	GROUP_CONCAT(DISTINCT CSC.GroupeDescFR ORDER BY CSC.GroupeDescFR DESC) AS TypeFR, 
	GROUP_CONCAT(DISTINCT CSC.GroupeDescEN ORDER BY CSC.GroupeDescEN DESC) AS TypeEN, 
	GROUP_CONCAT(DISTINCT CONCAT(O.Code,'-',O.SousCode) ORDER BY CONCAT(O.Code,'-',O.SousCode) DESC) AS TypeCode, 
	P.RefTexte, 
	SP.`NomLongFR` AS SPNomLongFR, SP.`NomLongEN` AS SPNomLongEN, 
	IF(O.Code = 'Q',TRUE,FALSE) AS ISQuote, 
	IF(O.Code = 'Q',FALSE,TRUE) AS ISVendu, 
	O.FKSuccursale, 
	O.FKModule, 
	O.PkProducteur, 
	O.FKCie, 
	O.FKGenre, 
	O.FKCodeSousCode, 
	O.TypePol 
FROM Polices AS P  
	JOIN Operation AS O ON O.FKClient=P.FKFicheClient AND O.FKPolice=P.PoliceNum 
	LEFT JOIN LstCodeSousCodes AS CSC ON O.FKCodeSousCode=CSC.PKCodeSousCode 
	LEFT JOIN CieDetails AS CD ON CD.PKCieDetail=O.FKCie 
	LEFT JOIN Clients AS C ON C.PKClient=P.FKClient 
	LEFT JOIN Employers AS EP ON EP.`PKEmployer`=O.PkProducteur 
	LEFT JOIN Employers AS EU ON EU.`PKEmployer`=O.`PKUser` 
	LEFT JOIN Classes AS Cl ON O.`FKClasse`=Cl.`PKClasse` 
	LEFT JOIN Genres AS G ON O.`FKGenre`=G.`PKGenre` 
	LEFT JOIN `lstStatusPolice` AS SP ON P.`FKStatusPolice`=SP.`PKStatusPolice` 
WHERE (O.Code = 'Q' OR (O.Code IN ('P','N') AND O.SousCode <> 'C'))  
GROUP BY O.FKCLient,O.FKPolice,IF(O.Code = 'Q',O.NumOperation,b'0') 
HAVING {0} 
ORDER BY FKCLient,FKPolice,IF(O.Code = 'Q',b'0',b'1')",
                                       UpdateRapportCol.Tables)

        ' Adds the TEXT column CodeSousCodeFiltre after ChampFKCodeSousCodeName, then sets it for
        ' ConcilBankEncaissement in the same statement string. The UPDATE therefore relies on the
        ' report row created by the first addRapport call. Doubled quotes inside the SQL literal
        ' store single quotes, so the saved text is AND `GroupEncaisser` AND `Code`<>'I', with its
        ' surrounding spaces. The leading AND makes the text read as a continuation of an existing
        ' condition.
        mEvroren.G_DBConnection.AddColumnToTable("Rapports",
                                        "CodeSousCodeFiltre",
                                        "ALTER TABLE `Rapports` ADD COLUMN `CodeSousCodeFiltre` TEXT NULL COMMENT 'Filter le control pour avoir juste les valeurs apropriées' AFTER `ChampFKCodeSousCodeName`;UPDATE Rapports SET CodeSousCodeFiltre=' AND `GroupEncaisser` AND `Code`<>''I'' ' WHERE Ident = 'ConcilBankEncaissement';", True, "DATABASE()")


        ' Footer for somprodass splits every amount between TypePol A, suffixed _Agence, and any
        ' other non-NULL value, suffixed _Direct. A NULL TypePol fails both tests and counts in
        ' neither, while the _AD pair counts A and D together. Tax enters TPA, the totals and the
        ' payables only when the insurer's Tax is Assureur. Payable_Agence drops MontantComiComp
        ' when IncCommissionPayable is set, while Payable_Direct always subtracts it. ComiMoyenne
        ' is 0 when the commission sum is NULL or 0. Otherwise it is commission over premium times
        ' 100, rounded to 2 decimals, so 150 over 1000 gives 15.00.
        UpdateRapportTable.UpdateTable("somprodass",
                                       "'' AS NomLongFR,  
'' AS NomLongEN,  
'' AS CodeAgent,  
'' AS FKRegroupementDeCies,  
'' AS FKSuccursale,  
SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence,  
SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence,  
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence,  
SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence,  
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence,  
SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence,  
SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - IF(Ci.IncCommissionPayable,0,`MontantComiComp`),0)) AS Payable_Agence,  
SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct,  
SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct,  
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct,  
SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct,  
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct,  
SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct,  
SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct,  
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie,  
IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence,  
IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct,  
SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD,  
SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD",
                                       UpdateRapportCol.FooterSum)


        ' Column list for OperPremierTroisMois. OA supplies the operation fields, and OpN supplies
        ' only its DateEff, shown as DateNouvelle. Each name part is wrapped in IFNULL, so a
        ' missing Prenom or Nom leaves the other part instead of a NULL name. Commission uses
        ' TauxComiComp alone, with no NewTauxComiComp and no PartPaye. For a HisCIME insurer it is
        ' MontantComiProd as is; otherwise it is the stored amount or MontantBrut times the rate,
        ' scaled by TauxComiProd. Example: MontantBrut 1000, rate 10, MontantComiComp 100 and
        ' TauxComiProd 50 give 50.00, and a rate of 25 with MontantComiComp 25 gives 12.50.
        UpdateRapportTable.UpdateTable("OperPremierTroisMois",
                                       "	OA.`FKClient`, 
	TRIM(CONCAT(IFNULL(Cli.Prenom,''), ' ', IFNULL(Cli.Nom,''))) AS Cli_NomComplet, 
	TRIM(CONCAT(IFNULL(Cli.Nom,''), ' ', IFNULL(Cli.Prenom,''))) AS Cli_NomCompletInvert, 
	OA.`FkPolice`, 
	OA.`NoIARD`, 
	OpN.`DateEff` AS DateNouvelle, 
	OA.`DateEff` AS DateFact, 
	OA.`DateOp` AS DateFactFait, 
	OA.`MontantBrut`, 
	OA.`TauxComiComp`, 
	OA.`MontantComiComp`, 
	OA.`MontantComiProd`, 
	OA.`Hon1Montant`, 
	OA.`Hon2Montant`, 
	OA.`FDMontant`, 
	CD.NomMoyenFR, 
	CD.NomMoyenEN, 
	CSC.`GroupeDescFR`, 
	CSC.`GroupeDescEN`, 
	CL.DescCourtFR AS ClasseDescFR, 
	CL.DescCourtEN AS ClasseDescEN, 
	G.DescCourtFR, 
	G.DescCourtEN, 
	OA.TauxComiProd, 
	ROUND( 
	IF(CD.HisCIME, OA.MontantComiProd, 
	IF((OA.`TauxComiComp`) = OA.MontantComiComp,OA.MontantComiComp, OA.MontantBrut * (OA.`TauxComiComp`) / 100.0) * (OA.TauxComiProd / 100.0)) ,2) AS Commission, 
	CONCAT(E.Prenom, ' ', E.Nom) AS NomProd",
                                       UpdateRapportCol.SelectColumns)


        ' Footer for OperPremierTroisMois keeps the column list's 26 aliases in the same order.
        ' FKClient here holds a COUNT of operations with a non-NULL OA.FKClient rather than a key,
        ' so three rows give 3. Commission repeats the row formula and rounds each row before SUM,
        ' so the total matches the displayed rows, and every amount sum skips NULL values.
        UpdateRapportTable.UpdateTable("OperPremierTroisMois",
                                       "	COUNT(OA.`FKClient`) AS FKClient, 
	'' AS Cli_NomComplet, 
	'' AS Cli_NomCompletInvert, 
	'' AS `FkPolice`, 
	'' AS `NoIARD`, 
	'' AS DateNouvelle, 
	'' AS DateFact, 
	'' AS DateFactFait, 
	SUM(OA.`MontantBrut`) AS MontantBrut, 
	'' AS `TauxComiComp`, 
	sum(OA.`MontantComiComp`) as MontantComiComp, 
	SUM(OA.`MontantComiProd`) AS MontantComiProd, 
	SUM(OA.`Hon1Montant`) AS Hon1Montant, 
	SUM(OA.`Hon2Montant`) AS Hon2Montant, 
	SUM(OA.`FDMontant`) AS FDMontant, 
	'' AS NomMoyenFR, 
	'' AS NomMoyenEN, 
	'' AS GroupeDescFR, 
	'' AS GroupeDescEN, 
	'' AS ClasseDescFR, 
	'' AS ClasseDescEN, 
	'' AS DescCourtFR, 
	'' AS DescCourtEN, 
   '' AS TauxComiProd, 
	SUM(ROUND( 
	IF(CD.HisCIME, OA.MontantComiProd, 
	IF((OA.`TauxComiComp`) = OA.MontantComiComp,OA.MontantComiComp, OA.MontantBrut * (OA.`TauxComiComp`) / 100.0) * (OA.TauxComiProd / 100.0)) ,2)) AS Commission, 
	'' AS  NomProd ",
                                       UpdateRapportCol.FooterSum)
    End Sub

#End Region

End Module
