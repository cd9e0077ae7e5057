' Applies the 1.14 schema and report changes for steps 17, 20 and 26 to the database reached
' through G_DBConnection. Each numbered step sub only calls its per-area subs (Zenmelia, Ixmelix)
' in a fixed order. Those subs alter or add columns, create a table, rewrite two report
' definitions through UpdateRapportTable.UpdateTable, and build MySQL routine definitions that are
' handed to AddToDictio. Several statements carry WHERE guards, so a repeated run finds nothing
' left to change. The only state shared between methods is G_DBConnection and the report and
' routine registries they call.
Imports System.Data

Imports FonctionCSharp.FonctionC

Partial Public Module Changement_1_14

    ''' <summary>
    ''' Step 17 runs the Zenmelia changes (column types and the new FinanceEncTemporaire table)
    ''' before the Ixmelix changes (display name, routines and the EMailAsked report).
    ''' </summary>
    Private Sub Changement_1_14_17()
        ChangementZenmelia_1_14_17()
        ChangementIxmelix_1_14_17()
    End Sub
    Private Sub ChangementIxmelix_1_14_17()

        ' The Display_FR<>'HE_NbEtage' condition makes the statement match nothing once the label
        ' has been set, so running the step again leaves the row untouched.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE EvrorenPublic.ColumnDisplayName SET Display_FR='HE_NbEtage',Display_EN='HE_NbEtage' WHERE TableName = 'FusionHabiEmplacement' AND ChampName='@NbEtage@' AND Display_FR<>'HE_NbEtage';")

        ' One local describes two routines in turn: first the stored procedure below, then
        ' GetEmailsFormated further down.
        Dim DataRoutine As Routine
        DataRoutine.ChangeTab = False
        DataRoutine.RoutineType = e_RoutineType.StoredProc
        ' The procedure pastes each argument into the SQL text as given. Callers must pass whole
        ' clauses with their keywords, such as "WHERE HE.actif = 1" or "ORDER BY HE.NoPolice", or
        ' an empty string. MySQL CONCAT returns NULL if any argument is NULL, so a NULL argument
        ' leaves @pRequete NULL and PREPARE fails.
        DataRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The body uses double-quoted SQL strings. The VB "" escapes produce these, and MySQL
        ' reads them as string literals when ANSI_QUOTES is off. pChampsDefault gives every
        ' HabiEmplacements column with an HE_ prefix. HE_NbEtage shows whole values without
        ' decimals and others to one decimal, so 3.00 becomes 3 and 1.5 stays 1.5. HE_Faqs joins
        ' the HabiAvenants descriptions with " / " and is NULL when none match. The LEFT JOIN
        ' takes only creditor number 1. Locations without one still appear, with HC_NomCreancier
        ' NULL and the other three creditor fields ''. A blank or all-space pChamps selects the
        ' default list. PREPARE reads the statement from the user variable @pRequete because it
        ' accepts only a literal or a user variable, not a local.
        DataRoutine.RoutineDefinition = "BEGIN " & Chr(13) & Chr(10) & _
