' Passes SQL text, one fragment per call, to UpdateRapportTable.UpdateTable; each call names a
' key, a block of SQL and the UpdateRapportCol member that the text is for. Most keys get three
' calls in a row: a select list, a comma-separated list of aliases under ChampsVisibleDefault, and
' a FooterSum select that returns one totals row. Every footer here lists the same aliases in the
' same order as its key's select list, with '' for text columns and SUM or COUNT for amounts, so a
' column added to one must go in at the same position in the other. A few calls supply join text
' or a GROUP BY clause instead. The same GROUP_CONCAT phone pivot recurs in most select lists.
Partial Module Changement_1_19

    ''' <summary>
    ''' Runs straight through with no branching and no result. Each statement is one UpdateTable
    ''' call whose only inputs are its three literal arguments, and calls for the same key sit next
    ''' to each other, so a change to one key's columns means editing that whole group together.
    ''' Being Private, it can only be called from inside the module Changement_1_19.
    ''' </summary>
    Private Sub ChangementRapport_1_19_20()

        ' Select list for the key "annulee". Acompte is Solde*-1, so a stored balance of -250
        ' shows as 250. Each phone column runs GROUP_CONCAT over IF(...): rows that fail the test
        ' give NULL, which GROUP_CONCAT skips, so each column collects only numbers of its own
        ' type, comma-joined when a client has several. IFNULL prefers NumberFormated over the raw
        ' Number. A number flagged Main appears only in MainNumber, because every typed column
        ' also requires NOT PN.Main.
        UpdateRapportTable.UpdateTable("annulee",
                            "P.FKFicheClient,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
CI.NomCourtFR  AS CI_NomCourtFR,
CI.NomCourtEN  AS CI_NomCourtEN,
M.CodeFR  AS M_CodeFR,
M.CodeEN  AS M_CodeEN,
P.PoliceNum,
P.DateEffective,
P.DateEcheance,
P.NoPolice,
CL.DescCourtFR  AS CL_DescCourtFR,
CL.DescCourtEN  AS CL_DescCourtEN,
Solde*-1 AS Acompte,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' Default visible columns for "annulee", given as bare aliases from the select list above
        ' rather than as expressions. Cli_NomInvert, M_CodeFR, M_CodeEN, DateEcheance and Module
        ' are selected but not named here.
        UpdateRapportTable.UpdateTable("annulee",
                            "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,PoliceNum,DateEffective,NoPolice,CL_DescCourtFR,CL_DescCourtEN,Acompte,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber,CodeUtil,E_Nom", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "annulee": the same 24 aliases in the same order as the select list, all ''
        ' except Acompte. SUM(Solde*-1) adds the negated balances, so rows with Solde -100 and -50
        ' total 150, matching the sum of the Acompte values shown above. SUM skips NULL balances,
        ' and with no rows at all it returns NULL.
        UpdateRapportTable.UpdateTable("annulee",
                        "'' AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' AS CI_NomCourtFR,
'' AS CI_NomCourtEN,
'' AS M_CodeFR,
'' AS M_CodeEN,
'' AS PoliceNum,
'' AS DateEffective,
'' AS DateEcheance,
'' AS NoPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
SUM(Solde*-1) AS Acompte,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS Module", UpdateRapportCol.FooterSum)

        ' Join text for "BordereauPolice", starting from Operation. The inner JOINs down to
        ' Clients drop any operation with no matching company, code, policy, issuer, issuer group
        ' or insured client; every later join is LEFT and keeps the row. The EmetteurGroupe test
        ' wraps both sides in commas so that only whole list items match: '3,12' becomes ',3,12,',
        ' which matches '%,12,%' but not '%,1,%'. CPM finds the highest DLSequence per client and
        ' policy, so CP and CC join only their latest rows. Phones are limited to PN.Actif.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                            "Operation AS O   
JOIN CieDetails AS CD   
  ON CD.PKCieDetail = O.FKCie   
JOIN LstCodeSousCodes AS LCSC   
  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`   
JOIN Polices AS P   
  ON P.`FKFicheClient` = O.`FKClient`   
  AND P.`PoliceNum` = O.`FkPolice`   
JOIN Emetteur AS E   
  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies   
JOIN `EmetteurGroupe` AS EG  
  ON E.PKEmetteur = EG.FKEmetteur AND CONCAT(',', EG.LstFKGenre,',') LIKE CONCAT('%,',P.FKGenre,',%') 
JOIN Clients AS C   
  ON C.`PKClient` = P.`FKAssure`   
LEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM   
  ON CPM.FKFicheClient = P.`FKFicheClient`   
  AND CPM.NoPolice = P.`PoliceNum`   
LEFT JOIN CommProp AS CP   
  ON CP.`FKFicheClient` = P.`FKFicheClient`   
  AND CP.`NoPolice` = P.`PoliceNum`   
  AND CP.`DlSequence` = CPM.MaxSequence  
LEFT JOIN CommRepresentant AS CRP  
  ON CRP.PKCommRepresentant = CP.FKRepresentant  
LEfT JOIN CommChantier AS CC   
  ON CC.`FKFicheClient` = P.`FKFicheClient`   
  AND CC.`NoPolice` = P.`PoliceNum`   
  AND CC.`DlSequence` = CPM.MaxSequence   
LEFT JOIN `CommChantierChoix` AS CA   
  ON CA.`PKCommChantierChoix` = CC.`FKAffectation`   
LEFT JOIN `CommChantierChoix` AS CT   
  ON CT.`PKCommChantierChoix` = CC.`FKTypeProj`   
LEFT JOIN `CommChantierChoix` AS CM   
  ON CM.`PKCommChantierChoix` = CC.`FKMateriel`   
LEFT JOIN Employers AS EP   
  ON EP.`PKEmployer` = P.`FKEmployer`   
LEFT JOIN Classes AS CL   
  ON CL.`PKClasse` = P.`FKClasse`   
LEFT JOIN `Financiers` AS FI    
  ON FI.`PKFinancier` = P.`FKFinancier`  
LEFT JOIN Succursales AS S  
  ON S.ID = O.FKSuccursale  
LEFT JOIN FicheClient AS FC  
  ON FC.PKFicheClient = O.FKClient  
LEFT JOIN Langues AS L  
  ON L.PKLangue = FC.FKLangue  
LEFT JOIN Genres as G  
  ON G.PKGenre = O.FKGenre  
LEFT JOIN lstStatusPolice AS lSP  
  ON lSP.PKStatusPolice=P.FKStatusPolice
LEFT JOIN PhoneNumber AS PN
  ON PN.`FKClient` = C.`PKClient`
  AND PN.`Actif`
LEFT JOIN PhoneNumberType AS PNT
  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`", UpdateRapportCol.Tables)

        ' Select list that pairs with the join text above. TypePol is 'A' only when FKMode is 1;
        ' any other value, NULL included, gives 'D'. AdressChantier joins the site parts with
        ' spaces and then replaces each double space once, so an empty App turns 'Rue  Ville' into
        ' 'Rue Ville'. The Materiel text appends ': ' and MaterielText only when CM.Fixed is
        ' false, and a missing choice counts as fixed. Prime removes the Flex percentage: Prime
        ' 1100 with Flex 10 gives ROUND(1100/1.10,0) = 1000. PrimeNette is gross minus commission,
        ' so 1000 - 150 = 850.
        UpdateRapportTable.UpdateTable("BordereauPolice",
                            "CD.`NomMoyenFR`,
CD.`NomMoyenEN`,
IF(P.`FKMode` = 1,'A','D') AS TypePol,
CL.`DescCourtFR`,
CL.`DescCourtEN`,
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,
P.`FKFicheClient`,
P.`Solde`,
P.`PoliceNum`,
L.`NomFR` AS LangueFR,
L.`NomEN` AS LangueEN,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
TRIM(IFNULL(CC.App,'')) AS AppChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
IFNULL(CA.`Display_EN`,'') AS AffectationEN,
IFNULL(CA.`Display_FR`,'') AS AffectationFR,
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
CONCAT(IFNULL(CM.`Display_EN`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextEN,
CONCAT(IFNULL(CM.`Display_FR`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextFR,
P.`NoPolice`,
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
C.`Rue`,
C.`Ville`,
C.`Province`,
C.`CodePostal`,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
CP.`LimParSin`,
CP.`LimParYear`,
CP.`Franchise`,
CP.`FranchiseOriginal`,
CP.`NbRepresentant`,
CP.Recette,
CRP.DescFR AS RepresantantFR,
CRP.DescEN AS RepresantantEN,
CAST(P.`DateEffective` AS DATE) AS `DateEffective`,
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,
CP.`Flex`,
CP.`PrimeAnnuel`,
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,
IFNULL(FI.ShortCode,'') AS Financement,
CP.`CDPSF`,
CP.NoteInfoSup,
GetEmailsFormated(C.Courriel) AS Internet,
S.NomLongFR AS NomSucc,
G.DescCourtFR AS GenreFR,
G.DescCourtEN AS GenreEN,
P.NoContractFinancement,
lSP.NomLongFR as StatutPolFR,
lSP.NomLongEN as StatutPolEN,
CP.`EmployerAdditionnel`,
CP.`AssuAdditionnel`,
CP.ProvAB,
CP.ProvBC,
CP.ProvPE,
CP.ProvMB,
CP.ProvNB,
CP.ProvNS,
CP.ProvON,
CP.ProvQC,
CP.ProvSK,
CP.ProvNL", UpdateRapportCol.SelectColumns)

        ' Select list for "Cotation". Apart from G_DescCourtFR, G_DescCourtEN and Cli_Email, its
        ' names and expressions match the "proposition" list further down, including Acompte as
        ' Solde*-1 and the seven GROUP_CONCAT phone columns. Cli_Email comes from the database
        ' function GetEmailsFormated applied to C.Courriel.
        UpdateRapportTable.UpdateTable("Cotation",
                            "P.FKFicheClient, 
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,  
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, 
CI.NomCourtFR  AS CI_NomCourtFR, 
CI.NomCourtEN  AS CI_NomCourtEN, 
M.CodeFR  AS M_CodeFR, 
M.CodeEN  AS M_CodeEN, 
P.PoliceNum, 
P.DateEffective, 
P.NoPolice, 
CL.DescCourtFR  AS CL_DescCourtFR, 
CL.DescCourtEN  AS CL_DescCourtEN, 
G.DescCourtFR  AS G_DescCourtFR, 
G.DescCourtEN  AS G_DescCourtEN, 
Solde*-1 AS Acompte,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, 
`GetEmailsFormated`(C.Courriel) as Cli_Email", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "Cotation". Unlike "annulee", this list includes M_CodeFR
        ' and M_CodeEN; it leaves out Cli_NomInvert, the two G_ columns and Cli_Email. CodeUtil
        ' and E_Nom come before the phone columns here, so this list's order differs from the
        ' select list's.
        UpdateRapportTable.UpdateTable("Cotation",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,PoliceNum,DateEffective,NoPolice,CL_DescCourtFR,CL_DescCourtEN,Acompte,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "Cotation", aligned alias for alias with the select list, with the G_ and
        ' Cli_Email columns filled as ''. Only Acompte has a value, the sum of negated balances,
        ' so quotes with Solde -20, -30 and 0 total 50.
        UpdateRapportTable.UpdateTable("Cotation",
                        "'' AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' AS CI_NomCourtFR,
'' AS CI_NomCourtEN,
'' AS M_CodeFR,
'' AS M_CodeEN,
'' AS PoliceNum,
'' AS DateEffective,
'' AS NoPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS G_DescCourtFR,
'' AS G_DescCourtEN,
SUM(Solde*-1) AS Acompte,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS Cli_Email", UpdateRapportCol.FooterSum)

        ' Select list for "echeance". Lang is 'FR' when FC.FKLangue is NULL or 0 and 'EN' for any
        ' other value. Cli_Addr has no IFNULL, and CONCAT returns NULL when any part is NULL, so a
        ' missing street, city or postal code empties the whole address. PrimeContrat scales the
        ' annual premium to the term: PrimeAnnuel 1200 with Periode 6 gives 1200*6/12 = 600. Solde
        ' is negated, so a stored -80 shows as 80.
        UpdateRapportTable.UpdateTable("echeance",
                            "P.FKFicheClient,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
if(ifnull(`FC`.FKLangue,0)=0,'FR','EN') as Lang,
 TRIM(CONCAT(C.Rue,' ',C.Ville,' ',C.CodePostal)) AS Cli_Addr,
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
P.PrimeTotal AS Prime,
P.PrimeAnnuel,
P.PrimeAnnuel*P.Periode/12 as PrimeContrat,
P.Solde*-1 AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
CP.NoteInfoSup,
P.FKEmployer as FKEmplProdPol,
MD.CodeModule AS Module,
`G`.`DescLongFR`         AS `G_DescLongFR`,
`G`.`DescLongEN`         AS `G_DescLongEN`,
`Prm1`.`DescFR`          AS `Prm1_DescFR`,
`Prm1`.`DescEN`          AS `Prm1_DescEN`,
`Prm2`.`DescFR`          AS `Prm2_DescFR`,
`Prm2`.`DescEN`          AS `Prm2_DescEN`", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "echeance". DateEcheance is listed and DateEffective is not.
        ' Cli_NomInvert, Lang, Cli_Addr, PrimeAnnuel, PrimeContrat, NoteInfoSup, FKEmplProdPol,
        ' Module and the G_, Prm1_ and Prm2_ descriptions are selected but not named here.
        UpdateRapportTable.UpdateTable("echeance",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "echeance": 37 aliases in select-list order. COUNT(*) sits under
        ' FKFicheClient, so that column holds the number of rows the footer aggregates, not a
        ' client key. Prime, PrimeAnnuel, PrimeContrat and Solde wrap their row expressions in
        ' SUM. For example, two policies of 1200 a year with Periode 6 and 12 give a PrimeContrat
        ' total of 600 + 1200 = 1800.
        UpdateRapportTable.UpdateTable("echeance",
                        "COUNT(*) AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' as Lang,
'' AS Cli_Addr,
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
SUM(P.PrimeTotal) AS Prime,
SUM(P.PrimeAnnuel) AS PrimeAnnuel,
SUM(P.PrimeAnnuel*P.Periode/12) AS PrimeContrat,
SUM(P.Solde*-1) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS NoteInfoSup,
'' AS FKEmplProdPol,
'' AS Module,
'' AS `G_DescLongFR`,
'' AS `G_DescLongEN`,
'' AS `Prm1_DescFR`,
'' AS `Prm1_DescEN`,
'' AS `Prm2_DescFR`,
'' AS `Prm2_DescEN`", UpdateRapportCol.FooterSum)

        ' Select list for "echeanceTotal": the "echeance" columns minus Lang, Cli_Addr,
        ' PrimeAnnuel, PrimeContrat, NoteInfoSup, FKEmplProdPol, Module and the description
        ' columns. Prime reads PrimeTotal directly and Solde is negated, so a policy with
        ' PrimeTotal 900 and Solde -300 shows 900 and 300.
        UpdateRapportTable.UpdateTable("echeanceTotal",
                            "P.FKFicheClient,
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
PrimeTotal AS Prime,
Solde*-1 AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "echeanceTotal". The string is the same as the one passed
        ' for "echeance", "police_financees", "police_nouvelle" and "police_renouvelle", and every
        ' alias it names is selected by each of those keys.
        UpdateRapportTable.UpdateTable("echeanceTotal",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "echeanceTotal": '' for every alias except Prime and Solde. SUM(Solde*-1)
        ' keeps the row's sign flip, so balances of -300 and 50 total 250, which is the sum of the
        ' displayed 300 and -50.
        UpdateRapportTable.UpdateTable("echeanceTotal",
                        "'' AS FKFicheClient,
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
SUM(PrimeTotal) AS Prime,
SUM(Solde*-1) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom", UpdateRapportCol.FooterSum)

        ' Select list for "nanr". Module comes second, straight after FKFicheClient, and the
        ' footer below keeps it there. M_TextFR and M_TextEN add the text forms of the M lookup
        ' beside its codes. Unlike "echeance", "police_nouvelle" and "police_renouvelle", Solde is
        ' not negated here, so a stored -300 shows as -300.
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
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
P.FKEmployer as FKEmplProdPol", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "nanr". It is the only key in this method whose default list
        ' names both DateEffective and DateEcheance, and the only one with the M_Text columns.
        ' Module, Cli_NomInvert and FKEmplProdPol are selected but not named.
        UpdateRapportTable.UpdateTable("nanr",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_TextFR,M_TextEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEffective,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "nanr", with Module second to stay aligned with the select list. SUM(Solde)
        ' adds balances unchanged, so rows of -300 and 50 total -250, matching the unnegated row
        ' values.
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
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS FKEmplProdPol", UpdateRapportCol.FooterSum)

        ' Select list for "Police". It carries both PrimeAnnuel and Prime, the latter read from
        ' PrimeTotal, and passes Solde through unnegated. eMc_Courriel and eMa_Courriel read the
        ' same eMail field through two different aliases and close the list.
        UpdateRapportTable.UpdateTable("Police",
                            "P.FKFicheClient,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
CI.NomCourtFR  AS CI_NomCourtFR,
CI.NomCourtEN  AS CI_NomCourtEN,
M.CodeFR  AS M_CodeFR,
M.CodeEN  AS M_CodeEN,
P.PoliceNum,
P.NoPolice,
P.DateEffective,
CL.DescCourtFR  AS CL_DescCourtFR,
CL.DescCourtEN  AS CL_DescCourtEN,
P.PrimeAnnuel,
P.PrimeTotal AS Prime,
Solde AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
MD.CodeModule AS Module,
eMc.`eMail`		AS `eMc_Courriel`,
eMa.`eMail`		AS `eMa_Courriel`", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "Police". Prime is named and PrimeAnnuel is not;
        ' Cli_NomInvert, Module and the two email columns are also selected but not named.
        UpdateRapportTable.UpdateTable("Police",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,PoliceNum,NoPolice,DateEffective,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "Police": sums PrimeAnnuel, Prime and Solde through the P alias, each over
        ' the same column its row value reads, and gives '' everywhere else, including the two
        ' email aliases at the end. Solde is summed unnegated, as in the row.
        UpdateRapportTable.UpdateTable("Police",
                        "'' AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
''  AS CI_NomCourtFR,
''  AS CI_NomCourtEN,
''  AS M_CodeFR,
''  AS M_CodeEN,
'' AS PoliceNum,
'' AS NoPolice,
'' AS DateEffective,
'' AS CL_DescCourtFR,
''  AS CL_DescCourtEN,
SUM(P.PrimeAnnuel) AS PrimeAnnuel,
SUM(P.PrimeTotal) AS Prime,
SUM(P.Solde) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS Module,
'' AS eMc_Courriel,
'' AS eMa_Courriel", UpdateRapportCol.FooterSum)

        ' Select list for "police_financees". It has the same columns as "echeanceTotal" except
        ' that Solde is not negated and NomMoyenFR and NomMoyenEN from the F alias are added at
        ' the end.
        UpdateRapportTable.UpdateTable("police_financees",
                            "P.FKFicheClient,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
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
PrimeTotal AS Prime,
Solde AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
F.NomMoyenFR,
F.NomMoyenEN", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "police_financees", the same string as for "echeance".
        ' NomMoyenFR and NomMoyenEN are selected but not named.
        UpdateRapportTable.UpdateTable("police_financees",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "police_financees": sums PrimeTotal and Solde without negation, so balances
        ' of -100 and 40 total -60, and fills the two NomMoyen aliases with ''.
        UpdateRapportTable.UpdateTable("police_financees",
                        "'' AS FKFicheClient,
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
SUM(PrimeTotal) AS Prime,
SUM(Solde) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS NomMoyenFR,
'' AS NomMoyenEN", UpdateRapportCol.FooterSum)

        ' Select list for "police_nouvelle". Its expressions match "echeanceTotal" one for one,
        ' Solde included as Solde*-1.
        UpdateRapportTable.UpdateTable("police_nouvelle",
                            "P.FKFicheClient,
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
PrimeTotal AS Prime,
Solde*-1 AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "police_nouvelle", the same string as for "echeance" and
        ' "echeanceTotal".
        UpdateRapportTable.UpdateTable("police_nouvelle",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "police_nouvelle". It matches the "echeanceTotal" footer: '' everywhere
        ' except summed PrimeTotal and the summed negated balance.
        UpdateRapportTable.UpdateTable("police_nouvelle",
                        "'' AS FKFicheClient,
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
SUM(PrimeTotal) AS Prime,
SUM(Solde*-1) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom", UpdateRapportCol.FooterSum)

        ' Select list for "police_renouvelle": the "police_nouvelle" list with Module added at the
        ' end.
        UpdateRapportTable.UpdateTable("police_renouvelle",
                            "P.FKFicheClient,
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
PrimeTotal AS Prime,
Solde*-1 AS Solde,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom,
MD.CodeModule AS Module", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "police_renouvelle", the same shared string; Module is
        ' selected but not named.
        UpdateRapportTable.UpdateTable("police_renouvelle",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,NoPolice,PoliceNum,DateEcheance,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "police_renouvelle". Module closes the list as '' so the column count and
        ' order match the select list.
        UpdateRapportTable.UpdateTable("police_renouvelle",
                        "'' AS FKFicheClient,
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
SUM(PrimeTotal) AS Prime,
SUM(Solde*-1) AS Solde,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom,
'' AS Module", UpdateRapportCol.FooterSum)

        ' Select list for "PoliceAvecSource". Names are cast to utf8 character strings before
        ' trimming. CommissionMontantAnnuel uses the stored CommissionMontant when CI.HisCime is
        ' true; otherwise it takes premium times percentage, so 1200 at 12.5 gives 150.00.
        ' TaxeAnnuel annualises NonTaxable, removes it and applies TaxeTaux: NonTaxable 100 over
        ' Periode 6 is 200 a year, and (1200-200)*9/100 = 90, so PrimeTaxeAnnuel is 1290. A
        ' Periode of 0 makes the division NULL and both tax columns NULL. Adress keeps every ', '
        ' separator even when a part is empty.
        UpdateRapportTable.UpdateTable("PoliceAvecSource",
                            "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
P.RefTexte AS P_RefTexte", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "PoliceAvecSource": all 36 selected aliases, with P_RefTexte
        ' moved ahead of the phone columns. Unlike the other keys, this includes the inverted name
        ' column.
        UpdateRapportTable.UpdateTable("PoliceAvecSource",
                        "P_FKFicheClient,C_NomComplet,C_NomCompletInvert,M_CodeFR,P_NoPolice,P_PoliceNum,P_FKStatusPolice,CL_DescCourtFR,CL_DescCourtEN,SP_NomCourtFR,SP_NomCourtEN,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,DP_CodeProducteur,P_PrimeAnnuel,CommissionMontantAnnuel,TaxeAnnuel,PrimeTaxeAnnuel,Adress,Rue,App,Ville,CodePostal,Province,CI_NomAssureur,P_RefTexte,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' ChampsTotalDispo gets exactly the same 36-alias string as the default list above. It is
        ' the only ChampsTotalDispo call in this method.
        UpdateRapportTable.UpdateTable("PoliceAvecSource",
                        "P_FKFicheClient,C_NomComplet,C_NomCompletInvert,M_CodeFR,P_NoPolice,P_PoliceNum,P_FKStatusPolice,CL_DescCourtFR,CL_DescCourtEN,SP_NomCourtFR,SP_NomCourtEN,P_DateEcheance,P_PrimeTotal,P_CommissionPourcent,P_CommissionMontant,P_FKEmployer,DP_CodeProducteur,P_PrimeAnnuel,CommissionMontantAnnuel,TaxeAnnuel,PrimeTaxeAnnuel,Adress,Rue,App,Ville,CodePostal,Province,CI_NomAssureur,P_RefTexte,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsTotalDispo)

        ' Footer for "PoliceAvecSource", in select-list order. The three derived columns wrap
        ' their exact row expressions in SUM, so each total equals the sum of the rounded row
        ' values: annual taxes of 90 and 45.50 total 135.50. A row whose Periode is 0 has a NULL
        ' tax, and SUM skips it. P_CommissionPourcent is left as ''.
        UpdateRapportTable.UpdateTable("PoliceAvecSource",
                        "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR,
'' AS P_NoPolice,
'' AS P_PoliceNum,
'' AS P_FKStatusPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
'' AS SP_NomCourtEN,
'' AS P_DateEcheance,
SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent,
SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
'' AS Adress,
'' AS Rue,
'' AS App,
'' AS Ville,
'' AS CodePostal,
'' AS Province,
'' AS CI_NomAssureur,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS P_RefTexte", UpdateRapportCol.FooterSum)

        ' Join and filter text for "PoliceClient". It opens as the FROM body of a first branch and
        ' then appends two more SELECTs with UNION. {0} appears in all three WHERE clauses, each
        ' also limited to status codes 'N' and 'R', so whatever replaces it filters every branch
        ' alike. Both added branches return 18 columns, and UNION needs the first branch to match
        ' that count. For each client, the second branch gives a PutInOne TRUE row whose text
        ' joins key, name, address and distinct 'DescFR: number' phones with ' / '; the third
        ' gives a FALSE row with summed PrimeAnnuel and CommissionMontant.
        UpdateRapportTable.UpdateTable("PoliceClient" _
                                       , "Polices p
JOIN lstStatusPolice lsp
  ON lsp.PKStatusPolice = p.FKStatusPolice
JOIN CieDetails cd
  ON cd.PKCieDetail = p.FKCie
JOIN Classes c
  ON p.FKClasse = c.PKClasse
JOIN LstMode m
  ON p.FKMode = m.PKMode
JOIN Employers e
  ON e.PKEmployer = p.FKEmployer
WHERE lsp.Code IN ('N', 'R') AND {0}
UNION
SELECT
p.`FKFicheClient`,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
TRUE AS PutInOne,
CONCAT(p.FKFicheClient, '-',IFNULL(C.Prenom, ''), ' ',IFNULL(C.Nom, ''), ' ',IFNULL(C.Rue, ''), ' ',IFNULL(C.App,''), ' ',IFNULL(C.Ville,''), ' ',IFNULL(C.Province,''), ' ',IFNULL(C.Pays,''), ' ',IFNULL(GROUP_CONCAT(DISTINCT CONCAT(PNT.DescFR,': ', PN.`NumberFormated`) SEPARATOR ' / '), '')) AS PutInOneText
FROM Polices p
JOIN lstStatusPolice lsp
  ON lsp.PKStatusPolice = p.FKStatusPolice
JOIN Clients AS C
  ON C.PKClient = p.`FKClient`
LEFT JOIN PhoneNumber AS PN
  ON PN.`FKClient` = C.`PKClient`
  AND PN.`Actif`
LEFT JOIN PhoneNumberType AS PNT
  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`
WHERE lsp.Code IN ('N', 'R') AND {0}
GROUP BY p.`FKFicheClient`
UNION
SELECT
p.`FKFicheClient`,
5000,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
NULL,
SUM(p.PrimeAnnuel),
NULL,
SUM(p.CommissionMontant),
NULL,
FALSE AS PutInOne,
'' AS PutInOneText
FROM Polices p
JOIN lstStatusPolice lsp
  ON lsp.PKStatusPolice = p.FKStatusPolice
WHERE lsp.Code IN ('N', 'R') AND {0}
GROUP BY p.`FKFicheClient`", UpdateRapportCol.Tables)

        ' Select list for "PoliceEnVigueur". It repeats the commission, tax and address
        ' expressions of "PoliceAvecSource", adds the genre descriptions, P_DateEffective,
        ' EstFinancer and LangueCli, and has no P_RefTexte. EstFinancer is 'X' only when
        ' FKFinancier is above 0; 0, a negative value or NULL give '-'. LangueCli reads Code
        ' through the Lng alias.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur",
                            "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
G.DescCourtFR AS G_DescCourteFR,
G.DescCourtEN AS G_DescCourteEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`DateEffective`  AS P_DateEffective,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
if(P.`FKFinancier` > 0, 'X', '-') AS EstFinancer,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
Lng.Code as LangueCli ", UpdateRapportCol.SelectColumns)

        ' Footer for "PoliceEnVigueur". EstFinancer stays right after P_CommissionMontant and
        ' LangueCli stays last, so each '' lines up with its select position. The summed columns
        ' repeat the row expressions, as in the "PoliceAvecSource" footer.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur",
                            "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR,
'' AS P_NoPolice,
'' AS P_PoliceNum,
'' AS P_FKStatusPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
'' AS SP_NomCourtEN,
'' AS G_DescCourteFR,
'' AS G_DescCourteEN,
'' AS P_DateEcheance,
'' AS P_DateEffective,
SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent, SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS EstFinancer,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
'' AS Adress,
'' AS Rue,
'' AS App,
'' AS Ville,
'' AS CodePostal,
'' AS Province,
'' AS CI_NomAssureur,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS LangueCli", UpdateRapportCol.FooterSum)

        ' Select list for "PoliceNonEnVigueur": the "PoliceEnVigueur" list without EstFinancer and
        ' LangueCli, ending at the phone columns.
        UpdateRapportTable.UpdateTable("PoliceNonEnVigueur",
                            "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
G.DescCourtFR AS G_DescCourteFR,
G.DescCourtEN AS G_DescCourteEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`DateEffective`  AS P_DateEffective,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber", UpdateRapportCol.SelectColumns)

        ' Footer for "PoliceNonEnVigueur", in the same order as its select list. It sums the same
        ' six amount columns as the other policy footers, and the tax totals skip any row whose
        ' Periode of 0 made the tax NULL.
        UpdateRapportTable.UpdateTable("PoliceNonEnVigueur",
                            "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR,
'' AS P_NoPolice,
'' AS P_PoliceNum,
'' AS P_FKStatusPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
'' AS SP_NomCourtEN,
'' AS G_DescCourteFR,
'' AS G_DescCourteEN,
'' AS P_DateEcheance,
'' AS P_DateEffective,
SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent, SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
'' AS Adress,
'' AS Rue,
'' AS App,
'' AS Ville,
'' AS CodePostal,
'' AS Province,
'' AS CI_NomAssureur,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber", UpdateRapportCol.FooterSum)

        ' Select list for "PoliceVie", read from PoliceVie rows rather than Polices. Client and
        ' producer names trim each part and turn NULL into '', so a client with no first name
        ' shows only the last name, with no leading space. The phone columns depend on the GROUP
        ' BY set further down to fold the per-number join rows into one row per policy.
        UpdateRapportTable.UpdateTable("PoliceVie",
                            "PV.`FKFicheClient`,
PV.`NoPolice`,
PV.`PoliceNum`,
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS NomClient,
TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')), ' ', TRIM(IFNULL(E.`Nom`,'')))) AS NomProducteur,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
CV.`DescFR` AS CategorieFR,
CV.`DescEN` AS CategorieEN,
GV.`DescCompletFR` AS GenreFR,
GV.`DescCompletEN` AS GenreEN,
LSP.`NomLongFR` AS StatusFR,
LSP.`NomLongEN` AS StatusEN,
CDV.NomMoyenFR AS CieFR,
CDV.NomMoyenEN AS CieEN,
PV.`DateCreation`", UpdateRapportCol.SelectColumns)

        ' Join text for "PoliceVie". Every join is a LEFT JOIN, so each PoliceVie row survives
        ' even with no producer, client file or lookup match, and the unmatched columns come back
        ' NULL. The client is reached in two steps, through FicheClient to Clients, and only phone
        ' rows with PN.Actif are joined; a client with three active numbers yields three rows
        ' until they are grouped.
        UpdateRapportTable.UpdateTable("PoliceVie",
                            "PoliceVie AS PV
LEFT JOIN Employers AS E
  ON E.`PKEmployer` = PV.`FKProducteur`
LEFT JOIN FicheClient AS FC
  ON FC.`PKFicheClient` = PV.`FKFicheClient`
LEFT JOIN Clients AS C
  ON C.`PKClient` = FC.`FKClient`
LEFT JOIN GenreVie AS GV
  ON GV.`PKGenreVie` = PV.`FKGenre`
LEFT JOIN CategorieVie AS CV
  ON CV.`PKCategorieVie` = PV.`FKCategorie`
LEFT JOIN `lstStatusPolice` AS LSP
  ON LSP.`PKStatusPolice` = PV.`FKStatusPolice`
LEFT JOIN CieDetailVie AS CDV
  ON CDV.`PKCieDetailVie` = PV.`FKCieDetailVie`
LEFT JOIN PhoneNumber AS PN
  ON PN.`FKClient` = C.`PKClient`
  AND PN.`Actif`
LEFT JOIN PhoneNumberType AS PNT
  ON PNT.`PKPhoneNumberType` = PN.`FKPhoneNumberType`", UpdateRapportCol.Tables)

        ' Groups on PKPoliceVie so the rows fanned out by the phone join collapse to one row per
        ' life policy. Without it, the GROUP_CONCAT aggregates would fold the whole result into a
        ' single row.
        UpdateRapportTable.UpdateTable("PoliceVie" _
                       , "GROUP BY PV.PKPoliceVie", UpdateRapportCol.GroupBy)

        ' Select list for "proposition". It shares every expression with "Cotation" but has no
        ' genre or email column; Acompte is again the negated balance.
        UpdateRapportTable.UpdateTable("proposition",
                            "P.FKFicheClient,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom,
TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
CI.NomCourtFR  AS CI_NomCourtFR,
CI.NomCourtEN  AS CI_NomCourtEN,
M.CodeFR  AS M_CodeFR,
M.CodeEN  AS M_CodeEN,
P.PoliceNum,
P.DateEffective,
P.NoPolice,
CL.DescCourtFR  AS CL_DescCourtFR,
CL.DescCourtEN  AS CL_DescCourtEN,
Solde*-1 AS Acompte,
GROUP_CONCAT(IF(PN.Main, IFNULL(PN.NumberFormated,PN.Number), NULL)) AS MainNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 1 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS HomeNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 2 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS FaxNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 3 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS WorkNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 4 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS MobileNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 5 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS PagerNumber,
GROUP_CONCAT(IF(PN.FKPhoneNumberType = 6 AND NOT PN.Main, IFNULL(PN.NumberFormated,PN.Number),NULL)) AS InternationalNumber,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom", UpdateRapportCol.SelectColumns)

        ' Default visible aliases for "proposition", the same string as for "Cotation";
        ' Cli_NomInvert is selected but not named.
        UpdateRapportTable.UpdateTable("proposition",
                        "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,PoliceNum,DateEffective,NoPolice,CL_DescCourtFR,CL_DescCourtEN,Acompte,CodeUtil,E_Nom,MainNumber,HomeNumber,FaxNumber,WorkNumber,MobileNumber,PagerNumber,InternationalNumber", UpdateRapportCol.ChampsVisibleDefault)

        ' Footer for "proposition": the same 22 aliases as its select list, all '' except Acompte,
        ' which sums Solde*-1 so that balances of -20 and -30 total 50.
        UpdateRapportTable.UpdateTable("proposition",
                        "'' AS FKFicheClient,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' AS CI_NomCourtFR,
'' AS CI_NomCourtEN,
'' AS M_CodeFR,
'' AS M_CodeEN,
'' AS PoliceNum,
'' AS DateEffective,
'' AS NoPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
SUM(Solde*-1) AS Acompte,
'' AS MainNumber,
'' AS HomeNumber,
'' AS FaxNumber,
'' AS WorkNumber,
'' AS MobileNumber,
'' AS PagerNumber,
'' AS InternationalNumber,
'' AS CodeUtil,
'' AS E_Nom", UpdateRapportCol.FooterSum)

        ' Select list for "PromoCommClosing", read through the TC alias plus the client, company
        ' and two promotion lookups. It has no phone pivot and no aggregate function. NomClient
        ' has no IFNULL, so a NULL first or last name makes the whole name NULL.
        UpdateRapportTable.UpdateTable("PromoCommClosing",
                            "TC.`FkFicheClient`,
TC.`NoPolice`,
TC.`NoIARD`,
TC.`DateCot`,
TC.`DateSoum`,
TC.`MntSoum`,
TC.`DateNouv`,
TC.`MntNouv`,
TC.`MntNouvCom`,
TC.PeriodCot,
TC.PeriodSoum,
TC.PeriodNouv,
TRIM(CONCAT(C.`Prenom`,' ',C.`Nom`)) AS NomClient,
CD.`NomMoyenFR` AS AssureurFR,
CD.`NomMoyenEN` AS AssureurEN,
PP1.`DescFR` AS Prom1FR,
PP1.`DescEN` AS Prom1EN,
PP2.`DescFR` AS Prom2FR,
PP2.`DescEN` AS Prom2EN", UpdateRapportCol.SelectColumns)

        ' Footer for "PromoCommClosing": sums MntSoum, MntNouv and MntNouvCom and also the three
        ' Period columns, so Period values of 1, 0 and 1 across three rows total 2. Every other
        ' alias is '', in select-list order.
        UpdateRapportTable.UpdateTable("PromoCommClosing",
                            "'' as `FkFicheClient`,
'' as `NoPolice`,
'' as `NoIARD`,
'' as `DateCot`,
'' as `DateSoum`,
SUM(TC.`MntSoum`) AS `MntSoum`,
'' as `DateNouv`,
SUM(TC.`MntNouv`) AS MntNouv,
SUM(TC.`MntNouvCom`) AS `MntNouvCom`,
sum(PeriodCot) as PeriodCot,
sum(PeriodSoum) as PeriodSoum,
sum(PeriodNouv) as PeriodNouv,
'' AS NomClient,
'' AS AssureurFR,
'' AS AssureurEN,
'' AS Prom1FR,
'' AS Prom1EN,
'' AS Prom2FR,
'' AS Prom2EN", UpdateRapportCol.FooterSum)
    End Sub


End Module
