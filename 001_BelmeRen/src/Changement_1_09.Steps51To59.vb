' Applies database migration steps 51 to 59 of version 1.9 through the shared G_DBConnection: a
' stored-procedure definition, a Rapports insert trigger, column and table changes, rewrites of
' report queries stored in Rapports, and a one-time seeding of the DroitRapportModule permission
' table. Each Changements_1_9_5x sub is an entry point that calls its step subs in a fixed order.
' Most steps first read the current state, such as a Rapports value or an information_schema
' entry, and change it only when it differs, so a rerun leaves the data as it is. The
' DroitRapportModule seeding runs FillDroitRapportModules, InsertMissingRapport and
' UpdateAllMeSucc in sequence, and each relies on rows written by the one before.
Imports BelmeRen.mEvroren

Partial Public Module Changement_1_09

    ''' <summary>
    ''' Describes a stored procedure, registered as SP_V_FraisDetaillie, that builds and runs a
    ''' fee-detail query from fragments passed by the caller. The procedure text is joined with
    ''' vbTab rather than line breaks, so the tab is the only whitespace between fragments and every
    ''' piece must keep it.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_51()
        Dim Value As mEvroren.Routine

        Value = New mEvroren.Routine
        Value.RoutineType = e_RoutineType.StoredProc
        ' pWhere, pGroup and pOrder are appended as they are after the FROM clause, so callers
        ' pass complete clauses with their keywords (for example "WHERE O.FKClient = 12") or empty
        ' strings. MySQL CONCAT returns NULL when any argument is NULL, so empty strings rather
        ' than NULL keep the query text intact.
        Value.RoutineVariables = "(pWhere TEXT, pOrder TEXT, pChamps TEXT, pGroup TEXT)"
        ' Each name column trims both parts and then the joined result, so a missing part leaves
        ' no stray space: Nom 'Roy' with Prenom NULL gives 'Roy ', then 'Roy'. When pChamps is
        ' blank after trimming, the default list is selected; otherwise pChamps replaces it
        ' entirely. Polices is matched on both client and police number. Employers is joined
        ' twice, as E for the operation's user and as Prod for its producer.
        Value.RoutineDefinition = "BEGIN" & _
                                    vbTab & "  DECLARE pRequete TEXT ;" & _
                                    vbTab & "  DECLARE pChampsDefault TEXT ;" & _
                                    vbTab & "  " & _
                                    vbTab & "  SET pChampsDefault = ""TRIM(CONCAT(TRIM(IFNULL(E.`Nom`,'')), ' ', TRIM(IFNULL(E.`Prenom`,'')))) AS UserNomPrenom, " & _
                                    vbTab & "                        TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')), ' ', TRIM(IFNULL(E.`Nom`,'')))) AS UserPrenomNom," & _
                                    vbTab & "                        TRIM(CONCAT(TRIM(IFNULL(Prod.`Nom`,'')), ' ',TRIM(IFNULL(Prod.`Prenom`,'')))) AS ProdNomPrenom, " & _
                                    vbTab & "                        TRIM(CONCAT(TRIM(IFNULL(Prod.`Prenom`,'')), ' ', TRIM(IFNULL(Prod.`Nom`,'')))) AS ProdPrenomNom," & _
                                    vbTab & "                        TRIM(CONCAT(TRIM(IFNULL(C.`Nom`,'')), ' ', TRIM(IFNULL(C.`Prenom`,'')))) AS NomPrenom, " & _
                                    vbTab & "                        TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS PrenomNom," & _
                                    vbTab & "                        O.`FKClient`, " & _
                                    vbTab & "                        O.`FkPolice`, " & _
                                    vbTab & "                        O.`DatePeriode`," & _
                                    vbTab & "                        O.DateEff," & _
                                    vbTab & "                        O.DateOp," & _
                                    vbTab & "                        F.`Montant`, " & _
                                    vbTab & "                        FD.`DescEN`, " & _
                                    vbTab & "                        FD.`DescFR` "" ;" & _
                                    vbTab & "  " & _
                                    vbTab & "  SET pRequete = ""FROM Frais AS F " & _
                                    vbTab & "                  JOIN Operation AS O " & _
                                    vbTab & "                    ON O.`PkOperation` = F.`FKOper` " & _
                                    vbTab & "                  LEFT JOIN `FraisDivers` AS FD " & _
                                    vbTab & "                    ON FD.`PKFraisDivers` = F.`FKTypeFrais` " & _
                                    vbTab & "                  LEFT JOIN Polices AS P " & _
                                    vbTab & "                    ON P.`FKFicheClient` = O.`FKClient` " & _
                                    vbTab & "                    AND P.`PoliceNum` = O.`FkPolice` " & _
                                    vbTab & "                  LEFT JOIN Clients AS C " & _
                                    vbTab & "                    ON C.`PKClient` = P.`FKAssure` " & _
                                    vbTab & "                  LEFT JOIN Employers AS E " & _
                                    vbTab & "                    ON E.`PKEmployer` = O.`PKUser` " & _
                                    vbTab & "                    LEFT JOIN Employers AS Prod " & _
                                    vbTab & "                      ON Prod.`PKEmployer` = O.`PkProducteur`"" ;" & _
                                    vbTab & "  IF TRIM(pChamps) = """" THEN " & _
                                    vbTab & "    SET @pRequete = CONCAT('Select ',pChampsDefault,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & _
                                    vbTab & "  ELSE " & _
                                    vbTab & "    SET @pRequete = CONCAT(""Select "",pChamps,' ',pRequete,' ',pWhere,' ',pGroup,' ',pOrder) ;" & _
                                    vbTab & "  END IF ;" & _
                                    vbTab & "  PREPARE stmt FROM @pRequete ;" & _
                                    vbTab & "  EXECUTE stmt ;" & _
                                    vbTab & "END"
        Value.ChangeTab = True
        AddToDictio("SP_V_FraisDetaillie", Value)
    End Sub

    ''' <summary>
    ''' The count query matches only when the stored value of the 'log' report already equals the
    ''' target list exactly, so the update runs once and later runs skip it. Any other value,
    ''' including the same names in a different order, is overwritten.
    ''' </summary>
    Private Sub ChangementKevin_1_9_51()
        'Rajoute la description aux champs visibles par defaut du rapport Log
        If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident='log' AND ChampsVisibleDefault = 'Time,Nom,FKFiche,FKPolice,DescFR,DescEN,Description'", 0) = 0 Then
            Dim varClauseReplace As New Dictionary(Of String, Object)
            varClauseReplace.Add("ChampsVisibleDefault", "Time,Nom,FKFiche,FKPolice,DescFR,DescEN,Description")
            mEvroren.G_DBConnection.Update("Rapports", varClauseReplace, "Ident='log'", False)
        End If
    End Sub

    ''' <summary>
    ''' Entry point for step 52, which only resizes the HabiProp and AutoProp columns.
    ''' </summary>
    Private Sub Changements_1_9_52()
        ChangementDavid_1_9_52()
    End Sub

#Region "!DONE!"
    ''' <summary>
    ''' Widens SuccVille and SuccRue to nullable varchar(300) with utf8 and utf8_unicode_ci in
    ''' HabiProp and AutoProp. Each call passes the target type alongside the full ALTER statement,
    ''' so both must be edited together when the definition changes.
    ''' </summary>
    Private Sub ChangementDavid_1_9_52()
        'Mets a jour les colonnes dans la table HabiProp
        mEvroren.G_DBConnection.AlterColumnToTable("HabiProp", "SuccVille", "varchar(300)", "alter table `HabiProp` change `SuccVille` `SuccVille` varchar(300) character set utf8 collate utf8_unicode_ci NULL;", False)
        mEvroren.G_DBConnection.AlterColumnToTable("HabiProp", "SuccRue", "varchar(300)", "alter table `HabiProp` change `SuccRue` `SuccRue` varchar(300) character set utf8 collate utf8_unicode_ci NULL ;", False)
        'Mets a jour les colonnes dans la table AutoProp
        mEvroren.G_DBConnection.AlterColumnToTable("AutoProp", "SuccVille", "varchar(300)", "alter table `AutoProp` change `SuccVille` `SuccVille` varchar(300) character set utf8 collate utf8_unicode_ci NULL;", False)
        mEvroren.G_DBConnection.AlterColumnToTable("AutoProp", "SuccRue", "varchar(300)", "alter table `AutoProp` change `SuccRue` `SuccRue` varchar(300) character set utf8 collate utf8_unicode_ci NULL ;", False)
    End Sub
