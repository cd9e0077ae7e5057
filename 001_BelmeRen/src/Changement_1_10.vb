' Applies a fixed series of schema and data upgrades to the database through G_DBConnection, one
' step per version number. Changement is the entry point: it stores the caller's routine
' dictionary in the module field and then runs AppliquerChangements, which calls each version step
' in ascending order. Each step hands its work to a worker routine. Most of the shown writes first
' check the current state, by counting rows or comparing stored report text, so running the whole
' series again leaves rows already in the target state unchanged. AddToDictio upserts into the
' shared dictionary and depends on Changement having set it.
Partial Public Module Changement_1_10
#Region "Declarations"
    ''' <summary>
    ''' Holds the same dictionary object the caller passed to Changement. It stays Nothing until
    ''' Changement runs, so AddToDictio fails if it is called before that.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, mEvroren.Routine)
#End Region
#Region "Methodes Generales"
    ''' <summary>
    ''' The only public member and the sole entry point. The parameter is ByRef but is never
    ''' reassigned, so the caller's variable still points to the same dictionary afterwards.
    ''' </summary>
    Public Sub Changement(ByRef DicRout As Dictionary(Of String, mEvroren.Routine))
        ' This must be set before AppliquerChangements() runs, since AddToDictio writes into it. The caller's
        ' dictionary itself is kept, not a copy.
        dictioRoutine = DicRout
        ' Execution de la routine 
        AppliquerChangements()
    End Sub
    ''' <summary>
    ''' Upsert: an existing key has its routine replaced and a new key is added. A key that is
    ''' already present therefore never raises the duplicate-key exception that Dictionary.Add would
    ''' throw, and the last value written for a key wins.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
        If dictioRoutine.ContainsKey(KeyItem) Then
            ' The Item setter overwrites the value in place. Add on the other branch would throw
            ' for a key that already exists, which is why ContainsKey is checked first.
            dictioRoutine.Item(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub
#End Region
#Region "Appels Routines de changement"
    ''' <summary>
    ''' Runs the version steps one after another in ascending version order. None of the calls is
    ''' wrapped in Try, so an exception from any step propagates to Changement's caller and the
    ''' steps after it do not run.
    ''' </summary>
    Private Sub AppliquerChangements()
        ' Appels des routines selon les versions
        Changement_1_10_0() 'OK
        Changement_1_10_3() 'OK
        Changement_1_10_6() 'OK
        Changement_1_10_10() 'OK
        Changement_1_10_11() 'OK
        Changement_1_10_19() 'OK
        ' Visual Basic is case-insensitive, so this lowercase call binds to the step just like the
        ' capitalised ones.
        changement_1_10_23()
        Changement_1_10_25() 'OK
        Changement_1_10_27() 'OK
        Changement_1_10_28() 'OK
        Changement_1_10_32()
        Changement_1_10_35() 'OK
        Changement_1_10_37() 'OK
        Changement_1_10_38() 'OK
        Changement_1_10_42() 'OK
        Changement_1_10_45() 'OK
        Changement_1_10_51()
        ' Step absent from the sources, its work unknown: Changement_1_10_54()
        Changement_1_10_60()
        Changement_1_10_63()
        Changement_1_10_67()
        Changement_1_10_72()
        Changement_1_10_77()
        Changement_1_10_79()
        Changement_1_10_80()
        Changement_1_10_82()
        Changement_1_10_85()
        Changement_1_10_90()
        Changement_1_10_93()
        Changement_1_10_97()
    End Sub
