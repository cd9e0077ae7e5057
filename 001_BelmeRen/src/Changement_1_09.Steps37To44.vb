' Migration steps for versions 1.9.37 to 1.9.44 that bring the database schema and its stored
' report, log and lookup data up to date through the shared G_DBConnection helper. Most steps
' first read the current state, such as a stored text, a row count or a column, and write only
' when it differs from the expected value, so running a step again leaves matching data alone.
' Each version has an entry Sub that calls the step Subs in a fixed order. The search stored
' procedure is only built as a Routine and handed to AddToDictio; nothing is sent to the server
' for it here.
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

Partial Public Module Changement_1_09

#Region "1.9.37"
    ''' <summary>
    ''' Rewrites two report definitions held in Rapports, the SelectColumns of 'SommaireComptab' and
    ''' the Where of 'Remboursement'. Each one is written only when the stored text is not exactly
    ''' equal to the expected text, and the line breaks inside the multi-line literals count in that
    ''' comparison.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_37()
        ' The aggregate columns pick amounts by LCSC.Code (E, M, J, ACP), by LCSC.GroupFacture = 1
        ' for invoiced rows and by the NSF state (0 to 3), and multiply by LCSC.DebitCredit so
        ' each sum takes the sign of its transaction type. Taux is commission divided by gross
        ' times 100, rounded to 2 decimals: 150 on 1000 gives 15.00. The rows are grouped by the
        ' last column, O.FKSuccursale exposed as ID.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'SommaireComptab'") <> "'' AS TEXT,
SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A' = 1,MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV',O.Honoraire + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp,
SUM(IF(Ci.`Tax` = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya,
SUM(IF( (Ci.`Tax` <> 'Assureur' OR Ci.Tax IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', O.Honoraire,0)) AS Hon,
SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1,(O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement,
SUM(IF(LCSC.`Code` = 'M',(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement,
SUM(IF(LCSC.`Code` = 'M',(O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement,
SUM(IF(LCSC.`Code` = 'M', (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement,
SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + O.Honoraire + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF,
SUM(IF(O.`NSF` = 3, (O.Honoraire) * LCSC.`DebitCredit`, 0)) AS Hon_NSF,
SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement,
SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect,
SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission,
ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux,
SUM(IF( LCSC.`Code` IN('E','M','T'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre,
O.FKSuccursale AS ID" Then
            ' The key is the Rapports column to set and the value is its new SQL fragment.
            Dim newVal As New Dictionary(Of String, String)
            newVal.Add("SelectColumns", "'' AS TEXT,
SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A' = 1,MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV',O.Honoraire + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp,
SUM(IF(Ci.`Tax` = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya,
SUM(IF( (Ci.`Tax` <> 'Assureur' OR Ci.Tax IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', O.Honoraire,0)) AS Hon,
SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1,(O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement,
SUM(IF(LCSC.`Code` = 'E' AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement,
SUM(IF(LCSC.`Code` = 'M',(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement,
SUM(IF(LCSC.`Code` = 'M',(O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement,
SUM(IF(LCSC.`Code` = 'M', (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement,
SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + O.Honoraire + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF,
SUM(IF(O.`NSF` = 3, (O.Honoraire) * LCSC.`DebitCredit`, 0)) AS Hon_NSF,
SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.Honoraire) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement,
SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect,
SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission,
ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux,
SUM(IF( LCSC.`Code` IN('E','M','T'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre,
O.FKSuccursale AS ID")

            ' The Ident filter limits the write to the single report row that was read above.
            G_DBConnection.Update("Rapports", newVal, "Ident = 'SommaireComptab'")
        End If


        ' The refund report also takes type 'T' operations whose SousCode is 'M', as well as plain
        ' 'M' operations.
        If G_DBConnection.GetDataScalar("SELECT `Where` FROM Rapports WHERE Ident = 'Remboursement'") <> "(O.`Code` = 'M' OR (O.`Code` = 'T' AND O.SousCode = 'M'))" Then
            Dim newVal As New Dictionary(Of String, String)
            newVal.Add("Where", "(O.`Code` = 'M' OR (O.`Code` = 'T' AND O.SousCode = 'M'))")
            G_DBConnection.Update("Rapports", newVal, "Ident = 'Remboursement'")
        End If
    End Sub

    ''' <summary>
    ''' Adds log type 65 if it is missing, then adds three columns. AddColumnToTable gets the table,
    ''' the column name and the ALTER text for each one.
    ''' </summary>
    Private Sub ChangementKevin_1_9_37()
        ' Checking the count first keeps a second run from inserting primary key 65 again.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 65;") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `LogType` (`PKLogType`, `DescFR`, `DescEN`, `UpdateDate`) VALUES (65, 'Modification de document de fusion', 'Fusion document modificaiton', '2014-05-22');")
        End If

        G_DBConnection.AddColumnToTable("FileFusionList", "Active", "ALTER TABLE `FileFusionList` ADD COLUMN `Active` TINYINT(1) DEFAULT 1 NULL AFTER `ChampEN`;")
        G_DBConnection.AddColumnToTable("EmployesPreference", "SearchShowCancelPolicies", "ALTER TABLE `EmployesPreference`   ADD COLUMN `SearchShowCancelPolicies` TINYINT(1) DEFAULT 1  NULL AFTER `NewVehiculeAnnee`;")
        ' This ALTER places the column AFTER SearchShowCancelPolicies, so it depends on the
        ' previous line having added that column.
        G_DBConnection.AddColumnToTable("EmployesPreference", "SearchCheckedStatus", "ALTER TABLE `EmployesPreference`   ADD COLUMN `SearchCheckedStatus` VARCHAR(100) NULL AFTER `SearchShowCancelPolicies`;")
    End Sub

    ''' <summary>
    ''' Builds SP_V_SimpleSearch, a procedure that assembles a query as Select, fields, FROM and
    ''' joins, then pWhere, pGroup and pOrder, joined by spaces, and runs it with PREPARE and
    ''' EXECUTE. No keywords are added to the pieces, so callers must pass pWhere with its WHERE,
    ''' pGroup with its GROUP BY and pOrder with its ORDER BY, or pass empty strings. In MySQL,
    ''' CONCAT with a NULL argument returns NULL, so empty strings are required rather than NULL.
    ''' </summary>
    Private Sub ChangementStoreProc_1_9_37()
        Dim r As New Routine
        r.RoutineType = e_RoutineType.StoredProc
        r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' When TRIM(pChamps) is empty the default client field list is used. FicheClient and
        ' LstRelationIndividu are inner joins, so a client without them is dropped. Policies and
        ' the other lookups are left joins, so a client with no policy still gives one row, and a
        ' client with several policies gives one row per policy. The e-mail join takes only active
        ' addresses with FaceType 0 and FKProp 0.
        r.RoutineDefinition = "BEGIN	DECLARE pRequete TEXT;	DECLARE pChampsDefault TEXT;	SET pChampsDefault = "" `C`.`PKClient`       AS `PKClient`,	  Trim(`C`.`Prenom`)         AS `Prenom_Client`,	  Trim(`C`.`Nom`)            AS `Nom_Client`,	  TRIM(IF(TRIM(`C`.`Nom`) <> '' AND TRIM(`C`.`Prenom`) <> '', CONCAT(`C`.`Nom`,_utf8', ',`C`.`Prenom`), IF(TRIM(`C`.`Nom`) <> '',`C`.`Nom`, `C`.`Prenom`))) AS `Nom_Complet_Client`,	  TRIM(IF(TRIM(`C`.`Prenom`) <> '' AND TRIM(`C`.`Nom`) <> '',CONCAT(`C`.`Prenom`,_utf8' ',`C`.`Nom`), IF(TRIM(`C`.`Prenom`) <> '',`C`.`Prenom`, `C`.`Nom`))) AS `Prenom_Complet_Client`,	  `C`.`Telephone`      AS `Telephone`,	  `C`.`Rue`            AS `Rue`,	  `C`.`App`            AS `App`,	  `C`.`Ville`          AS `Ville`,	  `C`.`CodePostal`     AS `CodePostal`,	  `C`.`Province`       AS `Province`,	  `C`.`TelCell`        As `TelCell`,	  `C`.`TelTrav`	       AS `TelTrav`,	  CONCAT(`C`.`Rue`,_utf8' ',`C`.`App`,_utf8', ',`C`.`Ville`,_utf8', ',`C`.`CodePostal`,_utf8', ',`C`.`Province`) AS `Addresse_Complete`,	  (EM.`eMail`)         AS `Courriel`,	  `FC`.`FKCabinet`     AS `Cabinet`,	  `FC`.`FKCabinet`     AS `FkCabinet`,	  `RI`.`DescFR`        AS `Ri_DescFR`,	  `RI`.`DescEN`        AS `Ri_DescEN`,	  `FC`.`PKFicheClient` AS `No_Fiche_Client`,	  `P`.`PoliceNum`      AS `PoliceNum`,	  `P`.`NoPolice`       AS `NoPolice`,	  `Statut`.`DescFR`    AS `Statut_DescFR`,	  `Statut`.`DescEN`    AS `Statut_DescEN`,	  `S1`.`NomLongFR`     AS `S1_NomLongFR`,	  `S1`.`NomLongEN`     AS `S1_NomLongEN`,	  `S1`.`ID`            AS `S1_ID`,	  `S2`.`NomLongFR`     AS `S2_NomLongFR`,	  `S2`.`NomLongEN`     AS `S2_NomLongEN`,	  `S2`.`ID`            AS `S2_ID`,	  `M1`.`CodeModule`    AS `M1_CodeModule`,	  `M2`.`CodeModule`    AS `M2_CodeModule`,	  `M1`.`PkModule`      AS `M1_PkModule`,	  `M2`.`PkModule`      AS `M2_PkModule`,	  `E1`.`PKEmployer`    AS `E1_PkProd`,	  `E2`.`PKEmployer`    AS `E2_PkProd`,	  CONCAT(`E1`.`Prenom`,_utf8' ',`E1`.`Nom`) AS `E1_Producteur`,	  CONCAT(`E2`.`Prenom`,_utf8' ',`E2`.`Nom`) AS `E2_Producteur`,	  PR.`Code` 	AS CodeProfil,	  PR.DescFR	AS ProfilFR,	  PR.DescEN	AS ProfilEN,	  FC.`Reference`	AS FC_Reference"";	SET pRequete = ""FROM  `Clients` `C`	LEFT JOIN eMail AS EM	ON EM.FKClient = C.PKClient and EM.Actif AND EM.FaceType = 0 AND EM.FKProp = 0	JOIN `FicheClient` `FC`	ON `C`.`FKFicheClient` = `FC`.`PKFicheClient`	JOIN `LstRelationIndividu` `RI`	ON `C`.`FKRelIndividu` = `RI`.`PKRelIndividu`	LEFT JOIN `Polices` `P`	ON `FC`.`PKFicheClient` = `P`.`FKFicheClient`	LEFT JOIN `LstStatut` `Statut`	ON `Statut`.`PKStatut` = `P`.`FKStatusPolice`	        LEFT JOIN `Succursales` `S1`	ON `S1`.`ID` = `P`.`FKSuccursales`	LEFT JOIN `Succursales` `S2`	ON `S2`.`ID` = `FC`.`FKSucc`	LEFT JOIN `Modules` `M1`	ON `M1`.`PkModule` = `P`.`FKModule`	LEFT JOIN `Modules` `M2`	ON `M2`.`PkModule` = `FC`.`FKModule`	LEFT JOIN `Employers` `E1`	ON `E1`.`PKEmployer` = `FC`.`FKEmploye`	LEFT JOIN `Employers` `E2`	ON `E2`.`PKEmployer` = `P`.`FKEmployer`	LEFT JOIN Profils AS PR	ON FC.FKProfil = PR.PKProfil"";	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);	END IF;	  	  PREPARE stmt FROM @pRequete;	  EXECUTE stmt;	  	END"
        r.ChangeTab = True
        ' Only registers the routine by name; this Sub does not contact the database itself.
        AddToDictio("SP_V_SimpleSearch", r)
    End Sub
