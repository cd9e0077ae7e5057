' Applies database changes for versions 1.09.44 to 1.09.48 through the shared G_DBConnection
' object and the g_Settings collection. The Changements_1_9_xx entry points call their per-version
' routines in a fixed order, and each routine widens or adds columns, seeds lookup rows, registers
' a stored procedure or sets a default setting. Every INSERT here first runs a COUNT(*) lookup and
' only inserts when it returns zero, and the one UPDATE matches only the old value, so running a
' routine again leaves existing data alone. The routines share no state except the database
' connection and the settings collection.
Imports FonctionsBaseDeDonnees
Imports FonctionsUtilitairesCSharp

Partial Public Module Changement_1_09

#Region "Changement BD v1.09.44"
    ''' <summary>
    ''' Version 1.09.44 data for automatic follow-up tasks: two task sub-types (client and insurer
    ''' communication), one message template per sub-type, and the branch columns that turn the
    ''' feature on. Each sub-type row must exist before its template, because the template is keyed
    ''' by the sub-type's generated primary key.
    ''' </summary>
    Private Sub ChangementKevin_1_9_44()
        ' The target ENUM lists eight QuickMessage types ending with ContenuDeTache and stays
        ' NULL-able. The full ALTER statement is passed along with the table, column and type.
        G_DBConnection.AlterColumnToTable("QuickMessage", "Type", "ENUM('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache')", "ALTER TABLE `QuickMessage` CHANGE `Type` `Type` ENUM('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache') NULL;", False)

        ' Seeds the client sub-type only when no row has CodeType suivisFusionClient yet, so a
        ' second run inserts nothing.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'suivisFusionClient'", 0) = 0 Then
            ' Both new sub-types hang under the task type whose English name is 'Follow up'. Its
            ' key is read as text so it can be quoted into the INSERT below.
            Dim lvTypeID As String = G_DBConnection.GetDataScalar("SELECT PKType FROM TachesType WHERE NomTypeEN = 'Follow up'").ToString
            ' vbTab between the concatenated pieces acts as SQL whitespace, so the column names
            ' stay separated once the pieces are joined.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesSousType` " &
                                                vbTab & "(`NomSousTypeFR`, " &
                                                vbTab & "`FkType`, " &
                                                vbTab & "`NomSousTypeEN`, " &
                                                vbTab & "`CodeType`, " &
                                                vbTab & "`Actif`) " &
                                                "VALUES ('Suivis communication client', " &
                                                "           '" & lvTypeID & "', " &
                                                "            'Client communication follow up', " &
                                                "            'suivisFusionClient', " &
                                                "            '1');")
        End If

        Dim lvSousTypeId As String = String.Empty
        ' The key is read back after the possible insert, so it finds the row whether it was
        ' created just now or on an earlier run.
        lvSousTypeId = G_DBConnection.GetDataScalar("SELECT PKSousType FROM TachesSousType WHERE CodeType = 'suivisFusionClient'")
        ' The key is concatenated unquoted into the filter, so the count depends on the lookup
        ' above having returned a value.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM TachesPregenere WHERE FKSousType = " & lvSousTypeId, 0) = 0 Then
            ' &0, &1 and &2 are placeholders in the template text, for the client, the policy and
            ' the document. Doubled apostrophes inside the single-quoted SQL literals store one
            ' apostrophe, so 'N''oubliez' is saved as N'oubliez.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesPregenere` (`FKSousType`,`TextFR`,`TextEN`) VALUES" & vbTab & "('" & lvSousTypeId & "','N''oubliez pas que le client &0 pour la police &1 a eu la communication client du document &2','Don''t forget that the client &0 on the policy &1 had the client communication of the document &2');")
        End If

        ' Same seeding pattern as the client sub-type, this time with CodeType
        ' suivisFusionAssureur.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM TachesSousType WHERE CodeType = 'suivisFusionAssureur'", 0) = 0 Then
            Dim lvTypeID As String = G_DBConnection.GetDataScalar("SELECT PKType FROM TachesType WHERE NomTypeEN = 'Follow up'").ToString
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesSousType` " &
                                                vbTab & "(`NomSousTypeFR`, " &
                                                vbTab & "`FkType`, " &
                                                vbTab & "`NomSousTypeEN`, " &
                                                vbTab & "`CodeType`, " &
                                                vbTab & "`Actif`) " &
                                                "VALUES ('Suivis communication assureur', " &
                                                "           '" & lvTypeID & "', " &
                                                "            'Insurer communication follow up', " &
                                                "            'suivisFusionAssureur', " &
                                                "            '1');")
        End If

        ' lvSousTypeId is reused, so from here on it holds the insurer sub-type key instead of the
        ' client one.
        lvSousTypeId = G_DBConnection.GetDataScalar("SELECT PKSousType FROM TachesSousType WHERE CodeType = 'suivisFusionAssureur'")
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM TachesPregenere WHERE FKSousType = " & lvSousTypeId, 0) = 0 Then
            ' This template differs from the client one only in the word "assureur" / "insurer".
            ' The placeholders &0, &1 and &2 stay in the same order.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `TachesPregenere` (`FKSousType`,`TextFR`,`TextEN`) VALUES" & vbTab & "('" & lvSousTypeId & "','N''oubliez pas que le client &0 pour la police &1 a eu la communication assureur du document &2','Don''t forget that the client &0 on the policy &1 had the insurer communication of the document &2');")
        End If

        ' A single statement adds two columns to Succursales, one flag and one integer, and then
        ' sets both to 0 on every existing branch row. The feature therefore starts switched off
        ' with no delay everywhere.
        G_DBConnection.AddColumnToTable("Succursales", "TacheAutomatiqueSurFusion", "ALTER TABLE `Succursales`  ADD COLUMN `TacheAutomatiqueSurFusion` TINYINT(1) NULL AFTER `AccesTelechargementFinancier`,  ADD COLUMN `TacheAutomatiqueSurFusionDelais` INT(11) NULL AFTER `TacheAutomatiqueSurFusion`; UPDATE Succursales SET TacheAutomatiqueSurFusion = 0, TacheAutomatiqueSurFusionDelais = 0;", False, "DATABASE()")
    End Sub

    Private Sub ChangementDavid_1_9_44()
        ' Widens the claim address column to varchar(150) in utf8 with the utf8_unicode_ci
        ' collation, keeping it NULL-able and keeping its column comment.
        G_DBConnection.AlterColumnToTable("Sinistres", "HabiAdress", "varchar(150)", "alter table `Sinistres` change `HabiAdress` `HabiAdress` varchar(150) character set utf8 collate utf8_unicode_ci NULL  comment 'Adresse + app du meuble';", False)
    End Sub
