Partial Public Module Changement_1_13

#Region "Ixmelix"

    ''' <summary>
    ''' Replaces the AjustGroupe report's table text with a four-branch UNION ALL, then adds the
    ''' CommCouv codes once, then sets the EncFinancier titles. The text begins at the table name
    ''' with no SELECT of its own, while the three later branches carry full SELECT lists: one
    ''' subtotal per adjustment, one grand total and one blank row per adjustment. Every branch
    ''' matches an operation to RefAjustement on the part of Reference before the '\ Commentaire'
    ''' marker, trimmed. For example, 'Frais X \ Commentaire note' becomes 'Frais X', and a
    ''' reference without the marker is used whole.
    ''' </summary>
    Private Sub ChangementIxmelix_1_13_5()
        ' Names the report row whose Tables column receives the query below.
        Dim nCatégorie As String = "AjustGroupe"
        ' Every branch repeats the {0} filter, so the subtotal and grand-total rows cover the same
        ' operations as the detail rows.
        Dim cRequete As String = "Operation AS O " & vbNewLine &
            "LEFT JOIN `RefAjustement` AS RA " & vbNewLine &
            " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            "JOIN FicheClient AS FC " & vbNewLine &
            "  ON FC.PKFicheClient = O.FKClient " & vbNewLine &
            "LEFT JOIN Clients AS C " & vbNewLine &
            "  ON C.PKClient = FC.FKClient " & vbNewLine &
            "WHERE O.`Code` = 'J'  " & vbNewLine &
            "AND ({0}) " & vbNewLine &
            "UNION ALL " & vbNewLine &
            "SELECT NULL AS FKClient,  " & vbNewLine &
            "'' AS NomClient, " & vbNewLine &
            "COUNT(*) AS FKPolice, " & vbNewLine &
            "IFNULL(RA.`PKRefAjustement`,0) +0.5 AS Ordre, " & vbNewLine &
            "'Total: ' AS Ref,  " & vbNewLine &
            "'' AS Commentaire, " & vbNewLine &
            "SUM(O.`MontantBrut`),  " & vbNewLine &
            "SUM(O.`MontantTaxe`),  " & vbNewLine &
            "SUM(O.Honoraire),  " & vbNewLine &
            "SUM(O.`FDMontant`),  " & vbNewLine &
            "(1=1) AS NeeToBeBold " & vbNewLine &
            "FROM Operation AS O " & vbNewLine &
            "LEFT JOIN `RefAjustement` AS RA " & vbNewLine &
            " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            "WHERE O.`Code` = 'J'  " & vbNewLine &
            "AND ({0}) " & vbNewLine &
            "GROUP BY Ordre " & vbNewLine &
            "UNION ALL " & vbNewLine &
            "SELECT NULL AS FKClient,  " & vbNewLine &
            "'' AS NomClient, " & vbNewLine &
            "COUNT(*) AS FKPolice, " & vbNewLine &
            "99999999 AS Ordre, " & vbNewLine &
            "'G Total: ' AS Ref,  " & vbNewLine &
            "'' AS Commentaire, " & vbNewLine &
            "SUM(O.`MontantBrut`),  " & vbNewLine &
            "SUM(O.`MontantTaxe`),  " & vbNewLine &
            "SUM(O.Honoraire),  " & vbNewLine &
            "SUM(O.`FDMontant`),  " & vbNewLine &
            "(1=1) AS NeeToBeBold " & vbNewLine &
            "FROM Operation AS O " & vbNewLine &
            "LEFT JOIN `RefAjustement` AS RA " & vbNewLine &
            " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(O.Reference,'\\ Commentaire') > 0, INSTR(O.Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            "WHERE O.`Code` = 'J' " & vbNewLine &
            "AND ({0}) " & vbNewLine &
            "UNION ALL " & vbNewLine &
            "SELECT NULL AS FKClient,  " & vbNewLine &
            "'' AS NomClient, " & vbNewLine &
            "NULL AS FKPolice, " & vbNewLine &
            "IFNULL(RA.`PKRefAjustement`,0) +0.75 AS Ordre, " & vbNewLine &
            "'' AS Ref,  " & vbNewLine &
            "'' AS Commentaire, " & vbNewLine &
            "NULL,  " & vbNewLine &
            "NULL,  " & vbNewLine &
            "NULL,  " & vbNewLine &
            "NULL,  " & vbNewLine &
            "(1=0) AS NeeToBeBold " & vbNewLine &
            "FROM Operation AS O " & vbNewLine &
            "LEFT JOIN `RefAjustement` AS RA " & vbNewLine &
            " ON RA.DescFR = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            " OR RA.DescEN = TRIM(SUBSTRING(O.`Reference`,1, IF(INSTR(Reference,'\\ Commentaire') > 0, INSTR(Reference,'\\ Commentaire') -1, LENGTH(O.`Reference`)))) " & vbNewLine &
            "WHERE O.`Code` = 'J'  " & vbNewLine &
            "AND ({0}) " & vbNewLine &
            "GROUP BY Ordre"

        ' Subtotal rows get Ordre = adjustment key + 0.5 and blank rows get key + 0.75, so
        ' adjustment 3 has its total at 3.5 and its spacer at 3.75. References that match no
        ' adjustment fall back through IFNULL to 0.5 and 0.75. The grand total is an aggregate
        ' without GROUP BY, so it yields exactly one row even when no operation matches: count 0
        ' and NULL sums. Subtotal and grand-total rows put the row count in FKPolice, and only
        ' those rows have NeeToBeBold true. This call has no existence check, so every pass writes
        ' the same text again.
        UpdateRapportTable.UpdateTable(nCatégorie, cRequete, UpdateRapportCol.Tables)

        ' Inserting only when no CommCouv row exists keeps a rerun from adding duplicate rows. The
        ' ALTER also runs only in that case.
        If mEvroren.G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = 'CommCouv'", 0) = 0 Then
            ' Code is widened to 75 characters because the longest inserted code is 66 characters
            ' long. Two different codes map to Bien/Property.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant(
                  "ALTER TABLE `EvrorenPublic`.`CodeNonCSIO` CHANGE `Code` `Code` VARCHAR(75) CHARSET utf8 COLLATE utf8_unicode_ci NULL; " & vbNewLine &
                  "INSERT INTO `EvrorenPublic`.`CodeNonCSIO` (Groupe, `Code`, DescFR, DescEN) VALUES  " & vbNewLine &
                  "('CommCouv','Commercial - Boiler and Machinery Coverage and Endorsement Codes','Bris Equip.','Machinery'), " & vbNewLine &
                  "('CommCouv','Commercial - Crime Coverage and Endorsement Codes','Crime','Crime'), " & vbNewLine &
                  "('CommCouv','Commercial - Liability Coverage and Endorsement Codes','Resp. Civile','Liability'), " & vbNewLine &
                  "('CommCouv','Commercial - Professional Liability Coverage and Endorsement Codes','Resp. Prof.','Prof. Liability'), " & vbNewLine &
                  "('CommCouv','Commercial - Property Coverage and Endorsement Codes','Bien','Property'), " & vbNewLine &
                  "('CommCouv','Commercial Property & Liability','Bien','Property');")
        End If

        ' The same French and English titles go into both the description and text columns.
        UpdateRapportTable.UpdateTable("EncFinancier", "Encaissement financé", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("EncFinancier", "Cash funded", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("EncFinancier", "Encaissement financé", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("EncFinancier", "Cash funded", UpdateRapportCol.DescTxtEN)
    End Sub

#End Region

#Region "Zenmelia"

    ''' <summary>
    ''' Runs the Zenmelia step first, then the Ixmelix step.
    ''' </summary>
    Private Sub Changement_1_13_9()
        ChangementZenmelia_1_13_9()
        ' Inserts the resume_SolPoliceNouv report and copies its column display settings, each
        ' only when it is absent, so a repeated call adds nothing there.
        ChangementDavid_1_13_9()
    End Sub

#End Region
End Module
