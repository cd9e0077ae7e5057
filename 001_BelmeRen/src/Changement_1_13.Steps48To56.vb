' Applies a set of database migration steps through G_DBConnection: it adds columns with defaults
' and backfills, corrects labels, drops views, seeds a task type only when its code is absent, and
' rewrites the Cotation report definition. Changement_1_13_56 runs two other step routines, one
' after the other.
Partial Public Module Changement_1_13

    Private Sub ChangementIxmelix_1_13_48()
        'Utilisation:     Add Column 
        G_DBConnection.AddColumnToTable("Succursales", "TachePourTousSucc", "ALTER TABLE `Succursales` ADD COLUMN `TachePourTousSucc` TINYINT(1) DEFAULT 1 NULL COMMENT 'Liste des Pour dans tache voir tous';UPDATE Succursales set TachePourTousSucc = 1;", True, "DATABASE()")

                'Utilisation:     Add Column 
        G_DBConnection.AddColumnToTable("Cabinets", "TachePourNoBody", "ALTER TABLE `Cabinets` ADD COLUMN `TachePourNoBody` TINYINT(1) DEFAULT 1 NULL COMMENT 'Liste des Pour dans tache voir Personne';UPDATE Cabinets set TachePourNoBody = 1;", True, "DATABASE()")
        ' Only type 1 rows with an empty English description get a value, so existing English text
        ' is kept.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Honoraires SET DescEN='Office' WHERE FKType=1 AND DescEN='';")

        ' IF EXISTS lets this step run again without error once the views are gone.
        G_DBConnection.ExecuteNonQueryDistant("DROP VIEW IF EXISTS GLEntities;")   'Suppression des table car view entity
        G_DBConnection.ExecuteNonQueryDistant("DROP VIEW IF EXISTS GLHumanEntities;")

        G_DBConnection.ExecuteNonQueryDistant("UPDATE `eDocType` SET DescFR='Copie Assurée' WHERE PkeDocType=2;UPDATE `eDocType` SET DescFR='Copie Courtier' WHERE PkeDocType=3;")
        ' The count check keeps the insert from running twice: row 9 is added only when no row has
        ' code 'O'.
        If 0 = G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TacheAutomatiqueType " & " WHERE CODE='O'", 1) Then
            G_DBConnection.ExecuteNonQueryDistant(
                "INSERT INTO `TacheAutomatiqueType` (" &
                "  `PKTacheAutomatiqueType`," &
                "  `DescFR`," &
                "  `DescEN`," &
                "  `Code`" &
                ") VALUES " &
                "  (" &
                "    9," &
                "    'Download Récuperer'," &
                "    'Download Ftech'," &
                "    'O'" &
                "  );")
        End If

        'Mise à jour du rapport Cotation
        Dim field = "Cotation"
        ' This is the select list for the Cotation report. Each alias here has a matching alias in
        ' the footer list below, and Acompte is the negated Solde.
        Dim tables = "P.FKFicheClient, 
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
Solde*-1 AS Acompte,C.Telephone AS Tel, 
E.CodeUtil,CONCAT(E.Prenom,' ',E.Nom) AS E_Nom, 
`GetEmailsFormated`(C.Courriel) as Cli_Email"
        Call UpdateRapportTable.UpdateTable(field, tables, UpdateRapportCol.SelectColumns)

        ' The two variables swap roles here, so the call below still gets the report name first
        ' and the column list second.
        tables = "Cotation"
        ' The footer blanks every column except Acompte, which sums the negated Solde; for
        ' example, Solde values -50 and -30 give 80.
        field = "'' AS FKFicheClient, 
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
 '' AS Tel, 
 '' AS CodeUtil, 
 '' AS E_Nom, 
 '' AS Cli_Email"
        Call UpdateRapportTable.UpdateTable(tables, field, UpdateRapportCol.FooterSum)

    End Sub
    Private Sub Changement_1_13_56()
        ' Zenmelia changes run before Ixmelix changes.
        ChangementZenmelia_1_13_1_56()
        ChangementDavid_1_13_56()
    End Sub

End Module