#End Region

#Region "Changement BD v1.09.45"
    ''' <summary>
    ''' Entry point for version 1.09.45. It runs the report seeding first, then the column and
    ''' report-filter changes.
    ''' </summary>
    Public Sub Changements_1_9_45()
        ChangementsKevin_1_9_45()
        ChangementsDavid_1_9_45()
    End Sub

    Private Sub ChangementsKevin_1_9_45()
        ' Inserts the agency profile summary report only when no Rapports row has this Ident.
        If G_DBConnection.GetDataScalarNumeric("SELECT COUNT(*) FROM Rapports WHERE Ident = 'profils_agence_summary'", 0) = 0 Then
            ' Values are wrapped in Chr(34), which is a double quote, so texts that contain an
            ' apostrophe, such as "Sommaire profils d'agence", need no escaping. Bare NULL entries
            ' fill the columns that this report leaves empty.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` " &
                                            "(`FKCabinet`, " &
                                            vbTab & "`Ident`, " &
                                            vbTab & "`DescFR`, " &
                                            vbTab & "`DescEN`, " &
                                            vbTab & "`DescTxtFR`, " &
                                            vbTab & "`DescTxtEN`, " &
                                            vbTab & "`ChampsVisibleDefault`, " &
                                            vbTab & "`ChampsTotalDispo`, " &
                                            vbTab & "`SelectColumns`, " &
                                            vbTab & "`Tables`, " &
                                            vbTab & "`Where`, " &
                                            vbTab & "`GroupBy`, " &
                                            vbTab & "`Having`, " &
                                            vbTab & "`Order`, " &
                                            vbTab & "`FooterSum`, " &
                                            vbTab & "`FooterResumeFR`, " &
                                            vbTab & "`FooterResumeEN`, " &
                                            vbTab & "`UI`, " &
                                            vbTab & "`DateDefault`, " &
                                            vbTab & "`TypeRapport`, " &
                                            vbTab & "`ChampSuccName`, " &
                                            vbTab & "`ChampModuleName`, " &
                                            vbTab & "`ChampDateEffName`, " &
                                            vbTab & "`ChampDateEchName`, " &
                                            vbTab & "`ChampDateOpName`, " &
                                            vbTab & "`ChampDatePerName`, " &
                                            vbTab & "`ChampFKProdName`, " &
                                            vbTab & "`ChampFKUserName`, " &
                                            vbTab & "`ChampFKStatusPoliceName`, " &
                                            vbTab & "`ChampFKCIeName`, " &
                                            vbTab & "`ChampFKGenreName`, " &
                                            vbTab & "`ChampFKCodeSousCodeName`, " &
                                            vbTab & "`ChampChoixAgenceDirect`, " &
                                            vbTab & "`ChampFKLstCommissionPaye`, " &
                                            vbTab & "`ShowInRapportWindow`, " &
                                            vbTab & "`SpecialVisualize`, " &
                                            vbTab & "`ShowRowLine`, " &
                                            vbTab & "`TypeDeRapport`, " &
                                            vbTab & "`WhereFinDeMois`, " &
                                            vbTab & "`Comptabilite`, " &
                                            vbTab & "`ChartLstColName`, " &
                                            vbTab & "`ChartLstName`, " &
                                            vbTab & "`ChartDisplay`, " &
                                            vbTab & "`ChartLstNameEN`, " &
                                            vbTab & "`ChartDisplayEN`, " &
                                            vbTab & "`Actif`" & vbTab & ") " &
                                            "VALUES (" &
                                            Chr(34) & "0" & Chr(34) & "," &
                                            Chr(34) & "profils_agence_summary" & Chr(34) & "," &
                                            Chr(34) & "Sommaire profils d'agence" & Chr(34) & "," &
                                            Chr(34) & "Agency profil summary" & Chr(34) & "," &
                                            Chr(34) & "Sommaire de profils d'agence" & Chr(34) & "," &
                                            Chr(34) & "Agency profil summary" & Chr(34) & "," &
                                            "NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL," &
                                            Chr(34) & "Producteur,TypePol,Assureur,Module,Succursale" & Chr(34) & "," &
                                            Chr(34) & "ChampDatePerName" & Chr(34) & "," &
                                            Chr(34) & "Evroren" & Chr(34) & "," &
                                            Chr(34) & "FKSuccursales" & Chr(34) & "," &
                                            Chr(34) & "FKModule" & Chr(34) & "," &
                                            Chr(34) & "DateEff" & Chr(34) & "," &
                                            Chr(34) & "DateEcheance" & Chr(34) & "," &
                                            Chr(34) & "DateOp" & Chr(34) & "," &
                                            Chr(34) & "DatePeriode" & Chr(34) & "," &
                                            Chr(34) & "FKEmployer" & Chr(34) & "," &
                                            Chr(34) & "PKUser" & Chr(34) & "," &
                                            Chr(34) & "FKStatusPolice" & Chr(34) & "," &
                                            Chr(34) & "FKCie" & Chr(34) & "," &
                                            Chr(34) & "FKGenre" & Chr(34) & "," &
                                            Chr(34) & "FKCodeSousCode" & Chr(34) & "," &
                                            Chr(34) & "TypePol" & Chr(34) & "," &
                                            "NULL," &
                                            Chr(34) & "1" & Chr(34) & "," &
                                            Chr(34) & "SommaireProfilsAgence" & Chr(34) & "," &
                                            Chr(34) & "1" & Chr(34) & "," &
                                            Chr(34) & "Producteur" & Chr(34) & "," &
                                            "NULL," &
                                            Chr(34) & "0" & Chr(34) & "," &
                                            "NULL," &
                                            "NULL," &
                                            "NULL," &
                                            "NULL," &
                                            "NULL," &
                                            Chr(34) & "1" & Chr(34) & ");")
        End If
    End Sub

    ''' <summary>
    ''' Version 1.09.45 column widening on HabiProp and AutoProp, plus one report filter change.
    ''' </summary>
    Private Sub ChangementsDavid_1_9_45()
        ' Each call passes the target type with a full CHANGE statement that keeps the column
        ' NULL-able and sets it to utf8_unicode_ci.
        G_DBConnection.AlterColumnToTable("HabiProp", "MPNbPaiemDescr", "VARCHAR(100)", "ALTER TABLE `HabiProp` CHANGE `MPNbPaiemDescr` `MPNbPaiemDescr` VARCHAR(100) CHARACTER SET utf8 COLLATE utf8_unicode_ci NULL ;", False)
        G_DBConnection.AlterColumnToTable("HabiProp", "MPAutre", "VARCHAR(100)", "ALTER TABLE `HabiProp` CHANGE `MPAutre` `MPAutre` VARCHAR(100) CHARACTER SET utf8 COLLATE utf8_unicode_ci NULL ;", False)
        ' AssAdditionnel is given the same VARCHAR(1000) definition and comment in both AutoProp
        ' and HabiProp.
        G_DBConnection.AlterColumnToTable("AutoProp", "AssAdditionnel", "VARCHAR(1000)", "ALTER TABLE `AutoProp` CHANGE `AssAdditionnel` `AssAdditionnel` VARCHAR(1000) CHARACTER SET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Assurer additionnel';", False)
        G_DBConnection.AlterColumnToTable("HabiProp", "AssAdditionnel", "VARCHAR(1000)", "ALTER TABLE `HabiProp` CHANGE `AssAdditionnel` `AssAdditionnel` VARCHAR(1000) CHARACTER SET utf8 COLLATE utf8_unicode_ci NULL  COMMENT 'Assurer additionnel';", False)

        ' Changes the PoliceEnVigueur report filter from excluding codes X, Q and P to excluding
        ' only X and Q, so policies with code P start to appear. The WHERE matches only the old
        ' filter text, so a filter that was already changed or customized is left as it is.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET `Where` = 'NOT SP.Code IN(''X'',''Q'')' WHERE Ident = 'PoliceEnVigueur' AND `Where` = 'NOT SP.Code IN(''X'',''Q'',''P'')';")
    End Sub
#End Region

#Region "Changement BD v1.09.46"
    ''' <summary>
    ''' Entry point for version 1.09.46. It seeds two reports, registers the SP_V_CarteRoses
    ''' procedure, then changes FraisDivers and OperRaisons.
    ''' </summary>
    Private Sub Changements_1_9_46()
        ChangementMaxime_1_9_46()
        ChangementStoredProc_1_9_46()
        ChangementKevin_1_9_46()
    End Sub

    ''' <summary>
    ''' Seeds two reports, AnnulSure and DeplacePossible, that read the same source
    ''' SP_V_DeplacePossible with the same filter on cancellation codes. They differ only in the
    ''' OO.FKClient test and in their visible columns.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_46()
        ' The scalar result is compared directly with 0, so the insert runs only when no report
        ' with this Ident exists.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'AnnulSure'") = 0 Then
            ' Inside this single-quoted SQL literal, \' is MySQL's backslash escape for an
            ' apostrophe. OO.FKClient IS NULL keeps only cancellations with no matching new
            ' client, and the visible column list has only the cancelled-side fields.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`) VALUES ('0','AnnulSure','Annulation certaine','Annulation certaine','Liste des police annuler','Canceled policy','Classe,AssureurAnnul,NomAssureAnnul,NomEmployerAnnul,NomProdAnnule,FCAnnule,PoliceAnnule,NoContratAnnule,DateOpAnnule,DateEffAnnule,MontantAnnule',NULL,NULL,'SP_V_DeplacePossible','(O.`Code` = \'X\' OR (O.`Code` IN (\'DEP\', \'DUP\') AND O.SousCode = \'X\')) AND OO.FKClient IS NULL',NULL,NULL,'LIMIT 18446744073709551515',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,Assureur,Module,Succursale','ChampDatePerName','Evroren','O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1');")
        End If

        ' This one uses OO.FKClient IS NOT NULL, so each row pairs a cancellation with a new
        ' policy. Its visible columns add the Nouv/Nouveau fields for that new side.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'DeplacePossible'") = 0 Then
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`) VALUES ('0','DeplacePossible','Deplace possible','Possible move','Liste des police deplace probable','List of possibly moved policy','Classe,AssureurAnnul,NomAssureAnnul,NomEmployerAnnul,NomProdAnnule,FCAnnule,PoliceAnnule,NoContratAnnule,DateOpAnnule,DateEffAnnule,MontantAnnule,AssureurNouv,NomClientNouv,NomEmployerNouv,NomProdNouv,FCNouveau,PoliceNouveau,NoContratNouveau,DateOpNouveau,DateEffNouveau,MontantNouveau',NULL,NULL,'SP_V_DeplacePossible','(O.`Code` = \'X\' OR (O.`Code` IN (\'DEP\', \'DUP\') AND O.SousCode = \'X\')) AND OO.FKClient IS NOT NULL',NULL,NULL,'LIMIT 18446744073709551515',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,Assureur,Module,Succursale','ChampDatePerName','Evroren','O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','Normal','1','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1');")
        End If
    End Sub

    ''' <summary>
    ''' Builds the SP_V_CarteRoses stored procedure as a Routine object and registers it by name
    ''' with AddToDictio.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_46()
        Dim lvRoutine As New Routine
        With lvRoutine
            .RoutineType = e_RoutineType.StoredProc
            ' The CDATA XML literal's .Value gives the raw parameter list text: four TEXT inputs
            ' for the WHERE, ORDER, column and GROUP parts.
            .RoutineVariables = <![CDATA[(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)]]>.Value
            ' The body builds its SELECT as text and runs it with PREPARE/EXECUTE. Doubled quotes
            ' in the VB string become SQL double-quoted literals. Inside the procedure, NULL
            ' fields become '', a year of 0 becomes '', and a NULL date becomes the literal
            ' '1753-01-01'. When TRIM(pChamps) is empty the default column list is used. For
            ' example, pChamps '' with pWhere 'WHERE CR.FKPolice = 5' gives SELECT <defaults> FROM
            ' CarteRose AS CR JOIN Succursales AS S ON S.ID = CR.FKSuccursale WHERE CR.FKPolice =
            ' 5. Callers must therefore pass the WHERE, GROUP BY and ORDER BY keywords themselves,
            ' and must pass '' rather than NULL, because MySQL's CONCAT returns NULL if any
            ' argument is NULL.
            .RoutineDefinition = "BEGIN" & vbTab & vbTab & "DECLARE pRequete TEXT;" & vbTab & "DECLARE pChampsDefault TEXT;" & vbTab & vbTab &
                "SET pChampsDefault = """ & vbTab &
                "IFNULL(CR.`SuccursaleDisplay`,'') AS SuccursaleDisplay," & vbTab &
                "IFNULL(CR.`NomAssure1`,'') AS NomAssure1," & vbTab &
                "IFNULL(CR.`NomAssure2`,'') AS NomAssure2," & vbTab &
                "IFNULL(CR.`Rue`,'') AS Rue," & vbTab &
                "IFNULL(CR.`App`,'') AS App," & vbTab &
                "IFNULL(CR.`Ville`,'') AS Ville," & vbTab &
                "IFNULL(CR.`Province`,'') AS Province," & vbTab &
                "IFNULL(CR.`CodePostal`,'') AS CodePostal," & vbTab &
                "IFNULL(TRIM(CONCAT(IFNULL(CR.`Rue`,''),' ',IFNULL(CR.`App`,''))),'') AS RueApp," & vbTab &
                "IFNULL(TRIM(CONCAT(IFNULL(CR.`Ville`,''),', ', IFNULL(CR.`Province`,''),' ', IFNULL(CR.`CodePostal`,''))),'') AS VilProvCP," & vbTab &
                "IFNULL(CR.`FKPolice`,'') AS FKPolice," & vbTab &
                "IFNULL(CR.`NoPolice`,'') AS NoPolice," & vbTab &
                "IFNULL(DATE_FORMAT(CR.`DateDebut`,'%d-%m-%Y'),'1753-01-01') AS DateDebut," & vbTab &
                "IFNULL(DATE_FORMAT(CR.`DateFin`,'%d-%m-%Y'),'1753-01-01') AS DateFin," & vbTab &
                "IFNULL(CR.`FKAssureur`,'') AS FKAssureur," & vbTab &
                "IFNULL(IF(CR.`AutoAnnee1` = 0,'', CR.AutoAnnee1),'') AS AutoAnnee1," & vbTab &
                "IFNULL(CR.`AutoMarque1`,'') AS AutoMarque1," & vbTab &
                "IFNULL(CR.`AutoSerie1`,'') AS AutoSerie1," & vbTab &
                "IFNULL(CR.`AutoVhCode1`,'') AS AutoVhCode1," & vbTab &
                "IFNULL(IF(CR.`AutoAnnee2` = 0,'', CR.AutoAnnee2),'') AS AutoAnnee2," & vbTab &
                "IFNULL(CR.`AutoMarque2`,'') AS AutoMarque2," & vbTab &
                "IFNULL(CR.`AutoSerie2`,'') AS AutoSerie2," & vbTab &
                "IFNULL(CR.`AutoVhCode2`,'') AS AutoVhCode2," & vbTab &
                "IFNULL(IF(CR.`AutoAnnee3` = 0,'', CR.AutoAnnee3),'') AS AutoAnnee3," & vbTab &
                "IFNULL(CR.`AutoMarque3`,'') AS AutoMarque3," & vbTab &
                "IFNULL(CR.`AutoSerie3`,'') AS AutoSerie3," & vbTab &
                "IFNULL(CR.`AutoVhCode3`,'') AS AutoVhCode3," & vbTab &
                "IFNULL(IF(CR.`AutoAnnee4` = 0,'', CR.AutoAnnee4),'') AS AutoAnnee4," & vbTab &
                "IFNULL(CR.`AutoMarque4`,'') AS AutoMarque4," & vbTab &
                "IFNULL(CR.`AutoSerie4`,'') AS AutoSerie4," & vbTab &
                "IFNULL(CR.`AutoVhCode4`,'') AS AutoVhCode4," & vbTab &
                "IFNULL(CR.`FKCieDetail`,'') AS FKCieDetail," & vbTab &
                "IFNULL(CR.`NomCie`,'') AS NomCie," & vbTab &
                "IFNULL(CR.`AddresseCie`,'') AS AddresseCie," & vbTab &
                "IFNULL(S.TelBurreau,'') AS TelBurreau," & vbTab &
                "IFNULL(S.TelFax,'') AS TelFax," & vbTab &
                "IFNULL(S.TelSansFrais,'') AS TelSansFrais," & vbTab &
                "TRIM(S.NomLongFR) AS NomSucc_FR," & vbTab &
                "TRIM(S.NomLongEN) AS NomSucc_EN," & vbTab &
                "TRIM(CONCAT(TRIM(IFNULL(Adresse1,'')),TRIM(IFNULL(Adresse2,'')))) AS AdressSuc," & vbTab &
                "TRIM(IFNULL(MsgEnTeteFR,'')) SuccEnTete_FR," & vbTab &
                "TRIM(IFNULL(MsgEnTeteEN,'')) SuccEnTete_EN," & vbTab &
                "'' AS Logo"";" & vbTab & vbTab &
                "SET pRequete = ""FROM CarteRose AS CR" & vbTab &
                "                JOIN Succursales AS S " & vbTab &
                "                ON S.ID = CR.FKSuccursale"";" & vbTab & vbTab &
                "IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab &
                "        ELSE SET @pRequete = CONCAT(""SELECT "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);" & vbTab &
                "          END IF;          " & vbTab &
                "          PREPARE stmt FROM @pRequete;" & vbTab &
                "  EXECUTE stmt;" & vbTab &
                "END"
            .ChangeTab = True
            ' The routine is registered under the name SP_V_CarteRoses. The two reports above read
            ' from SP_V_DeplacePossible, not from this one.
            AddToDictio("SP_V_CarteRoses", lvRoutine)
        End With
    End Sub

    ''' <summary>
    ''' Version 1.09.46 column additions on FraisDivers and OperRaisons.
    ''' </summary>
    Private Sub ChangementKevin_1_9_46()
        ' Active is NOT NULL with DEFAULT 1, so existing fee rows are treated as active when the
        ' column is added.
        G_DBConnection.AddColumnToTable("FraisDivers", "Active", "ALTER TABLE `FraisDivers` ADD COLUMN `Active` TINYINT(1) DEFAULT 1  NOT NULL AFTER `UpdateDate`;", False, "DATABASE()")

        ' After CustomOrder is added, every existing row gets its own primary key value. For
        ' example, reason 7 gets CustomOrder 7, so the current order by primary key is kept until
        ' someone reorders.
        G_DBConnection.AddColumnToTable("OperRaisons", "CustomOrder", "ALTER TABLE `OperRaisons` ADD COLUMN `CustomOrder` INT(11) DEFAULT 1  NULL AFTER `RoiExpected`;UPDATE OperRaisons SET CustomOrder = PKOperRaison;", True, "DATABASE()")
    End Sub
#End Region

#Region "Changement BD v1.09.48"
    ''' <summary>
    ''' Version 1.09.48 runs in three steps: the stored-procedure step, then the default email
    ''' application setting, then the per-area routine at the end.
    ''' </summary>
    Private Sub Changements_1_9_48()
        ChangementStoredProc_1_9_48()

        ' The setting is written only when the key is absent, so a value that is already stored is
        ' never overwritten.
        If Not g_Settings.ContainsKey("ApplicationCourriel") Then
            ' The only path checked is one fixed executable location. If no file is there, the
            ' setting is stored as an empty string so the key still exists afterwards.
            If IO.File.Exists("C:\Program Files (x86)\Windows Live\Mail\wlmail.exe") Then
                g_Settings.Add("ApplicationCourriel", "C:\Program Files (x86)\Windows Live\Mail\wlmail.exe")
            Else
                g_Settings.Add("ApplicationCourriel", "")
            End If
        End If

        ' Runs last, after the stored procedure step and the settings default.
        ChangementsKevin_1_9_48()
    End Sub

#End Region
End Module
