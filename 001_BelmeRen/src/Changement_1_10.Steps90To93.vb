' Defines the database upgrade steps for 1.10.90 and 1.10.93 as private subs of a partial module,
' each working through G_DBConnection or AddToDictio. One step builds the SP_V_InfoChequeGL stored
' procedure. It returns cheque data with the amount spelled out in French and English, plus
' payroll totals summed from the cheque's GL operations. Another step adds payroll columns,
' rewrites the DetailsEmp report only when its stored text differs, and resets French report
' descriptions. The 1.10.93 entry point runs CorrectionRapportComptabilite before
' ChangementZenmelia_1_10_93.
Partial Public Module Changement_1_10


    ''' <summary>
    ''' Builds SP_V_InfoChequeGL, which joins a fixed column list, a fixed FROM clause and pWhere
    ''' into one SELECT, then prepares and executes it. Each cheque joins every GLOperation whose
    ''' transaction id appears in the cheque's comma-separated FKGLTransaction list. An operation's
    ''' GL code is its destination, or its source when the destination is 0. AE, RQAP and RRQ are
    ''' the total account minus the employer account, and Retenu is gross minus net. InfoFacture
    ''' lists distinct "invoice @ amount with TPS and TVQ" pairs, separated by semicolons.
    ''' </summary>
    Private Sub ChangementStoredProc_1_10_90()

        Dim type As New mEvroren.Routine
        With type
            .ChangeTab = False
            .RoutineType = e_RoutineType.StoredProc
            ' pWhere is appended verbatim after the joins, so the caller supplies the WHERE
            ' keyword itself. Since the select list mixes SUM aggregates with per-cheque columns,
            ' any grouping must also come from pWhere.
            .RoutineVariables =
                "(pWhere TEXT)"

            ' The amount is spelled out by splitting it into three-digit groups, each looked up in
            ' EvrorenPublic.ChiffreEnLettre: 2345678.90 uses keys 0, 2, 345 and 678, with the text
            ' '90' for cents. An unmatched group is NULL and dropped. French adds "s" to milliard
            ' or million unless the group is 1, writes bare "mille" for 1, and pluralises hundreds
            ' ending in "cent" above 199 or in "quatre-vingt". Words are dash-padded to at least
            ' 55 characters; each IFNULL offset cancels its suffix length, so a missing group adds
            ' 0. The Cent columns append two-digit cents, or '00' when unmatched.
            .RoutineDefinition =
                "BEGIN