"	DECLARE pRequete TEXT; " & Chr(13) & Chr(10) & _
"	DECLARE pChampsDefault TEXT; " & Chr(13) & Chr(10) & _
"	 " & Chr(13) & Chr(10) & _
"	SET pChampsDefault = ""`HE`.`PKHabiEmplacements` AS `HE_PKHabiEmplacements`, " & Chr(13) & Chr(10) & _
"  `HE`.`FKFicheClient` AS `HE_FKFicheClient`, " & Chr(13) & Chr(10) & _
"  `HE`.`NoClient` AS `HE_NoClient`, " & Chr(13) & Chr(10) & _
"  `HE`.`NoPolice` AS `HE_NoPolice`, " & Chr(13) & Chr(10) & _
"  `HE`.`NoEmplacement` AS `HE_NoEmplacement`, " & Chr(13) & Chr(10) & _
"  `HE`.`Rue` AS `HE_Rue`, " & Chr(13) & Chr(10) & _
"  `HE`.`Ville` AS `HE_Ville`, " & Chr(13) & Chr(10) & _
"  `HE`.`CPostal` AS `HE_CPostal`, " & Chr(13) & Chr(10) & _
"  `HE`.`Province` AS `HE_Province`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeMuni` AS `HE_CodeMuni`, " & Chr(13) & Chr(10) & _
"  `HE`.`Territoire` AS `HE_Territoire`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeFormule` AS `HE_CodeFormule`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrFormule` AS `HE_DescrFormule`, " & Chr(13) & Chr(10) & _
"  `HE`.`NoFormule` AS `HE_NoFormule`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeParc` AS `HE_CodeParc`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeRevetement` AS `HE_CodeRevetement`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrRevetement` AS `HE_DescrRevetement`, " & Chr(13) & Chr(10) & _
"  `HE`.`AnneeConst` AS `HE_AnneeConst`, " & Chr(13) & Chr(10) & _
"  `HE`.`AnneeOccDepuis` AS `HE_AnneeOccDepuis`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeBatiment` AS `HE_CodeBatiment`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrBatiment` AS `HE_DescrBatiment`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeAffectation` AS `HE_CodeAffectation`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrAffectation` AS `HE_DescrAffectation`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeBF` AS `HE_CodeBF`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrBF` AS `HE_DescrBF`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbFamille` AS `HE_NbFamille`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodePompier` AS `HE_CodePompier`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrPompier` AS `HE_DescrPompier`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeIncendie` AS `HE_CodeIncendie`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrIncendie` AS `HE_DescrIncendie`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeVoleur` AS `HE_CodeVoleur`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrVoleur` AS `HE_DescrVoleur`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeExtincteur` AS `HE_CodeExtincteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrExtincteur` AS `HE_DescrExtincteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeDetecteur` AS `HE_CodeDetecteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrDetecteur` AS `HE_DescrDetecteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`Extincteur` AS `HE_Extincteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbDetecteur` AS `HE_NbDetecteur`, " & Chr(13) & Chr(10) & _
"  `HE`.`AutreSecurite` AS `HE_AutreSecurite`, " & Chr(13) & Chr(10) & _
"  if(round(`HE`.`NbEtage`,0)=`HE`.`NbEtage`,ROUND(`HE`.`NbEtage`,0),round(`HE`.`NbEtage`,1)) AS `HE_NbEtage`, " & Chr(13) & Chr(10) & _
"  `HE`.`RenovElectricite` AS `HE_RenovElectricite`, " & Chr(13) & Chr(10) & _
"  `HE`.`RenovPlomberie` AS `HE_RenovPlomberie`, " & Chr(13) & Chr(10) & _
"  `HE`.`RenovChauffage` AS `HE_RenovChauffage`, " & Chr(13) & Chr(10) & _
"  `HE`.`RenovToiture` AS `HE_RenovToiture`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeChauffPrinc` AS `HE_CodeChauffPrinc`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrChauffPrinc` AS `HE_DescrChauffPrinc`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeEnergiePrinc` AS `HE_CodeEnergiePrinc`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrEnergiePrinc` AS `HE_DescrEnergiePrinc`, " & Chr(13) & Chr(10) & _
"  `HE`.`ChauffPrincInstPro` AS `HE_ChauffPrincInstPro`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeChauffSec` AS `HE_CodeChauffSec`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrChauffSec` AS `HE_DescrChauffSec`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeEnergieSec` AS `HE_CodeEnergieSec`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrEnergieSec` AS `HE_DescrEnergieSec`, " & Chr(13) & Chr(10) & _
"  `HE`.`ChauffSecInstPro` AS `HE_ChauffSecInstPro`, " & Chr(13) & Chr(10) & _
"  `HE`.`CombInstPro` AS `HE_CombInstPro`, " & Chr(13) & Chr(10) & _
"  `HE`.`CombQuestJoint` AS `HE_CombQuestJoint`, " & Chr(13) & Chr(10) & _
"  `HE`.`CombApprUCL` AS `HE_CombApprUCL`, " & Chr(13) & Chr(10) & _
"  `HE`.`ReservoirTypeCode` AS `HE_ReservoirTypeCode`, " & Chr(13) & Chr(10) & _
"  `HE`.`ReservoirType` AS `HE_ReservoirType`, " & Chr(13) & Chr(10) & _
"  `HE`.`ReservoirAns` AS `HE_ReservoirAns`, " & Chr(13) & Chr(10) & _
"  `HE`.`ChauffRemarque` AS `HE_ChauffRemarque`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeSecurite` AS `HE_CodeSecurite`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrSecurite` AS `HE_DescrSecurite`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeAmperage` AS `HE_CodeAmperage`, " & Chr(13) & Chr(10) & _
"  `HE`.`DescrAmperage` AS `HE_DescrAmperage`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbBatiment` AS `HE_NbBatiment`, " & Chr(13) & Chr(10) & _
"  `HE`.`Source` AS `HE_Source`, " & Chr(13) & Chr(10) & _
"  `HE`.`Regime` AS `HE_Regime`, " & Chr(13) & Chr(10) & _
"  `HE`.`Franchise` AS `HE_Franchise`, " & Chr(13) & Chr(10) & _
"  `HE`.`MontantGlobal` AS `HE_MontantGlobal`, " & Chr(13) & Chr(10) & _
"  `HE`.`Batiment` AS `HE_Batiment`, " & Chr(13) & Chr(10) & _
"  `HE`.`ValNeufBatiment` AS `HE_ValNeufBatiment`, " & Chr(13) & Chr(10) & _
"  `HE`.`Dependance` AS `HE_Dependance`, " & Chr(13) & Chr(10) & _
"  `HE`.`Contenu` AS `HE_Contenu`, " & Chr(13) & Chr(10) & _
"  `HE`.`ValNeufContenu` AS `HE_ValNeufContenu`, " & Chr(13) & Chr(10) & _
"  `HE`.`FraisSubsistance` AS `HE_FraisSubsistance`, " & Chr(13) & Chr(10) & _
"  `HE`.`RespCivile` AS `HE_RespCivile`, " & Chr(13) & Chr(10) & _
"  `HE`.`FraisMedicaux` AS `HE_FraisMedicaux`, " & Chr(13) & Chr(10) & _
"  `HE`.`DommagesMateriel` AS `HE_DommagesMateriel`, " & Chr(13) & Chr(10) & _
"  `HE`.`Prime` AS `HE_Prime`, " & Chr(13) & Chr(10) & _
"  `HE`.`Surface` AS `HE_Surface`, " & Chr(13) & Chr(10) & _
"  `HE`.`UniteSurface` AS `HE_UniteSurface`, " & Chr(13) & Chr(10) & _
"  `HE`.`CategorieMaison` AS `HE_CategorieMaison`, " & Chr(13) & Chr(10) & _
"  `HE`.`CoutBase` AS `HE_CoutBase`, " & Chr(13) & Chr(10) & _
"  `HE`.`Amenagement` AS `HE_Amenagement`, " & Chr(13) & Chr(10) & _
"  `HE`.`Ajustement` AS `HE_Ajustement`, " & Chr(13) & Chr(10) & _
"  `HE`.`TotalEvaluation` AS `HE_TotalEvaluation`, " & Chr(13) & Chr(10) & _
"  `HE`.`CoutRemplacement` AS `HE_CoutRemplacement`, " & Chr(13) & Chr(10) & _
"  `HE`.`CkEnleveDebris` AS `HE_CkEnleveDebris`, " & Chr(13) & Chr(10) & _
"  `HE`.`EnleveDebris` AS `HE_EnleveDebris`, " & Chr(13) & Chr(10) & _
"  `HE`.`DateEvaluation` AS `HE_DateEvaluation`, " & Chr(13) & Chr(10) & _
"  `HE`.`EvaluerPar` AS `HE_EvaluerPar`, " & Chr(13) & Chr(10) & _
"  `HE`.`BoeckhInclus` AS `HE_BoeckhInclus`, " & Chr(13) & Chr(10) & _
"  `HE`.`CommentEval` AS `HE_CommentEval`, " & Chr(13) & Chr(10) & _
"  `HE`.`EvalJointe` AS `HE_EvalJointe`, " & Chr(13) & Chr(10) & _
"  `HE`.`ProfondeurPiscine` AS `HE_ProfondeurPiscine`, " & Chr(13) & Chr(10) & _
"  `HE`.`LoueTiers` AS `HE_LoueTiers`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbPieceLoue` AS `HE_NbPieceLoue`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbFamilleResp` AS `HE_NbFamilleResp`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbEnfantGarderie` AS `HE_NbEnfantGarderie`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbAnimaux` AS `HE_NbAnimaux`, " & Chr(13) & Chr(10) & _
"  `HE`.`ResBienSup` AS `HE_ResBienSup`, " & Chr(13) & Chr(10) & _
"  `HE`.`Embarcation` AS `HE_Embarcation`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbLogement` AS `HE_NbLogement`, " & Chr(13) & Chr(10) & _
"  `HE`.`UsageComOccas` AS `HE_UsageComOccas`, " & Chr(13) & Chr(10) & _
"  `HE`.`CommerceDansLieu` AS `HE_CommerceDansLieu`, " & Chr(13) & Chr(10) & _
"  `HE`.`ActiviteProf` AS `HE_ActiviteProf`, " & Chr(13) & Chr(10) & _
"  `HE`.`AssureAdd` AS `HE_AssureAdd`, " & Chr(13) & Chr(10) & _
"  `HE`.`BatConstruction` AS `HE_BatConstruction`, " & Chr(13) & Chr(10) & _
"  `HE`.`AutreRespCivile` AS `HE_AutreRespCivile`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbDomestique` AS `HE_NbDomestique`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbDomestInt` AS `HE_NbDomestInt`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbDomestExt` AS `HE_NbDomestExt`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbChauffeur` AS `HE_NbChauffeur`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbDomestOccas` AS `HE_NbDomestOccas`, " & Chr(13) & Chr(10) & _
"  `HE`.`RemTarification` AS `HE_RemTarification`, " & Chr(13) & Chr(10) & _
"  `HE`.`RemRespCivile` AS `HE_RemRespCivile`, " & Chr(13) & Chr(10) & _
"  `HE`.`RemFlottante` AS `HE_RemFlottante`, " & Chr(13) & Chr(10) & _
"  `HE`.`RemBateau` AS `HE_RemBateau`, " & Chr(13) & Chr(10) & _
"  `HE`.`RemSinistre` AS `HE_RemSinistre`, " & Chr(13) & Chr(10) & _
"  `HE`.`NbLogis` AS `HE_NbLogis`, " & Chr(13) & Chr(10) & _
"  `HE`.`Avenant` AS `HE_Avenant`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeOccPar` AS `HE_CodeOccPar`, " & Chr(13) & Chr(10) & _
"  `HE`.`OccPar` AS `HE_OccPar`, " & Chr(13) & Chr(10) & _
"  `HE`.`CodeFumeur` AS `HE_CodeFumeur`, " & Chr(13) & Chr(10) & _
"  `HE`.`Fumeur` AS `HE_Fumeur`, " & Chr(13) & Chr(10) & _
"  `HE`.`CCredit` AS `HE_CCredit`, " & Chr(13) & Chr(10) & _
"  `HE`.`PrimeRistourne` AS `HE_PrimeRistourne`, " & Chr(13) & Chr(10) & _
"  `HE`.`PrimePage` AS `HE_PrimePage`, " & Chr(13) & Chr(10) & _
"  `HE`.`PrimeTotale` AS `HE_PrimeTotale`, " & Chr(13) & Chr(10) & _
"  `HE`.`Objet` AS `HE_Objet`, " & Chr(13) & Chr(10) & _
"  `HE`.`DateEffPolice` AS `HE_DateEffPolice`, " & Chr(13) & Chr(10) & _
"  `HE`.`DlDate` AS `HE_DlDate`, " & Chr(13) & Chr(10) & _
"  `HE`.`DlSequence` AS `HE_DlSequence`, " & Chr(13) & Chr(10) & _
"  `HE`.`actif` AS `HE_actif`, " & Chr(13) & Chr(10) & _
"  `HE`.`DlRmk` AS `HE_DlRmk`, " & Chr(13) & Chr(10) & _
"  `HE`.`DateInspection` AS `HE_DateInspection`, " & Chr(13) & Chr(10) & _
"  `HE`.`ExtincteurAuto` AS `HE_ExtincteurAuto`, " & Chr(13) & Chr(10) & _
"  (SELECT  " & Chr(13) & Chr(10) & _
"    GROUP_CONCAT(`HB`.`Description` SEPARATOR ' / ') AS `GROUP_CONCAT(``HB``.``DESCRIPTION`` SEPARATOR ' / ')`  " & Chr(13) & Chr(10) & _
"  FROM " & Chr(13) & Chr(10) & _
"    `HabiAvenants` `HB`  " & Chr(13) & Chr(10) & _
"  WHERE ((`HB`.`FKFicheClient` = `HE`.`FKFicheClient`)  " & Chr(13) & Chr(10) & _
"      AND (`HB`.`NoPolice` = `HE`.`NoPolice`)  " & Chr(13) & Chr(10) & _
"      AND (`HB`.`NoEmplacement` = `HE`.`NoEmplacement`)  " & Chr(13) & Chr(10) & _
"      AND (`HE`.`DlSequence` = `HB`.`DlSequence`))  " & Chr(13) & Chr(10) & _
"  GROUP BY `HB`.`FKFicheClient`) AS `HE_Faqs`, " & Chr(13) & Chr(10) & _
"  HC.CrNom AS HC_NomCreancier, " & Chr(13) & Chr(10) & _
"  IFNULL(HC.CrRue,'') AS HC_RueCreancier, " & Chr(13) & Chr(10) & _
"  IFNULL(HC.CrVille,'') AS HC_VilleProvCreancier, " & Chr(13) & Chr(10) & _
"  IFNULL(HC.CrCPostal,'') AS HC_CodePostalCreancier ""; " & Chr(13) & Chr(10) & _
"	 " & Chr(13) & Chr(10) & _
"	SET pRequete = ""FROM `HabiEmplacements` `HE` " & Chr(13) & Chr(10) & _
"			LEFT JOIN HabiCreanciers AS HC " & Chr(13) & Chr(10) & _
"			  ON HC.FKFicheClient = HE.FKFicheClient " & Chr(13) & Chr(10) & _
"			  AND HC.NoPolice = HE.NoPolice " & Chr(13) & Chr(10) & _
"			  AND HC.DLSequence = HE.DLSequence " & Chr(13) & Chr(10) & _
"			  AND HC.NoCreancier = 1 " & Chr(13) & Chr(10) & _
"			  AND HC.NoEmplacement = HE.NoEmplacement ""; " & Chr(13) & Chr(10) & _
"	 " & Chr(13) & Chr(10) & _
"	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & Chr(13) & Chr(10) & _
"        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); " & Chr(13) & Chr(10) & _
"          END IF; " & Chr(13) & Chr(10) & _
"           " & Chr(13) & Chr(10) & _
"          PREPARE stmt FROM @pRequete; " & Chr(13) & Chr(10) & _
"	  EXECUTE stmt; " & Chr(13) & Chr(10) & _
"END"
        ' The name given here is the routine name written in the definition; the same DataRoutine
        ' local is refilled just after.
        AddToDictio("SP_V_DetailsEmplacement", DataRoutine)

        ' This select list and the two full SELECTs inside the table text below must keep the same
        ' ten columns in the same order, because UNION pairs columns by position. For
        ' questionnaire tasks, Contenu turns each 'æ' into ' : ' and character code 8 into '\r\n',
        ' a CR LF under MySQL's default backslash escapes. A task with no matching client gets
        ' ClientNom '' because TRIM(CONCAT('', ' ', '')) is empty.
        UpdateRapportTable.UpdateTable("EMailAsked", "T.FKFicheClient, " & Chr(13) & Chr(10) & _
"TRIM(CONCAT(IFNULL(C.`Prenom`,''), ' ', IFNULL(C.`Nom`,''))) AS ClientNom, " & Chr(13) & Chr(10) & _
"T.`PkTache`, " & Chr(13) & Chr(10) & _
"NBTache, " & Chr(13) & Chr(10) & _
"IF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,'æ',' : '),CHAR(8),'\r\n'),T.Contenu) AS Contenu, " & Chr(13) & Chr(10) & _
"CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom,''))) AS LastUserName, " & Chr(13) & Chr(10) & _
"T.DateHeureCreation, " & Chr(13) & Chr(10) & _
"T.DatePour, " & Chr(13) & Chr(10) & _
"'Complété' AS StateFR, " & Chr(13) & Chr(10) & _
"'Completed' AS StateEN", UpdateRapportCol.SelectColumns)

        ' The derived table TT keeps only the highest PkTache of each NoMemoOriginal chain and
        ' counts the chain into NBTache, so each chain yields one row. The three branches split
        ' that row by state. ArchiveTache > 0 gives 'Complété'. ArchiveTache = 0 with NBTache > 1
        ' gives 'Travaillié dessus'. ArchiveTache = 0 with NBTache = 1 gives 'Non touché'.
        ' Example: a chain of three tasks whose newest is not archived gives one 'Worked on' row
        ' with NBTache 3. The branches never overlap, so UNION's duplicate removal cannot merge
        ' rows across states. Each branch repeats the {1} test and the {0} marker, so text put
        ' there reaches all three. The inner join to Employers drops tasks whose FkEmployerDeQui
        ' matches no employee.
        UpdateRapportTable.UpdateTable("EMailAsked", "Taches AS T " & Chr(13) & Chr(10) & _
"JOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache " & Chr(13) & Chr(10) & _
"	FROM Taches " & Chr(13) & Chr(10) & _
"	GROUP BY NoMemoOriginal) AS TT " & Chr(13) & Chr(10) & _
"  ON TT.PkTache = T.PkTache " & Chr(13) & Chr(10) & _
"JOIN Employers AS E " & Chr(13) & Chr(10) & _
"  ON E.PKEmployer = T.`FkEmployerDeQui` " & Chr(13) & Chr(10) & _
"LEFT JOIN Clients AS C  " & Chr(13) & Chr(10) & _
"	ON T.`FKFicheClient`= C.`FKFicheClient` AND C.`FKRelIndividu`=1 " & Chr(13) & Chr(10) & _
"WHERE InformWhenCompleted = {1} " & Chr(13) & Chr(10) & _
"AND ArchiveTache > 0 " & Chr(13) & Chr(10) & _
"{0} " & Chr(13) & Chr(10) & _
"UNION " & Chr(13) & Chr(10) & _
"SELECT T.FKFicheClient,TRIM(CONCAT(IFNULL(C.`Prenom`,''), ' ', IFNULL(C.`Nom`,''))) AS ClientNom,T.`PkTache`, " & Chr(13) & Chr(10) & _
"NBTache, " & Chr(13) & Chr(10) & _
"IF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,'æ',' : '),CHAR(8),'\r\n'),T.Contenu) AS Contenu, " & Chr(13) & Chr(10) & _
"CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom,''))) AS LastUserName, " & Chr(13) & Chr(10) & _
"T.DateHeureCreation, " & Chr(13) & Chr(10) & _
"T.DatePour, " & Chr(13) & Chr(10) & _
"'Travaillié dessus' AS StateFR, " & Chr(13) & Chr(10) & _
"'Worked on' AS StateEN " & Chr(13) & Chr(10) & _
"FROM Taches AS T " & Chr(13) & Chr(10) & _
"JOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache " & Chr(13) & Chr(10) & _
"	FROM Taches " & Chr(13) & Chr(10) & _
"	GROUP BY NoMemoOriginal) AS TT " & Chr(13) & Chr(10) & _
"  ON TT.PkTache = T.PkTache " & Chr(13) & Chr(10) & _
"JOIN Employers AS E " & Chr(13) & Chr(10) & _
"  ON E.PKEmployer = T.`FkEmployerDeQui` " & Chr(13) & Chr(10) & _
"LEFT JOIN Clients AS C  " & Chr(13) & Chr(10) & _
"	ON T.`FKFicheClient`= C.`FKFicheClient` AND C.`FKRelIndividu`=1 " & Chr(13) & Chr(10) & _
"WHERE InformWhenCompleted = {1} " & Chr(13) & Chr(10) & _
"AND ArchiveTache = 0 AND NBTache > 1 " & Chr(13) & Chr(10) & _
"{0} " & Chr(13) & Chr(10) & _
"UNION " & Chr(13) & Chr(10) & _
"SELECT T.FKFicheClient,TRIM(CONCAT(IFNULL(C.`Prenom`,''), ' ', IFNULL(C.`Nom`,''))) AS ClientNom,T.`PkTache`, " & Chr(13) & Chr(10) & _
"NBTache, " & Chr(13) & Chr(10) & _
"IF(T.IsQuestionnaire,REPLACE(REPLACE(T.Contenu,'æ',' : '),CHAR(8),'\r\n'),T.Contenu) AS Contenu, " & Chr(13) & Chr(10) & _
"CONCAT(TRIM(IFNULL(E.Prenom,'')), ' ', TRIM(IFNULL(E.Nom,''))) AS LastUserName, " & Chr(13) & Chr(10) & _
"T.DateHeureCreation, " & Chr(13) & Chr(10) & _
"T.DatePour, " & Chr(13) & Chr(10) & _
"'Non touché' AS StateFR, " & Chr(13) & Chr(10) & _
"'Not touched' AS StateEN " & Chr(13) & Chr(10) & _
"FROM Taches AS T " & Chr(13) & Chr(10) & _
"JOIN (SELECT MAX(PkTache) AS PkTache, COUNT(*) AS NBTache " & Chr(13) & Chr(10) & _
"	FROM Taches " & Chr(13) & Chr(10) & _
"	GROUP BY NoMemoOriginal) AS TT " & Chr(13) & Chr(10) & _
"  ON TT.PkTache = T.PkTache " & Chr(13) & Chr(10) & _
"JOIN Employers AS E " & Chr(13) & Chr(10) & _
"  ON E.PKEmployer = T.`FkEmployerDeQui` " & Chr(13) & Chr(10) & _
"LEFT JOIN Clients AS C  " & Chr(13) & Chr(10) & _
"	ON T.`FKFicheClient`= C.`FKFicheClient` AND C.`FKRelIndividu`=1 " & Chr(13) & Chr(10) & _
"WHERE InformWhenCompleted = {1} " & Chr(13) & Chr(10) & _
"AND ArchiveTache = 0 AND NBTache = 1 " & Chr(13) & Chr(10) & _
"{0}", UpdateRapportCol.Tables)

        ' The four fields set for the procedure are all set again, so none of its values carry
        ' into this function definition. FKList is a comma-separated list of PKeMail values. It is
        ' limited to 20 characters, and FIND_IN_SET compares whole items exactly. Example: '3,12'
        ' returns the two addresses joined by ';', while '3, 12' matches 3 only, because the
        ' second item is ' 12'.
        DataRoutine.ChangeTab = False
        DataRoutine.RoutineType = e_RoutineType.Fonction
        DataRoutine.RoutineVariables = "(FKList VARCHAR(20) CHARSET utf8) RETURNS TEXT CHARSET utf8"
        ' GROUP_CONCAT over no matching rows gives NULL, so the function returns NULL when no
        ' eMail row has any of the listed keys. @eMail is a session variable and keeps its value after the
        ' call.
        DataRoutine.RoutineDefinition = "BEGIN " & Chr(13) & Chr(10) & _
            " " & Chr(13) & Chr(10) & _
            "SET @eMail = (SELECT GROUP_CONCAT(E.eMail SEPARATOR ';') FROM eMail AS E WHERE FIND_IN_SET(E.PKeMail, FKList) > 0); " & Chr(13) & Chr(10) & _
            " " & Chr(13) & Chr(10) & _
            "RETURN @eMail; " & Chr(13) & Chr(10) & _
            "END"
        ' Same hand-off as for the procedure, under the function's name.
        AddToDictio("GetEmailsFormated", DataRoutine)
    End Sub
    ''' <summary>
    ''' Widens or retypes two existing columns and creates the FinanceEncTemporaire table; these
    ''' changes do not depend on the Ixmelix part of step 17.
    ''' </summary>
    Private Sub ChangementZenmelia_1_14_17()

        G_DBConnection.AlterColumnToTable("GenreVie", "Genre", "VARCHAR(2)", "ALTER TABLE `GenreVie` CHANGE `Genre` `Genre` VARCHAR(2) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
        ' The new definition keeps FkConcernat nullable but gives it a single-space default.
        G_DBConnection.AlterColumnToTable("Taches", "FkConcernat", "VARCHAR(100)", "ALTER TABLE `Taches` CHANGE `FkConcernat` `FkConcernat` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT ' ' NULL;", False)

        ' The amount columns are DECIMAL(12,2), so they hold at most ten digits before the decimal
        ' point. InsertedDate has no default and stays NULL unless an insert sets it. UpdateDate
        ' is filled on insert and refreshed by MySQL on every update. Actif defaults to 1.
        G_DBConnection.CreateTableWhitSql("FinanceEncTemporaire", "CREATE TABLE `FinanceEncTemporaire`(  " & Chr(13) & Chr(10) & _
"  `PKFinanceEncTemporaire` INT(11) NOT NULL AUTO_INCREMENT," & Chr(13) & Chr(10) & _
"  `FKEmployer` INT(11)," & Chr(13) & Chr(10) & _
"  `FKFinancier` INT(11)," & Chr(13) & Chr(10) & _
"  `FKFicheClient` INT(11)," & Chr(13) & Chr(10) & _
"  `FKPolice` INT(11)," & Chr(13) & Chr(10) & _
"  `MontantPrimeTaxe` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantPrime` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantNonTaxe` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantTaxe` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantHon` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantArondissement` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantFrais` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `MontantEncaissement` DECIMAL(12,2)," & Chr(13) & Chr(10) & _
"  `Actif` TINYINT(1) DEFAULT 1," & Chr(13) & Chr(10) & _
"  `InsertedDate` DATETIME," & Chr(13) & Chr(10) & _
"  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & Chr(13) & Chr(10) & _
"  PRIMARY KEY (`PKFinanceEncTemporaire`)" & Chr(13) & Chr(10) & _
") ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

    End Sub
    ''' <summary>
    ''' Step 20 has only the Zenmelia part.
    ''' </summary>
    Private Sub Changement_1_14_20()
        ChangementZenmelia_1_14_20()
    End Sub
    ''' <summary>
    ''' Adds a Cabinets setting, converts Taches.UpdateDate to an auto-maintained timestamp,
    ''' redefines the NoActivePolice report, and gives untyped tasks the log type.
    ''' </summary>
    Private Sub ChangementZenmelia_1_14_20()

        ' AFTER `LoggerNoteAttentionPopup` needs that column to exist in Cabinets already; new
        ' rows and existing rows get 0.
        G_DBConnection.AddColumnToTable("Cabinets", "TimerTacheSaveAuto", "ALTER TABLE `Cabinets` ADD COLUMN `TimerTacheSaveAuto` TINYINT(1) DEFAULT 0 NULL AFTER `LoggerNoteAttentionPopup`;", True, "DATABASE()")


        ' The UPDATE runs before the ALTER, so placeholder dates on or before 1900-01-01 are
        ' replaced by the creation date first. MySQL TIMESTAMP cannot hold dates before 1970-01-01
        ' UTC, so such values would not survive the type change as they are. After the ALTER,
        ' every later update to a task row refreshes UpdateDate automatically.
        G_DBConnection.AlterColumnToTable("Taches", "UpdateDate", "TIMESTAMP", "UPDATE Taches SET UpdateDate = DateHeureCreation WHERE UpdateDate <= '1900-01-01'; ALTER TABLE `Taches` CHANGE `UpdateDate` `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP NULL;", False)

        ' Each SUM(IF(...)) counts one client's policies by FKStatusPolice: 2 goes to NbAnnul, 3
        ' or 4 to NbActif, 5 to NbCote and 6 to NbProp. Any other status is counted in none of
        ' them. Example: statuses 2, 3, 3, 6 give NbAnnul 1, NbActif 2, NbCote 0 and NbProp 1.
        ' DerniereDateFinfContrat is the latest DateEcheance among those policies.
        UpdateRapportTable.UpdateTable("NoActivePolice", "FC.`PKFicheClient`," & Chr(13) & Chr(10) & _
"TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')),' ',TRIM(IFNULL(C.`Nom`,'')))) AS NomClient," & Chr(13) & Chr(10) & _
"TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) AS NomProd," & Chr(13) & Chr(10) & _
"SUM(IF(P.`FKStatusPolice` = 2,1,0)) AS NbAnnul," & Chr(13) & Chr(10) & _
"SUM(IF(P.`FKStatusPolice` IN (3,4),1,0)) AS NbActif," & Chr(13) & Chr(10) & _
"SUM(IF(P.`FKStatusPolice` = 5,1,0)) AS NbCote," & Chr(13) & Chr(10) & _
"SUM(IF(P.`FKStatusPolice` = 6,1,0)) AS NbProp," & Chr(13) & Chr(10) & _
"MAX(P.`DateEcheance`) AS DerniereDateFinfContrat," & Chr(13) & Chr(10) & _
"Pr.DescFR," & Chr(13) & Chr(10) & _
"Pr.DescEN," & Chr(13) & Chr(10) & _
"FC.FKProfil", UpdateRapportCol.SelectColumns)

        ' Every join here is an inner join, so a client file shows only if it has at least one
        ' policy, a matching client, employee and profile. Before aggregation there is one joined
        ' row per policy.
        UpdateRapportTable.UpdateTable("NoActivePolice", "FicheClient AS FC" & Chr(13) & Chr(10) & _
"JOIN Polices AS P" & Chr(13) & Chr(10) & _
"  ON P.`FKFicheClient` = FC.`PKFicheClient`" & Chr(13) & Chr(10) & _
"JOIN Clients AS C" & Chr(13) & Chr(10) & _
"  ON C.`PKClient` = FC.`FKClient`" & Chr(13) & Chr(10) & _
"JOIN Employers AS E" & Chr(13) & Chr(10) & _
"  ON E.PKEmployer = FC.`FKEmploye`" & Chr(13) & Chr(10) & _
"JOIN Profils AS Pr" & Chr(13) & Chr(10) & _
"  on Pr.PKProfil = FC.FKProfil", UpdateRapportCol.Tables)

        ' Mise à jour des tâche non typés pour leur assigner un type/sous-type Log
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Taches WHERE FkType = -1;") > 0 Then
            ' The COUNT check above means this lookup runs only when some task still has FkType =
            ' -1. The first returned row with CodeType 'log' supplies both ids. If no such
            ' sub-type exists, Rows(0) throws because the row collection is empty.
            Dim DataSousType As DataRow = G_DBConnection.GetDataTable("SELECT PkSousType AS FKSousType, FkType AS FKType FROM TachesSousType WHERE CodeType = 'log'", False).Rows(0)
            ' Every task with FkType = -1 receives the log type and sub-type, so a second run
            ' finds no such task and skips this block.
            G_DBConnection.Update("Taches", New Dictionary(Of String, String) From {{"FkType", CStr(DataSousType("FKType"))}, {"FkSousType", CStr(DataSousType("FKSousType"))}}, "FkType = -1", False)
        End If

    End Sub
    ''' <summary>
    ''' Step 26 consists only of its Zenmelia part.
    ''' </summary>
    Private Sub Changement_1_14_26()
        ChangementZenmelia_1_14_26()
    End Sub
End Module