#End Region

    ''' <summary>
    ''' The report rewrites and the creation of DroitRapportModule run before the Rapports insert
    ''' trigger is defined, so the table the trigger writes to exists and is seeded before any new
    ''' report can fire it.
    ''' </summary>
    Private Sub Changements_1_9_55()
        ChangementMaxime_1_9_55()
        ChangementStoredProc_1_9_55()
    End Sub

    Private Sub ChangementStoredProc_1_9_55()
        ' Defines an AFTER INSERT trigger on Rapports that sets up rights for each new report. The
        ' first INSERT adds one DroitRapport_Rapports row per DroitRapport entry whose succursale
        ' and module both exist, because of the inner joins. Both vision fields are set to
        ' 'LuiMeme' and Actif to 0, so the report starts inactive, and the cross join with
        ' Rapports is narrowed to new.PKRapport. The second INSERT adds one DroitRapportModule row
        ' per employee. Example: 3 qualifying DroitRapport rows and 5 employees give 3 plus 5 new
        ' rows for each inserted report.
        mEvroren.G_DBConnection.GenerateTrigger("Rapports", "Rapports_AfterInsert", "AFTER INSERT", "BEGIN" & _
                                    vbTab & "INSERT INTO `DroitRapport_Rapports` (`FKDroitRapport`,`FKRapport`,`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`VisionProducteur`,`VisionUser`,`Actif`)" & _
                                    vbTab & "(SELECT " & _
                                    vbTab & "DR.`PKDroitRapport`," & _
                                    vbTab & "R.`PKRapport`," & _
                                    vbTab & "DR.`FKCabinet`," & _
                                    vbTab & "DR.`FKSuccursale`," & _
                                    vbTab & "DR.`FKModule`," & _
                                    vbTab & "DR.`FKEmployer`," & _
                                    vbTab & """LuiMeme""," & _
                                    vbTab & """LuiMeme""," & _
                                    vbTab & "0" & _
                                    vbTab & "FROM (((DroitRapport DR " & _
                                    vbTab & "INNER JOIN `Succursales` S " & _
                                    vbTab & "ON DR.FKSuccursale = S.ID)" & _
                                    vbTab & "INNER JOIN `Modules` M " & _
                                    vbTab & "ON DR.FKModule = M.`PkModule`) " & _
                                    vbTab & "CROSS JOIN `Rapports` R)" & _
                                    vbTab & "LEFT JOIN `DroitRapport_Rapports` DRR " & _
                                    vbTab & "ON DRR.`FKDroitRapport` = DR.`PKDroitRapport` AND" & _
                                    vbTab & "DRR.`FKRapport` = R.`PKRapport`" & _
                                    vbTab & "WHERE R.`PKRapport` = new.`PKRapport`" & _
                                    vbTab & "ORDER BY DR.FKCabinet,DR.FKSuccursale,DR.FKModule);" & _
                                    vbTab & vbTab & "INSERT INTO `DroitRapportModule` (`FKRapport`,`FKEmployer`) (SELECT new.`PKRapport`, PKEmployer FROM Employers);" & _
                                    vbTab & "END", True)
    End Sub

#Region "!DONE!"
    ''' <summary>
    ''' For the 'ajust1', 'postdate' and 'proposition' reports, each block compares the stored
    ''' FooterSum with the target text, line breaks included, and writes FooterSum and SelectColumns
    ''' only when they differ. Any difference in whitespace therefore causes a rewrite with the same
    ''' target text.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_55()
        ' FooterSum mirrors SelectColumns alias for alias: text columns become '' and amount
        ' columns become SUM of the same expression, so the footer row lines up under the detail
        ' columns. Total adds MontantBrut, MontantTaxe, FDMontant and Honoraire; values of 100,
        ' 15, 5 and 10 give 130.
        If G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'ajust1'") <> " '' AS FKCodeSousCode," & vbCrLf & _
            " '' AS FKClient," & vbCrLf & _
            " '' AS Reference," & vbCrLf & _
            " '' AS Client_Nom," & vbCrLf & _
            " '' AS Client_NomInvert," & vbCrLf & _
            " '' AS Ci_NomCourtFR," & vbCrLf & _
            " '' AS Ci_NomCourtEN," & vbCrLf & _
            " '' AS NoIARD," & vbCrLf & _
            " '' AS FkPolice," & vbCrLf & _
            " '' AS NumOperation," & vbCrLf & _
            " '' AS  Cl_DescCourtFR," & vbCrLf & _
            " '' AS  Cl_DescCourtEN," & vbCrLf & _
            " '' AS RaisonDesc," & vbCrLf & _
            " '' AS DateOp," & vbCrLf & _
            " '' AS DateEff," & vbCrLf & _
            " SUM(O.MontantBrut) AS MontantBrut," & vbCrLf & _
            " SUM(O.MontantBrut+MontantTaxe) AS PrimeTx," & vbCrLf & _
            " SUM(IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf & _
            " SUM(IFNULL(O.FDMontant,0)) AS FD," & vbCrLf & _
            " SUM(O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire) AS Total," & vbCrLf & _
            " '' AS Prod_Nom," & vbCrLf & _
            " '' AS LCSC_DescFR," & vbCrLf & _
            " '' AS LCSC_DescEN" Then

            ' FooterSum and SelectColumns are passed together to a single Update call on the
            ' 'ajust1' row, which keeps the footer and detail lists in step.
            Dim FieldsValueReplace As New Dictionary(Of String, String)
            FieldsValueReplace.Add("FooterSum", " '' AS FKCodeSousCode," & vbCrLf & _
                " '' AS FKClient," & vbCrLf & _
                " '' AS Reference," & vbCrLf & _
                " '' AS Client_Nom," & vbCrLf & _
                " '' AS Client_NomInvert," & vbCrLf & _
                " '' AS Ci_NomCourtFR," & vbCrLf & _
                " '' AS Ci_NomCourtEN," & vbCrLf & _
                " '' AS NoIARD," & vbCrLf & _
                " '' AS FkPolice," & vbCrLf & _
                " '' AS NumOperation," & vbCrLf & _
                " '' AS  Cl_DescCourtFR," & vbCrLf & _
                " '' AS  Cl_DescCourtEN," & vbCrLf & _
                " '' AS RaisonDesc," & vbCrLf & _
                " '' AS DateOp," & vbCrLf & _
                " '' AS DateEff," & vbCrLf & _
                " SUM(O.MontantBrut) AS MontantBrut," & vbCrLf & _
                " SUM(O.MontantBrut+MontantTaxe) AS PrimeTx," & vbCrLf & _
                " SUM(IFNULL(O.Honoraire,0)) AS Hon," & vbCrLf & _
                " SUM(IFNULL(O.FDMontant,0)) AS FD," & vbCrLf & _
                " SUM(O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire) AS Total," & vbCrLf & _
                " '' AS Prod_Nom," & vbCrLf & _
                " '' AS LCSC_DescFR," & vbCrLf & _
                " '' AS LCSC_DescEN")
            ' TRIM removes the leading or trailing space that remains when Prenom or Nom is an
            ' empty string. Client_Nom puts the first name first, and Client_NomInvert puts the
            ' last name first.
            FieldsValueReplace.Add("SelectColumns", " O.FKCodeSousCode," & vbCrLf & _
                " O.FKClient," & vbCrLf & _
                " O.Reference," & vbCrLf & _
                " TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom," & vbCrLf & _
                " TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert," & vbCrLf & _
                " Ci.NomCourtFR as Ci_NomCourtFR," & vbCrLf & _
                " Ci.NomCourtEN as Ci_NomCourtEN," & vbCrLf & _
                " O.NoIARD," & vbCrLf & _
                " O.FkPolice," & vbCrLf & _
                " O.NumOperation," & vbCrLf & _
                " Cl.DescCourtFR as Cl_DescCourtFR," & vbCrLf & _
                " Cl.DescCourtEN as Cl_DescCourtEN," & vbCrLf & _
                " O.RaisonDesc," & vbCrLf & _
                " O.DateOp," & vbCrLf & _
                " O.DateEff," & vbCrLf & _
                " O.MontantBrut as MontantBrut," & vbCrLf & _
                " O.MontantBrut+MontantTaxe AS PrimeTx," & vbCrLf & _
                " IFNULL(O.Honoraire,0) AS Hon," & vbCrLf & _
                " IFNULL(O.FDMontant,0) AS FD," & vbCrLf & _
                " (O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire) AS Total," & vbCrLf & _
                " DP.Nom as Prod_Nom," & vbCrLf & _
                " LCSC.DescFR as LCSC_DescFR," & vbCrLf & _
                " LCSC.DescEN as LCSC_DescEN")

            mEvroren.G_DBConnection.Update("Rapports", FieldsValueReplace, "Ident = 'ajust1'", False)
        End If

        ' For 'postdate', SelectColumns already applies SUM to the amounts, matching FooterSum
        ' expression for expression. TotalEncaissement wraps each term in IFNULL, so a missing
        ' amount counts as 0: 100 + NULL + 10 + 5 gives 115.
        If G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'postdate'") <> "'' AS FKClient, " & vbCrLf & _
            "'' AS Nom," & vbCrLf & _
            "'' AS NomInvert," & vbCrLf & _
            "'' AS Ci_NomCourtFR," & vbCrLf & _
            "'' AS Ci_NomCourtEN," & vbCrLf & _
            "'' AS NoIARD," & vbCrLf & _
            "'' AS FkPolice," & vbCrLf & _
            "'' AS NumOperation," & vbCrLf & _
            "'' AS Cl_DescCourtFR," & vbCrLf & _
            "'' AS Cl_DescCourtEN," & vbCrLf & _
            "'' AS RaisonDesc," & vbCrLf & _
            "'' AS DateOp," & vbCrLf & _
            "'' AS DateEff," & vbCrLf & _
            "'' AS DatePeriode," & vbCrLf & _
            "SUM(O.MontantBrut) AS MontantBrut," & vbCrLf & _
            "SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf & _
            "SUM(O.MontantBrut + O.MontantTaxe) AS MontantPrimeTaxe, " & vbCrLf & _
            "SUM((IFNULL(O.Honoraire,0))) AS Hon," & vbCrLf & _
            "SUM(O.FDMontant) AS FD," & vbCrLf & _
            "SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.MontantTaxe,0) + IFNULL(O.Honoraire,0) + IFNULL(O.FDMontant,0)) AS TotalEncaissement" Then

            Dim FieldsValueReplace As New Dictionary(Of String, String)
            FieldsValueReplace.Add("FooterSum", "'' AS FKClient, " & vbCrLf & _
                "'' AS Nom," & vbCrLf & _
                "'' AS NomInvert," & vbCrLf & _
                "'' AS Ci_NomCourtFR," & vbCrLf & _
                "'' AS Ci_NomCourtEN," & vbCrLf & _
                "'' AS NoIARD," & vbCrLf & _
                "'' AS FkPolice," & vbCrLf & _
                "'' AS NumOperation," & vbCrLf & _
                "'' AS Cl_DescCourtFR," & vbCrLf & _
                "'' AS Cl_DescCourtEN," & vbCrLf & _
                "'' AS RaisonDesc," & vbCrLf & _
                "'' AS DateOp," & vbCrLf & _
                "'' AS DateEff," & vbCrLf & _
                "'' AS DatePeriode," & vbCrLf & _
                "SUM(O.MontantBrut) AS MontantBrut," & vbCrLf & _
                "SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf & _
                "SUM(O.MontantBrut + O.MontantTaxe) AS MontantPrimeTaxe, " & vbCrLf & _
                "SUM((IFNULL(O.Honoraire,0))) AS Hon," & vbCrLf & _
                "SUM(O.FDMontant) AS FD," & vbCrLf & _
                "SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.MontantTaxe,0) + IFNULL(O.Honoraire,0) + IFNULL(O.FDMontant,0)) AS TotalEncaissement")
            FieldsValueReplace.Add("SelectColumns", "O.FKClient, " & vbCrLf & _
                "TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Nom, " & vbCrLf & _
                "TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS NomInvert, " & vbCrLf & _
                "Ci.NomCourtFR as Ci_NomCourtFR, " & vbCrLf & _
                "Ci.NomCourtEN as Ci_NomCourtEN, " & vbCrLf & _
                "O.NoIARD,  " & vbCrLf & _
                "O.FkPolice, " & vbCrLf & _
                "O.NumOperation, " & vbCrLf & _
                "Cl.DescCourtFR as Cl_DescCourtFR, " & vbCrLf & _
                "Cl.DescCourtEN as Cl_DescCourtEN, " & vbCrLf & _
                "O.RaisonDesc,  " & vbCrLf & _
                "O.DateOp,  " & vbCrLf & _
                "O.DateEff, " & vbCrLf & _
                "O.DatePeriode,  " & vbCrLf & _
                "SUM(O.MontantBrut) AS MontantBrut," & vbCrLf & _
                "SUM(O.MontantTaxe) AS MontantTaxe," & vbCrLf & _
                "SUM(O.MontantBrut + O.MontantTaxe) AS MontantPrimeTaxe, " & vbCrLf & _
                "SUM((IFNULL(O.Honoraire,0))) AS Hon, " & vbCrLf & _
                "SUM(O.FDMontant) AS FD, " & vbCrLf & _
                "SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.MontantTaxe,0) + IFNULL(O.Honoraire,0) + IFNULL(O.FDMontant,0)) AS TotalEncaissement")

            mEvroren.G_DBConnection.Update("Rapports", FieldsValueReplace, "Ident = 'postdate'", False)
        End If

        ' For 'proposition', Acompte is the negated Solde, so a Solde of -250 shows as an Acompte
        ' of 250. It is the only summed footer column. Tel joins the three telephone columns with
        ' spaces.
        If G_DBConnection.GetDataScalar("SELECT FooterSum FROM Rapports WHERE Ident = 'proposition'") <> "'' AS FKFicheClient," & vbCrLf & _
            "'' AS Cli_Nom," & vbCrLf & _
            "'' AS Cli_NomInvert," & vbCrLf & _
            "'' AS CI_NomCourtFR," & vbCrLf & _
            "'' AS CI_NomCourtEN," & vbCrLf & _
            "'' AS M_CodeFR," & vbCrLf & _
            "'' AS M_CodeEN," & vbCrLf & _
            "'' AS PoliceNum," & vbCrLf & _
            "'' AS DateEffective," & vbCrLf & _
            "'' AS NoPolice," & vbCrLf & _
            "'' AS CL_DescCourtFR," & vbCrLf & _
            "'' AS CL_DescCourtEN," & vbCrLf & _
            "SUM(Solde*-1) AS Acompte," & vbCrLf & _
            "'' AS Tel," & vbCrLf & _
            "'' AS CodeUtil," & vbCrLf & _
            "'' AS E_Nom" Then

            Dim FieldsValueReplace As New Dictionary(Of String, String)
            FieldsValueReplace.Add("FooterSum", "'' AS FKFicheClient," & vbCrLf & _
                "'' AS Cli_Nom," & vbCrLf & _
                "'' AS Cli_NomInvert," & vbCrLf & _
                "'' AS CI_NomCourtFR," & vbCrLf & _
                "'' AS CI_NomCourtEN," & vbCrLf & _
                "'' AS M_CodeFR," & vbCrLf & _
                "'' AS M_CodeEN," & vbCrLf & _
                "'' AS PoliceNum," & vbCrLf & _
                "'' AS DateEffective," & vbCrLf & _
                "'' AS NoPolice," & vbCrLf & _
                "'' AS CL_DescCourtFR," & vbCrLf & _
                "'' AS CL_DescCourtEN," & vbCrLf & _
                "SUM(Solde*-1) AS Acompte," & vbCrLf & _
                "'' AS Tel," & vbCrLf & _
                "'' AS CodeUtil," & vbCrLf & _
                "'' AS E_Nom")
            FieldsValueReplace.Add("SelectColumns", "P.FKFicheClient," & vbCrLf & _
                "TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, " & vbCrLf & _
                "TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert," & vbCrLf & _
                "CI.NomCourtFR  AS CI_NomCourtFR," & vbCrLf & _
                "CI.NomCourtEN  AS CI_NomCourtEN," & vbCrLf & _
                "M.CodeFR  AS M_CodeFR," & vbCrLf & _
                "M.CodeEN  AS M_CodeEN," & vbCrLf & _
                "P.PoliceNum," & vbCrLf & _
                "P.DateEffective," & vbCrLf & _
                "P.NoPolice," & vbCrLf & _
                "CL.DescCourtFR  AS CL_DescCourtFR," & vbCrLf & _
                "CL.DescCourtEN  AS CL_DescCourtEN," & vbCrLf & _
                "Solde*-1 AS Acompte," & vbCrLf & _
                "CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel," & vbCrLf & _
                "E.CodeUtil," & vbCrLf & _
                "CONCAT(E.Prenom,' ',E.Nom) AS E_Nom")

            mEvroren.G_DBConnection.Update("Rapports", FieldsValueReplace, "Ident = 'proposition'", False)
        End If

        ' The Statut status-code comment is added only while the column has none, so the ALTER
        ' runs once. ToString().Trim() treats a comment made only of blanks the same as an empty
        ' one.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT column_comment FROM information_schema.columns WHERE table_name = 'Downloads' AND TABLE_SCHEMA = DATABASE() AND Column_name = 'Statut';").ToString().Trim() = "" Then
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Downloads` CHANGE `Statut` `Statut` INT(11) NULL  COMMENT '1 = Jamais traite, 2 = Traite OK, 3 = Message, 4 = Erronne a verifier, 5 = Enlever par utilisateur, 6 = C-Quote';")
        End If

        ' This block runs only when DroitRapportModule is absent, so the seeding happens only on
        ' the run that creates the table. The three calls must keep this order, because later
        ' steps rely on rows and 'NULL' markers written by earlier ones.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE table_name = 'DroitRapportModule' AND TABLE_SCHEMA = DATABASE()") = 0 Then
            mEvroren.G_DBConnection.CreateTableWhitSql("DroitRapportModule", "CREATE TABLE `DroitRapportModule` (`PKDroitRapportModule` int(11) NOT NULL AUTO_INCREMENT,`FKRapport` int(11) DEFAULT NULL,`FKEmployer` int(11) DEFAULT NULL,`All_Succursales` text COLLATE utf8_unicode_ci,`Me_Succursales` text COLLATE utf8_unicode_ci,`All_Modules` text COLLATE utf8_unicode_ci,`Me_Modules` text COLLATE utf8_unicode_ci,PRIMARY KEY (`PKDroitRapportModule`),KEY `FKRapport` (`FKRapport`,`FKEmployer`)) ENGINE=InnoDB AUTO_INCREMENT=136 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
            'Set data from column FKModule, VisionProducteur
            FillDroitRapportModules()
            'Vérify if there is missing data from before this change and insert missing data
            InsertMissingRapport()
            'Set All and Me columns for the succursales
            UpdateAllMeSucc()
        End If
    End Sub

    ''' <summary>
    ''' Seeds DroitRapportModule with one row per report and employee pair that has an active right
    ''' on a visible, active, non-accounting report. The GROUP BY query gives the pairs with blank
    ''' module columns. The second query loads every matching DroitRapport_Rapports row of cabinet 1
    ''' in one read, and each pair's module lists are then filtered in memory from that table.
    ''' </summary>
    Private Sub FillDroitRapportModules()
        'Query for all differents rapports needed
        'GROUP BY allows us to only have 1 rapport for each KEY set
        Dim rapportsTable As cEvrorenDataTable = G_DBConnection.GetDataTable("SELECT R.PKRapport AS FKRapport, DRR.FKEmployer, '' AS All_Modules, '' AS Me_Modules FROM `Rapports` R INNER JOIN `DroitRapport_Rapports` DRR ON R.`PKRapport` = DRR.`FKRapport` WHERE  ShowInRapportWindow <> 0 AND DRR.Actif <> 0 AND R.Actif <> 0 AND Comptabilite = 0 GROUP BY R.`PKRapport`, DRR.FKEmployer ORDER BY R.DescFR;", False)
        'Get every row needed
        Dim sql As String = "SELECT R.PKRapport AS FKRapport, DRR.FKEmployer, DRR.FKModule, DRR.VisionProducteur  FROM `Rapports` R INNER JOIN `DroitRapport_Rapports` DRR ON R.`PKRapport` = DRR.`FKRapport` WHERE DRR.FKCabinet =1  AND ShowInRapportWindow <> 0 AND DRR.Actif <> 0 AND R.Actif <> 0 AND Comptabilite = 0"
        'Cabinet = 1 adicional because no need to include Cabinet linked to the modules
        sql &= "  AND ShowInRapportWindow <> 0 AND DRR.Actif <> 0 AND R.Actif <> 0 AND Comptabilite = 0 ORDER BY FKEmployer,PKRapport;"
        ' The detail table is read once and filtered per pair through its DefaultView, so the
        ' seeding makes two reads no matter how many pairs there are.
        Using allModuleDatatable As DataTable = G_DBConnection.GetDataTable(sql, False)
            'First loop to insert same data as before
            For Each row As DataRow In rapportsTable.Rows
                'Fill All fields (Me and All)
                'Module and "All" and Me and "Lui Meme"
                ApplyFilterAndAddToColumn(row, allModuleDatatable, String.Format("{2} AND FKRapport = {0} AND FKEmployer IN ({1})", row.Item("FKRapport").ToString(), row.Item("FKEmployer").ToString(), "(FKModule <> 0 AND `VisionProducteur` = 'Tous')"), "All_Modules")
                ' This call and the one above split the modules by VisionProducteur: 'Tous' goes
                ' to All_Modules and 'LuiMeme' to Me_Modules, and FKModule 0 is left out of both.
                ' Example: for report 7 and employee 3, detail rows with modules 2 (Tous), 5
                ' (Tous) and 4 (LuiMeme) give All_Modules '2,5' and Me_Modules '4'.
                ApplyFilterAndAddToColumn(row, allModuleDatatable, String.Format("{2} AND FKRapport = {0} AND FKEmployer IN ({1})", row.Item("FKRapport").ToString(), row.Item("FKEmployer").ToString(), "(FKModule <> 0 AND `VisionProducteur` = 'LuiMeme')"), "Me_Modules")
                'Insert datarow into new table
                Dim columns As New Dictionary(Of String, String)
                ' Every column of the pair row, including the two just filled, goes into the
                ' insert map. A column added to the GROUP BY query is therefore inserted as well.
                For Each column As DataColumn In rapportsTable.Columns
                    Dim columnName As String = column.ColumnName
                    columns.Add(columnName, row.Item(columnName))
                Next
                G_DBConnection.Insert("DroitRapportModule", columns)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes into one column of row the comma-separated FKModule values of the rows in
    ''' allModuleDataTable that match filter. It replaces the DefaultView RowFilter, so the view
    ''' keeps the last filter applied and each call must set its own. When nothing matches, the
    ''' joined string is empty and the literal text "NULL" is stored instead; UpdateAllMeSucc later
    ''' turns it into a real NULL.
    ''' </summary>
    Private Sub ApplyFilterAndAddToColumn(ByRef row As DataRow, allModuleDataTable As DataTable, filter As String, columnToSet As String)
        'Filter the differents dataset
        allModuleDataTable.DefaultView.RowFilter = filter
        'Put all the values in a list
        Dim values As New List(Of String)
        For i As Integer = 0 To allModuleDataTable.DefaultView.Count - 1
            values.Add(allModuleDataTable.DefaultView.Item(i).Item("FKModule"))
        Next
        row.Item(columnToSet) = String.Join(",", values)
        If row.Item(columnToSet).ToString.IsNullOrEmpty Then
            row.Item(columnToSet) = "NULL"
        End If
    End Sub

    ''' <summary>
    ''' Adds a bare row for each employee and report pair in DroitRapport_Rapports that has no
    ''' DroitRapportModule row yet, using the LEFT JOIN with IS NULL as an anti-join. It has no
    ''' active, visible or accounting filter, so pairs skipped by FillDroitRapportModules get rows
    ''' with NULL module lists. DISTINCT collapses pairs that have several succursales or modules
    ''' into one row.
    ''' </summary>
    Private Sub InsertMissingRapport()
        'Join les tables et insert dans droitrapportmodule les fk d'employer et de rapports manquant
        G_DBConnection.ExecuteNonQueryDistant("INSERT INTO DroitRapportModule (`FKEmployer`,`FKRapport`) SELECT DISTINCT DRR.`FKEmployer`, DRR.`FKRapport` FROM DroitRapport_Rapports AS DRR LEFT JOIN `DroitRapportModule` AS DRM ON DRM.`FKEmployer` = DRR.`FKEmployer` AND DRM.`FKRapport` = DRR.`FKRapport` WHERE DRM.`FKRapport` IS NULL;")
    End Sub

    ''' <summary>
    ''' Fills the succursale lists of each existing row from the active DroitRapport_Rapports rows
    ''' of the same pair. Nonzero succursales with 'Tous' go to All_Succursales and those with
    ''' 'LuiMeme' to Me_Succursales, deduplicated and each quoted: succursales 1 and 3 give '1','3'.
    ''' An empty list becomes the text 'NULL' through IFNULL, and the WHERE on the joined keys
    ''' leaves rows with no active right untouched. The method must run after both inserts so that
    ''' rows from InsertMissingRapport are covered.
    ''' </summary>
    Private Sub UpdateAllMeSucc()
        'Submits data into the table most of the data added should ALL and Me then update DBNUll and NULL
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `DroitRapportModule` AS DRM LEFT JOIN (SELECT  DRR.`FKEmployer`, DRR.`FKRapport`, IFNULL(GROUP_CONCAT(DISTINCT CASE WHEN DRR.FKSuccursale <> 0 AND DRR.`VisionProducteur` = 'Tous'  THEN CONCAT('\'', DRR.FKSuccursale, '\'') ELSE NULL END SEPARATOR ','),'NULL') AS All_Succursales, IFNULL(GROUP_CONCAT(DISTINCT CASE WHEN DRR.FKSuccursale <> 0 AND DRR.`VisionProducteur` = 'LuiMeme' THEN CONCAT('\'',DRR.FKSuccursale, '\'') ELSE NULL END SEPARATOR ','),'NULL') AS Me_Succursales FROM `DroitRapport_Rapports` AS DRR WHERE DRR.`Actif` GROUP BY DRR.`FKRapport`, DRR.`FKEmployer`) AS DRR ON DRR.`FKRapport` = DRM.`FKRapport` AND DRR.`FKEmployer` = DRM.`FKEmployer` SET DRM.`All_Succursales` = DRR.All_Succursales, DRM.`Me_Succursales` = DRR.Me_Succursales WHERE DRR.`FKRapport` = DRM.`FKRapport` AND DRR.`FKEmployer` = DRM.`FKEmployer`;")
        ' These four statements turn the 'NULL' marker text into SQL NULL, one column per
        ' statement, for both module lists and both succursale lists.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `DroitRapportModule` SET All_Modules = NULL WHERE All_Modules = 'NULL';")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `DroitRapportModule` SET Me_Modules = NULL WHERE Me_Modules = 'NULL';")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `DroitRapportModule` SET All_Succursales = NULL WHERE All_Succursales = 'NULL';")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `DroitRapportModule` SET Me_Succursales = NULL WHERE Me_Succursales = 'NULL';")
    End Sub
#End Region

    ''' <summary>
    ''' The licence changes run before the report query updates; the two touch different tables and
    ''' do not depend on each other.
    ''' </summary>
    Private Sub Changements_1_9_58()
        ChangementMaxime_1_9_58()
        ChangementDavid_1_9_58()
    End Sub

#Region "!DONE!"
    ''' <summary>
    ''' Adds VerificationCode to Licences and fills it for existing rows with the SHA-224 hex digest
    ''' (56 characters) of Expiration, LicOuverture and DateAcquisition joined together. Only rows
    ''' that are still NULL are set. A row where any of the three values is NULL keeps a NULL code,
    ''' because CONCAT then yields NULL. LicencesUpdateHistory is created afterwards.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_58()
        'Ajout du nouveau champ VerificationCode (Nouvel algo de validation)
        G_DBConnection.AddColumnToTable("Licences", "VerificationCode", "ALTER TABLE `Licences` ADD COLUMN `VerificationCode` VARCHAR(512) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ExpirationLicTemp`; UPDATE Licences SET VerificationCode = SHA2(CONCAT(Expiration,`LicOuverture`, `DateAcquisition`),224) WHERE VerificationCode IS NULL", True, "DATABASE()")

        'Ajout de la table LicencesUpdateHistory
        G_DBConnection.CreateTableWhitSql("LicencesUpdateHistory", "CREATE TABLE `LicencesUpdateHistory` ( `PKLicencesUpdateHistory` int(11) NOT NULL AUTO_INCREMENT, `FKLicences` int(11) DEFAULT NULL, `NomCabinet` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `FKUser` int(11) DEFAULT NULL, `NomUser` varchar(300) COLLATE utf8_unicode_ci DEFAULT NULL, `UpdateLicence` tinyint(1) DEFAULT '0', `UpdateTokens` tinyint(1) DEFAULT '0', `NbTokensAdded` smallint(3) DEFAULT NULL, `DateVerification` datetime DEFAULT NULL, PRIMARY KEY (`PKLicencesUpdateHistory`)) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")
    End Sub

    ''' <summary>
    ''' The 'echeance' columns are rewritten without a check, so a rerun writes the same text again.
    ''' Inside the double-quoted SQL string, the VB """" """" becomes "" "", which MySQL reads as
    ''' escaped quotes, so the stored expression is CONCAT(C.Prenom," ",C.Nom). PrimeContrat is
    ''' PrimeAnnuel*Periode/12: an annual premium of 1200 with Periode 6 gives 600.
    ''' </summary>
    Private Sub ChangementDavid_1_9_58()
        'Change les colonnes dans la requette de base du rapport des echeances
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET SelectColumns = "" P.FKFicheClient," & vbTab & " TRIM(CONCAT(C.Prenom,"""" """",C.Nom)) AS Cli_Nom, TRIM(CONCAT(C.Nom,"""" """",C.Prenom)) AS Cli_NomInvert," & vbTab & " CI.NomCourtFR  AS CI_NomCourtFR," & vbTab & " CI.NomCourtEN  AS CI_NomCourtEN," & vbTab & " M.CodeFR  AS M_CodeFR," & vbTab & " M.CodeEN  AS M_CodeEN," & vbTab & " P.NoPolice," & vbTab & " P.PoliceNum," & vbTab & " P.DateEffective," & vbTab & " P.DateEcheance," & vbTab & " CL.DescCourtFR  AS CL_DescCourtFR," & vbTab & " CL.DescCourtEN  AS CL_DescCourtEN," & vbTab & " PrimeTotal AS Prime," & vbTab & " PrimeAnnuel," & vbTab & " PrimeAnnuel*Periode/12 as PrimeContrat," & vbTab & "  Solde*-1 AS Solde," & vbTab & " CONCAT(C.TelCell,"""" """",C.TelTrav,"""" """",C.Telephone) AS Tel," & vbTab & " E.CodeUtil," & vbTab & " CONCAT(E.Prenom,"""" """",E.Nom) AS E_Nom"" WHERE Ident = 'echeance';")
        ' The footer gives '' for every text column and SUM of the same amount expressions as
        ' SelectColumns, aligned alias for alias.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET FooterSum = ""'' AS FKFicheClient," & vbTab & " '' AS Cli_Nom," & vbTab & " '' AS Cli_NomInvert," & vbTab & " '' AS CI_NomCourtFR," & vbTab & " '' AS CI_NomCourtEN," & vbTab & " '' AS M_CodeFR," & vbTab & " '' AS M_CodeEN," & vbTab & " '' AS NoPolice," & vbTab & " '' AS PoliceNum," & vbTab & " '' AS DateEffective," & vbTab & " '' AS DateEcheance," & vbTab & " '' AS CL_DescCourtFR," & vbTab & " '' AS CL_DescCourtEN," & vbTab & " SUM(PrimeTotal) AS Prime," & vbTab & " SUM(PrimeAnnuel) AS PrimeAnnuel," & vbTab & " SUM(PrimeAnnuel*Periode/12) AS PrimeContrat," & vbTab & " SUM(Solde*-1) AS Solde," & vbTab & " '' AS Tel," & vbTab & " '' AS CodeUtil," & vbTab & " '' AS E_Nom"" WHERE Ident = 'echeance';")

        'Rectifie la visibilite du rapport d'annulation selon la police
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET UI = 'Date,DateEch,DateEff,DateOp,DatePer,Producteur,Assureur,Module,Succursale' WHERE Ident = 'AnnulSure';")
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET ChampDateEchName = 'Pol.DateEcheance' WHERE Ident = 'AnnulSure';")

        ' `Where` is quoted with backticks because WHERE is a reserved word in MySQL. The stored
        ' filter excludes records whose SP.Code is X or Q.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET `Where` = ""NOT SP.Code IN('X','Q')"" WHERE Ident = 'FicheEnVigueur';")
    End Sub
#End Region

    Private Sub Changements_1_9_59()
        ChangementStoredProc_1_9_59()
        ChangementMaxime_1_9_59()
        ChangementKevin_1_9_59()
        ChangementDavid_1_9_59()
    End Sub

    Private Sub ChangementStoredProc_1_9_59()

    End Sub

End Module
