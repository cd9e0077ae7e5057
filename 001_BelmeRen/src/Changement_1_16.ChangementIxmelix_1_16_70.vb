Imports BelmeRen.FctGen

Partial Public Module Changement_1_16

    ''' <summary>
    ''' Each UpdateTable call overwrites one column of the saved report named by its first argument.
    ''' The two addRapport calls insert new report rows.
    ''' </summary>
    Private Sub ChangementIxmelix_1_16_70()
        ' reqSql holds a single routine in this method. It stays unset through the first report
        ' column updates. It is then built where the procedure is defined, and its last use is the
        ' AddToDictio call that registers it as SP_V_RapportMoisAnneeEff, which the MoisAnneeEff
        ' report row names in its Tables column.
        Dim reqSql As Routine

        ' Sets the company-filter column of this report to Polices.FKCie.
        UpdateRapportTable.UpdateTable("profils_agence_summary", "Polices.FKCie", UpdateRapportCol.ChampFKCIeName)

        ' PrimeContrat prorates the annual premium over Periode months: 1200 a year over 6 months
        ' gives 600. Solde is negated. Lang is 'FR' when FKLangue is NULL or 0 and 'EN' for any
        ' other value.
        UpdateRapportTable.UpdateTable("echeance", "P.FKFicheClient,   
TRIM(CONCAT(C.Prenom,"" "",C.Nom)) AS Cli_Nom,    
TRIM(CONCAT(C.Nom,"" "",C.Prenom)) AS Cli_NomInvert,   
if(ifnull(`FC`.FKLangue,0)=0,'FR','EN') as Lang, 
 TRIM(CONCAT(C.Rue,"" "",C.Ville,"" "",C.CodePostal)) AS Cli_Addr,   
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
CONCAT(C.TelCell,"" "",C.TelTrav,"" "",C.Telephone) AS Tel,    
E.CodeUtil,    
CONCAT(E.Prenom,"" "",E.Nom) AS E_Nom,   
CP.NoteInfoSup,  
P.FKEmployer as FKEmplProdPol", UpdateRapportCol.SelectColumns)

        ' This footer keeps one entry per echeance select column, under the same alias and in the
        ' same order. Blank text stands in for columns that are not summed, and COUNT(*) in the
        ' FKFicheClient slot gives the row count. Keep both lists in step.
        UpdateRapportTable.UpdateTable("echeance", " COUNT(*) AS FKFicheClient,    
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
 '' AS Tel,    
 '' AS CodeUtil,    
 '' AS E_Nom,    
 '' AS NoteInfoSup,  
'' AS FKEmplProdPol", UpdateRapportCol.FooterSum)

        ' The procedure built here works in two stages. First it drops and recreates
        ' tempMoisAnnee, so a second call on the same connection does not fail on a leftover
        ' table. That table holds one row per effective year, with yearly totals and
        ' month-by-month sums of premium, company commission, both fee amounts and contract
        ' counts. When pGroup is empty, PKGenre is the constant 1, so rows group by year only and
        ' the year-to-year join below still finds a key to match on. Second, it joins each year
        ' row N to the previous year's row B through B.AnneePour = N.Annee and an equal PKGenre.
        reqSql = New Routine
        reqSql.ChangeTab = False
        ' pWhere is pasted verbatim between the last join and GROUP BY, and nothing else adds a
        ' WHERE keyword, so a filtering value must start with its own and may use only the O,
        ' LCSC, FC and G aliases. pGroup is appended directly after GROUP BY YEAR(O.DateEff), so a
        ' non-empty value must begin with a comma, as ',LCSC.GroupForResultat' does. A non-blank
        ' pChamps replaces the whole default field list of the final SELECT and is followed by the
        ' same FROM, so it must refer to the N and B aliases of the two temporary tables.
        reqSql.RoutineType = e_RoutineType.StoredProc
        ' All four arguments are TEXT and must be passed even when empty. pGroup is compared as an
        ' exact string.
        reqSql.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Each N or R operation adds 1 to the contract counts, and each X operation adds 1 to the
        ' cancellation counts; SousCode 'Y' turns that 1 into -1, so three N operations, one of
        ' them with SousCode 'Y', count 1+1-1 = 1. Percent columns are ROUND(N/B*100,2)-100, so
        ' 1100 against 1000 gives 10.00 and 900 gives -10.00. With no prior-year row, or a prior
        ' total of 0 (MySQL returns NULL for a division by zero in a SELECT), IFNULL shows 0. The
        ' REPLACE calls match exact fragments of the template, so changing those fragments, even
        ' their spacing, stops the group switch from applying. The copy into tempMoisAnnee2 is
        ' needed because MySQL cannot open one temporary table twice in a query.
        reqSql.RoutineDefinition = "BEGIN   
   
DECLARE pRequete TEXT;   
DECLARE pChampsDefault TEXT;   
DECLARE PKGenre TEXT;   
SET PKGenre = 'G.PKGenre,';   
IF pGroup = '' THEN SET PKGenre = '1 AS PKGenre,'; END IF;   
DROP TABLE IF EXISTS tempMoisAnnee;   
SET @pTempTable = CONCAT(""CREATE TEMPORARY TABLE tempMoisAnnee   
			SELECT   
			G.DescCourtFR,   
			G.DescCourtEN,   
           "", PKGenre, ""   
			YEAR(O.DateEff) AS Annee,YEAR(O.DateEff)+1 AS AnneePour,   
			SUM(O.MontantBrut) AS TotalPrime,    
			SUM(O.MontantComiComp) AS TotalCommission,   
			SUM(O.Hon1Montant) AS TotalHonBur,   
			SUM(O.Hon2Montant) AS TotalHonProd,   
			SUM(O.Hon1Montant+O.Hon2Montant) AS TotalHon,   
			SUM(IF(O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AnneeContract,   
			SUM(IF(O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AnneeAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 1,O.MontantBrut,0)) AS JanvierPrime,    
			SUM(IF(MONTH(O.DateEff) = 1,O.MontantComiComp,0)) AS JanvierCommisison,   
			SUM(IF(MONTH(O.DateEff) = 1,O.Hon1Montant,0)) AS JanvierHonBur,   
			SUM(IF(MONTH(O.DateEff) = 1,O.Hon2Montant,0)) AS JanvierHonProd,   
			SUM(IF(MONTH(O.DateEff) = 1,O.Hon1Montant+O.Hon2Montant,0)) AS JanvierHon,   
			SUM(IF(MONTH(O.DateEff) = 1 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JanvierContract,   
			SUM(IF(MONTH(O.DateEff) = 1 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JanvierAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 2,O.MontantBrut,0)) AS FevrierPrime,   
			SUM(IF(MONTH(O.DateEff) = 2,O.MontantComiComp,0)) AS FevrierCommission,   
			SUM(IF(MONTH(O.DateEff) = 2,O.Hon1Montant,0)) AS FevrierHonBur,   
			SUM(IF(MONTH(O.DateEff) = 2,O.Hon2Montant,0)) AS  FevrierHonProd,   
			SUM(IF(MONTH(O.DateEff) = 2,O.Hon1Montant+O.Hon2Montant,0)) AS  FevrierHon,   
			SUM(IF(MONTH(O.DateEff) = 2 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS FevrierContract,   
			SUM(IF(MONTH(O.DateEff) = 2 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS FevrierAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 3,O.MontantBrut,0)) AS MarsPrime,   
			SUM(IF(MONTH(O.DateEff) = 3,O.MontantComiComp,0)) AS MarsCommission,   
			SUM(IF(MONTH(O.DateEff) = 3,O.Hon1Montant,0)) AS MarsHonBur,   
			SUM(IF(MONTH(O.DateEff) = 3,O.Hon2Montant,0)) AS  MarsHonProd,   
			SUM(IF(MONTH(O.DateEff) = 3,O.Hon1Montant+O.Hon2Montant,0)) AS  MarsHon,   
			SUM(IF(MONTH(O.DateEff) = 3 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MarsContract,   
			SUM(IF(MONTH(O.DateEff) = 3 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MarsAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 4,O.MontantBrut,0)) AS AvrilPrime,   
			SUM(IF(MONTH(O.DateEff) = 4,O.MontantComiComp,0)) AS AvrilCommission,   
			SUM(IF(MONTH(O.DateEff) = 4,O.Hon1Montant,0)) AS AvrilHonBur,   
			SUM(IF(MONTH(O.DateEff) = 4,O.Hon2Montant,0)) AS  AvrilHonProd,   
			SUM(IF(MONTH(O.DateEff) = 4,O.Hon1Montant+O.Hon2Montant,0)) AS  AvrilHon,   
			SUM(IF(MONTH(O.DateEff) = 4 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AvrilContract,   
			SUM(IF(MONTH(O.DateEff) = 4 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AvrilAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 5,O.MontantBrut,0)) AS MaiPrime,   
			SUM(IF(MONTH(O.DateEff) = 5,O.MontantComiComp,0)) AS MaiCommission,   
			SUM(IF(MONTH(O.DateEff) = 5,O.Hon1Montant,0)) AS MaiHonBur,   
			SUM(IF(MONTH(O.DateEff) = 5,O.Hon2Montant,0)) AS  MaiHonProd,   
			SUM(IF(MONTH(O.DateEff) = 5,O.Hon1Montant+O.Hon2Montant,0)) AS  MaiHon,   
			SUM(IF(MONTH(O.DateEff) = 5 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MaiContract,   
			SUM(IF(MONTH(O.DateEff) = 5 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MaiAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 6,O.MontantBrut,0)) AS JuinPrime,   
			SUM(IF(MONTH(O.DateEff) = 6,O.MontantComiComp,0)) AS JuinCommission,   
			SUM(IF(MONTH(O.DateEff) = 6,O.Hon1Montant,0)) AS JuinHonBur,   
			SUM(IF(MONTH(O.DateEff) = 6,O.Hon2Montant,0)) AS  JuinHonProd,   
			SUM(IF(MONTH(O.DateEff) = 6,O.Hon1Montant+O.Hon2Montant,0)) AS  JuinHon,   
			SUM(IF(MONTH(O.DateEff) = 6 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuinContract,   
			SUM(IF(MONTH(O.DateEff) = 6 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuinAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 7,O.MontantBrut,0)) AS JuilletPrime,   
			SUM(IF(MONTH(O.DateEff) = 7,O.MontantComiComp,0)) AS JuilletCommission,   
			SUM(IF(MONTH(O.DateEff) = 7,O.Hon1Montant,0)) AS JuilletHonBur,   
			SUM(IF(MONTH(O.DateEff) = 7,O.Hon2Montant,0)) AS  JuilletHonProd,   
			SUM(IF(MONTH(O.DateEff) = 7,O.Hon1Montant+O.Hon2Montant,0)) AS  JuilletHon,   
			SUM(IF(MONTH(O.DateEff) = 7 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuilletContract,   
			SUM(IF(MONTH(O.DateEff) = 7 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuilletAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 8,O.MontantBrut,0)) AS AoutPrime,   
			SUM(IF(MONTH(O.DateEff) = 8,O.MontantComiComp,0)) AS AoutCommission,   
			SUM(IF(MONTH(O.DateEff) = 8,O.Hon1Montant,0)) AS AoutHonBur,   
			SUM(IF(MONTH(O.DateEff) = 8,O.Hon2Montant,0)) AS  AoutHonProd,   
			SUM(IF(MONTH(O.DateEff) = 8,O.Hon1Montant+O.Hon2Montant,0)) AS  AoutHon,   
			SUM(IF(MONTH(O.DateEff) = 8 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AoutContract,   
			SUM(IF(MONTH(O.DateEff) = 8 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AoutAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 9,O.MontantBrut,0)) AS SeptembrePrime,   
			SUM(IF(MONTH(O.DateEff) = 9,O.MontantComiComp,0)) AS SeptembreCommission,   
			SUM(IF(MONTH(O.DateEff) = 9,O.Hon1Montant,0)) AS SeptembreHonBur,   
			SUM(IF(MONTH(O.DateEff) = 9,O.Hon2Montant,0)) AS  SeptembreHonProd,   
			SUM(IF(MONTH(O.DateEff) = 9,O.Hon1Montant+O.Hon2Montant,0)) AS  SeptembreHon,   
			SUM(IF(MONTH(O.DateEff) = 9 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreContract,   
			SUM(IF(MONTH(O.DateEff) = 9 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 10,O.MontantBrut,0)) AS OctobrePrime,   
			SUM(IF(MONTH(O.DateEff) = 10,O.MontantComiComp,0)) AS OctobreCommission,   
			SUM(IF(MONTH(O.DateEff) = 10,O.Hon1Montant,0)) AS OctobreHonBur,   
			SUM(IF(MONTH(O.DateEff) = 10,O.Hon2Montant,0)) AS  OctobreHonProd,   
			SUM(IF(MONTH(O.DateEff) = 10,O.Hon1Montant+O.Hon2Montant,0)) AS  OctobreHon,   
			SUM(IF(MONTH(O.DateEff) = 10 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS OctobreContract,   
			SUM(IF(MONTH(O.DateEff) = 10 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS OctobreAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 11,O.MontantBrut,0)) AS NovembrePrime,   
			SUM(IF(MONTH(O.DateEff) = 11,O.MontantComiComp,0)) AS NovembreCommission,   
			SUM(IF(MONTH(O.DateEff) = 11,O.Hon1Montant,0)) AS NovembreHonBur,   
			SUM(IF(MONTH(O.DateEff) = 11,O.Hon2Montant,0)) AS  NovembreHonProd,   
			SUM(IF(MONTH(O.DateEff) = 11,O.Hon1Montant+O.Hon2Montant,0)) AS  NovembreHon,   
			SUM(IF(MONTH(O.DateEff) = 11 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS NovembreContract,   
			SUM(IF(MONTH(O.DateEff) = 11 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS NovembreAnnulContract,   
			SUM(IF(MONTH(O.DateEff) = 12,O.MontantBrut,0)) AS DecembrePrime,   
			SUM(IF(MONTH(O.DateEff) = 12,O.MontantComiComp,0)) AS DecembreCommission,   
			SUM(IF(MONTH(O.DateEff) = 12,O.Hon1Montant,0)) AS DecembreHonBur,   
			SUM(IF(MONTH(O.DateEff) = 12,O.Hon2Montant,0)) AS  DecembreHonProd,   
			SUM(IF(MONTH(O.DateEff) = 12,O.Hon1Montant+O.Hon2Montant,0)) AS  DecembreHon,   
			SUM(IF(MONTH(O.DateEff) = 12 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS DecembreContract,   
			SUM(IF(MONTH(O.DateEff) = 12 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS DecembreAnnulContract   
			FROM   
			Operation AS O    
			LEFT JOIN LstCodeSousCodes AS LCSC    
			  ON LCSC.PKCodeSousCode = O.FKCodeSousCode    
			LEFT JOIN FicheClient AS FC    
			  ON FC.PKFicheClient = O.FKClient   
			LEFT JOIN Genres AS G   
			  ON G.PKGenre = O.FKGenre   
			"", pWhere ,""    
			GROUP BY YEAR(O.DateEff) "", pGroup,"";"");   
  
IF pGroup = ',LCSC.GroupForResultat' THEN  
	SET @pTempTable = REPLACE(@pTempTable,'G.DescCourtFR','G.DescFR AS DescCourtFR');   
	SET @pTempTable = REPLACE(@pTempTable,'G.DescCourtEN','G.DescEN AS DescCourtEN');   
	SET @pTempTable = REPLACE(@pTempTable,'G.PKGenre,','LCSC.GroupForResultat AS PKGenre,');   
	SET @pTempTable = REPLACE(@pTempTable,'LEFT JOIN Genres AS G','LEFT JOIN RapportsGroupe AS G');   
	SET @pTempTable = REPLACE(@pTempTable,'ON G.PKGenre = O.FKGenre','ON G.PK = LCSC.GroupForResultat');   
END IF;   
  
  
	PREPARE stmt FROM @pTempTable;   
	EXECUTE stmt;				   
DROP TABLE IF EXISTS tempMoisAnnee2;   
CREATE TEMPORARY TABLE tempMoisAnnee2 AS SELECT * FROM tempMoisAnnee;   
   
SET pChampsDefault = ""N.Annee,   
			N.DescCourtEN,   
			N.DescCourtFR,   
			N.TotalPrime,    
			N.TotalCommission,   
			N.TotalHonBur,   
			N.TotalHonProd,   
			N.TotalHon,   
			N.AnneeContract,   
			N.AnneeAnnulContract,   
			IFNULL(ROUND(N.TotalPrime/B.TotalPrime*100,2)-100,0) AS PourTotalPrime,   
			IFNULL(ROUND(N.TotalCommission/B.TotalCommission*100,2)-100,0) AS PourTotalCommission,   
			N.JanvierPrime,    
			N.JanvierCommisison,   
			N.JanvierHonBur,   
			N.JanvierHonProd,   
			N.JanvierHon,   
			N.JanvierContract,   
			N.JanvierAnnulContract,   
			IFNULL(ROUND(N.JanvierPrime/B.JanvierPrime*100,2)-100,0) AS PourJanvierPrime,   
			IFNULL(ROUND(N.JanvierCommisison/B.JanvierCommisison*100,2)-100,0) AS PourJanvierCommission,   
			N.FevrierPrime,   
			N.FevrierCommission,   
			N.FevrierHonBur,   
			N.FevrierHonProd,   
			N.FevrierHon,   
			N.FevrierContract,   
			N.FevrierAnnulContract,   
			IFNULL(ROUND(N.FevrierPrime/B.FevrierPrime*100,2)-100,0) AS PourFevrierPrime,   
			IFNULL(ROUND(N.FevrierCommission/B.FevrierCommission*100,2)-100,0) AS PourFevrierCommission,   
			N.MarsPrime,   
			N.MarsCommission,   
			N.MarsHonBur,   
			N.MarsHonProd,   
			N.MarsHon,   
			N.MarsContract,   
			N.MarsAnnulContract,   
			IFNULL(ROUND(N.MarsPrime/B.MarsPrime*100,2)-100,0) AS PourMarsPrime,   
			IFNULL(ROUND(N.MarsCommission/B.MarsCommission*100,2)-100,0) AS PourMarsCommission,   
			N.AvrilPrime,   
			N.AvrilCommission,   
			N.AvrilHonBur,   
			N.AvrilHonProd,   
			N.AvrilHon,   
			N.AvrilContract,   
			N.AvrilAnnulContract,   
			IFNULL(ROUND(N.AvrilPrime/B.AvrilPrime*100,2)-100,0) AS PourAvrilPrime,   
			IFNULL(ROUND(N.AvrilCommission/B.AvrilCommission*100,2)-100,0) AS PourAvrilCommission,   
			N.MaiPrime,   
			N.MaiCommission,   
			N.MaiHonBur,   
			N.MaiHonProd,   
			N.MaiHon,   
			N.MaiContract,   
			N.MaiAnnulContract,   
			IFNULL(ROUND(N.MaiPrime/B.MaiPrime*100,2)-100,0) AS PourMaiPrime,   
			IFNULL(ROUND(N.MaiCommission/B.MaiCommission*100,2)-100,0) AS PourMaiCommission,   
			N.JuinPrime,   
			N.JuinCommission,   
			N.JuinHonBur,   
			N.JuinHonProd,   
			N.JuinHon,   
			N.JuinContract,   
			N.JuinAnnulContract,   
			IFNULL(ROUND(N.JuinPrime/B.JuinPrime*100,2)-100,0) AS PourJuinPrime,   
			IFNULL(ROUND(N.JuinCommission/B.JuinCommission*100,2)-100,0) AS PourJuinCommission,   
			N.JuilletPrime,   
			N.JuilletCommission,   
			N.JuilletHonBur,   
			N.JuilletHonProd,   
			N.JuilletHon,   
			N.JuilletContract,   
			N.JuilletAnnulContract,   
			IFNULL(ROUND(N.JuilletPrime/B.JuilletPrime*100,2)-100,0) AS PourJuilletPrime,   
			IFNULL(ROUND(N.JuilletCommission/B.JuilletCommission*100,2)-100,0) AS PourJuilletCommission,   
			N.AoutPrime,   
			N.AoutCommission,   
			N.AoutHonBur,   
			N.AoutHonProd,   
			N.AoutHon,   
			N.AoutContract,   
			N.AoutAnnulContract,   
			IFNULL(ROUND(N.AoutPrime/B.AoutPrime*100,2)-100,0) AS PourAoutPrime,   
			IFNULL(ROUND(N.AoutCommission/B.AoutCommission*100,2)-100,0) AS PourAoutCommission,   
			N.SeptembrePrime,   
			N.SeptembreCommission,   
			N.SeptembreHonBur,   
			N.SeptembreHonProd,   
			N.SeptembreHon,   
			N.SeptembreContract,   
			N.SeptembreAnnulContract,   
			IFNULL(ROUND(N.SeptembrePrime/B.SeptembrePrime*100,2)-100,0) AS PourSeptembrePrime,   
			IFNULL(ROUND(N.SeptembreCommission/B.SeptembreCommission*100,2)-100,0) AS PourSeptembreCommission,   
			N.OctobrePrime,   
			N.OctobreCommission,   
			N.OctobreHonBur,   
			N.OctobreHonProd,   
			N.OctobreHon,   
			N.OctobreContract,   
			N.OctobreAnnulContract,   
			IFNULL(ROUND(N.OctobrePrime/B.OctobrePrime*100,2)-100,0) AS PourOctobrePrime,   
			IFNULL(ROUND(N.OctobreCommission/B.OctobreCommission*100,2)-100,0) AS PourOctobreCommission,   
			N.NovembrePrime,   
			N.NovembreCommission,   
			N.NovembreHonBur,   
			N.NovembreHonProd,   
			N.NovembreHon,   
			N.NovembreContract,   
			N.NovembreAnnulContract,   
			IFNULL(ROUND(N.NovembrePrime/B.NovembrePrime*100,2)-100,0) AS PourNovembrePrime,   
			IFNULL(ROUND(N.NovembreCommission/B.NovembreCommission*100,2)-100,0) AS PourNovembreCommission,   
			N.DecembrePrime,   
			N.DecembreCommission,   
			N.DecembreHonBur,   
			N.DecembreHonProd,   
			N.DecembreHon,   
			N.DecembreContract,   
			N.DecembreAnnulContract,   
			IFNULL(ROUND(N.DecembrePrime/B.DecembrePrime*100,2)-100,0) AS PourDecembrePrime,   
			IFNULL(ROUND(N.DecembreCommission/B.DecembreCommission*100,2)-100,0) AS PourDecembreCommission "";   
   
	SET pRequete = ""FROM tempMoisAnnee AS N   
			LEFT JOIN tempMoisAnnee2 AS B    
			  ON N.Annee = B.AnneePour    
			  AND N.PKGenre = B.PKGenre   
			ORDER BY N.Annee, N.DescCourtFR"";   
   
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete);   
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete);   
	END IF;   
   
	PREPARE stmt FROM @pRequete;   
   
	EXECUTE stmt;	   
END"

        ' Registers the routine under SP_V_RapportMoisAnneeEff.
        AddToDictio("SP_V_RapportMoisAnneeEff", reqSql)

        ' The filter field names use the O, FC and LCSC aliases from the procedure's FROM clause,
        ' so they must change together with those aliases.
        G_DBConnection.addRapport("MoisAnneeEff", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','MoisAnneeEff','Mois Année Effective','Effective Month year','Mois Année Effective','Effective Month Year','Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission','Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission','','SP_V_RapportMoisAnneeEff','LCSC.GroupFacture','',NULL,NULL,NULL,NULL,NULL,NULL,'Producteur,Assureur,Module,Succursale',NULL,'Evroren',NULL,'O.FKSuccursale','FC.FKModule','O.DateEff',NULL,'O.DateOp',NULL,'O.PkProducteur',NULL,NULL,NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2015-03-02 15:14:24');")

        ' Commission is rounded to 2 decimals per row before it is summed, so the footer can
        ' differ from a rounded grand total. For HisCIME companies MontantComiProd is used as is.
        ' Otherwise the company commission is MontantComiComp when it equals the rate, else
        ' MontantBrut times the rate over 100. That amount is then scaled by TauxComiProd.
        ' Example: 1000 at 15% gives 150; at 40% producer share that is 60.00.
        UpdateRapportTable.UpdateTable("OperPremierTroisMois", "	COUNT(OA.`FKClient`) AS FKClient, 
	'' AS Cli_NomComplet, 
	'' AS Cli_NomCompletInvert, 
	'' AS `FkPolice`, 
	'' AS `NoIARD`, 
	'' AS DateNouvelle, 
	'' AS DateFact, 
	'' AS DateFactFait, 
	SUM(OA.`MontantBrut`) AS MontantBrut, 
	'' AS `TauxComiComp`, 
	-- sum(OA.`MontantComiComp`) as MontantComiComp, 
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
	'' AS  NomProd ", UpdateRapportCol.FooterSum)

        ' Every amount is multiplied by LCSC.DebitCredit, so its sign follows the operation code,
        ' and a NULL Honoraire counts as 0. Example: DebitCredit -1, brut 100, tax 9, no fee and
        ' FD 5 give a MontantTotal of -114.
        UpdateRapportTable.UpdateTable("encaiss", "O.FKCodeSousCode, 
O.FKClient, 
TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom, 
TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert, 
Ci.NomCourtFR AS Ci_NomCourtFR, 
Ci.NomCourtEN AS Ci_NomCourtEN, 
O.NoIARD, 
O.FkPolice, 
O.NumOperation, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
O.RaisonDesc, 
O.DateOp, 
O.DateEff, 
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal, 
SUM(LCSC.DebitCredit*(O.MontantBrut)) AS MontantBrut, 
SUM(LCSC.DebitCredit*(O.MontantBrut+MontantTaxe)) AS PrimeTx, 
SUM(LCSC.DebitCredit*(IFNULL(O.Honoraire,0))) AS Hon, 
SUM(LCSC.DebitCredit*(O.FDMontant)) AS FD, 
DP.Nom AS Prod_Nom, 
LCSC.DescFR AS LCSC_DescFR, 
LCSC.DescEN AS LCSC_DescEN, 
O.Renverse, 
O.Reference", UpdateRapportCol.SelectColumns)

        ' This mirrors the encaiss select list alias for alias and in the same order. COUNT(*)
        ' sits in the FKClient slot so the footer shows the row count there. Add any new select
        ' column here as well.
        UpdateRapportTable.UpdateTable("encaiss", "'' AS FKCodeSousCode, 
 COUNT(*) AS FKClient, 
'' AS Client_Nom, 
'' AS Client_NomInvert, 
'' AS Ci_NomCourtFR, 
'' AS Ci_NomCourtEN, 
'' AS NoIARD, 
'' AS FkPolice, 
'' AS NumOperation, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' RaisonDesc, 
'' DateOp, 
'' DateEff, 
SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal, 
SUM(LCSC.DebitCredit * (O.MontantBrut)) AS MontantBrut, 
SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe)) AS PrimeTx, 
SUM(LCSC.DebitCredit * IFNULL(O.Honoraire,0)) AS Hon, 
SUM(LCSC.DebitCredit * O.FDMontant) AS FD, 
'' AS Prod_Nom, 
'' AS LCSC_DescFR, 
'' AS LCSC_DescEN, 
'' AS Renverse, 
'' AS Reference", UpdateRapportCol.FooterSum)

        ' The \' and \r\n sequences are MySQL escapes, so the stored text holds plain quotes and
        ' line breaks. Only CDR rows with no FKFicheClient are listed. When the licence sets
        ' B2B2CHideInsideCalls, calls where both ends are known posts are dropped. An open
        ' EmployerLog session with no close time counts until midnight after the day it opened.
        ' When no employee is found through the call or the log, the name comes from the owner of
        ' the extension, with '(N/A)' appended.
        G_DBConnection.addRapport("AppelNonPlace", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES ('0','AppelNonPlace','Liste des appels non placés','List of calls unplaced','Liste des appels non placés','List of calls unplaced','NomEmployer,StartTime,EndTime,UniqueID,TypeDappel,Numereau,CallerID,FKFicheClient,FKPolice,NomEmployerTransfere,Raison,Duration',NULL,'DISTINCT IF(TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')),\' \',TRIM(IFNULL(E.`Nom`,\'\')))) <> \'\',  \r\n	TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,\'\')),\' \',TRIM(IFNULL(E.`Nom`,\'\')))),   \r\n	TRIM(CONCAT(TRIM(IFNULL(E2.`Prenom`,\'\')),\' \',TRIM(IFNULL(E2.`Nom`,\'\')),\'(N/A)\'))) AS NomEmployer,    \r\nCAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,    \r\nCAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime,   \r\nB2.`UniqueID`,    \r\nIF(B2.Calling = B2.CalledExtension OR Calling = Called, \'Sortant\', \'Entrant\') AS TypeDappel,    \r\nIF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,    \r\nIF(Calling = B2.CalledExtension, \'\',CallerID) AS CallerID,   \r\nB2.FKFicheClient,   \r\nB2.FKPolice,   \r\nTRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,\'\')),\' \',TRIM(IFNULL(ET.`Nom`,\'\')))) AS NomEmployerTransfere,   \r\nB2.Raison,  \r\nB2.Duration,  \r\nB2.`PKB2B2C`','B2B2C AS B2\r\nLEFT JOIN EmployerLog AS EL\r\n  ON EL.`B2B2CPoste` = B2.`CalledExtension`\r\n  AND B2.`StartTime` BETWEEN EL.`LogOuverture` AND IFNULL(EL.`LogFermeture`,DATE_FORMAT(ADDDATE(EL.`LogOuverture`, 1),\'%Y-%m-%d 00:00:00\'))\r\nLEFT JOIN Employers AS E\r\n  ON E.`PKEmployer` = IFNULL(B2.FKEmployer, EL.`FKEmploye`)\r\nLEFT JOIN Employers AS E2\r\n  ON E2.Poste = B2.CalledExtension\r\nLEFT JOIN Employers AS ET\r\n  ON ET.`PKEmployer` = B2.`FKEmployerTransferer`\r\nLEFT JOIN B2B2CPoste AS BFrom  \r\n  ON B2.`Calling` = BFrom.`NoPoste`\r\nLEFT JOIN B2B2CPoste AS BTo\r\n  ON B2.`Called` = BTo.`NoPoste`\r\nJOIN Licences AS L','Type = \'CDR\' AND IF(L.`B2B2CHideInsideCalls`, (BFrom.`PKB2B2CPoste` IS NULL OR BTo.`PKB2B2CPoste` IS NULL),TRUE) AND B2.FKFicheClient IS NULL ',NULL,NULL,'ORDER BY B2.StartTime, B2.UniqueID',NULL,NULL,NULL,NULL,'Date,DateEff,User','ChampDateEffName','User',NULL,NULL,NULL,'B2.StartTime',NULL,NULL,NULL,NULL,'IFNULL(B2.FKEmployer, IFNULL(EL.`FKEmploye`,E2.PKEmployer))',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','B2B2C','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2019-01-31 10:15:45');")

        ' Only the descriptions change. The identifier keeps its unspaced form, so later steps
        ' must still address these two reports as "Conversation(SMS) ouvert" and
        ' "Conversation(SMS) terminé".
        UpdateRapportTable.UpdateTable("Conversation(SMS) ouvert", "Conversation (SMS) ouvert", UpdateRapportCol.DescFR)
        ' Each UpdateTable call writes a single column, so the French title, the English title and
        ' both text variants of a report each take their own call. In English this report uses the
        ' word 'open'.
        UpdateRapportTable.UpdateTable("Conversation(SMS) ouvert", "Conversation (SMS) open", UpdateRapportCol.DescEN)
        ' DescTxtFR gets exactly the DescFR wording, so the short and long French descriptions of
        ' this report stay identical.
        UpdateRapportTable.UpdateTable("Conversation(SMS) ouvert", "Conversation (SMS) ouvert", UpdateRapportCol.DescTxtFR)
        ' DescTxtEN likewise matches DescEN, which completes the four description columns for the
        ' open-conversation report.
        UpdateRapportTable.UpdateTable("Conversation(SMS) ouvert", "Conversation (SMS) open", UpdateRapportCol.DescTxtEN)
        ' The second report gets the same four-column update, with the space before '(SMS)' added
        ' to its French description.
        UpdateRapportTable.UpdateTable("Conversation(SMS) terminé", "Conversation (SMS) terminé", UpdateRapportCol.DescFR)
        ' 'terminé' becomes 'completed' in the English description of this report.
        UpdateRapportTable.UpdateTable("Conversation(SMS) terminé", "Conversation (SMS) completed", UpdateRapportCol.DescEN)
        ' The French text variant repeats the DescFR wording above, as for the first report.
        UpdateRapportTable.UpdateTable("Conversation(SMS) terminé", "Conversation (SMS) terminé", UpdateRapportCol.DescTxtFR)
        ' The English text variant repeats DescEN, so both reports end with matching Desc and
        ' DescTxt pairs in each language.
        UpdateRapportTable.UpdateTable("Conversation(SMS) terminé", "Conversation (SMS) completed", UpdateRapportCol.DescTxtEN)

        ' OP holds the prior-year N or R operations that were not reversed. Their DatePeriode must
        ' fall in the window [{0}, {1}) moved back one year, start inclusive and end exclusive.
        ' {2} takes extra conditions. OC matches only an R renewal effective exactly one year
        ' after OP.DateEff. The inner join on CieDetails drops every company with HisCIME set. OA
        ' picks up cancellations effective within that year.
        UpdateRapportTable.UpdateTable("Retention", "Operation AS OP  
	LEFT JOIN Operation AS OC ON  
			OC.`FKClient` = OP.`FKClient` AND  
			OC.`FkPolice` = OP.`FkPolice` AND  
			OC.`DateEff` = DATE_ADD(OP.`DateEff`,INTERVAL 1 YEAR) AND 
			OC.Code = 'R' AND OC.`Renverse` =0 
	JOIN CieDetails AS CD ON 
			OP.FKCie= CD.PKCieDetail AND 
			NOT CD.`HisCIME` 
	LEFT JOIN Employers AS E ON 
			IFNULL(OC.`PkProducteur`,OP.`PkProducteur`) = E.PKEmployer 
	LEFT JOIN LstCodeSousCodes as CSCP ON 
			OP.FKCodeSousCode=CSCP.PKCodeSousCode 
	LEFT JOIN LstCodeSousCodes as CSCC ON 
			OC.FKCodeSousCode=CSCC.PKCodeSousCode 
	LEFT JOIN Operation AS OA ON 
			OA.`FKClient` = OP.`FKClient` AND  
			OA.`FkPolice` = OP.`FkPolice` AND  
			OA.`DateEff` >= OP.`DateEff` AND 
			OA.`DateEff` < DATE_ADD(OP.`DateEff`,INTERVAL 1 YEAR) AND 
			(OA.Code = 'X' OR OA.SousCode='X') AND OA.`Renverse` =0 
WHERE  
	(OP.Code ='N' OR OP.`Code` = 'R') AND OP.`Renverse`=0 AND 
	OP.`DatePeriode` >= DATE_ADD('{0}', INTERVAL -1 YEAR) AND OP.`DatePeriode` < DATE_ADD('{1}', INTERVAL -1 YEAR) 
  {2}", UpdateRapportCol.Tables)

        ' MontantRetention is the premium change for a plain renewal, 0 for a 'C' renewal and
        ' minus the prior premium when nothing was renewed. Example: 1000 renewed at 1100 gives
        ' 100; 1000 not renewed gives -1000. MontantRetentionV2 is the same except a lost policy
        ' counts as 0. NbFacture leaves 'C' renewals out of the retention denominator.
        UpdateRapportTable.UpdateTable("Retention", "OP.`FKClient`,OP.`FkPolice`, 
OP.`DateEff` AS DateEffPR,OP.`DatePeriode` AS DatePerPR, OP.`MontantBrut` AS MtPR, OP.`MontantComiComp` AS MtComPR,  
CSCP.DescFR AS CSCPR_DescFR, CSCP.DescEN AS CSCPR_DescEN, 
OC.`DateEff` AS DateEffMT,OC.`DatePeriode` AS DatePerMT, OC.`MontantBrut` AS MtMT, OC.`MontantComiComp` AS MtComMT,  
CSCC.DescFR AS CSCMT_DescFR, CSCC.DescEN AS CSCMT_DescEN, 
IFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut` AS MontantAug, 
IF(OC.Code IS NULL, 'Perdu',IF(OC.`SousCode`='C','Continuiter','')) AS StatusPol, 
IF(OC.Code IS NULL, -OP.`MontantBrut`,IF(OC.`SousCode`='C',0,IFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut`)) AS MontantRetention, 
IF(OC.Code IS NULL, 0,IF(OC.`SousCode`='C',0,IFNULL(OC.`MontantBrut`,0)-OP.`MontantBrut`)) AS MontantRetentionV2, 
IF(OC.`SousCode`='C',0,1) AS NbFacture, 
IF(OC.Code IS NULL, 0,IF(OC.`SousCode`='C',0,1)) AS Rentention, 
1 AS NbFacture2ans, 
IF(OC.Code IS NULL,0,1) AS Rentention2ans, 
CONCAT(E.Prenom,' ',E.Nom) AS NomProducteur, 
OA.DateEff AS DateEffAnn, 
OA.`MontantBrut` AS MtAnn", UpdateRapportCol.SelectColumns)

        ' The FKClient and FkPolice slots carry ratios, not counts. FKClient is renewals other
        ' than 'C' over all rows other than 'C'. FkPolice is any renewal over all rows. With no
        ' renewal, OC.SousCode='C' is NULL, so lost policies stay in the first denominator.
        ' Example: 10 rows with 1 'C', 6 other renewals and 3 lost give 6/9 and 7/10.
        UpdateRapportTable.UpdateTable("Retention", "	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode='C',0,1))) / sum(IF(OC.SousCode='C',0,1)) as FKClient, 
	sum(IF(OC.Code IS NULL,0,1)) / sum(1) AS FkPolice, 
	'' AS DateEffPR, '' AS DatePerPR, sum(OP.MontantBrut) AS MtPR, sum(OP.MontantComiComp) AS MtComPR,  
	'' AS CSCPR_DescFR, '' AS CSCPR_DescEN, 
	'' AS DateEffMT, '' AS DatePerMT, sum(OC.MontantBrut) AS MtMT, sum(OC.MontantComiComp) AS MtComMT,  
	'' AS CSCMT_DescFR, '' AS CSCMT_DescEN, 
	sum(IFNULL(OC.MontantBrut,0)-OP.MontantBrut) AS MontantAug, 
	'' AS StatusPol, 
	sum(IF(OC.Code IS NULL, -OP.MontantBrut,IF(OC.SousCode='C',0,IFNULL(OC.MontantBrut,0)-OP.MontantBrut))) AS MontantRetention, 
	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode='C',0,IFNULL(OC.MontantBrut,0)-OP.MontantBrut))) AS MontantRetentionV2, 
	sum(IF(OC.SousCode='C',0,1)) AS NbFacture, 
	sum(IF(OC.Code IS NULL, 0,IF(OC.SousCode='C',0,1))) AS Rentention, 
	sum(1) AS NbFacture2ans, 
	sum(IF(OC.Code IS NULL,0,1)) AS Rentention2ans, 
	'' AS NomProducteur, 
	NULL AS DateEffAnn, 
	sum(ifnull(OA.`MontantBrut`,0)) AS MtAnn", UpdateRapportCol.FooterSum)
    End Sub

End Module
