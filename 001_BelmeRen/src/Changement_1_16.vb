' Brings the database up to release 1.16 in resumable steps, using the SubUpdate counter in
' Licences to decide which steps still need to run. Changement stores the caller's routine
' dictionary in shared module state and then starts RunSubUpdates. RunSubUpdates reads the counter
' once and calls every step whose threshold is at or above it, in ascending order. The first step
' saves 10 as the counter once its work is done, so a run that stops after it resumes at the next
' threshold. When the chain ends, Licences records 1.16 as finished and the counter goes back to
' 0.
Partial Public Module Changement_1_16

    ''' <summary>
    ''' Holds the same dictionary instance the caller passed in, so entries written through
    ''' AddToDictio show up in the caller's dictionary. It is Nothing until Changement has run, so
    ''' AddToDictio depends on Changement being called first.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, Routine)

    ''' <summary>
    ''' Assigns the shared dictionary before any sub-update runs, then runs the sub-updates
    ''' synchronously on the calling thread.
    ''' </summary>
    Public Sub Changement(ByRef dictRout As Dictionary(Of String, Routine))
        dictioRoutine = dictRout

        RunSubUpdates()
    End Sub

    ''' <summary>
    ''' Inserts or overwrites: a key that is already present has its routine replaced, so adding the
    ''' same key twice keeps the last value instead of throwing as Dictionary.Add would.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        If (dictioRoutine.ContainsKey(KeyItem)) Then
            dictioRoutine.Item(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub

    ''' <summary>
    ''' Each check uses &lt;= and none returns early, so the steps are cumulative. A counter of 0
    ''' runs all six steps, 10 skips only the first, 30 runs the 50, 70 and 80 steps, and anything
    ''' above 80 runs none and only resets the counter.
    ''' </summary>
    Private Sub RunSubUpdates()
        ' Reads the counter from the first Licences row. The result goes through CInt, so the
        ' column must hold a value convertible to an integer.
        Dim subversion As Integer = CInt(G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0))

        If (subversion <= 0) Then
            Call changement_1_16_01()
        End If

        If (subversion <= 10) Then
            Call changement_1_16_10()
        End If

        If (subversion <= 25) Then
            Call Changement_1_16_25()
        End If

        If (subversion <= 50) Then
            Call Changement_1_16_50()
        End If

        If (subversion <= 70) Then
            Call changement_1_16_70()
        End If

        If (subversion <= 80) Then
            Call changement_1_16_80()
        End If

        ' Reached only after every applicable step has returned. If a step throws, the counter
        ' keeps its last saved value and the next call resumes from there.
        G_DBConnection.Update("Licences", New Dictionary(Of String, String) From {
                              {"FinishedUpdateFor", "1.16"},
                              {"SubUpdate", "0"}
                              }, "", False)
    End Sub

    ''' <summary>
    ''' Runs the two 1.16.01 changes in order and only then saves 10 as the counter. A failure in
    ''' either one leaves the counter unchanged, so the whole step repeats on the next run.
    ''' </summary>
    Private Sub changement_1_16_01()
        ChangementZenmelia_1_16_01()
        ChangementIxmelix_1_16_01()


        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 10;")
    End Sub

    Private Sub ChangementIxmelix_1_16_01()
        ' Redefines all three VhPour columns as nullable utf8 VARCHAR(5) in a single ALTER
        ' statement. The first column name and its type are passed alongside that statement.
        G_DBConnection.AlterColumnToTable("AutoConducteurs", "VhPour1", "VARCHAR(5)",
               "ALTER TABLE `AutoConducteurs` " +
               "CHANGE `VhPour1` `VhPour1` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'vehicule poucent 1', " +
               "CHANGE `VhPour2` `VhPour2` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'vehicule poucent 2', " +
               "CHANGE `VhPour3` `VhPour3` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'vehicule poucent 3'", False)


        ' Places FileName directly after FileDate. AddColumnToTable receives the table and column
        ' names alongside the DDL.
        G_DBConnection.AddColumnToTable("WebDocumentClient", "FileName",
                                        "ALTER TABLE `WebDocumentClient` ADD COLUMN `FileName` VARCHAR(250) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FileDate`;", False, "DATABASE()")

        ' Per-row select list of the payable_sous-agents report. Commission is MontantComiProd
        ' when Ci.HisCIME is set. Otherwise it is MontantComiComp when that equals the rate, else
        ' MontantBrut × TauxComiComp / 100, and then times TauxComiProd / 100. Either way the
        ' result is multiplied by PartPaye / 100 and rounded to 2 decimals. For example,
        ' MontantBrut 1000, TauxComiComp 15, TauxComiProd 50 and PartPaye 80 give 150 × 0.5 × 0.8
        ' = 60.00, and TauxResultant 15 × 0.5 × 0.8 = 6.000.
        UpdateRapportTable.UpdateTable("payable_sous-agents",
                                       "O.FKClient AS FKFicheClient, " & vbNewLine &
                                       "TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet, " & vbNewLine &
                                       "TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert, " & vbNewLine &
                                       "CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet, " & vbNewLine &
                                       "Ci.NomCourtFR AS Ci_NomCourtFR, " & vbNewLine &
                                       "Ci.NomCourtEN AS Ci_NomCourtEN, " & vbNewLine &
                                       "O.NoIARD, " & vbNewLine &
                                       "O.FkPolice, " & vbNewLine &
                                       "O.NumOperation, " & vbNewLine &
                                       "Cl.DescCourtFR AS Cl_DescCourtFR, " & vbNewLine &
                                       "Cl.DescCourtEN AS Cl_DescCourtEN, " & vbNewLine &
                                       "LCSC.GroupeDescFR AS LCSC_GroupeDescFR, " & vbNewLine &
                                       "LCSC.GroupeDescEN AS LCSC_GroupeDescEN, " & vbNewLine &
                                       "O.DateOp, " & vbNewLine &
                                       "O.DateEff, " & vbNewLine &
                                       "O.MontantBrut, " & vbNewLine &
                                       "(O.`TauxComiComp`) AS TauxComiComp, " & vbNewLine &
                                       "O.TauxComiProd, " & vbNewLine &
                                       "PP.PartPaye, " & vbNewLine &
                                       "ROUND(((O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant, " & vbNewLine &
                                       "ROUND( " & vbNewLine &
                                       "IF( Ci.HisCIME, O.MontantComiProd, " & vbNewLine &
                                       "IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS Commission, " & vbNewLine &
                                       "SUM(IFNULL(F.Montant, 0)) AS FD, " & vbNewLine &
                                       "O.FDMontant AS FDTotal, " & vbNewLine &
                                       "IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon, " & vbNewLine &
                                       "O.Honoraire AS HonTotal,  " & vbNewLine &
                                       "O.MontantTaxe as TaxeTotal, " & vbNewLine &
                                       "ROUND( " & vbNewLine &
                                       "IF( Ci.HisCIME, O.MontantComiProd, " & vbNewLine &
                                       "IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable, " & vbNewLine &
                                       "O.MontantBrut+O.FDMontant+O.Honoraire+O.MontantTaxe AS MontantTotalFacture, " & vbNewLine &
                                       "IF(O.`TypePol`='D', " & vbNewLine &
                                       vbTab & "ROUND(IF( Ci.HisCIME, O.MontantComiProd,IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) +  (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) " & vbNewLine &
                                       vbTab & ",0) AS aDonner, " & vbNewLine &
                                       " " & vbNewLine &
                                       "IF(O.`TypePol`<>'D', " & vbNewLine &
                                       vbTab & "O.MontantBrut+O.FDMontant+O.Honoraire+O.MontantTaxe " & vbNewLine &
                                       vbTab & "-(ROUND(IF( Ci.HisCIME, O.MontantComiProd,IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) ) " & vbNewLine &
                                       "   -IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) " & vbNewLine &
                                       ",0) AS aCollecter",
              UpdateRapportCol.SelectColumns)

        ' Footer row: descriptive columns are blanked with '' and each amount is summed over the
        ' same expressions as the row list. Hon is the amount of the first of Hon1 to Hon3 whose
        ' type is 2, else 0. Payable adds Commission, Hon and the FD sum. aDonner holds Commission
        ' plus Hon only for TypePol 'D'. aCollecter, for every other TypePol, is the invoice total
        ' less both: MontantBrut 1000, FD 20, Honoraire 30, Taxe 90, Commission 60 and Hon 30 give
        ' 1140 − 60 − 30 = 1050.
        UpdateRapportTable.UpdateTable("payable_sous-agents",
           "'' AS FKFicheClient,  " & vbNewLine &
           "'' AS Cli_NomComplet,  " & vbNewLine &
           "'' AS Cli_NomCompletInvert,  " & vbNewLine &
           "'' AS Prod_NomComplet,  " & vbNewLine &
           "'' AS Ci_NomCourtFR,  " & vbNewLine &
           "'' AS Ci_NomCourtEN,  " & vbNewLine &
           "'' AS NoIARD,  " & vbNewLine &
           "'' AS FkPolice,  " & vbNewLine &
           "'' AS NumOperation,  " & vbNewLine &
           "'' AS Cl_DescCourtFR,  " & vbNewLine &
           "'' AS Cl_DescCourtEN,  " & vbNewLine &
           "'' AS LCSC_GroupeDescFR,  " & vbNewLine &
           "'' AS LCSC_GroupeDescEN,  " & vbNewLine &
           "'' AS DateOp,  " & vbNewLine &
           "'' AS DateEff,  " & vbNewLine &
           "SUM(O.MontantBrut) AS MontantBrut,  " & vbNewLine &
           "'' AS TauxComiComp,  " & vbNewLine &
           "'' AS TauxComiProd,  " & vbNewLine &
           "'' AS PartPaye,  " & vbNewLine &
           "'' AS TauxResultant,  " & vbNewLine &
           "SUM(ROUND(  " & vbNewLine &
           "IF( Ci.HisCIME, O.MontantComiProd,  " & vbNewLine &
           "IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2)) AS Commission,  " & vbNewLine &
           "SUM(IFNULL(F.Montant, 0)) AS FD,  " & vbNewLine &
           "SUM(O.FDMontant) AS FDTotal,  " & vbNewLine &
           "SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,  " & vbNewLine &
           "SUM(O.Honoraire) AS HonTotal,  " & vbNewLine &
           "SUM(O.MontantTaxe) as TaxeTotal, " & vbNewLine &
           "SUM(ROUND(IF( Ci.HisCIME, O.MontantComiProd, IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))))  " & vbNewLine &
           "   + SUM(IFNULL(F.Montant, 0)) AS Payable,  " & vbNewLine &
           "SUM(MontantBrut+O.FDMontant+O.Honoraire+O.MontantTaxe) AS MontantTotalFacture,  " & vbNewLine &
           "SUM(IF(O.`TypePol`='D',  " & vbNewLine &
           "   ROUND(IF( Ci.HisCIME, O.MontantComiProd,IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))))  " & vbNewLine &
           "   ,0)) AS aDonner,  " & vbNewLine &
           "SUM(IF(O.`TypePol`<>'D',  " & vbNewLine &
           "   MontantBrut+O.FDMontant+O.Honoraire+O.MontantTaxe " & vbNewLine &
           "   -(ROUND(IF( Ci.HisCIME, O.MontantComiProd,IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0) ,2))  " & vbNewLine &
           "   -IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) " & vbNewLine &
           "   ,0)) AS aCollecter",
           UpdateRapportCol.FooterSum)

        ' The DEFAULT 0 fills the new flag in existing Cabinets rows, so they read as unset after
        ' the change.
        G_DBConnection.AddColumnToTable("Cabinets", "NoteAttentionChoix",
                                        "ALTER TABLE `Cabinets` ADD COLUMN `NoteAttentionChoix` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The WHERE matches only the exact original code, and the appended value no longer equals
        ' it, so repeating this statement cannot add the suffix twice.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM = CONCAT(CodeIBM,';IBM519ECMUIT') WHERE CodeIBM='IBM519ECMU01';")

        ' Sets the Date, DateEff, TypePol, Assureur column list for the ConcilBankAssu report
        ' under the UI column kind, unlike the SelectColumns and FooterSum kinds used above.
        UpdateRapportTable.UpdateTable("ConcilBankAssu", "Date,DateEff,TypePol,Assureur", UpdateRapportCol.UI)

    End Sub

End Module