DECLARE pRequete TEXT;
    DECLARE pChampsDefault TEXT;
    
    SET pChampsDefault = ""RPAD(TRIM(CONCAT(
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`)))
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-')AS ValeurFR ,
			  RPAD(TRIM(CONCAT(
  			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-') AS ValeurEN,
			  CONCAT(RPAD(TRIM(CONCAT(
			    IF(CELBil.`ValeurFR` IS NULL,'',IF(CELBil.PKChiffreEnLettre = 1,CONCAT(CELBil.`ValeurFR`,' milliard'),CONCAT(CELBil.`ValeurFR`,' milliards'))),' ',
			    IF(CELMil.`ValeurFR` IS NULL,'',IF(CELMil.PKChiffreEnLettre = 1,CONCAT(CELMil.`ValeurFR`,' million'),CONCAT(CELMil.`ValeurFR`,' millions'))),' ',  
			    IF(CELTho.`ValeurFR` IS NULL,'',IF(CELTho.`PKChiffreEnLettre` = 1,'mille',CONCAT(CELTho.`ValeurFR`,' mille'))),' ',  
			    IF(CELCent.`ValeurFR` IS NULL,'',IF((CELCent.`ValeurFR` LIKE '%cent' AND CELCent.PKChiffreEnLettre > 199) OR CELCent.`ValeurFR` LIKE '%quatre-vingt',CONCAT(CELCent.`ValeurFR`,'s'),CELCent.`ValeurFR`))) 
			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurFR`),-11)+11+IFNULL(LENGTH(CELMil.`ValeurFR`),-10)+10+IFNULL(LENGTH(CELTho.`ValeurFR`),-7)+7+IFNULL(LENGTH(CELCent.`ValeurFR`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00'))AS ValeurCentFR ,
			  CONCAT(RPAD(TRIM(CONCAT(
 			    IF(CELBil.`ValeurEN` IS NULL,'',CONCAT(CELBil.`ValeurEN`,' billion')),' ',  
			    IF(CELMil.`ValeurEN` IS NULL,'',CONCAT(CELMil.`ValeurEN`,' million')),' ',  
			    IF(CELTho.`ValeurEN` IS NULL,'',CONCAT(CELTho.`ValeurEN`,' thousand')),' ',  
			    IF(CELCent.`ValeurEN` IS NULL,'',CELCent.`ValeurEN`)) 
 			    ),GREATEST(55,IFNULL(LENGTH(CELBil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELMil.`ValeurEN`),-9)+9+IFNULL(LENGTH(CELTho.`ValeurEN`),-10)+10+IFNULL(LENGTH(CELCent.`ValeurEN`),0)+1),'-'),IFNULL(LPAD(CELSous.`PKChiffreEnLettre`,2,'0'),'00')) AS ValeurCentEN,
			  DATE_FORMAT(GH.`Date`,'%y %m %d') AS DateAMJ, 
			  DATE_FORMAT(GH.`Date`,'%d %m %y') AS DateJMA, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%d %m %Y') AS DateFinPerJMA, 
			  DATE_FORMAT(GT.`DatePeriodePaye`,'%Y %m %d') AS DateFinPerAMJ, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),1,1) AS Annee1,
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),2,1) AS Annee2,
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),3,1) AS Annee3,
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%Y'),4,1) AS Annee4,
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),1,1) AS Mois1, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%m'),2,1) AS Mois2, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),1,1) AS Jour1, 
			  SUBSTRING(DATE_FORMAT(GH.`Date`,'%d'),2,1) AS Jour2,
			  FLOOR(GH.Amount) AS Chiffre, 
			  IF(CELSous.ValeurFR IS NULL, 'zéro', CELSous.ValeurFR) AS CentFR,
			  IF(CELSous.ValeurEN IS NULL, 'zero', CELSous.ValeurEN) AS CentEN,
			  SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1) AS Cents,
			  CONCAT('$',FORMAT(GH.Amount,2)) AS Montant, 
			  CONCAT(FORMAT(GH.Amount,2),'$') AS MontantApr,
			  GH.`NoCheque`,
			  GH.`OrderTo`,
			  GH.`Amount`,
			  GH.`Rue`,
			  GH.`App`,
			  GH.`Ville`,
			  GH.`Province`,
			  GH.`CodePostal`,
  			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,0)) AS MontantBrut,
			  SUM(IF(GCF.CodeSourcePaye = GC.PKGLCode, GO.Amount,0)) AS MontantNet,
			  SUM(IF(GCF.ComptePayeAETotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeAEEmployeur = GC.PKGLCode, -GO.Amount,0))) AS AE,
			  SUM(IF(GCF.ComptePayeRQAPTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRQAPEmployeur = GC.PKGLCode, -GO.Amount,0))) AS RQAP,
			  SUM(IF(GCF.ComptePayeRRQTotal = GC.PKGLCode, GO.Amount,IF(GCF.ComptePayeRRQEmployeur = GC.PKGLCode, -GO.Amount,0)))  AS RRQ,
			  SUM(IF(GCF.ComptePayeImpotFedTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotFed,
 			  SUM(IF(GCF.ComptePayeImpotProvTotal = GC.PKGLCode, GO.Amount,0)) AS ImpotProv,
			  SUM(IF(GCF.ComptePayeClientRegulier = GC.PKGLCode, GO.Amount,IF(GCF.CodeSourcePaye = GC.PKGLCode, -GO.Amount,0))) AS Retenu,
			  GT.`DatePeriodePaye`,
			  IFNULL(GT.`NombreHeure`,0) AS NombreHeure,
             GROUP_CONCAT(DISTINCT CONCAT(IFNULL(GI.Numero,''),' @ ', IFNULL((GT.Montant + GT.TPS + GT.TVQ),'0.00')) SEPARATOR ';') AS InfoFacture"";
			  
	SET pRequete = ""FROM GLCheque AS GH
			JOIN GLOperation AS GO
			  ON FIND_IN_SET(GO.FKGLTransaction,GH.`FKGLTransaction`)
			JOIN GLTransaction AS GT
			  ON GO.`FKGLTransaction` = GT.PKGLTransaction
			JOIN GLCode AS GC
			  ON GC.PKGLCode = IF(GO.FKCodeDestination = 0, GO.FKCodeSource, GO.FKCodeDestination)
			JOIN GLConfiguration AS GCF
			  ON GCF.FKGLGestion = GC.FKGLGestion
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELBil
			  ON CELBil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000000) / 1000000000)
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELMil
			  ON CELMil.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000000) / 1000000)
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELTho
			  ON CELTho.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000000) / 1000)
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELCent
			  ON CELCent.`PKChiffreEnLettre` = FLOOR((GH.`Amount`%1000))
			LEFT JOIN `EvrorenPublic`.`ChiffreEnLettre` AS CELSous 
			  ON CELSous.`PKChiffreEnLettre` = SUBSTRING_INDEX(FORMAT(GH.Amount,2),'.',-1)
           LEFT JOIN GLInvoice AS GI
             ON GI.PKGLInvoice = GT.FKGLInvoice"";
			  
	SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere);
                    
        PREPARE stmt FROM @pRequete;
	EXECUTE stmt;