#End Region
#Region "Versions Routines de changement"
#Region "Version 1.10.0"
    ''' <summary>
    ''' Version step that only delegates to its worker routine. Keeping the list in
    ''' AppliquerChangements made of these wrappers lets each version's work grow without touching
    ''' the call order.
    ''' </summary>
    Private Sub Changement_1_10_0()
        ' 2014-12-04
        ChangementMaxime_1_10_0()
    End Sub

    ''' <summary>
    ''' First turns operations whose NoFacture starts with '-' into Factures rows. It then renumbers
    ''' those invoices and writes the new numbers back to the operations. Finally it makes sure the
    ''' Taxe_encais report has the expected column list.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_0()
        ' The guard skips all three invoice statements when no operation has a number beginning
        ' with '-'. The order inside the block matters: insert, then renumber, then copy the
        ' numbers back.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Operation WHERE NoFacture LIKE '-%';") > 0 Then
            ' The columns listed here are filled by position from selectQuery. The last column,
            ' Commentaire, receives O.PkOperation. updateOperation later relies on that to find
            ' each invoice's source operation.
            Dim insertFactureQuery As String = "INSERT INTO Factures (`FKCabinet`,`FKSucc`,`NoFacture`,`NoPolice`,`FkFicheClient`,`PKUser`,`FKProducteur`,`PKPolice`,`FKGenre`,`FKCodeSousCode`," & vbCrLf &
                "             `CodeImp`,`Module`,`TypePol`,`DateEff`,`DateEch`,`DateFact`,`Code`,`SousCode`,`Montant`,`TaxeMontan`,`TaxeTaux`,`Taxable`,`Total`," & vbCrLf &
                "             `MontantTotal`,`TaxeTotal`,`TaxableTotal`, `NomCourtier`,`RueCourtier`,`VilleCourtier`,`MessageEnteteCourtier`,`FaxCourtier`," & vbCrLf &
                "             `TelCourtier`,`TelSansFraisCourtier`,`AttDe`,`SalutClient`,`Nom`,`Rue`,`Ville`,`Province`,`CodePostal`,`SalutAssure`,`NomAssure`,`UpdateDate`, Commentaire)"
            ' Only operations with FKCodeSousCode 29 are copied. The LEFT JOIN to Factures
            ' combined with PKFacture IS NULL keeps numbers that are not yet in Factures, so a
            ' rerun does not duplicate invoices. The SR subquery sums MontantTaxe over every '-'
            ' operation sharing a NoFacture, and each copied row gets that total. For example, two
            ' operations numbered '-5' with taxes 3.00 and 2.00 both get TaxeTotal 5.00.
            Dim selectQuery As String = "SELECT O.`FKCabinet`, O.`FKSuccursale`, O.`NoFacture`, O.`NoIARD`, O.`FKClient`, O.`PKUser`, O.`PkProducteur`, O.`FkPolice`, O.`FKGenre`, O.`FKCodeSousCode`, 'No', O.`FKModule`, O.`TypePol`, '2015-01-01' AS `DateEff`, P.`DateEcheance`, O.`DateEff`, O.`Code`, O.`SousCode`, O.`MontantBrut`, O.`MontantTaxe`, O.`TauxTaxe`, O.`MontantBrut` - O.NonTaxable AS Taxable, O.MontantBrut + O.MontantTaxe, 0 AS MontantTotal, SR.TotalTaxe AS TaxeTotal, ABS(O.`MontantBrut` - O.NonTaxable) AS TaxableTotal, " & vbCrLf &
"S.NomLongFR, S.Adresse1, S.Adresse2, S.MsgEnTeteFR, S.TelFax, S.TelBurreau, S.TelSansFrais, C.AttDe, LS.DescFR, TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',TRIM(IFNULL(C.Nom,'')))) AS NomClient, TRIM(CONCAT(C.Rue,' ',IFNULL(C.App,''))), C.Ville, C.Province, C.CodePostal, LSA.DescFR, TRIM(CONCAT(TRIM(IFNULL(CA.Prenom,'')),' ',TRIM(IFNULL(CA.Nom,'')))) AS NomAssure, NOW(), O.PkOperation " & vbCrLf &
"FROM Operation AS O " & vbCrLf &
"LEFT JOIN Factures AS F " & vbCrLf &
"  ON F.`NoFacture` = O.`NoFacture` " & vbCrLf &
"JOIN Polices AS P " & vbCrLf &
"  ON P.`FKFicheClient` = O.`FKClient` " & vbCrLf &
"  AND P.`PoliceNum` = O.`FkPolice` " & vbCrLf &
"JOIN (SELECT FKClient, FKPolice, NoFacture, SUM(MontantTaxe) AS TotalTaxe FROM Operation WHERE NoFacture LIKE '-%' GROUP BY NoFacture) AS SR" & vbCrLf &
"ON SR.NoFacture = O.NoFacture" & vbCrLf &
"JOIN Succursales AS S " & vbCrLf &
"  ON S.ID = O.FKSuccursale" & vbCrLf &
"JOIN Clients AS C " & vbCrLf &
"  ON C.PKClient = P.FKClient " & vbCrLf &
"JOIN Clients AS CA " & vbCrLf &
"  ON CA.PKClient = P.FKAssure " & vbCrLf &
"JOIN LstSalutation AS LS " & vbCrLf &
"  ON LS.`Code` = C.CodeSalut" & vbCrLf &
"JOIN LstSalutation AS LSA " & vbCrLf &
"  ON LSA.`Code` = CA.CodeSalut " & vbCrLf &
"WHERE F.`PKFacture` IS NULL " & vbCrLf &
"AND O.NoFacture LIKE '-%' " & vbCrLf &
"AND O.`FKCodeSousCode` = 29;"
            ' The two strings are joined into one INSERT ... SELECT statement. The closing
            ' parenthesis of the column list is directly followed by SELECT.
            G_DBConnection.ExecuteNonQueryDistant(insertFactureQuery & selectQuery)
            ' Every Factures row whose number starts with '-' takes the smallest PKFacture among
            ' the rows that share that number. For example, rows 120 and 121 both numbered '-5'
            ' become NoFacture 120. This gives each group one positive number before it is copied
            ' back to the operations.
            Dim updateNoFacture As String = "UPDATE Factures AS F JOIN (SELECT MIN(PKFacture) AS NewNoFacture, NoFacture FROM Factures WHERE noFacture LIKE '-%' GROUP BY NoFacture) AS NF ON NF.NoFacture = F.`NoFacture` SET F.NoFacture = NF.NewNoFacture;"
            G_DBConnection.ExecuteNonQueryDistant(updateNoFacture)
            ' The match on Commentaire = PkOperation ties each invoice row to exactly the
            ' operation it was built from. The inequality skips operations that already carry the
            ' invoice's number. Once updated, those operations no longer match LIKE '-%'.
            Dim updateOperation As String = "UPDATE Factures AS F JOIN Operation AS O ON O.`FKClient` = F.`FkFicheClient` AND O.`FkPolice` = F.`PKPolice` AND O.`PkOperation` = F.`Commentaire` SET O.`NoFacture` = F.`NoFacture` WHERE F.`NoFacture` <> O.`NoFacture`;"
            G_DBConnection.ExecuteNonQueryDistant(updateOperation)
        End If
        ' Reads the stored SelectColumns and compares it verbatim, tabs and CRLFs included, with
        ' the expected text. Any difference, even whitespace alone, triggers the rewrite. After
        ' the write the two texts are equal, so later runs skip this block.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'Taxe_encais'") <> "O.FKClient," & vbTab & vbCrLf &
"TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, " & vbCrLf &
"TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert," & vbTab & vbCrLf &
"O.DateEff," & vbTab & vbCrLf &
"O.FkPolice," & vbTab & vbCrLf &
"P.NoPolice AS P_NoPolice," & vbTab & vbCrLf &
"O.NumOperation," & vbTab & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbTab & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbTab & vbCrLf &
"G.DescCourtFR AS G_DescCourtFR," & vbTab & vbCrLf &
"G.DescCourtEN AS G_DescCourtEN," & vbTab & vbCrLf &
"LCSC.GroupeDescFR AS LCSC_GroupeDescFR," & vbTab & vbCrLf &
"LCSC.GroupeDescEN AS LCSC_GroupeDescEN," & vbTab & vbCrLf &
"O.MontantBrut * - 1 AS MontantBrut," & vbTab & vbCrLf &
"O.FDMontant * - 1 AS FDMontant," & vbTab & "(IFNULL(O.Honoraire, 0)) * - 1 AS Honoraire," & vbTab & vbCrLf &
"O.NonTaxable * - 1 AS NonTaxable,(O.MontantBrut - O.NonTaxable) * - 1 AS Taxable," & vbTab & vbCrLf &
"O.TauxTaxe AS TauxTaxe," & vbTab & vbCrLf &
"O.MontantTaxe * - 1 AS MontantTaxe," & vbTab & vbCrLf &
"O.MontantBrut * - 1 + O.FDMontant * - 1 + (IFNULL(O.Honoraire, 0)) * - 1 + O.MontantTaxe * - 1 AS MontantTotal," & vbTab & "`Ci`.`Tax`," & vbTab & vbCrLf &
"ROUND(((O.MontantBrut - O.NonTaxable) * - 1) * (O.TauxTaxe /100),2) AS MontantReel,((O.MontantBrut - O.NonTaxable) * -1) * (O.TauxTaxe / 100) AS MontantReelReel" Then
            ' Maps a Rapports column name to its new value for G_DBConnection.Update. Only
            ' SelectColumns is changed here.
            Dim dicoModif As New Dictionary(Of String, String)
            dicoModif.Add("SelectColumns", "O.FKClient," & vbTab & vbCrLf &
"TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, " & vbCrLf &
"TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert," & vbTab & vbCrLf &
"O.DateEff," & vbTab & vbCrLf &
"O.FkPolice," & vbTab & vbCrLf &
"P.NoPolice AS P_NoPolice," & vbTab & vbCrLf &
"O.NumOperation," & vbTab & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbTab & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbTab & vbCrLf &
"G.DescCourtFR AS G_DescCourtFR," & vbTab & vbCrLf &
"G.DescCourtEN AS G_DescCourtEN," & vbTab & vbCrLf &
"LCSC.GroupeDescFR AS LCSC_GroupeDescFR," & vbTab & vbCrLf &
"LCSC.GroupeDescEN AS LCSC_GroupeDescEN," & vbTab & vbCrLf &
"O.MontantBrut * - 1 AS MontantBrut," & vbTab & vbCrLf &
"O.FDMontant * - 1 AS FDMontant," & vbTab & "(IFNULL(O.Honoraire, 0)) * - 1 AS Honoraire," & vbTab & vbCrLf &
"O.NonTaxable * - 1 AS NonTaxable,(O.MontantBrut - O.NonTaxable) * - 1 AS Taxable," & vbTab & vbCrLf &
"O.TauxTaxe AS TauxTaxe," & vbTab & vbCrLf &
"O.MontantTaxe * - 1 AS MontantTaxe," & vbTab & vbCrLf &
"O.MontantBrut * - 1 + O.FDMontant * - 1 + (IFNULL(O.Honoraire, 0)) * - 1 + O.MontantTaxe * - 1 AS MontantTotal," & vbTab & "`Ci`.`Tax`," & vbTab & vbCrLf &
"ROUND(((O.MontantBrut - O.NonTaxable) * - 1) * (O.TauxTaxe /100),2) AS MontantReel,((O.MontantBrut - O.NonTaxable) * -1) * (O.TauxTaxe / 100) AS MontantReelReel")
            ' The where clause restricts the update to the row whose Ident is Taxe_encais.
            G_DBConnection.Update("Rapports", dicoModif, "Ident = 'Taxe_encais'", False)
        End If
    End Sub

#End Region

#Region "Version 1.10.3"
    ''' <summary>
    ''' Version step that delegates to its worker routine, like the other steps.
    ''' </summary>
    Private Sub Changement_1_10_3()
        ' 2014-12-10 | Task #1747
        ChangementMaxime_1_10_3()
    End Sub
    ''' <summary>
    ''' Adds and backfills the ChangementTaxe flag on Operation, then adds two columns to
    ''' ProfessionSupplementaire. It then refreshes the payable_producteur report and creates the
    ''' ProfAjout report if it is absent. ProfAjout reads the new ProfessionSupplementaire columns,
    ''' so it has to come after they are added.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_3()
        ' #1747
        Dim colChangTauxQuery As String = "ALTER TABLE `Operation` ADD COLUMN `ChangementTaxe` TINYINT(1) DEFAULT 0 NULL  COMMENT 'Savoir si c\'est un changement du taux de taxe' AFTER `SousCode`; "
        ' Flags code-29 operations whose DatePeriode and DateOp meet the literal conditions.
        Dim updateDistantDebutQuery As String = "UPDATE Operation SET ChangementTaxe = TRUE WHERE DatePeriode = '2014-12-31' AND Dateop >= '2015-01-01' AND FKCodeSousCode = 29; "
        ' Flags operations that equal an OperationApresJanvier row on seven columns. In SQL, =
        ' never matches NULL, so a row with NULL in any of those columns, for example Reference,
        ' is not flagged by this join.
        Dim updateDistantDateOpQuery As String = "UPDATE `OperationApresJanvier` AS OAJ JOIN Operation AS O ON O.`FKClient` = OAJ.`FKClient` AND O.`FkPolice` = OAJ.`FkPolice` AND O.`MontantBrut` = OAJ.`MontantBrut` AND O.`MontantTaxe` = OAJ.`MontantTaxe` AND O.`NonTaxable` = OAJ.`NonTaxable` AND O.`FKCodeSousCode` = OAJ.`FKCodeSousCode` AND O.`Reference` = OAJ.`Reference` SET O.`ChangementTaxe` = TRUE;"
        ' The ALTER and the two backfill UPDATEs travel as one batch, along with the table and
        ' column names. The UPDATEs need the column that the ALTER creates.
        G_DBConnection.AddColumnToTable("Operation", "ChangementTaxe", colChangTauxQuery & updateDistantDebutQuery & updateDistantDateOpQuery, True, "DATABASE()")
        ' Spreads the flag to every row that shares a NumOperation with a flagged row. For
        ' example, if rows A and B both have NumOperation 42 and only A is flagged, B is set TRUE.
        ' One pass is enough because every sibling is joined directly. Rows whose flag is NULL
        ' fail NOT OO.ChangementTaxe and are left unchanged.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O JOIN Operation AS OO ON OO.`NumOperation` = O.`NumOperation` SET OO.`ChangementTaxe` = TRUE WHERE O.`ChangementTaxe` AND NOT OO.`ChangementTaxe`;")
        ' #1846
        G_DBConnection.AddColumnToTable("ProfessionSupplementaire", "FKEmployer", "ALTER TABLE `ProfessionSupplementaire` ADD COLUMN `FKEmployer` INT(11) NULL AFTER `TypeProfession`, ADD COLUMN `DateAdded` timestamp NULL DEFAULT CURRENT_TIMESTAMP AFTER `FKEmployer`;", True, "DATABASE()")
        ' Same compare-then-write pattern as Taxe_encais. Commission is ROUND(IF(HisCIME,
        ' MontantComiProd, base * TauxComiProd/100) * PartPaye/100, 2). The base is
        ' MontantComiComp when it equals TauxComiComp, otherwise MontantBrut * rate/100, where
        ' rate is NewTauxComiComp or else TauxComiComp. For example, 1000 at rate 15, TauxComiProd
        ' 50 and PartPaye 100 gives 150 * 0.5 * 1 = 75.00.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur'") <> "O.FKClient AS FKFicheClient," & vbCrLf &
"TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet," & vbCrLf &
"TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert," & vbCrLf &
"CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet," & vbCrLf &
"Ci.NomCourtFR AS Ci_NomCourtFR," & vbCrLf &
"Ci.NomCourtEN AS Ci_NomCourtEN," & vbCrLf &
"O.NoIARD," & vbCrLf &
"O.FkPolice," & vbCrLf &
"O.NumOperation," & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
"LCSC.GroupeDescFR AS LCSC_GroupeDescFR," & vbCrLf &
"LCSC.GroupeDescEN AS LCSC_GroupeDescEN," & vbCrLf &
"O.DateOp," & vbCrLf &
"O.DateEff," & vbCrLf &
"O.MontantBrut," & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf &
"IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp," & vbCrLf &
"O.TauxComiProd," & vbCrLf &
"PP.PartPaye," & vbCrLf &
"ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant," & vbCrLf &
"ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission," & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD," & vbCrLf &
"IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon," & vbCrLf &
"ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable," & vbCrLf &
"IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - " & vbCrLf &
"ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable" Then
            ' Hon takes the first of Hon1 to Hon3 whose type is 2, or 0 if none is. Payable is
            ' Commission plus the summed FD plus Hon. Recevable is forced to 0 when TypePol is
            ' 'D'.
            Dim dicoModif As New Dictionary(Of String, String)
            dicoModif.Add("SelectColumns", "O.FKClient AS FKFicheClient," & vbCrLf &
"TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet," & vbCrLf &
"TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert," & vbCrLf &
"CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet," & vbCrLf &
"Ci.NomCourtFR AS Ci_NomCourtFR," & vbCrLf &
"Ci.NomCourtEN AS Ci_NomCourtEN," & vbCrLf &
"O.NoIARD," & vbCrLf &
"O.FkPolice," & vbCrLf &
"O.NumOperation," & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR," & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN," & vbCrLf &
"LCSC.GroupeDescFR AS LCSC_GroupeDescFR," & vbCrLf &
"LCSC.GroupeDescEN AS LCSC_GroupeDescEN," & vbCrLf &
"O.DateOp," & vbCrLf &
"O.DateEff," & vbCrLf &
"O.MontantBrut," & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf &
"IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp," & vbCrLf &
"O.TauxComiProd," & vbCrLf &
"PP.PartPaye," & vbCrLf &
"ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant," & vbCrLf &
"ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission," & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD," & vbCrLf &
"IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon," & vbCrLf &
"ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable," & vbCrLf &
"IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - " & vbCrLf &
"ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Recevable")
            ' ChampsTotalDispo lists the result column aliases. These must match the aliases
            ' produced by SelectColumns and FooterSum.
            dicoModif.Add("ChampsTotalDispo", "FKFicheClient,Cli_NomComplet,Ci_NomCourtFR,Ci_NomCourtEN,NoIARD,FkPolice,NumOperation,Cl_DescCourtFR,Cl_DescCourtEN,LCSC_GroupeDescFR,LCSC_GroupeDescEN,DateOp,DateEff,MontantBrut,TauxComiComp,TauxComiProd,Group_Taux,Payable,MontantTaxe")
            ' Mirrors SelectColumns in the same order: text columns become '' and numeric ones are
            ' wrapped in SUM. The footer row therefore lines up column for column with the detail
            ' rows.
            dicoModif.Add("FooterSum", "'' AS FKFicheClient," & vbCrLf &
"'' AS Cli_NomComplet," & vbCrLf &
"'' AS Cli_NomCompletInvert," & vbCrLf &
"'' AS Prod_NomComplet," & vbCrLf &
"'' AS Ci_NomCourtFR," & vbCrLf &
"'' AS Ci_NomCourtEN," & vbCrLf &
"'' AS NoIARD," & vbCrLf &
"'' AS FkPolice," & vbCrLf &
"'' AS NumOperation," & vbCrLf &
"'' AS Cl_DescCourtFR," & vbCrLf &
"'' AS Cl_DescCourtEN," & vbCrLf &
"'' AS LCSC_GroupeDescFR," & vbCrLf &
"'' AS LCSC_GroupeDescEN," & vbCrLf &
"'' AS DateOp," & vbCrLf &
"'' AS DateEff," & vbCrLf &
"SUM(O.MontantBrut) AS MontantBrut," & vbCrLf &
"SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf &
"'' AS TauxComiComp," & vbCrLf &
"'' AS TauxComiProd," & vbCrLf &
"'' AS PartPaye," & vbCrLf &
"'' AS TauxResultant," & vbCrLf &
"SUM(ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission," & vbCrLf &
"SUM(IFNULL(F.Montant, 0)) AS FD," & vbCrLf &
"SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon," & vbCrLf &
"SUM(ROUND(" & vbCrLf &
"IF( Ci.HisCIME, O.MontantComiProd," & vbCrLf &
"IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2)) + (SUM(IFNULL(F.Montant, 0))) + (SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))))) AS Payable," & vbCrLf &
"SUM(IF(O.TypePol = 'D',0,O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Hon1Montant - O.Hon2Montant - " & vbCrLf &
"ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2))) AS Recevable")
            ' All three fields are written in one update. Only SelectColumns is checked above, so
            ' ChampsTotalDispo and FooterSum are rewritten only when SelectColumns differs.
            G_DBConnection.Update("Rapports", dicoModif, "Ident = 'payable_producteur'", False)
        End If
        ' Inserts the report only when no row has Ident ProfAjout, so repeated runs do not create
        ' duplicates.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'ProfAjout'") = 0 Then
            ' The stored query LEFT JOINs Employers, so professions without an employer still
            ' appear, and shows 'Inconnu' when FKEmployer is NULL. It reads DateAdded and
            ' FKEmployer, which were added earlier in this routine.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) values('0','ProfAjout','Liste des professions ajoutés',' ','Liste des professions ajoutés',NULL,'DescFR,DescEN,DateAdded,NomEmploye,TypeProfession','DescFR,DescEN,DateAdded,NomEmploye,FKEmployer,TypeProfession','PS.DescFR, \r\nPS.DescEN, \r\nPS.DateAdded, \r\nIF(PS.FKEmployer IS NULL,\'Inconnu\',TRIM(CONCAT(TRIM(IFNULL(E.Prenom,\'\')),\' \',TRIM(IFNULL(E.Nom,\'\'))))) AS NomEmploye, \r\nPS.FKEmployer,\r\nPS.TypeProfession','ProfessionSupplementaire AS PS\r\nLEFT JOIN Employers AS E\r\n  ON E.PKEmployer = PS.FKEmployer',NULL,NULL,NULL,'ORDER BY DescFR',NULL,NULL,NULL,'Date',NULL,'User',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'1','Liste','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-01-19 09:28:02');")
        End If
    End Sub
#End Region

#Region "Version 1.10.6"
    ''' <summary>
    ''' Version step that delegates to its worker routine, like the other steps in the series.
    ''' </summary>
    Private Sub Changement_1_10_6()
        ChangementMaxime_1_10_6()
    End Sub
#End Region

#End Region
End Module