#End Region


#Region "1.9.41"

    Public Sub Changements_1_9_41()
        ChangementsKevin_1_9_41()
    End Sub

    Private Sub ChangementsKevin_1_9_41()
        ' A count of 0 means either the 'Payable_Ass' row is missing or its Where text differs. If
        ' the row is missing, the Update below matches nothing. The doubled quotes put the Where
        ' text inside a double-quoted SQL string literal.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'Payable_Ass' AND `Where` = ""LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND (`O`.`MontantBrut` <> 0 OR `O`.`MontantTaxe` <> 0 OR O.Honoraire <> 0 OR `O`.`FDMontant` <> 0 OR O.FDMontantTaxe <> 0 OR O.MontantComiProd <> 0 OR O.MontantComiComp <> 0)""") = 0 Then
            Dim New_val As New Dictionary(Of String, Object)
            ' The new filter keeps invoiced, non-'DIV' operations in which at least one amount or
            ' commission is nonzero, so operations whose amounts are all zero drop out of the
            ' report.
            New_val.Add("Where", "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND (`O`.`MontantBrut` <> 0 OR `O`.`MontantTaxe` <> 0 OR O.Honoraire <> 0 OR `O`.`FDMontant` <> 0 OR O.FDMontantTaxe <> 0 OR O.MontantComiProd <> 0 OR O.MontantComiComp <> 0)")

            G_DBConnection.Update("Rapports", New_val, "Ident = 'Payable_Ass'")
        End If
    End Sub