END"

        End With

        ' The routine is handed to AddToDictio under the name SP_V_InfoChequeGL only after every
        ' property has been set.
        AddToDictio("SP_V_InfoChequeGL", type)
    End Sub

    Private Sub ChangementIxmelix_1_10_90()
        ' Renames the English month label in the shared schema; the WHERE clause matches only the
        ' old spelling, so a second run changes no row.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE EvrorenPublic.CodeNonCSIO SET DescEN='July' WHERE DescEN='Jully';")

    End Sub

    ''' <summary>
    ''' Payroll step: adds columns, replaces the DetailsEmp report text, resets French report
    ''' descriptions, then adds and backfills NombreHeure, in that order.
    ''' </summary>
    Private Sub ChangementZenmelia_1_10_90()
        ' Each AddColumnToTable call receives the table, the column name, the full ALTER statement
        ' and DATABASE() as the schema expression.
        G_DBConnection.AddColumnToTable("GLCode", "IsPaye", "ALTER TABLE `GLCode` ADD COLUMN `IsPaye` TINYINT(1) DEFAULT 0 NULL AFTER `IsBankAccount`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("GLOperation", "FKGLConfigurationPayeTypeCompte", "ALTER TABLE `GLOperation` ADD COLUMN `FKGLConfigurationPayeTypeCompte` INT(11) NULL AFTER `FKCodeDestination`;", True, "DATABASE()")

        ' The report row is rewritten only when the stored Tables text differs from this text
        ' character for character, so a run with identical text leaves it alone. {0} is the
        ' filter, {1} the gross code, {2} the net code, and {3} to {10} the AE, RRQ, RQAP and tax
        ' codes. The subquery negates amounts on codes {4}, {6} and {8}, so summing over ({3},{4})
        ' gives the first code's total minus the second's: 120 on {3} and 50 on {4} yield
        ' MontantAE 70.
        If G_DBConnection.GetDataScalar("SELECT `Tables` FROM Rapports WHERE Ident = 'DetailsEmp'") <> "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
UNION
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}" Then
            ' This must stay identical to the text compared above, or every run will rewrite the
            ' row; its UNION branch marks rows with NeeToBeBold 0.
            Dim DicoRapport = New Dictionary(Of String, String)
            DicoRapport.Add("Tables", "GLOperation AS GO
JOIN GLTransaction AS GT 
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
JOIN GLEmployer AS GE
  ON GE.`PKGLEmployer` = GO.`FKPourEntity`
WHERE {0}
UNION
SELECT 
GO.FKPourEntity,
GO.DateEffective,
DateDlk(GO.DateEffective,0) AS DisplayDateFR,
DateDlk(GO.DateEffective,1) AS DisplayDateEN,
GO.NoCheque,
SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
0 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
WHERE {0}")
            ' The footer repeats the detail sums but labels them "Total", blanks NoCheque, sets
            ' NeeToBeBold to 1 and dates itself one day after the latest DateEffective. It also
            ' joins GLCode, so operations whose code has no GLCode row count in the detail rows
            ' but not in the totals.
            DicoRapport.Add("FooterSum", "SELECT 
GO.FKPourEntity,
ADDDATE(MAX(GO.DateEffective),1) AS DateEffective,
'Total' AS DisplayDateFR,
'Total' AS DisplayDateEN,
'' AS NoCheque,
SUM(IF(GO.CodeGL = {1}, GO.Amount,0)) AS MontantBrut,
SUM(IF(GO.CodeGL = {1},GO.Amount,IF(GO.CodeGL = {2},GO.Amount * -1,0))) AS MontantRetenu,
SUM(IF(GO.CodeGL = {2} ,GO.Amount,0)) AS MontantNet,
SUM(IF(GO.CodeGL IN ({3},{4}), GO.Amount, 0)) AS MontantAE,
SUM(IF(GO.CodeGL IN ({5},{6}), GO.Amount, 0)) AS MontantRRQ,
SUM(IF(GO.CodeGL IN ({7},{8}), GO.Amount, 0)) AS MontantRQAP,
SUM(IF(GO.CodeGL IN ({9}), GO.Amount, 0)) AS MontantImpotFed,
SUM(IF(GO.CodeGL IN ({10}), GO.Amount, 0)) AS MontantImpotProv,
1 AS NeeToBeBold
FROM
(SELECT `NoCheque`, FKGLConfigurationPayeTypeCompte,
       IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) AS CodeGL,
       IF(IF(FKCodeSource = 0, FKCodeDestination, FKCodeSource) IN ({4},{6},{8}),Amount * -1, Amount) AS Amount,
       `DatePeriode`,
       `DateEffective`,
       FKPourEntity,
       FKGLTransaction
FROM GLOperation) AS GO
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.FKGLTransaction
JOIN GLCode AS GC
  ON GC.PKGLCode = GO.CodeGL
WHERE {0}")

            ' Tables and FooterSum of the DetailsEmp row are written together in one Update call.
            G_DBConnection.Update("Rapports", DicoRapport, "Ident = 'DetailsEmp'", False)
        End If

        ' Maps each report Ident to its French description; an Ident with no Rapports row updates
        ' nothing.
        Dim DicoDesc = New Dictionary(Of String, String)
        DicoDesc.Add("BordereauEmetteur", "Bordereau émetteur")
        DicoDesc.Add("InfoPaye", "Charges et retenues")
        DicoDesc.Add("ConcilliationBancaire", "Conciliation bancaire")
        DicoDesc.Add("echeanceTotal", "Échéances totales")
        DicoDesc.Add("sommaire_honnoraire_facture", "Honoraires")
        DicoDesc.Add("sommaire_honnoraire_encaisse", "Honoraires encaissés")
        DicoDesc.Add("ProfAjout", "Liste des professions ajoutées")
        DicoDesc.Add("MoisAnnee", "Mois Année")
        DicoDesc.Add("nanr", "Non Annulés - Non Renouvelés")
        DicoDesc.Add("OperFinancier", "Opération (financement)")
        DicoDesc.Add("payable_producteur_actuel", "Payables – Producteurs (actualisés)")
        DicoDesc.Add("payable_producteur_Agence", "Payables – Producteurs (agence)")
        DicoDesc.Add("payable_producteur_Direct", "Payables – Producteurs (direct)")
        DicoDesc.Add("police_renouvelle", "Polices renouvelées")
        DicoDesc.Add("sommaire_police_par_producteur_prime_annualise", "Sommaire annualisé en vigueur par producteur")
        ' Each entry becomes its own UPDATE statement sent through ExecuteNonQueryDistant.
        For Each kvp In DicoDesc
            Dim SQLQuery = "UPDATE Rapports SET DescFR = '{0}' WHERE Ident = '{1}';"
            G_DBConnection.ExecuteNonQueryDistant(String.Format(SQLQuery, kvp.Value, kvp.Key))
        Next

        ' DECIMAL(4,1) holds hours in tenths, up to 999.9.
        G_DBConnection.AddColumnToTable("GLEmployer", "NombreHeure", "ALTER TABLE `GLEmployer` ADD COLUMN `NombreHeure` DECIMAL(4,1) NULL AFTER `DeductionRQAP`;", True, "DATABASE()")

        G_DBConnection.AddColumnToTable("GLTransaction", "NombreHeure", "ALTER TABLE `GLTransaction` ADD COLUMN `NombreHeure` DECIMAL(4,1) NULL AFTER `DatePeriodePaye`;", True, "DATABASE()")

        ' Only GLEmployer is backfilled with 0. GLTransaction.NombreHeure stays NULL on older
        ' rows, which SP_V_InfoChequeGL reads as 0 through IFNULL.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE GLEmployer SET NombreHeure = 0 WHERE NombreHeure IS NULL")
    End Sub

    ''' <summary>
    ''' Entry point for 1.10.93: CorrectionRapportComptabilite runs first, then
    ''' ChangementZenmelia_1_10_93.
    ''' </summary>
    Private Sub Changement_1_10_93()
        CorrectionRapportComptabilite()
        ChangementZenmelia_1_10_93()
    End Sub
End Module
