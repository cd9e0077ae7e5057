' Applies the database schema changes and report-definition changes for version 1.15 as numbered
' sub-steps that can resume after an interruption. Changement stores the caller's routine
' dictionary for AddToDictio and then runs Changement_1_15. That routine reads the saved marker
' from Licences.SubUpdate and calls, in ascending order, every step whose threshold is at or above
' it. Steps 00 and 07 each end by writing the next step's threshold into SubUpdate, so a restart
' skips the work they already did. Report edits go through UpdateRapportTable.UpdateTable with a
' report name, a value and the UpdateRapportCol field to set, and schema edits use
' G_DBConnection.AddColumnToTable.
Partial Public Module Changement_1_15

    ''' <summary>
    ''' Module-level reference shared by Changement and AddToDictio. Dictionary is a reference type,
    ''' so entries written through it are seen by the caller. It stays Nothing until Changement
    ''' runs, so AddToDictio depends on Changement being called first.
    ''' </summary>
    Dim dictioRoutine As Dictionary(Of String, mEvroren.Routine)
    ''' <summary>
    ''' Stores the dictionary before any step runs, so a step that calls AddToDictio writes into the
    ''' caller's dictionary.
    ''' </summary>
    Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
        dictioRoutine = dictRout
        Changement_1_15()
    End Sub
    '------------------------------------------------------------------------------------------------------------'
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As mEvroren.Routine)
        ' Upsert: an existing key has its routine replaced and a new key is added. Writing the
        ' same key twice keeps the last value instead of raising the duplicate-key exception that
        ' Dictionary.Add alone would throw.
        If dictioRoutine.ContainsKey(KeyItem) Then
            dictioRoutine.Item(KeyItem) = ValueItem
        Else
            dictioRoutine.Add(KeyItem, ValueItem)
        End If
    End Sub
    '------------------------------------------------------------------------------------------------------------'
    Private Sub Changement_1_15()
        ' Reads the progress marker from the first Licences row. The value names the next sub-step
        ' still pending.
        Dim subUpdate As Integer = G_DBConnection.GetDataScalar("SELECT SubUpdate FROM Licences LIMIT 1;", 0)

        ' Each threshold is tested with <= rather than =, so every step from the stored value
        ' upward runs. For example, a stored 10 skips 00 and 07 (10 > 7) and runs steps 10 through
        ' 85, while a stored 0 runs all seventeen steps.
        If subUpdate <= 0 Then
            changement_1_15_00()
        End If
        If subUpdate <= 7 Then
            changement_1_15_07()
        End If
        If subUpdate <= 10 Then
            Changement_1_15_10()
        End If
        If subUpdate <= 18 Then
            Changement_1_15_18()
        End If
        If subUpdate <= 20 Then
            Changement_1_15_20()
        End If
        If subUpdate <= 25 Then
            Changement_1_15_25()
        End If
        If subUpdate <= 30 Then
            Changement_1_15_30()
        End If
        If subUpdate <= 35 Then
            Changement_1_15_35()
        End If
        If subUpdate <= 40 Then
            Changement_1_15_40()
        End If
        If subUpdate <= 45 Then
            Changement_1_15_45()
        End If
        If subUpdate <= 50 Then
            Changement_1_15_50()
        End If
        If subUpdate <= 55 Then
            Changement_1_15_55()
        End If
        If subUpdate <= 60 Then
            Changement_1_15_60()
        End If
        If subUpdate <= 65 Then
            Changement_1_15_65()
        End If
        If subUpdate <= 78 Then
            Changement_1_15_78()
        End If
        If subUpdate <= 80 Then
            Changement_1_15_80()
        End If
        If subUpdate <= 85 Then
            Changement_1_15_85()
        End If
        ' Reached only after the last step returns. It marks 1.15 as finished and resets SubUpdate
        ' to 0, so a later run of Changement_1_15 would start again from step 00.
        G_DBConnection.Update("Licences", New Dictionary(Of String, String) From {{"FinishedUpdateFor", "1.15"}, {"SubUpdate", "0"}}, "", False)

    End Sub

    Private Sub changement_1_15_00()

        ' The Maxime part must run first because it adds the Licences.SubUpdate column that the
        ' closing UPDATE of this step writes to.
        ChangementMaxime_1_15_00()
        ChangementDavid_1_15_00()
        ' Records 7 as the next pending step. An interruption after this point resumes at
        ' changement_1_15_07 instead of repeating step 00.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 7;")

    End Sub
    ''' <summary>
    ''' Adds a user-right column and cleans stored file names. It then rebuilds the select list and
    ''' the FROM text of the sommaire_police_en_vigueur report as a three-branch UNION.
    ''' </summary>
    Private Sub ChangementDavid_1_15_00()

        '==========================================================================================================
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_Client_Changer-Module", "ALTER TABLE `DroitUtilisateurs` " _
                                  & "ADD COLUMN `D_Client_Changer-Module` TINYINT(1) DEFAULT 0  NULL AFTER `D_Client_Changer-Producteur`;" _
                                  & "UPDATE DroitUtilisateurs SET `D_Client_Changer-Module`=1;", True, "DATABASE()")

        ' Turns every '/' in FileName into '-', so 'a/b.pdf' becomes 'a-b.pdf'. The LIKE filter
        ' limits the update to rows that contain a slash.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `FilesSansPapier` AS F SET FileName= REPLACE(FileName,'/','-') WHERE F.`FileName` LIKE '%/%';")

        '==========================================================================================================
        Dim tableName As String = "sommaire_police_en_vigueur"
        ' Column list of the first UNION branch. Its thirteen columns, in this order, set the
        ' layout that the other two branches in the FROM text must repeat, because UNION matches
        ' columns by position. Mode 1 premiums and commissions go to the Agence columns, mode 2 to
        ' the Direct columns, and Total sums every mode.
        Dim text As String = "DescLongFR, DescLongEN, CD.FKRegroupementDeCies, " & vbCrLf &
                             "COUNT(*) AS Nb, " & vbCrLf &
                             "SUM(IF(P.FKMode = 1, P.PrimeAnnuel, 0)) AS Agence, " & vbCrLf &
                             "SUM(IF(P.FKMode = 1, P.CommissionMontant, 0)) AS CommissionAgence, " & vbCrLf &
                             "SUM(IF(P.FKMode = 2, P.PrimeAnnuel, 0)) AS Direct, " & vbCrLf &
                             "SUM(IF(P.FKMode = 2, P.CommissionMontant, 0)) AS CommissionDirect, " & vbCrLf &
                             "SUM(P.PrimeAnnuel) AS Total, " & vbCrLf &
                             "SUM(P.CommissionMontant) AS CommissionTotal, " & vbCrLf &
                             "FALSE AS PutInOne, " & vbCrLf &
                             "'' AS PutInOneText, " & vbCrLf &
                             "FALSE AS NeeToBeBold"
        ' The report name comes first, the SQL text second and the field to overwrite third.
        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.SelectColumns)

        ' Here text holds the report name and tableName holds the SQL, the reverse of the call
        ' above. The call still passes them in the same positions: report name first.
        text = "sommaire_police_en_vigueur"
        ' The three branches are class rows, then a header row per company group keyed at
        ' FKRegroupementDeCies - 0.2 with zero amounts and PutInOne TRUE, then a bold Total row
        ' keyed at + 0.2. For group 3 the keys are 2.8, 3 and 3.2, so ordering on this column puts
        ' header, details and total in sequence. Each branch carries its own WHERE on active
        ' 'N'/'R' statuses, followed by the same {0} slot.
        tableName = "Classes AS C " & vbCrLf &
                    "JOIN Polices AS P  " & vbCrLf &
                    "  ON P.FKClasse = C.PKClasse " & vbCrLf &
                    "JOIN CieDetails AS CD " & vbCrLf &
                    "  ON CD.PKCieDetail = P.`FKCie` " & vbCrLf &
                    "JOIN FicheClient AS FC  " & vbCrLf &
                    "  ON FC.PKFicheClient = P.FKFicheClient " & vbCrLf &
                    "JOIN lstStatusPolice LSP  " & vbCrLf &
                    "  ON LSP.PKStatusPolice = P.FKStatusPolice " & vbCrLf &
                    "WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1 " & vbCrLf &
                    "{0} " & vbCrLf &
                    "GROUP BY C.`PKClasse`, CD.FKRegroupementDeCies " & vbCrLf &
                    "UNION " & vbCrLf &
                    "SELECT CD.NomLongFR, CD.NomLongEN, CD.FKRegroupementDeCies -.2, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "0, " & vbCrLf &
                    "TRUE AS PutInOne, " & vbCrLf &
                    "CD.NomLongFR AS PutInOneText, " & vbCrLf &
                    "FALSE AS NeeToBeBold " & vbCrLf &
                    "FROM Polices AS P  " & vbCrLf &
                    "JOIN CieDetails AS CD " & vbCrLf &
                    "  ON CD.PKCieDetail = P.`FKCie` " & vbCrLf &
                    "JOIN lstStatusPolice LSP  " & vbCrLf &
                    "  ON LSP.PKStatusPolice = P.FKStatusPolice " & vbCrLf &
                    "JOIN FicheClient AS FC  " & vbCrLf &
                    "  ON FC.PKFicheClient = P.FKFicheClient " & vbCrLf &
                    "WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1 " & vbCrLf &
                    "{0} " & vbCrLf &
                    "GROUP BY FKRegroupementDeCies " & vbCrLf &
                    "UNION " & vbCrLf &
                    "SELECT 'Total', 'Total', CD.FKRegroupementDeCies +0.2,  " & vbCrLf &
                    "COUNT(*) AS Nb, " & vbCrLf &
                    "SUM(IF(P.FKMode = 1, P.PrimeAnnuel, 0)) AS Agence,  " & vbCrLf &
                    "SUM(IF(P.FKMode = 1, P.CommissionMontant, 0)) AS CommissionAgence,  " & vbCrLf &
                    "SUM(IF(P.FKMode = 2, P.PrimeAnnuel, 0)) AS Direct, " & vbCrLf &
                    "SUM(IF(P.FKMode = 2, P.CommissionMontant, 0)) AS CommissionDirect, " & vbCrLf &
                    "SUM(P.PrimeAnnuel) AS Total, " & vbCrLf &
                    "SUM(P.CommissionMontant) AS CommissionTotal, " & vbCrLf &
                    "FALSE AS PutInOne, " & vbCrLf &
                    "'' AS PutInOneText, " & vbCrLf &
                    "TRUE AS NeeToBeBold " & vbCrLf &
                    "FROM Classes AS C " & vbCrLf &
                    "JOIN Polices AS P  " & vbCrLf &
                    "  ON P.FKClasse = C.PKClasse " & vbCrLf &
                    "JOIN CieDetails AS CD " & vbCrLf &
                    "  ON CD.PKCieDetail = P.`FKCie` " & vbCrLf &
                    "JOIN FicheClient AS FC  " & vbCrLf &
                    "  ON FC.PKFicheClient = P.FKFicheClient " & vbCrLf &
                    "JOIN lstStatusPolice LSP  " & vbCrLf &
                    "  ON LSP.PKStatusPolice = P.FKStatusPolice " & vbCrLf &
                    "WHERE LSP.Code IN ('N', 'R') AND LSP.Active = 1 " & vbCrLf &
                    "{0} " & vbCrLf &
                    "GROUP BY FKRegroupementDeCies"
        UpdateRapportTable.UpdateTable(text, tableName, UpdateRapportCol.Tables)
    End Sub

    ''' <summary>
    ''' Rewrites the BordereauPolice and BorderoEmtGCR report columns and adds two right and rating
    ''' columns. Its last action adds Licences.SubUpdate.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_00()
        Dim tableName As String = "BordereauPolice"
        ' The Prime column removes the Flex percentage: a Prime of 1100 with Flex 10 gives
        ' ROUND(1100 / 1.1) = 1000. When one address part is empty, its doubled space is collapsed
        ' by REPLACE, so an empty App turns 'Rue  QC' into 'Rue QC'. MaterielText shows the label
        ' alone when CM.Fixed is true, and otherwise appends ': ' and the free text.
        Dim text As String = "CD.`NomMoyenFR`, " & vbCrLf &
                             "CD.`NomMoyenEN`, " & vbCrLf &
                             "IF(P.`FKMode` = 1,'A','D') AS TypePol, " & vbCrLf &
                             "CL.`DescCourtFR`, " & vbCrLf &
                             "CL.`DescCourtEN`, " & vbCrLf &
                             "TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd, " & vbCrLf &
                             "P.`FKFicheClient`, " & vbCrLf &
                             "P.`Solde`, " & vbCrLf &
                             "P.`PoliceNum`, " & vbCrLf &
                             "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, " & vbCrLf &
                             "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, " & vbCrLf &
                             "TRIM(IFNULL(CC.App,'')) AS AppChantier, " & vbCrLf &
                             "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, " & vbCrLf &
                             "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, " & vbCrLf &
                             "IFNULL(CA.`Display_EN`,'') AS AffectationEN, " & vbCrLf &
                             "IFNULL(CA.`Display_FR`,'') AS AffectationFR, " & vbCrLf &
                             "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN, " & vbCrLf &
                             "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR, " & vbCrLf &
                             "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN, " & vbCrLf &
                             "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR, " & vbCrLf &
                             "P.`NoPolice`,  " & vbCrLf &
                             "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom, " & vbCrLf &
                             "C.`Rue`, " & vbCrLf &
                             "C.`Ville`, " & vbCrLf &
                             "C.`Province`, " & vbCrLf &
                             "C.`CodePostal`, " & vbCrLf &
                             "CP.`LimParSin`, " & vbCrLf &
                             "CP.`LimParYear`, " & vbCrLf &
                             "CP.`Franchise`, " & vbCrLf &
                             "CP.`NbRepresentant`, " & vbCrLf &
                             "CAST(P.`DateEffective` AS DATE) AS `DateEffective`, " & vbCrLf &
                             "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, " & vbCrLf &
                             "(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, " & vbCrLf &
                             "CP.`Flex`, " & vbCrLf &
                             "CP.`PrimeAnnuel`, " & vbCrLf &
                             "P.PrimeAnnuel AS AnnuelPolice," & vbCrLf &
                             "SUM(O.`MontantBrut`) AS MontantBrut, " & vbCrLf &
                             "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, " & vbCrLf &
                             "SUM(O.`MontantTaxe`) AS MontantTaxe, " & vbCrLf &
                             "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, " & vbCrLf &
                             "SUM(O.`MontantComiComp`) AS MontantComiComp, " & vbCrLf &
                             "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`, " & vbCrLf &
                             "IFNULL(FI.ShortCode,'') AS Financement, " & vbCrLf &
                             "CP.`CDPSF`, " & vbCrLf &
                             "CP.NoteInfoSup, " & vbCrLf &
                             "GetEmailsFormated(C.Courriel) AS Internet, " & vbCrLf &
                             "S.NomLongFR AS NomSucc"
        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.SelectColumns)

        '==========================================================================================================
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--CommCouvType",
                                        "ALTER TABLE `DroitAdministrateurs` " &
                                        "ADD COLUMN `D_Gestion--CommCouvType` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--GestionPromoteur`;", True, "DATABASE()")
        ' The CoteGCR column added here is read as CP.CoteGCR by the BorderoEmtGCR select text
        ' stored below, and it also appears in both of that report's field lists.
        G_DBConnection.AddColumnToTable("CommProp", "CoteGCR",
                                        "ALTER TABLE `CommProp` " &
                                        "ADD COLUMN `CoteGCR` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoteInfoSup`;", True, "DATABASE()")

        tableName = "BorderoEmtGCR"
        ' Repeats the site columns of BordereauPolice but puts Ville into AdressChantier and adds
        ' VilleChantier. It also adds the GCR type, rating and bond amount taken from CommProp.
        text = "C.`Rue`, " & vbCrLf &
                "REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')), ' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, " & vbCrLf &
                "TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, " & vbCrLf &
                "TRIM(IFNULL(CC.App,'')) AS AppChantier, " & vbCrLf &
                "TRIM(IFNULL(CC.Ville,'')) AS VilleChantier," & vbCrLf &
                "TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, " & vbCrLf &
                "TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, " & vbCrLf &
                "IFNULL(CA.`Display_EN`,'') AS AffectationEN, " & vbCrLf &
                "IFNULL(CA.`Display_FR`,'') AS AffectationFR, " & vbCrLf &
                "IFNULL(CT.`Display_EN`,'') AS TypeChantierEN, " & vbCrLf &
                "IFNULL(CT.`Display_FR`,'') AS TypeChantierFR, " & vbCrLf &
                "CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN, " & vbCrLf &
                "CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR, " & vbCrLf &
                "P.`NoPolice`,  " & vbCrLf &
                "TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom, " & vbCrLf &
                "C.`Ville`, " & vbCrLf &
                "C.`Province`, " & vbCrLf &
                "C.`CodePostal`, " & vbCrLf &
                "CP.`LimParSin`, " & vbCrLf &
                "CP.`LimParYear`, " & vbCrLf &
                "CP.`Franchise`, " & vbCrLf &
                "CP.`NbRepresentant`, " & vbCrLf &
                "CAST(P.`DateEffective` AS DATE) AS `DateEffective`, " & vbCrLf &
                "CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, " & vbCrLf &
                "(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, " & vbCrLf &
                "CP.`Flex`, " & vbCrLf &
                "CP.`PrimeAnnuel`, " & vbCrLf &
                "CP.TypeGCR, " & vbCrLf &
                "CP.CoteGCR," & vbCrLf &
                "CP.MontantCautionGCR, " & vbCrLf &
                "P.PrimeAnnuel AS AnnuelPolice, " & vbCrLf &
                "SUM(O.`MontantBrut`) AS MontantBrut, " & vbCrLf &
                "SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, " & vbCrLf &
                "SUM(O.`MontantTaxe`) AS MontantTaxe, " & vbCrLf &
                "SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, " & vbCrLf &
                "SUM(O.`MontantComiComp`) AS MontantComiComp, " & vbCrLf &
                "SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"

        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.SelectColumns)

        tableName = "BorderoEmtGCR"
        ' Each name here must match a column name or alias from the select text above. The
        ' identical list is then stored as ChampsVisibleDefault, so every available field starts
        ' out visible.
        text = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,CoteGCR"
        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.ChampsTotalDispo)

        tableName = "BorderoEmtGCR"
        text = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR,CoteGCR"
        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.ChampsVisibleDefault)

        ' Added at the end of step 00, just before changement_1_15_00 writes 7 into it.
        ' Changement_1_15 reads it on every later run, and DEFAULT 0 gives existing rows the
        ' marker for step 00.
        G_DBConnection.AddColumnToTable("Licences", "SubUpdate",
             "ALTER TABLE `Licences` " &
             "ADD COLUMN `SubUpdate` INT(3) DEFAULT 0 NULL AFTER `FinishedUpdateFor`;", True, "DATABASE()")

    End Sub

    ''' <summary>
    ''' Second sub-step. It ends by setting the marker to 10, so a restart goes straight to
    ''' Changement_1_15_10.
    ''' </summary>
    Private Sub changement_1_15_07()
        ChangementZenmelia_1_15_07()
        ChangementDavid_1_15_07()

        ' With 10 stored, the check subUpdate <= 7 fails on restart and this step is not repeated.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 10;")
    End Sub
    ''' <summary>
    ''' Adjusts the sommaire_police_en_vigueur report to fit the UNION text from step 00. Where,
    ''' GroupBy and FooterSum are stored as empty strings, since each branch of that text already
    ''' holds its own WHERE and GROUP BY. Order and SpecialVisualize receive values.
    ''' </summary>
    Private Sub ChangementDavid_1_15_07()
        Dim tableName As String = "sommaire_police_en_vigueur"
        Dim text As String = ""

        UpdateRapportTable.UpdateTable(tableName, text, UpdateRapportCol.Where)

        text = "sommaire_police_en_vigueur"
        tableName = ""
        UpdateRapportTable.UpdateTable(text, tableName, UpdateRapportCol.GroupBy)

        text = "sommaire_police_en_vigueur"
        ' Sorting on FKRegroupementDeCies places each group's header (key - 0.2), its class rows
        ' and its Total (key + 0.2) in that order, and DesclongFR then sorts the class rows within
        ' a group. The LIMIT value is 2^64 - 1, the largest unsigned 64-bit integer, so it cuts no
        ' practical result.
        tableName = "ORDER BY FKRegroupementDeCies, DesclongFR LIMIT 18446744073709551615"
        UpdateRapportTable.UpdateTable(text, tableName, UpdateRapportCol.Order)

        text = "sommaire_police_en_vigueur"
        tableName = ""
        UpdateRapportTable.UpdateTable(text, tableName, UpdateRapportCol.FooterSum)

        text = "sommaire_police_en_vigueur"
        tableName = "WhereFormatAnd"
        UpdateRapportTable.UpdateTable(text, tableName, UpdateRapportCol.SpecialVisualize)
    End Sub

End Module
