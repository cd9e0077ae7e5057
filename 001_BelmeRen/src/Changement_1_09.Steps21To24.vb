' Upgrade steps for versions 1.9.21 to 1.9.24 that rewrite report definitions stored in the
' Rapports table, change column types, register two database routines and correct LogType labels.
' Per-version dispatchers such as Changements_1_9_22 call their step methods in a fixed order.
' Each Rapports and LogType change is guarded by a SELECT or WHERE condition that stops matching
' once the new value is written, so running a step again leaves those rows as they are. Report
' rows are changed by filling a Dictionary of column name to new text and passing it to Update
' with an Ident filter.
Partial Public Module Changement_1_09


#Region "Version 1.9.21"
    ''' <summary>
    ''' Applies three guarded rewrites to the Rapports rows with Ident 'postdate',
    ''' 'police_financees' and 'Police'. Each block first counts rows already holding the new text
    ''' and writes only when that count is 0.
    ''' </summary>
    Private Sub ChangementSeldador_1_9_21()
        ' Ajout somme encaissement pour le rapport post date
        If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'postdate' AND SelectColumns LIKE '%SUM(O.MontantTaxe) AS MontantTaxe%'", 0) = 0 Then
            ' The marker for the postdate check is the SUM(O.MontantTaxe) alias, which the new
            ' SelectColumns contains, so after this update the COUNT returns 1 and the block is
            ' skipped. TotalEncaissement wraps each amount in IFNULL: for a row with MontantBrut
            ' 100, MontantTaxe NULL, Honoraire 5 and FDMontant NULL it adds 105, whereas
            ' MontantPrimeTaxe adds nothing for that row because SUM skips a NULL sum.
            Dim vDico As New Dictionary(Of String, String)
            ' The doubled quotes produce a double-quoted single space in the SQL, used as the
            ' separator between first and last name; TRIM removes it when one of the two parts is
            ' empty.
            vDico.Add("SelectColumns", " O.FKClient, " + Environment.NewLine +
                      "TRIM(CONCAT(Cli.Prenom,"" "",Cli.Nom)) AS Nom, TRIM(CONCAT(Cli.Nom,"" "",Cli.Prenom)) AS NomInvert, " + Environment.NewLine +
                      "Ci.NomCourtFR as Ci_NomCourtFR, " + Environment.NewLine +
                      "Ci.NomCourtEN as Ci_NomCourtEN, " + Environment.NewLine +
                      "O.NoIARD,  " + Environment.NewLine +
                      "O.FkPolice, " + Environment.NewLine +
                      "O.NumOperation, " + Environment.NewLine +
                      "Cl.DescCourtFR as Cl_DescCourtFR, " + Environment.NewLine +
                      "Cl.DescCourtEN as Cl_DescCourtEN, " + Environment.NewLine +
                      "O.RaisonDesc,  " + Environment.NewLine +
                      "O.DateOp,  " + Environment.NewLine +
                      "O.DateEff, " + Environment.NewLine +
                      "O.DatePeriode,  " + Environment.NewLine +
                      "SUM(O.MontantBrut) AS MontantBrut," + Environment.NewLine +
                      "SUM(O.MontantTaxe) AS MontantTaxe," + Environment.NewLine +
                      "SUM(O.MontantBrut + O.MontantTaxe) AS MontantPrimeTaxe, " + Environment.NewLine +
                      "SUM((IFNULL(O.Honoraire,0))) AS Hon, " + Environment.NewLine +
                      "SUM(O.FDMontant) AS FD, " + Environment.NewLine +
                      "SUM(IFNULL(O.MontantBrut,0) + IFNULL(O.MontantTaxe,0) + IFNULL(O.Honoraire,0) + IFNULL(O.FDMontant,0)) AS TotalEncaissement")
            mEvroren.G_DBConnection.Update("Rapports", vDico, "Ident = 'postdate'", False)
        End If

        ' Correction du footer pour le rapport: Polices financées
        If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'police_financees' AND FooterSum =""'' AS FKFicheClient,	 '' AS Cli_Nom,	 '' AS Cli_NomInvert,	 '' AS CI_NomCourtFR,	 '' AS CI_NomCourtEN,	 '' AS M_CodeFR,	 '' AS M_CodeEN,	 '' AS NoPolice,	 '' AS PoliceNum,	 '' AS DateEffective,	 '' AS DateEcheance,	 '' AS CL_DescCourtFR,	 '' AS CL_DescCourtEN,	 SUM(PrimeTotal) AS Prime,	 SUM(Solde) AS Solde,	 '' AS Tel,	 '' AS CodeUtil,	 '' AS E_Nom"" ", 0) = 0 Then
            ' The check compares FooterSum for exact equality with the same text written below,
            ' tab characters included. If the two literals ever differ, the COUNT stays 0 and the
            ' update repeats on every run.
            Dim vDico As New Dictionary(Of String, String)
            vDico.Add("FooterSum", "'' AS FKFicheClient,	 '' AS Cli_Nom,	 '' AS Cli_NomInvert,	 '' AS CI_NomCourtFR,	 '' AS CI_NomCourtEN,	 '' AS M_CodeFR,	 '' AS M_CodeEN,	 '' AS NoPolice,	 '' AS PoliceNum,	 '' AS DateEffective,	 '' AS DateEcheance,	 '' AS CL_DescCourtFR,	 '' AS CL_DescCourtEN,	 SUM(PrimeTotal) AS Prime,	 SUM(Solde) AS Solde,	 '' AS Tel,	 '' AS CodeUtil,	 '' AS E_Nom")
            mEvroren.G_DBConnection.Update("Rapports", vDico, "Ident = 'police_financees'", False)
        End If

        ' Correction rapport polices
        If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident='Police' AND ChampsVisibleDefault LIKE '%NoPolice%'", 0) = 0 Then
            Dim vDico As New Dictionary(Of String, String)
            ' The marker is NoPolice in ChampsVisibleDefault, which the new list contains, so the
            ' three columns below are written together once. Cli_NomInvert and PrimeAnnuel are
            ' selected by SelectColumns but absent from this list.
            vDico.Add("ChampsVisibleDefault", "FKFicheClient,Cli_Nom,CI_NomCourtFR,CI_NomCourtEN,M_CodeFR,M_CodeEN,PoliceNum,NoPolice,DateEffective,CL_DescCourtFR,CL_DescCourtEN,Prime,Solde,Tel,CodeUtil,E_Nom")

            ' Tel joins the three phone columns with spaces. In MySQL, CONCAT returns NULL as soon
            ' as any argument is NULL.
            vDico.Add("SelectColumns", " P.FKFicheClient," + Environment.NewLine +
                                       "TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom," + Environment.NewLine +
                                       "TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert," + Environment.NewLine +
                                       "CI.NomCourtFR  AS CI_NomCourtFR," + Environment.NewLine +
                                       "CI.NomCourtEN  AS CI_NomCourtEN," + Environment.NewLine +
                                       "M.CodeFR  AS M_CodeFR," + Environment.NewLine +
                                       "M.CodeEN  AS M_CodeEN," + Environment.NewLine +
                                       "P.PoliceNum," + Environment.NewLine +
                                       "P.NoPolice," + Environment.NewLine +
                                       "P.DateEffective," + Environment.NewLine +
                                       "CL.DescCourtFR  AS CL_DescCourtFR," + Environment.NewLine +
                                       "CL.DescCourtEN  AS CL_DescCourtEN," + Environment.NewLine +
                                       "PrimeAnnuel," + Environment.NewLine +
                                       "PrimeTotal AS Prime," + Environment.NewLine +
                                       "Solde AS Solde," + Environment.NewLine +
                                       "CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel," + Environment.NewLine +
                                       "E.CodeUtil," + Environment.NewLine +
                                       "CONCAT(E.Prenom,' ',E.Nom) AS E_Nom")

            ' FooterSum carries every alias of SelectColumns, with '' for text columns and SUM for
            ' PrimeAnnuel, Prime and Solde. This gives a totals row that uses the same column
            ' names as the detail rows.
            vDico.Add("FooterSum", " '' AS FKFicheClient," + Environment.NewLine +
                                   " '' AS Cli_Nom," + Environment.NewLine +
                                   " '' AS Cli_NomInvert," + Environment.NewLine +
                                   " ''  AS CI_NomCourtFR," + Environment.NewLine +
                                   " ''  AS CI_NomCourtEN," + Environment.NewLine +
                                   " ''  AS M_CodeFR," + Environment.NewLine +
                                   " ''  AS M_CodeEN," + Environment.NewLine +
                                   " '' AS NoPolice," + Environment.NewLine +
                                   " '' AS PoliceNum," + Environment.NewLine +
                                   " '' AS DateEffective," + Environment.NewLine +
                                   " '' AS CL_DescCourtFR," + Environment.NewLine +
                                   " ''  AS CL_DescCourtEN," + Environment.NewLine +
                                   " SUM(PrimeAnnuel) AS PrimeAnnuel," + Environment.NewLine +
                                   " SUM(PrimeTotal) AS Prime," + Environment.NewLine +
                                   " SUM(Solde) AS Solde," + Environment.NewLine +
                                   " '' AS Tel," + Environment.NewLine +
                                   " '' AS CodeUtil," + Environment.NewLine +
                                   " '' AS E_Nom")

            mEvroren.G_DBConnection.Update("Rapports", vDico, "Ident = 'Police'", False)
        End If
    End Sub

    Private Sub ChangementStoredProc_1_9_21()
    End Sub
#End Region

    '//Version 1.9.22\\
#Region "Version 1.9.22"
    ''' <summary>
    ''' Runs the 1.9.22 steps in this order: the eDocs column change, then registration of the two
    ''' routines, then the LogType label fixes.
    ''' </summary>
    Private Sub Changements_1_9_22()
        ChangementZenmelia_1_9_22()
        ChangementStoreProc_1_9_22()
        ChangementSeldador_1_9_22()
    End Sub

    Private Sub ChangementZenmelia_1_9_22()
        ' Redefines eDocs.Status as a nullable utf8 ENUM of six values with default
        ' 'ToBeUploaded'. The ENUM text in the third argument repeats the one inside the ALTER
        ' statement.
        mEvroren.G_DBConnection.AlterColumnToTable("eDocs",
                                                  "Status",
                                                  "ENUM('ToBeUploaded','Uploaded','NotFound','Closed','FileNotFound','NotXML')",
                                                  "ALTER TABLE `eDocs` CHANGE `Status` `Status` ENUM('ToBeUploaded','Uploaded','NotFound','Closed','FileNotFound','NotXML') CHARSET utf8 COLLATE utf8_unicode_ci " +
                                                  "DEFAULT 'ToBeUploaded' NULL;",
                                                  False)
    End Sub

    Private Sub ChangementStoreProc_1_9_22()
        ' Builds a procedure that assembles a query as text and runs it with PREPARE and EXECUTE.
        ' PREPARE accepts only a literal or a user variable, so the text is kept in @pRequete
        ' rather than the declared local pRequete. The default field list splits premium and
        ' commission by Polices.FKMode, counting 1 under Agence and 2 under Direct, and uses
        ' IFNULL so a NULL amount adds 0.
        Dim vSt As Routine = New Routine
        vSt.RoutineType = e_RoutineType.StoredProc
        vSt.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Fragments are joined with no separator, so each piece relies on its leading tab or space
        ' to keep tokens apart. pGroup is appended verbatim and must carry its own leading space
        ' and GROUP BY keyword. With blank pChamps, pWhere and pGroup, the query is Select plus
        ' the default fields, FROM Employers with its joins, WHERE lstStatusPolice.Code IN
        ' ('N','R') GROUP BY Employers.PKEmployer. With pWhere 'Polices.FKMode = 1', the WHERE
        ' becomes Polices.FKMode = 1 AND lstStatusPolice.Code IN ('N','R').
        vSt.RoutineDefinition = "BEGIN" +
                                "	DECLARE pRequete TEXT;" +
                                "	DECLARE pChampsDefault TEXT;" +
                                "	DECLARE pRequeteDefault TEXT;" +
                                "	DECLARE pGroupByDefault TEXT;" +
                                "	DECLARE pWhereDefault TEXT;" +
                                "	    " +
                                "	SET pChampsDefault = ""Employers.Nom," +
                                "	         Employers.Prenom," +
                                "	         COUNT(*) AS NBPolice," +
                                "	         SUM(PrimeAnnuel) AS PrimeAnnuelTotal," +
                                "	         SUM(IF(Polices.FKMode = 1, IFNULL(PrimeAnnuel, 0), 0)) AS PrimeAnnuelAgence," +
                                "	         SUM(IF(Polices.FKMode = 2, IFNULL(PrimeAnnuel, 0), 0)) AS PrimeAnnuelDirect," +
                                "		 SUM(IF(Polices.FKMode = 1, IFNULL(CommissionMontant, 0), 0)) AS CommissionAgence," +
                                "	         SUM(IF(Polices.FKMode = 2, IFNULL(CommissionMontant, 0), 0)) AS CommissionDirect," +
                                "	         SUM(IFNULL(CommissionMontant, 0)) AS CommissionTotal"";" +
                                "	              " +
                                "	SET pRequeteDefault = "" FROM     Employers" +
                                "	         JOIN Polices" +
                                "	           ON Polices.FKEmployer = Employers.PKEmployer" +
                                "	         JOIN Classes " +
                                "	            ON Polices.FKClasse = Classes.PKClasse" +
                                "	         JOIN Genres" +
                                "	           ON Genres.Classe = Classes.Classe" +
                                "	         JOIN lstStatusPolice" +
                                "	           ON Polices.FKStatusPolice = lstStatusPolice.PKStatusPolice "";" +
                                "	  " +
                                "	  SET pGroupByDefault = "" GROUP BY Employers.PKEmployer "";" +
                                "	  " +
                                "	  SET pWhereDefault = "" lstStatusPolice.Code IN ('N','R') "";" +
                                "	  " +
                                "	  SET @pRequete = ""Select "";" +
                                "	  " +
                                "	IF TRIM(pChamps) = """" THEN " +
                                "	    SET @pRequete = CONCAT(@pRequete, pChampsDefault);" +
                                "	  ELSE " +
                                "	    SET @pRequete = CONCAT(@pRequete, pChamps);" +
                                "	  END IF;" +
                                "	  " +
                                "	  SET @pRequete = CONCAT(@pRequete, pRequeteDefault);" +
                                "	  " +
                                "	  IF TRIM(pWhere) = """" THEN " +
                                "	    SET @pRequete = CONCAT(@pRequete, ' WHERE ', pWhereDefault);" +
                                "	  ELSE " +
                                "	    SET @pRequete = CONCAT(@pRequete,' WHERE ', pWhere, ' AND ', pWhereDefault);" +
                                "	  END IF;" +
                                "	  " +
                                "	  IF TRIM(pGroup) = """" THEN " +
                                "	    SET @pRequete = CONCAT(@pRequete, pGroupByDefault);" +
                                "	  ELSE " +
                                "	    SET @pRequete = CONCAT(@pRequete, pGroup);" +
                                "	  END IF;" +
                                "	    " +
                                "	  /*SELECT @pRequete;*/" +
                                "	  " +
                                "	  PREPARE stmt FROM @pRequete;" +
                                "	  EXECUTE stmt;" +
                                "	END"
        vSt.ChangeTab = True

        Dim pNameLibelle As String = "SP_V_SommairePoliceEnVigueurParProducteur"
        ' The procedure is handed to AddToDictio under this name; pNameLibelle is then reused for
        ' the function below.
        AddToDictio(pNameLibelle, vSt)

        Dim Fct As Routine = New Routine
        Fct.RoutineType = e_RoutineType.Fonction
        ' The function returns '' for NULL, for the zero date '0000-00-00' and for '1753-01-01'.
        ' Otherwise it returns the date as %Y/%m/%d text: a four-digit year, then a two-digit
        ' month and a two-digit day separated by slashes, within the declared VARCHAR(20).
        Fct.RoutineVariables = "(vDate DATE) RETURNS VARCHAR(20) CHARSET utf8"
        Fct.RoutineDefinition = "BEGIN" +
                      "			IF vDate IS NULL OR vDate = '0000-00-00' OR vDate = '1753-01-01' THEN" +
                      "			SET @Valeur = '';" +
                      "		ELSE " +
                      "			SET @Valeur = (DATE_FORMAT(vDate, '%Y/%m/%d'));" +
                      "		END IF;" +
                      "			RETURN @Valeur;" +
                      "	END"
        Fct.ChangeTab = True

        pNameLibelle = "fctDateFormat"
        AddToDictio(pNameLibelle, Fct)
    End Sub

    ''' <summary>
    ''' Each UPDATE filters on both PKLogType and the old DescFR, so once a label has been changed
    ''' the statement matches no row and a rerun changes nothing.
    ''' </summary>
    Private Sub ChangementSeldador_1_9_22()
        ' Correction du libellé LogType pour annulation
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE LogType SET DescFR = 'Annuler une police' WHERE PKLogType = 45 AND DescFR = 'Annuler un police'")

        ' Translation des DescFR / EN pour carte rose  
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE LogType SET DescFR = 'Carte rose imprime', DescEN = 'Pink card printed' WHERE PKLogType = 48 AND DescFR = 'CarteRoseImprime'")
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE LogType SET DescFR = 'Carte rose pdf', DescEN = 'PDF pink card' WHERE PKLogType = 49 AND DescFR = 'CarteRosePDF'")
    End Sub
#End Region

    '//Version 1.9.23\\
#Region "Version 1.9.23"
    ''' <summary>
    ''' Runs the 1.9.23 steps: the HabiBateaux column change first, then the EmployesPreference enum
    ''' change.
    ''' </summary>
    Private Sub Changements_1_9_23()
        ChangementZenmelia_1_9_23()
        ChangementIxmelix_1_9_23()
    End Sub

    Private Sub ChangementIxmelix_1_9_23()
        ' PreferenceOuvertureFicheClient becomes a nullable utf8 enum of five values with default
        ' 'FicheClientEtListTaches'.
        mEvroren.G_DBConnection.AlterColumnToTable("EmployesPreference", "PreferenceOuvertureFicheClient", "enum('FicheClientEtTache','FicheClient','TacheEnModeEdition','FicheClientEtListTaches','FicheClientEtTachePolice')",
                                                  "alter table `EmployesPreference` change `PreferenceOuvertureFicheClient` `PreferenceOuvertureFicheClient` enum('FicheClientEtTache','FicheClient','TacheEnModeEdition','FicheClientEtListTaches','FicheClientEtTachePolice') character set utf8 collate utf8_unicode_ci default 'FicheClientEtListTaches' NULL ;", False)
    End Sub

    Private Sub ChangementZenmelia_1_9_23()
        ' Longueur becomes DECIMAL(12,2), which holds 12 digits in total with two after the point,
        ' so the largest value is 9999999999.99. The column defaults to 0 and stays nullable.
        mEvroren.G_DBConnection.AlterColumnToTable("HabiBateaux",
                                                  "Longueur",
                                                  "DECIMAL(12,2)",
                                                  "ALTER TABLE `HabiBateaux` CHANGE `Longueur` `Longueur` DECIMAL(12,2) DEFAULT 0 NULL  COMMENT 'vide';",
                                                  False)
    End Sub
#End Region

    '//Version 1.9.24\\
#Region "Version 1.9.24"

    ''' <summary>
    ''' Runs the four 1.9.24 steps in the listed order, starting with the ajust1 report rewrite.
    ''' </summary>
    Private Sub Changements_1_9_24()
        ChangementZenmelia_1_9_24()
        ChangementStoredProc_1_9_24()
        ChangementDavid_1_9_24()
        ChangementKevin_1_9_24()
    End Sub

    Private Sub ChangementZenmelia_1_9_24()
        ' The guard reads the Tables column of the ajust1 row and rewrites only when it differs
        ' from SP_V_OperationDetail. Tables is written in the same Update as the other three
        ' columns, so on later runs all four are skipped together.
        If G_DBConnection.GetDataScalar("SELECT Tables FROM Rapports WHERE Ident = 'ajust1'") <> "SP_V_OperationDetail" Then
            Dim vDico As Dictionary(Of String, String) = New Dictionary(Of String, String)
            vDico.Add("Tables", "SP_V_OperationDetail")
            ' Multi-line string literals keep their line breaks in the stored text. Total adds
            ' MontantBrut, MontantTaxe, FDMontant and Honoraire without IFNULL, while Hon and FD
            ' show 0 for NULL. A row with FDMontant NULL therefore shows FD 0 but a NULL Total.
            vDico.Add("SelectColumns", " O.FKCodeSousCode,
 O.FKClient,
 O.Reference,
 TRIM(CONCAT(Cli.Prenom,' ',Cli.Nom)) AS Client_Nom, TRIM(CONCAT(Cli.Nom,' ',Cli.Prenom)) AS Client_NomInvert,
 Ci.NomCourtFR as Ci_NomCourtFR,
 Ci.NomCourtEN as Ci_NomCourtEN,
 O.NoIARD,
 O.FkPolice,
 O.NumOperation,
 Cl.DescCourtFR as Cl_DescCourtFR,
 Cl.DescCourtEN as Cl_DescCourtEN,
 O.RaisonDesc,
 O.DateOp,
 O.DateEff,
 O.MontantBrut as MontantBrut,
 O.MontantBrut+MontantTaxe AS PrimeTx,
 IFNULL(O.Honoraire,0) AS Hon,
 IFNULL(O.FDMontant,0) AS FD,
 (O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire) AS Total,
 DP.Nom as Prod_Nom,
 LCSC.DescFR as LCSC_DescFR,
 LCSC.DescEN as LCSC_DescEN")

            ' The footer sums the money columns with the same expressions as the detail rows and
            ' puts '' under the other aliases.
            vDico.Add("FooterSum", " '' AS FKCodeSousCode,
 '' AS FKClient,
 '' AS Reference,
 '' AS Client_NomInvert,
 '' AS Ci_NomCourtFR,
 '' AS Ci_NomCourtEN,
 '' AS NoIARD,
 '' AS FkPolice,
 '' AS NumOperation,
 '' AS  Cl_DescCourtFR,
 '' AS  Cl_DescCourtEN,
 '' AS RaisonDesc,
 '' AS DateOp,
 '' AS DateEff,
 SUM(O.MontantBrut) AS MontantBrut,
 SUM(O.MontantBrut+MontantTaxe) AS PrimeTx,
 SUM(IFNULL(O.Honoraire,0)) AS Hon,
 SUM(IFNULL(O.FDMontant,0)) AS FD,
 SUM(O.MontantBrut + O.MontantTaxe + O.FDMontant + O.Honoraire) AS Total,
 '' AS Prod_Nom,
 '' AS LCSC_DescFR,
 '' AS LCSC_DescEN")

            ' This list names the same aliases as FooterSum, in the same order. Client_Nom is
            ' selected by SelectColumns but appears in neither list.
            vDico.Add("ChampsVisibleDefault", " FKCodeSousCode, FKClient, Reference, Client_NomInvert, Ci_NomCourtFR, Ci_NomCourtEN, NoIARD, FkPolice, NumOperation, Cl_DescCourtFR, Cl_DescCourtEN, RaisonDesc, DateOp, DateEff, MontantBrut, PrimeTx, Hon, FD, Total, Prod_Nom, LCSC_DescFR, LCSC_DescEN")
            G_DBConnection.Update("Rapports", vDico, "Ident = 'ajust1'", False)
        End If
    End Sub
#End Region

End Module
