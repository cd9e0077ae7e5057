Partial Public Module Changement_1_15

    ''' <summary>
    ''' Applies one batch of report and schema changes in sequence. It rewrites report descriptions,
    ''' footer-sum queries and a HAVING fragment through UpdateRapportTable.UpdateTable. It builds
    ''' two stored-procedure definitions as Routine objects and passes each to AddToDictio under its
    ''' procedure name. Last, it asks G_DBConnection to add columns to two tables, passing each call
    ''' the full ALTER statement and DATABASE() as the schema expression.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_30()
        ' Holds the routine being built; the same variable gets a new Routine for each of the two
        ' procedures, and each one is handed to AddToDictio before the next New replaces the
        ' reference.
        Dim c As Routine
        ' Sets the French description for the report keyed AppelIgnorer; the third argument picks
        ' which column of that report's record receives the text, so the four calls for this key
        ' fill four different columns.
        UpdateRapportTable.UpdateTable("AppelIgnorer", "Liste des appels ignorés", UpdateRapportCol.DescFR)
        ' English counterpart of the previous call, written to DescEN for the same report key.
        UpdateRapportTable.UpdateTable("AppelIgnorer", "List of ignored calls", UpdateRapportCol.DescEN)

        ' The DescTxt columns get the same wording as the Desc columns, so after this step both
        ' French columns of this report hold identical text.
        UpdateRapportTable.UpdateTable("AppelIgnorer", "Liste des appels ignorés", UpdateRapportCol.DescTxtFR)
        ' English text for DescTxtEN, identical to the DescEN value set above.
        UpdateRapportTable.UpdateTable("AppelIgnorer", "List of ignored calls", UpdateRapportCol.DescTxtEN)

        ' Same four-column pattern for the report keyed ListB2B2CMalTransfere, starting with its
        ' French description.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "Liste des appels transférés en erreur", UpdateRapportCol.DescFR)
        ' English description for the same report key.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "List of calls transferred in error", UpdateRapportCol.DescEN)

        ' French text repeated into DescTxtFR so it matches DescFR.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "Liste des appels transférés en erreur", UpdateRapportCol.DescTxtFR)
        ' English text repeated into DescTxtEN so it matches DescEN.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "List of calls transferred in error", UpdateRapportCol.DescTxtEN)

        ' Stored procedure that summarises Operation rows per year and month and compares each
        ' year with the one before. It first runs dynamic SQL into temporary table tempMoisAnnee,
        ' holding yearly and monthly sums of MontantBrut, MontantComiComp, Hon1Montant and
        ' Hon2Montant, plus contract counts. Codes N or R add 1, or subtract 1 when SousCode is Y;
        ' code X counts cancellations the same way. For example, three plain N rows and one R row
        ' with SousCode Y in March give MarsContract 2. AnneePour is Annee+1, so a year's row can
        ' be joined as the prior year of the next.
        c = New Routine With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)",
            .RoutineDefinition = "BEGIN " &
