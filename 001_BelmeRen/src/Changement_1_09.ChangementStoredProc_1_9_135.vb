Partial Public Module Changement_1_09

    ''' <summary>
    ''' This sub executes no SQL itself. It describes the SP_GenerateQuestion stored procedure as a
    ''' Routine and hands it to AddToDictio. The inserts run only when that procedure is later
    ''' called, once per call.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_135()
        ' Proc is filled field by field with no New. This works only while Routine is a value
        ' type; as a class it would be Nothing and the first assignment would throw.
        Dim Proc As Routine
        ' ChangeTab is the first field written, and it is set to False explicitly here rather than
        ' left to any default. The fields are written one by one, so the Routine handed to
        ' AddToDictio carries exactly what the lines below put in it. For scale, the body holds 25
        ' inserts for questionnaire type 1, 11 for type 2, 10 for type 3 and 9 for type 6. With
        ' one questionnaire of each type, a single call therefore adds 55 Question rows. The body
        ' does not look for rows already there, so a second call runs every insert again.
        Proc.ChangeTab = False
        ' The body is a BEGIN...END block of plain INSERT statements with no return value, which
        ' fits a stored procedure rather than a function.
        Proc.RoutineType = e_RoutineType.StoredProc
        ' The procedure takes no parameters, because the body reads none. The list is empty but
        ' still carries its parentheses.
        Proc.RoutineVariables = "()"
        ' Each INSERT ... SELECT copies its constant row once for every Questionnaire whose
        ' FKQuestionnaireType matches. A type with no questionnaire gets no questions and raises
        ' no error. A type with three questionnaires gets three copies of each question.
        Proc.RoutineDefinition = 
 "BEGIN
	-- Questionaire Fiche Client 1
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Nom' AS TextFR, 'Last name' AS TextEN, 1 AS DispOrder, 1 AS DeltReq, 'Clients' AS TableName, 'Nom' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Prénom' AS TextFR, 'First name' AS TextEN, 2 AS DispOrder, 1 AS DeltReq, 'Clients' AS TableName, 'Prenom' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 38 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Sexe' AS TextFR, 'Sex' AS TextEN, 3 AS DispOrder, 1 AS DeltReq, 'Clients' AS TableName, 'Sexe' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Date de naissance' AS TextFR, 'Date of birth' AS TextEN, 4 AS DispOrder, 1 AS DeltReq, 'Clients' AS TableName, 'DateNaissance' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Rue' AS TextFR, 'Street' AS TextEN, 5 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Rue' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'App' AS TextFR, 'App' AS TextEN, 6 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'App' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 36 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Ville' AS TextFR, 'City' AS TextEN, 7 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Ville' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 37 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Code postal' AS TextFR, 'Postal code' AS TextEN, 8 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'CodePostal' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Téléphone résidence' AS TextFR, 'Home phone' AS TextEN, 9 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Telephone' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Téléphone travail' AS TextFR, 'Work phone' AS TextEN, 10 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'TelTrav' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Téléphone cellulaire' AS TextFR, 'Cell phone' AS TextEN, 11 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'TelCell' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Courriel' AS TextFR, 'Email' AS TextEN, 12 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Courriel' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 16 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Salutation' AS TextFR, 'Prefix' AS TextEN, 13 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'CodeSalut' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 17 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'État civil' AS TextFR, 'Civil state' AS TextEN, 14 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'CodeStatut' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 9 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Catégorie' AS TextFR, 'Category' AS TextEN, 15 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'FKCategorie' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);	
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 21 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Langue' AS TextFR, 'Language' AS TextEN, 16 AS DispOrder, 1 AS DeltReq, 'FicheClient' AS TableName, 'FKLangue' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);	
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 23 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Module' AS TextFR, 'Module' AS TextEN, 17 AS DispOrder, 1 AS DeltReq, 'FicheClient' AS TableName, 'FKModule' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 25 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Producteur' AS TextFR, 'Producer' AS TextEN, 18 AS DispOrder, 1 AS DeltReq, 'FicheClient' AS TableName, 'FKEmploye' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);		
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 0 AS Display, 'Occupation' AS TextFR, 'Occupation' AS TextEN, 19 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Occupation' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);	
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 24 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Source(référence)' AS TextFR, 'Source(reference)' AS TextEN, 20 AS DispOrder, 0 AS DeltReq, 'FicheClient' AS TableName, 'Reference' AS ColumnName, 1 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 2 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Antécédent judiciaire' AS TextFR, 'Criminal record' AS TextEN, 21 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'Antecedents' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Antécédent judiciaire(Note)' AS TextFR, 'Criminal record(Note)' AS TextEN, 22 AS DispOrder, 0 AS DeltReq, 'Clients' AS TableName, 'AntecedentsNote' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 41 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Charger intérêt' AS TextFR, 'Charge interest' AS TextEN, 23 AS DispOrder, 0 AS DeltReq, 'FicheClient' AS TableName, 'Interet' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 41 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Charger honoraire' AS TextFR, 'Charge honorary' AS TextEN, 24 AS DispOrder, 0 AS DeltReq, 'FicheClient' AS TableName, 'HonProf' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 41 AS QuestType, PKQuestionnaire, 0 AS Required, 1 AS Display, 'Charger taxe' AS TextFR, 'Charge tax' AS TextEN, 25 AS DispOrder, 0 AS DeltReq, 'FicheClient' AS TableName, 'TPA' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 1);
	
	-- Police Auto
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 40 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Assuré' AS TextFR, 'Insurer' AS TextEN, 0 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKAssure' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date effective de cotisation' AS TextFR, 'Cotisation effective date' AS TextEN, 1 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEffective' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date d\'échéance cotisation' AS TextFR, 'Cotisation end date' AS TextEN, 2 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEcheance' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 11 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Type de police' AS TextFR, 'Policy type' AS TextEN, 3 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKMode' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Montant estimé' AS TextFR, 'Estimated amount' AS TextEN, 4 AS DispOrder, 0 AS DeltReq, 'Polices' AS TableName, 'PrimeTotal' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 24 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Source(référence)' AS TextFR, 'Source(reference)' AS TextEN, 5 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 29 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Créer une tâche' AS TextFR, 'Create a task' AS TextEN, 6 AS DispOrder, 0 AS DeltReq, 'Taches' AS TableName, 'DuDate' AS ColumnName, 1 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 25 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Producteur' AS TextFR, 'Producer' AS TextEN, 7 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKEmployer' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 33 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Genre de cotation' AS TextFR, 'Quotation gender' AS TextEN, 8 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKGenre' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Équipement spécialisé et sa valeur' AS TextFR, 'Specialised equipment' AS TextEN, 9 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'VGA' AS TextFR, 'VGA' AS TextEN, 10 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 2);
	
	-- Police Habi
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 40 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Assuré' AS TextFR, 'Insurer' AS TextEN, 0 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKAssure' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date effective de cotisation' AS TextFR, 'Cotisation effective date' AS TextEN, 2 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEffective' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date d\'échéance cotisation' AS TextFR, 'Cotisation end date' AS TextEN, 3 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEcheance' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 11 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Type de police' AS TextFR, 'Policy type' AS TextEN, 4 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKMode' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Montant estimé' AS TextFR, 'Estimated amount' AS TextEN, 5 AS DispOrder, 0 AS DeltReq, 'Polices' AS TableName, 'PrimeTotal' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 24 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Source(référence)' AS TextFR, 'Source(reference)' AS TextEN, 6 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 29 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Créer une tâche' AS TextFR, 'Create a task' AS TextEN, 7 AS DispOrder, 0 AS DeltReq, 'Taches' AS TableName, 'DuDate' AS ColumnName, 1 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 25 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Producteur' AS TextFR, 'Producer' AS TextEN, 8 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKEmployer' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);	
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 33 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Genre de cotation' AS TextFR, 'Quotation gender' AS TextEN, 9 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKGenre' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Équipement spécialisé et sa valeur' AS TextFR, 'Specialised equipment' AS TextEN, 10 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 3);	
	
	-- Police Commercial
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 40 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Assuré' AS TextFR, 'Insurer' AS TextEN, 0 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKAssure' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date effective de cotisation' AS TextFR, 'Cotisation effective date' AS TextEN, 1 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEffective' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 7 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Date d\'échéance cotisation' AS TextFR, 'Cotisation end date' AS TextEN, 2 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'DateEcheance' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 11 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Type de police' AS TextFR, 'Policy type' AS TextEN, 3 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKMode' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 4 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Montant estimé' AS TextFR, 'Estimated amount' AS TextEN, 4 AS DispOrder, 0 AS DeltReq, 'Polices' AS TableName, 'PrimeTotal' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 24 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Source(référence)' AS TextFR, 'Source(reference)' AS TextEN, 5 AS DispOrder, 0 AS DeltReq, NULL AS TableName, NULL AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 29 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Créer une tâche' AS TextFR, 'Create a task' AS TextEN, 6 AS DispOrder, 0 AS DeltReq, 'Taches' AS TableName, 'DuDate' AS ColumnName, 1 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 25 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Producteur' AS TextFR, 'Producer' AS TextEN, 7 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKEmployer' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);
	INSERT INTO `Question` (`FKQuestionType`,`FKQuestionnaire`,`Required`,`Display`,`TextFR`,`TextEN`,`DisplayOrder`,`EvrorenRequired`,`TableName`,`ColumnName`,`AllowNull`) 
	(SELECT 33 AS QuestType, PKQuestionnaire, 1 AS Required, 1 AS Display, 'Genre de cotation' AS TextFR, 'Quotation gender' AS TextEN, 8 AS DispOrder, 1 AS DeltReq, 'Polices' AS TableName, 'FKGenre' AS ColumnName, 0 AS AllowNull FROM `Questionnaire` WHERE FKQuestionnaireType = 6);	
    END"
        ' The routine is registered only after every field above has been set. Anything that calls
        ' the procedure must use this exact name.
        AddToDictio("SP_GenerateQuestion", Proc)
    End Sub

End Module