#End Region

#Region "Changements 1.9.42"
    Private Sub Changements_1_9_42()
        ChangementsKevin_1_9_42()
    End Sub

    Private Sub ChangementsKevin_1_9_42()

        ' Adds CustomOrder to LstMode and seeds it from PkMode, so a mode with PkMode 3 starts
        ' with CustomOrder 3.
        G_DBConnection.AddColumnToTable("LstMode", "CustomOrder", "ALTER TABLE `LstMode` ADD COLUMN `CustomOrder` INT(11) DEFAULT 1  NULL AFTER `CodeFR`;UPDATE LstMode SET CustomOrder = PkMode;", True)
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--ModeDeFacturation", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--ModeDeFacturation` TINYINT(1) DEFAULT 0  NULL AFTER `D_Gestion--Merge`;", True)

        ' Log type 66 is inserted through Insert with only its key and its two descriptions; no
        ' UpdateDate is given.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM LogType WHERE PKLogType = 66") = 0 Then
            Dim newVal As New Dictionary(Of String, String)
            newVal.Add("PKLogType", "66")
            newVal.Add("DescFR", "Changement de l'ordre des frais divers")
            newVal.Add("DescEN", "Divers fees order change")
            G_DBConnection.Insert("LogType", newVal)
        End If

        ' New rows get DisplayOrder 1 by default, which the check below treats as "not yet
        ' ordered".
        G_DBConnection.AddColumnToTable("CieDetails", "DisplayOrder", "ALTER TABLE `CieDetails` ADD COLUMN `DisplayOrder` INT(11) DEFAULT 1  NULL AFTER `ProrataTable`;", True)

        ' Renumbers only while every row still has the default order (1 or NULL). With 12 rows
        ' that all have the default, both counts are 12 and the renumbering runs. Once any row has
        ' another value, the counts differ and manual orders are kept.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM CieDetails WHERE DisplayOrder = 1 OR DisplayOrder IS NULL") = G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM CieDetails") Then
            ' The user variable @a numbers the company groups from 1 in NomLongFR order, using one
            ' name per FKRegroupementDeCies group. Every CieDetails row then takes its group's
            ' number, so companies in the same group share a DisplayOrder. For example, groups
            ' named "Alpha" and "Beta" become 1 and 2.
            G_DBConnection.ExecuteNonQueryDistantWithVariable("UPDATE CieDetails JOIN (SELECT  @a:=@a+1 AS DisplayOrder, NomLongFR, FKRegroupementDeCies FROM    (SELECT NomLongFR, FKRegroupementDeCies FROM CieDetails GROUP BY `FKRegroupementDeCies` ORDER BY NomLongFR) AS O,        (SELECT @a:= 0) AS a ORDER BY DisplayOrder) AS A ON A.FKRegroupementDeCies = CieDetails.FKRegroupementDeCies SET CieDetails.DisplayOrder = A.DisplayOrder;", True)
        End If

    End Sub

