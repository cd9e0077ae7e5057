' Applies the database changes for steps 131 and 135 through the shared G_DBConnection. Step 131
' creates the QuestionnaireReponse table and makes sure it has a ValueDesc column. Step 135
' realigns the data-source queries of question types 16 and 17, then inserts question types 38 to
' 41 when their rows are absent. The guards read current values first, so a second run does not
' duplicate rows.
Partial Public Module Changement_1_09

    Private Sub Changements_1_9_131()
        ChangementZenmelia_1_9_131()
    End Sub
    Private Sub ChangementZenmelia_1_9_131()
        'Questionnaires
        G_DBConnection.CreateTableWhitSql("QuestionnaireReponse", "CREATE TABLE `QuestionnaireReponse` (`PKReponse` int(11) NOT NULL AUTO_INCREMENT, `FKQuestionnaire` int(11) NOT NULL, `FKQuestion` int(11) NOT NULL, `FKEmployer` int(11) DEFAULT NULL, `FKFicheClient` int(11) DEFAULT NULL, `FKClient` int(11) DEFAULT NULL, `FKPolices` int(11) DEFAULT NULL, `Value` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL, `ValueDesc` varchar(80) COLLATE utf8_unicode_ci DEFAULT NULL, PRIMARY KEY (`PKReponse`), KEY `fk_Reponse_QuestionnaireQuestion1` (`FKQuestionnaire`), KEY `fk_Reponse_Employers1` (`FKEmployer`), KEY `fk_Reponse_FicheClient1` (`FKFicheClient`), KEY `fk_Reponse_Clients1` (`FKClient`)) ENGINE=InnoDB AUTO_INCREMENT=41 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")
        ' The CREATE already defines ValueDesc, so this ALTER matters for a table created earlier
        ' without it; it also redefines Value as nullable VARCHAR(80).
        G_DBConnection.AddColumnToTable("QuestionnaireReponse", "ValueDesc", "ALTER TABLE `QuestionnaireReponse` CHANGE `Value` `Value` VARCHAR(80) CHARSET utf8 COLLATE utf8_unicode_ci NULL, ADD COLUMN `ValueDesc` VARCHAR(80) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `Value`;", True, "DATABASE()")
    End Sub

    Private Sub Changements_1_9_135()
        ChangementZenmelia_1_9_135()
        ' The question-type data changes run before the stored-procedure step.
        ChangementStoredProc_1_9_135()
    End Sub

    Private Sub ChangementZenmelia_1_9_135()

        ' The comparison is exact string equality, so stored text that differs only in spacing or
        ' case is still rewritten.
        If G_DBConnection.GetDataScalar("SELECT DataBaseSource FROM QuestionType WHERE PKQuestionType = 16", "") <> "SELECT * FROM LstSalutation WHERE Active ORDER BY DescFR" Then
            Dim Conditions As New Dictionary(Of String, String)
            ' Despite its name, the dictionary maps column names to new values; the WHERE clause
            ' is passed separately.
            Conditions.Add("DataBaseSource", "SELECT * FROM LstSalutation WHERE Active ORDER BY DescFR")
            G_DBConnection.Update("QuestionType", Conditions, "PKQuestionType = 16", False)
        End If

        If G_DBConnection.GetDataScalar("SELECT DataBaseSource FROM QuestionType WHERE PKQuestionType = 17", "") <> "SELECT * FROM LstStatut WHERE Active ORDER BY CustomOrdre" Then

            Dim Conditions As New Dictionary(Of String, String)
            Conditions.Add("DataBaseSource", "SELECT * FROM LstStatut WHERE Active ORDER BY CustomOrdre")
            G_DBConnection.Update("QuestionType", Conditions, "PKQuestionType = 17", False)

        End If

        ' The insert supplies an explicit primary key, so it runs only when no row 38 exists;
        ' otherwise it would collide.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM QuestionType WHERE PKQuestionType = 38") = 0 Then
            ' InList is set to the character ChrW(1) here and for type 41, while types 39 and 40
            ' store an empty string.
            G_DBConnection.ExecuteNonQueryDistant("insert into `QuestionType` (`PKQuestionType`, `Name`, `DataBaseSource`, `PKField`, `ValueEN`, `ValueFR`, `InList`, `SelectIn`, `ColumnToApplySelectIn`) values('38','Sexe','SELECT * FROM EvrorenPublic.CodeNonCSIO WHERE Groupe = \'Sexe\'','Code','DescEN','DescFR','" & ChrW(1) & "',NULL,NULL);")
        End If

        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM QuestionType WHERE PKQuestionType = 39") = 0 Then
            ' Types 39 to 41 send their INSERT through GetDataScalar rather than
            ' ExecuteNonQueryDistant.
            G_DBConnection.GetDataScalar("insert into `QuestionType` (`PKQuestionType`, `Name`, `DataBaseSource`, `PKField`, `ValueEN`, `ValueFR`, `InList`, `SelectIn`, `ColumnToApplySelectIn`) values('39','QuotationReason','SELECT PKOperRaison, DescFR,DescEN FROM OperRaisons WHERE QuotationRaison = 1 AND Actif <> 0;','PKOperRaison','DescEN','DescFR','',NULL,NULL);")
        End If

        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM QuestionType WHERE PKQuestionType = 40") = 0 Then
            ' The display name trims and null-guards each part. For example, Prenom NULL and Nom '
            ' Roy' yield ' Roy', with the separating space kept. The same column serves both
            ' languages.
            G_DBConnection.GetDataScalar("insert into `QuestionType` (`PKQuestionType`, `Name`, `DataBaseSource`, `PKField`, `ValueEN`, `ValueFR`, `InList`, `SelectIn`, `ColumnToApplySelectIn`) values('40','ExistingClient','SELECT PKClient, CONCAT(TRIM(IFNULL(Prenom,\'\')),\' \',TRIM(IFNULL(Nom,\'\'))) AS NomComplet FROM Clients','PKClient','NomComplet','NomComplet','',NULL,NULL);")
        End If

        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM QuestionType WHERE PKQuestionType = 41") = 0 Then
            ' Yes/no choices come from the 'YN' group of the EvrorenPublic.CodeNonCSIO table.
            G_DBConnection.GetDataScalar("insert into `QuestionType` (`PKQuestionType`, `Name`, `DataBaseSource`, `PKField`, `ValueEN`, `ValueFR`, `InList`, `SelectIn`, `ColumnToApplySelectIn`) values('41','YesNo','SELECT * FROM EvrorenPublic.CodeNonCSIO WHERE Groupe =\'YN\'','Code','DescEN','DescFR','" & ChrW(1) & "',NULL,NULL);")
        End If

    End Sub

End Module