vbCrLf &
" " &
vbCrLf &
"DECLARE pRequete TEXT; " &
vbCrLf &
"DECLARE pChampsDefault TEXT; " &
vbCrLf &
"DECLARE PKGenre TEXT; " &
vbCrLf &
"SET PKGenre = 'G.PKGenre,'; " &
vbCrLf &
"IF pGroup = '' THEN SET PKGenre = '1 AS PKGenre,'; END IF; " &
vbCrLf &
"DROP TABLE IF EXISTS tempMoisAnnee; " &
vbCrLf &
"SET @pTempTable = CONCAT(""CREATE TEMPORARY TABLE tempMoisAnnee " &
vbCrLf &
"			SELECT " &
vbCrLf &
"			G.DescCourtFR, " &
vbCrLf &
"			G.DescCourtEN, " &
vbCrLf &
"           "", PKGenre, "" " &
vbCrLf &
"			YEAR(O.DatePeriode) AS Annee,YEAR(O.DatePeriode)+1 AS AnneePour, " &
vbCrLf &
"			SUM(O.MontantBrut) AS TotalPrime,  " &
vbCrLf &
"			SUM(O.MontantComiComp) AS TotalCommission, " &
vbCrLf &
"			SUM(O.Hon1Montant) AS TotalHonBur, " &
vbCrLf &
"			SUM(O.Hon2Montant) AS TotalHonProd, " &
vbCrLf &
"			SUM(O.Hon1Montant+O.Hon2Montant) AS TotalHon, " &
vbCrLf &
"			SUM(IF(O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AnneeContract, " &
vbCrLf &
"			SUM(IF(O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AnneeAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantBrut,0)) AS JanvierPrime,  " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1,O.MontantComiComp,0)) AS JanvierCommisison, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1,O.Hon1Montant,0)) AS JanvierHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1,O.Hon2Montant,0)) AS JanvierHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1,O.Hon1Montant+O.Hon2Montant,0)) AS JanvierHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JanvierContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 1 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JanvierAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantBrut,0)) AS FevrierPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2,O.MontantComiComp,0)) AS FevrierCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2,O.Hon1Montant,0)) AS FevrierHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2,O.Hon2Montant,0)) AS  FevrierHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2,O.Hon1Montant+O.Hon2Montant,0)) AS  FevrierHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS FevrierContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 2 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS FevrierAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantBrut,0)) AS MarsPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3,O.MontantComiComp,0)) AS MarsCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3,O.Hon1Montant,0)) AS MarsHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3,O.Hon2Montant,0)) AS  MarsHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3,O.Hon1Montant+O.Hon2Montant,0)) AS  MarsHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MarsContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 3 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MarsAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantBrut,0)) AS AvrilPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4,O.MontantComiComp,0)) AS AvrilCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4,O.Hon1Montant,0)) AS AvrilHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4,O.Hon2Montant,0)) AS  AvrilHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4,O.Hon1Montant+O.Hon2Montant,0)) AS  AvrilHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AvrilContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 4 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AvrilAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantBrut,0)) AS MaiPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5,O.MontantComiComp,0)) AS MaiCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5,O.Hon1Montant,0)) AS MaiHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5,O.Hon2Montant,0)) AS  MaiHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5,O.Hon1Montant+O.Hon2Montant,0)) AS  MaiHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS MaiContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 5 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS MaiAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantBrut,0)) AS JuinPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6,O.MontantComiComp,0)) AS JuinCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6,O.Hon1Montant,0)) AS JuinHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6,O.Hon2Montant,0)) AS  JuinHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6,O.Hon1Montant+O.Hon2Montant,0)) AS  JuinHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuinContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 6 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuinAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantBrut,0)) AS JuilletPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7,O.MontantComiComp,0)) AS JuilletCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7,O.Hon1Montant,0)) AS JuilletHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7,O.Hon2Montant,0)) AS  JuilletHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7,O.Hon1Montant+O.Hon2Montant,0)) AS  JuilletHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS JuilletContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 7 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS JuilletAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantBrut,0)) AS AoutPrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8,O.MontantComiComp,0)) AS AoutCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8,O.Hon1Montant,0)) AS AoutHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8,O.Hon2Montant,0)) AS  AoutHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8,O.Hon1Montant+O.Hon2Montant,0)) AS  AoutHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS AoutContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 8 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS AoutAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantBrut,0)) AS SeptembrePrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9,O.MontantComiComp,0)) AS SeptembreCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9,O.Hon1Montant,0)) AS SeptembreHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9,O.Hon2Montant,0)) AS  SeptembreHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9,O.Hon1Montant+O.Hon2Montant,0)) AS  SeptembreHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 9 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS SeptembreAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantBrut,0)) AS OctobrePrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10,O.MontantComiComp,0)) AS OctobreCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10,O.Hon1Montant,0)) AS OctobreHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10,O.Hon2Montant,0)) AS  OctobreHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10,O.Hon1Montant+O.Hon2Montant,0)) AS  OctobreHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS OctobreContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 10 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS OctobreAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantBrut,0)) AS NovembrePrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11,O.MontantComiComp,0)) AS NovembreCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11,O.Hon1Montant,0)) AS NovembreHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11,O.Hon2Montant,0)) AS  NovembreHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11,O.Hon1Montant+O.Hon2Montant,0)) AS  NovembreHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS NovembreContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 11 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS NovembreAnnulContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantBrut,0)) AS DecembrePrime, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12,O.MontantComiComp,0)) AS DecembreCommission, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12,O.Hon1Montant,0)) AS DecembreHonBur, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12,O.Hon2Montant,0)) AS  DecembreHonProd, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12,O.Hon1Montant+O.Hon2Montant,0)) AS  DecembreHon, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code IN ('N','R'),IF(O.SousCode = 'Y',-1,1),0)) AS DecembreContract, " &
vbCrLf &
"			SUM(IF(MONTH(O.DatePeriode) = 12 AND O.Code = 'X', IF(O.SousCode = 'Y',-1,1),0)) AS DecembreAnnulContract " &
vbCrLf &
"			FROM " &
vbCrLf &
"			Operation AS O  " &
vbCrLf &
"			LEFT JOIN LstCodeSousCodes AS LCSC  " &
vbCrLf &
"			  ON LCSC.PKCodeSousCode = O.FKCodeSousCode  " &
vbCrLf &
"			LEFT JOIN FicheClient AS FC  " &
vbCrLf &
"			  ON FC.PKFicheClient = O.FKClient " &
vbCrLf &
"			LEFT JOIN Genres AS G " &
vbCrLf &
"			  ON G.PKGenre = O.FKGenre " &
vbCrLf &
"			"", pWhere ,""  " &
vbCrLf &
"			GROUP BY YEAR(O.DatePeriode) "", pGroup,"";""); " &
vbCrLf &
vbTab & "PREPARE stmt FROM @pTempTable; " &
vbCrLf &
vbTab & "EXECUTE stmt;" & vbTab & vbTab & vbTab & vbTab & " " &
vbCrLf &
"DROP TABLE IF EXISTS tempMoisAnnee2; " &
vbCrLf &
"CREATE TEMPORARY TABLE tempMoisAnnee2 AS SELECT * FROM tempMoisAnnee; " &
vbCrLf &
" " &
vbCrLf &
"SET pChampsDefault = ""N.Annee, " &
vbCrLf &
"			N.DescCourtEN, " &
vbCrLf &
"			N.DescCourtFR, " &
vbCrLf &
"			N.TotalPrime,  " &
vbCrLf &
"			N.TotalCommission, " &
vbCrLf &
"			N.TotalHonBur, " &
vbCrLf &
"			N.TotalHonProd, " &
vbCrLf &
"			N.TotalHon, " &
vbCrLf &
"			N.AnneeContract, " &
vbCrLf &
"			N.AnneeAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.TotalPrime/B.TotalPrime*100,2)-100,0) AS PourTotalPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.TotalCommission/B.TotalCommission*100,2)-100,0) AS PourTotalCommission, " &
vbCrLf &
"			N.JanvierPrime,  " &
vbCrLf &
"			N.JanvierCommisison, " &
vbCrLf &
"			N.JanvierHonBur, " &
vbCrLf &
"			N.JanvierHonProd, " &
vbCrLf &
"			N.JanvierHon, " &
vbCrLf &
"			N.JanvierContract, " &
vbCrLf &
"			N.JanvierAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.JanvierPrime/B.JanvierPrime*100,2)-100,0) AS PourJanvierPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.JanvierCommisison/B.JanvierCommisison*100,2)-100,0) AS PourJanvierCommission, " &
vbCrLf &
"			N.FevrierPrime, " &
vbCrLf &
"			N.FevrierCommission, " &
vbCrLf &
"			N.FevrierHonBur, " &
vbCrLf &
"			N.FevrierHonProd, " &
vbCrLf &
"			N.FevrierHon, " &
vbCrLf &
"			N.FevrierContract, " &
vbCrLf &
"			N.FevrierAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.FevrierPrime/B.FevrierPrime*100,2)-100,0) AS PourFevrierPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.FevrierCommission/B.FevrierCommission*100,2)-100,0) AS PourFevrierCommission, " &
vbCrLf &
"			N.MarsPrime, " &
vbCrLf &
"			N.MarsCommission, " &
vbCrLf &
"			N.MarsHonBur, " &
vbCrLf &
"			N.MarsHonProd, " &
vbCrLf &
"			N.MarsHon, " &
vbCrLf &
"			N.MarsContract, " &
vbCrLf &
"			N.MarsAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.MarsPrime/B.MarsPrime*100,2)-100,0) AS PourMarsPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.MarsCommission/B.MarsCommission*100,2)-100,0) AS PourMarsCommission, " &
vbCrLf &
"			N.AvrilPrime, " &
vbCrLf &
"			N.AvrilCommission, " &
vbCrLf &
"			N.AvrilHonBur, " &
vbCrLf &
"			N.AvrilHonProd, " &
vbCrLf &
"			N.AvrilHon, " &
vbCrLf &
"			N.AvrilContract, " &
vbCrLf &
"			N.AvrilAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.AvrilPrime/B.AvrilPrime*100,2)-100,0) AS PourAvrilPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.AvrilCommission/B.AvrilCommission*100,2)-100,0) AS PourAvrilCommission, " &
vbCrLf &
"			N.MaiPrime, " &
vbCrLf &
"			N.MaiCommission, " &
vbCrLf &
"			N.MaiHonBur, " &
vbCrLf &
"			N.MaiHonProd, " &
vbCrLf &
"			N.MaiHon, " &
vbCrLf &
"			N.MaiContract, " &
vbCrLf &
"			N.MaiAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.MaiPrime/B.MaiPrime*100,2)-100,0) AS PourMaiPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.MaiCommission/B.MaiCommission*100,2)-100,0) AS PourMaiCommission, " &
vbCrLf &
"			N.JuinPrime, " &
vbCrLf &
"			N.JuinCommission, " &
vbCrLf &
"			N.JuinHonBur, " &
vbCrLf &
"			N.JuinHonProd, " &
vbCrLf &
"			N.JuinHon, " &
vbCrLf &
"			N.JuinContract, " &
vbCrLf &
"			N.JuinAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.JuinPrime/B.JuinPrime*100,2)-100,0) AS PourJuinPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.JuinCommission/B.JuinCommission*100,2)-100,0) AS PourJuinCommission, " &
vbCrLf &
"			N.JuilletPrime, " &
vbCrLf &
"			N.JuilletCommission, " &
vbCrLf &
"			N.JuilletHonBur, " &
vbCrLf &
"			N.JuilletHonProd, " &
vbCrLf &
"			N.JuilletHon, " &
vbCrLf &
"			N.JuilletContract, " &
vbCrLf &
"			N.JuilletAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.JuilletPrime/B.JuilletPrime*100,2)-100,0) AS PourJuilletPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.JuilletCommission/B.JuilletCommission*100,2)-100,0) AS PourJuilletCommission, " &
vbCrLf &
"			N.AoutPrime, " &
vbCrLf &
"			N.AoutCommission, " &
vbCrLf &
"			N.AoutHonBur, " &
vbCrLf &
"			N.AoutHonProd, " &
vbCrLf &
"			N.AoutHon, " &
vbCrLf &
"			N.AoutContract, " &
vbCrLf &
"			N.AoutAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.AoutPrime/B.AoutPrime*100,2)-100,0) AS PourAoutPrime, " &
vbCrLf &
"			IFNULL(ROUND(N.AoutCommission/B.AoutCommission*100,2)-100,0) AS PourAoutCommission, " &
vbCrLf &
"			N.SeptembrePrime, " &
vbCrLf &
"			N.SeptembreCommission, " &
vbCrLf &
"			N.SeptembreHonBur, " &
vbCrLf &
"			N.SeptembreHonProd, " &
vbCrLf &
"			N.SeptembreHon, " &
vbCrLf &
"			N.SeptembreContract, " &
vbCrLf &
"			N.SeptembreAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.SeptembrePrime/B.SeptembrePrime*100,2)-100,0) AS PourSeptembrePrime, " &
vbCrLf &
"			IFNULL(ROUND(N.SeptembreCommission/B.SeptembreCommission*100,2)-100,0) AS PourSeptembreCommission, " &
vbCrLf &
"			N.OctobrePrime, " &
vbCrLf &
"			N.OctobreCommission, " &
vbCrLf &
"			N.OctobreHonBur, " &
vbCrLf &
"			N.OctobreHonProd, " &
vbCrLf &
"			N.OctobreHon, " &
vbCrLf &
"			N.OctobreContract, " &
vbCrLf &
"			N.OctobreAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.OctobrePrime/B.OctobrePrime*100,2)-100,0) AS PourOctobrePrime, " &
vbCrLf &
"			IFNULL(ROUND(N.OctobreCommission/B.OctobreCommission*100,2)-100,0) AS PourOctobreCommission, " &
vbCrLf &
"			N.NovembrePrime, " &
vbCrLf &
"			N.NovembreCommission, " &
vbCrLf &
"			N.NovembreHonBur, " &
vbCrLf &
"			N.NovembreHonProd, " &
vbCrLf &
"			N.NovembreHon, " &
vbCrLf &
"			N.NovembreContract, " &
vbCrLf &
"			N.NovembreAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.NovembrePrime/B.NovembrePrime*100,2)-100,0) AS PourNovembrePrime, " &
vbCrLf &
"			IFNULL(ROUND(N.NovembreCommission/B.NovembreCommission*100,2)-100,0) AS PourNovembreCommission, " &
vbCrLf &
"			N.DecembrePrime, " &
vbCrLf &
"			N.DecembreCommission, " &
vbCrLf &
"			N.DecembreHonBur, " &
vbCrLf &
"			N.DecembreHonProd, " &
vbCrLf &
"			N.DecembreHon, " &
vbCrLf &
"			N.DecembreContract, " &
vbCrLf &
"			N.DecembreAnnulContract, " &
vbCrLf &
"			IFNULL(ROUND(N.DecembrePrime/B.DecembrePrime*100,2)-100,0) AS PourDecembrePrime, " &
vbCrLf &
"			IFNULL(ROUND(N.DecembreCommission/B.DecembreCommission*100,2)-100,0) AS PourDecembreCommission ""; " &
vbCrLf &
" " &
vbCrLf &
vbTab & "SET pRequete = ""FROM tempMoisAnnee AS N " &
vbCrLf &
"			LEFT JOIN tempMoisAnnee2 AS B  " &
vbCrLf &
"			  ON N.Annee = B.AnneePour  " &
vbCrLf &
"			  AND N.PKGenre = B.PKGenre " &
vbCrLf &
"			ORDER BY N.Annee, N.DescCourtFR""; " &
vbCrLf &
" " &
vbCrLf &
vbTab & "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete); " &
vbCrLf &
vbTab & "ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete); " &
vbCrLf &
vbTab & "END IF; " &
vbCrLf &
" " &
vbCrLf &
vbTab & "PREPARE stmt FROM @pRequete; " &
vbCrLf &
" " &
vbCrLf &
vbTab & "EXECUTE stmt;" & vbTab & " " &
vbCrLf &
"END"
        }
        ' The body copies tempMoisAnnee into tempMoisAnnee2 because MySQL cannot open one
        ' temporary table twice in a query. It then joins N to B on N.Annee = B.AnneePour and on
        ' PKGenre; with empty pGroup, PKGenre is the constant 1, so every year meets its
        ' predecessor. Growth is ROUND(N/B*100,2)-100, so 1200 against 1000 gives 20. IFNULL turns
        ' a missing prior year into 0. pWhere is spliced in after the joins and pGroup after GROUP
        ' BY YEAR(...), so they must begin with WHERE and a comma, or be empty. A blank pChamps
        ' selects the default columns.
        AddToDictio("SP_V_RapportMoisAnnee", c)

        ' Stores the footer-sum query for report PromoComm, with {0} as the placeholder for an
        ' inner query read as derived table Tlb. It returns one row: the row count in the FKClient
        ' column, empty strings in the text and date columns, and sums of the amount, percentage
        ' and total columns. The aliases reuse the detail column names, so each footer value lines
        ' up with a detail column by name.
        UpdateRapportTable.UpdateTable("PromoComm", "SELECT " &
vbCrLf &
vbTab & "COUNT(*) AS FKClient,  " &
vbCrLf &
vbTab & "'' AS FkPolice,  " &
vbCrLf &
vbTab & "'' AS DescFR,  " &
vbCrLf &
vbTab & "'' AS DescEN,  " &
vbCrLf &
vbTab & "'' AS DatePeriode,  " &
vbCrLf &
vbTab & "SUM(Tlb.MontantBrut) AS MontantBrut,  " &
vbCrLf &
vbTab & "SUM(Tlb.MontantComiComp) AS MontantComiComp,  " &
vbCrLf &
vbTab & "SUM(Tlb.MontantFixe) AS MontantFixe,  " &
vbCrLf &
vbTab & "SUM(Tlb.PrimePourcent) AS PrimePourcent,  " &
vbCrLf &
vbTab & "SUM(Tlb.ComPourcent) AS ComPourcent,  " &
vbCrLf &
vbTab & "SUM(Tlb.Total) AS Total  " &
vbCrLf &
"FROM  " &
vbCrLf &
"({0}) as Tlb ", UpdateRapportCol.FooterSum)

        ' Same footer pattern for PommoCommPol with derived table Tbl. COUNT(*) lands in
        ' FKFicheClient, blanks go to PoliceNum, DateCreation and both descriptions, and sums fill
        ' the premium, annual premium, commission, fixed amount, percentage and total columns.
        ' Backtick-quoted and unquoted names here are plain identifiers, so either form refers to
        ' the same column.
        UpdateRapportTable.UpdateTable("PommoCommPol", "SELECT " &
vbCrLf &
vbTab & "COUNT(*) AS `FKFicheClient`,  " &
vbCrLf &
vbTab & "'' AS `PoliceNum`,  " &
vbCrLf &
vbTab & "'' AS DateCreation,  " &
vbCrLf &
vbTab & "'' AS `DescFR`,  " &
vbCrLf &
vbTab & "'' AS `DescEN`,  " &
vbCrLf &
vbTab & "SUM(Tbl.`PrimeTotal`) AS PrimeTotal,  " &
vbCrLf &
vbTab & "SUM(Tbl.`PrimeAnnuel`) AS PrimeAnnuel,  " &
vbCrLf &
vbTab & "SUM(Tbl.`CommissionMontant`) AS CommissionMontant,  " &
vbCrLf &
vbTab & "SUM(Tbl.`MontantFixe`) AS MontantFixe,  " &
vbCrLf &
vbTab & "SUM(Tbl.PrimePourcent) AS PrimePourcent,  " &
vbCrLf &
vbTab & "SUM(Tbl.PrAnnuelPourcent) AS PrAnnuelPourcent,  " &
vbCrLf &
vbTab & "SUM(Tbl.CommPourcent) AS CommPourcent,  " &
vbCrLf &
vbTab & "SUM(Tbl.Total) AS Total,  " &
vbCrLf &
vbTab & "SUM(Tbl.TotalAnnuel) AS TotalAnnuel " &
vbCrLf &
"FROM  " &
vbCrLf &
"({0}) as Tbl ", UpdateRapportCol.FooterSum)

        ' Sets the HAVING fragment for report NewNQoteAnnuel, so grouped rows where both
        ' PrimeVendu and PrimePasVendu are 0 are dropped, while a row with 0 and 150 stays. A
        ' comparison with NULL is never true, so a row where both values are NULL is dropped as
        ' well.
        UpdateRapportTable.UpdateTable("NewNQoteAnnuel", "HAVING PrimeVendu <> 0 OR PrimePasVendu<>0", UpdateRapportCol.Having)

        ' Stored procedure listing the files attached to one client and policy. A name keeps its
        ' form when it already ends with FileType, compared without case, so report.PDF with type
        ' pdf stays as is; otherwise report with pdf becomes report.pdf. FileNamePath replaces
        ' spaces with %20. The MIME type comes from WebMimeType, matched on the lowercased
        ' extension with dots removed, and falls back to application/ plus the lowercased type.
        ' Deleted rows and types whose Utiliser is 0 are excluded, and an unmatched type counts as
        ' allowed. Rows sort descending by Ordre, or by Created where Ordre is NULL.
        c = New Routine With {
            .ChangeTab = False,
            .RoutineType = e_RoutineType.StoredProc,
            .RoutineVariables = "(PKEmpl INT, PKFicheClient INT, PKPolice INT)",
            .RoutineDefinition = "BEGIN " &
vbCrLf &
vbTab & "-- SET @pDroitUser= (SELECT GROUP_CONCAT(DISTINCT FKModule) FROM DroitUtilisateurs WHERE FKEmployer=PKEmpl AND D_Client_Consultation=1); " &
vbCrLf &
vbTab & "SET @pWhere = CONCAT(""SELECT FileID as PKFile,IF(UCASE(RIGHT(FileName,LENGTH(FileType)))=UCASE(FileType),FileName,CONCAT(FileName,'.',FileType)) as FileName, REPLACE(FileName,' ','%20') AS FileNamePath,IFNULL(T.MimeType,CONCAT('application/',LCASE(FileType))) AS LFileType, FileSize, FilesDate, IFNULL(Ordre,Created) AS OrdreListe FROM FilesSansPapier AS F LEFT JOIN EvrorenPublic.WebMimeType AS T ON REPLACE(LCASE(FileType),'.','') = T.Extension WHERE FKFicheClient= "", PKFicheClient, "" AND FKPolice= "", PKPolice , "" AND Deleted=0 AND IFNULL(T.Utiliser,1)=1 ORDER BY IFNULL(Ordre,Created) DESC;""); -- , "", AND P.FKModule in ("", @pDroitUser,"")""); " &
vbCrLf &
vbTab & "PREPARE stmt FROM @pWhere; " &
vbCrLf &
vbTab & "EXECUTE stmt; " &
vbCrLf &
"    END"
        }
        ' Registers the file-list procedure under SP_WebSansPapierList. The client and policy ids
        ' are concatenated into the statement text, and both are INT parameters. A NULL id makes
        ' CONCAT return NULL, so PREPARE receives no statement and the call ends in an error.
        AddToDictio("SP_WebSansPapierList", c)

        ' One ALTER adds both MoisExp and AnneeExp to InfoBancaireCredit, while only MoisExp is
        ' passed as the column name argument, so the two columns are added together under that one
        ' name. DECIMAL(2,0) holds up to two digits (at most 99) and DECIMAL(4,0) up to four (at
        ' most 9999). Both allow NULL, so existing rows get NULL in each.
        G_DBConnection.AddColumnToTable("InfoBancaireCredit", "MoisExp", "ALTER TABLE `InfoBancaireCredit` ADD COLUMN `MoisExp` DECIMAL(2,0) NULL, ADD COLUMN `AnneeExp` DECIMAL(4,0) NULL;", False, "DATABASE()")

        ' Adds TacheCompletAfficheNow to EmployesPreference as TINYINT(1) with default 0. MySQL
        ' fills existing rows with the default when a column with a DEFAULT is added, so every
        ' current preference row starts at 0 while NULL stays permitted for later writes.
        G_DBConnection.AddColumnToTable("EmployesPreference", "TacheCompletAfficheNow", "ALTER TABLE `EmployesPreference` ADD COLUMN `TacheCompletAfficheNow` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")


    End Sub

End Module