#End Region

#Region "Changements 1.9.43"


    Private Sub Changements_1_9_43()
        ChangementMaxime_1_9_43()
        ChangementKevin_1_9_43()
    End Sub

    ''' <summary>
    ''' Renumbers the genre custom order separately within classes A, P and C.
    ''' </summary>
    Private Sub ChangementKevin_1_9_43()
        AdjustCustomOrderGenre("A")
        AdjustCustomOrderGenre("P")
        AdjustCustomOrderGenre("C")
    End Sub

    Private Sub ChangementMaxime_1_9_43()
        ' Looks up the financier's key by its long French name; if no row is found, 0 is used.
        ' That key is placed into every FinancierGenre row built below.
        Dim PKFIN As Integer = G_DBConnection.GetDataScalar("SELECT PKFinancier FROM Financiers WHERE NomLongFR = 'VELLATIX';", 0)
        ' Builds the insert text for 15 fixed genre categories with keys 1 to 15, each with a code
        ' and French and English labels.
        Dim newGenre As String = String.Format("INSERT  INTO `FinancierGenre`(`PKFinancierGenre`,`FKFinancier`,`Code`,`DescFR`,`DescEN`) VALUES (1,{0},'AUT','Auto','Auto'),(2,{0},'HAB','Habitation','Home'),(3,{0},'COM','Commerciale','Commercial'),(4,{0},'MOT','Moto','Moto'),(5,{0},'LOC','Locataire','Tenant'),(6,{0},'RES','Responsabilité','Liability'),(7,{0},'VTT','VTT','ATV'),(8,{0},'CAU','Cautionnement','Caution'),(9,{0},'REC','Bateau','Boat'),(10,{0},'GAP','Garantie Prolongée','Extended Warranty'),(11,{0},'BRI','BrisMachine','Boiler & Mach'),(12,{0},'BIE','Bien','Property'),(13,{0},'MNE','Motoneige','Snowmobile'),(14,{0},'VEH','Véhicule','Vehicule'),(15,{0},'FQ5','FPQ5','FPQ5');", PKFIN)
        ' This statement widens Code and adds DescFR and DescEN. It then empties FinancierGenre
        ' and reloads the 15 rows, and finally empties FinancierGenreGenre and maps every genre by
        ' class: A to AUT, C to COM and any other class to HAB. The mapping joins on Code, so it
        ' must come after the reload; a genre of class 'P', for example, maps to HAB with key 2.
        G_DBConnection.AddColumnToTable("FinancierGenre", "DescFR", "ALTER TABLE `FinancierGenre` CHANGE `Code` `Code` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL, ADD COLUMN `DescFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Code`, ADD COLUMN `DescEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `DescFR`; TRUNCATE FinancierGenre;" & newGenre & "TRUNCATE FinancierGenreGenre;INSERT INTO `FinancierGenreGenre` (`FKFinancierGenre`,`FKGenre`) SELECT FG.`PKFinancierGenre`, G.`PKGenre` FROM Genres AS G LEFT JOIN `FinancierGenre` AS FG ON FG.Code = IF(G.Classe = 'A', 'AUT', IF(G.Classe = 'C','COM','HAB'));", True)

        ' Integration and ConsoleWeb are compared as one space-joined, trimmed string, with NULL
        ' read as empty. Both fields are rewritten together whenever that string differs from the
        ' expected pair.
        If G_DBConnection.GetDataScalar("SELECT TRIM(IFNULL(CONCAT(Integration,' ',ConsoleWeb),'')) FROM Financiers WHERE PKFinancier = " & PKFIN, "") <> "Vellatix https://secure.vellatix.ca/contrat.prod/avantages.aspx" Then
            Dim Financier As New Dictionary(Of String, String)
            Financier.Add("Integration", "Vellatix")
            Financier.Add("ConsoleWeb", "https://secure.vellatix.ca/contrat.prod/avantages.aspx")
            G_DBConnection.Update("Financiers", Financier, "PKFinancier = " & PKFIN)
        End If
    End Sub

#Region "Functions"

    ''' <summary>
    ''' The check finds any CustomOrder value shared by more than one genre of the class. If there
    ''' is one, all genres of that class are renumbered 1 to n in their current order, with ties
    ''' broken by PKGenre. For example, orders 1, 1, 2 on keys 5, 3, 9 become key 3 = 1, key 5 = 2
    ''' and key 9 = 3.
    ''' </summary>
    Private Sub AdjustCustomOrderGenre(classe As String)
        If G_DBConnection.GetDataScalarNumeric(String.Format("SELECT COUNT(CustomOrder) AS Counter FROM Genres WHERE Classe = '{0}' GROUP BY CustomOrder HAVING Counter > 1", classe)) > 0 Then
            Dim val As cEvrorenDataTable = G_DBConnection.GetDataTable($"SELECT CustomOrder, PKGenre FROM Genres WHERE Classe = '{classe}' ORDER BY CustomOrder, PKGenre")
            ' A single dictionary is reused for every row; only its CustomOrder value changes
            ' before each Update.
            Dim Tmp As New Dictionary(Of String, Object) From {{"CustomOrder", 0}}
            For x As Integer = 0 To val.DefaultView.Count - 1
                Tmp("CustomOrder") = x + 1
                ' Each Update is keyed by PKGenre, so only the row at position x takes the number
                ' x + 1.
                G_DBConnection.Update("Genres", Tmp, $"PKGenre = {val.DefaultView(x)("PKGenre")}")
            Next
        End If
    End Sub

#End Region


#End Region

#Region "Changements 1.9.44"



    Private Sub Changements_1_9_44()
        ChangementKevin_1_9_44()
        ChangementDavid_1_9_44()
    End Sub


#End Region

End Module
