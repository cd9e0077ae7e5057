Partial Public Module Changement_1_15

    ''' <summary>
    ''' The level is written only after both steps return. If either throws, SubUpdate keeps its
    ''' previous value.
    ''' </summary>
    Private Sub Changement_1_15_45()
        ' Of the two steps only the Zenmelia one has statements at this level. The Ixmelix body
        ' below is empty, so every change for level 45 comes from ChangementZenmelia_1_15_45.
        ChangementZenmelia_1_15_45()
        ' It is called even though its body is empty, which keeps the same two-call shape as
        ' Changement_1_15_50.
        ChangementIxmelix_1_15_45()

        ' The UPDATE has no WHERE clause, so every Licences row gets SubUpdate 50. That value
        ' matches the suffix of Changement_1_15_50 further down, which moves the level on to 55.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 50;")
    End Sub

    ''' <summary>
    ''' This method has no statements, so the call from Changement_1_15_45 returns without touching
    ''' the database.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_45()

    End Sub

    ''' <summary>
    ''' Applies the level-45 changes in a fixed sequence: two report definitions for "nanr", a new
    ''' CieDetails flag, the billing task template and subtype name, the CommProp and
    ''' HabiEmplacements columns, and finally the text of the SP_V_DetailsEmplacement procedure. The
    ''' procedure's default field list reads HE.RoofMat through HE.UndestructableGlass, so it
    ''' depends on the HabiEmplacements columns added just before it. The template insert and the
    ''' rename each check the current data first, so running this method a second time still leaves
    ''' one template and the same two names.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_45()
        ' Holds the id of the subtype whose CodeType is 'Facturation'. Because it is an Integer,
        ' it is concatenated into three statements below without quotes; with id 7 the count query
        ' ends in "WHERE FKSousType = 7".
        Dim PkSousType As Integer
        ' Holds the INSERT text, which is built only when no template exists yet for the subtype.
        Dim Requete As String
        ' Maps a column name to its new value for G_DBConnection.Update. It is created only when
        ' the French name still differs from "Facturé?".
        Dim dicoUpdate As Dictionary(Of String, String)

        ' TRIM drops the stray space when the first or last name is empty. If either part is NULL,
        ' CONCAT gives NULL for the whole name, and Tel is NULL as soon as one phone number is
        ' NULL.
        UpdateRapportTable.UpdateTable("nanr", _
                           "P.FKFicheClient,
MD.CodeModule AS Module,
TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert,
CI.NomCourtFR  AS CI_NomCourtFR,
CI.NomCourtEN  AS CI_NomCourtEN,
M.CodeFR  AS M_CodeFR,
M.CodeEN  AS M_CodeEN,
P.NoPolice,
P.PoliceNum,
P.DateEffective,
P.DateEcheance,
CL.DescCourtFR  AS CL_DescCourtFR,
CL.DescCourtEN  AS CL_DescCourtEN,
`M`.`TextFR` AS `M_TextFR`,
`M`.`TextEN` AS `M_TextEN`,
PrimeTotal AS Prime,
Solde AS Solde,
CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel,
E.CodeUtil,
CONCAT(E.Prenom,' ',E.Nom) AS E_Nom",
                           UpdateRapportCol.SelectColumns)
        ' The footer keeps the same 21 aliases in the same order as the select list above. Only
        ' Prime and Solde are summed; every other column is an empty string.
        UpdateRapportTable.UpdateTable("nanr", _
                        "'' AS FKFicheClient,
'' AS Module,
'' AS Cli_Nom,
'' AS Cli_NomInvert,
'' AS CI_NomCourtFR,
'' AS CI_NomCourtEN,
'' AS M_CodeFR,
'' AS M_CodeEN,
'' AS NoPolice,
'' AS PoliceNum,
'' AS DateEffective,
'' AS DateEcheance,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS M_TextFR,
'' AS M_TextEN,
SUM(PrimeTotal) AS Prime,
SUM(Solde) AS Solde,
'' AS Tel,
'' AS CodeUtil,
'' AS E_Nom",
                        UpdateRapportCol.FooterSum)
        ' Existing CieDetails rows receive the default 0 when the column is added.
        G_DBConnection.AddColumnToTable("CieDetails", "CreerTacheSurPropo", "ALTER TABLE `CieDetails` ADD COLUMN `CreerTacheSurPropo` TINYINT(1) DEFAULT 0 NULL AFTER `IncCommissionPayable`;", True)

        ' Both the template insert and the rename below key on this id, so a subtype with CodeType
        ' 'Facturation' has to exist beforehand.
        PkSousType = CInt(G_DBConnection.GetDataScalar("SELECT PkSousType FROM TachesSousType WHERE CodeType = 'Facturation';"))
        ' The count check lets this step run again without inserting a second template for the
        ' subtype.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM TachesPregenere WHERE FKSousType = " & PkSousType) = 0 Then
            ' The row links the template to the subtype through FKSousType, and every column of
            ' TachesPregenere not listed here takes its default. The markers {0}, {1} and {2} are
            ' stored literally, and nothing in this method fills them in. With PkSousType 7, the
            ' VALUES part starts with "(7,'Assurez vous".
            Requete = "INSERT INTO `TachesPregenere` (`FKSousType`,`TextFR`,`TextEN`,`SujetFR`,`SujetEN`)
VALUES (" & PkSousType & ",'Assurez vous que la police {2} a bel et bien été facturé.','Make sure that the policy {2} was billed.','Proposition C{0}P{1}','Proposition C{0}P{1}')"
            ' This runs once per subtype: after the insert the count is 1, so a later run skips
            ' the branch.
            G_DBConnection.ExecuteNonQueryDistant(Requete)
        End If
        ' Only the French name is compared. When it already reads "Facturé?", neither name is
        ' rewritten.
        If G_DBConnection.GetDataScalar("SELECT NomSousTypeFR FROM TachesSousType WHERE PkSousType = " & PkSousType) <> "Facturé?" Then
            ' A fresh dictionary is made on each run. Each key names a TachesSousType column and
            ' each value is that column's new text.
            dicoUpdate = New Dictionary(Of String, String)()
            ' The French and English names are set as a pair in one update. Dictionary.Add throws
            ' on a repeated key, so each column can appear only once.
            dicoUpdate.Add("NomSousTypeFR", "Facturé?")
            dicoUpdate.Add("NomSousTypeEN", "Billed?")
            ' The filter is built from the same integer id, for example "PkSousType = 7", so only
            ' the 'Facturation' subtype row is targeted.
            G_DBConnection.Update("TachesSousType", dicoUpdate, "PkSousType = " & PkSousType, False)
        End If

        ' Only ExploitationDepuis is given as the column name to look for; the other thirteen
        ' columns come from the same statement.
        G_DBConnection.AddColumnToTable("CommProp", "ExploitationDepuis", "ALTER TABLE `CommProp`" & vbCrLf & _
                                        " ADD COLUMN `ExploitationDepuis` INT(4) NULL AFTER `CoteGCR`," & vbCrLf & _
                                        " ADD COLUMN `ExpAnterieur` INT(4) NULL AFTER `ExploitationDepuis`," & vbCrLf & _
                                        " ADD COLUMN `NbEmpTempPlein` INT(11) NULL AFTER `ExpAnterieur`," & vbCrLf & _
                                        " ADD COLUMN `NbEmpTempPartiel` INT(11) NULL AFTER `NbEmpTempPlein`," & vbCrLf & _
                                        " ADD COLUMN `EmpCouvCSST` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NbEmpTempPartiel`," & vbCrLf & _
                                        " ADD COLUMN `RecetteAnnuel` INT(11) NULL AFTER `EmpCouvCSST`," & vbCrLf & _
                                        " ADD COLUMN `PourSousTrait` INT(3) NULL AFTER `RecetteAnnuel`," & vbCrLf & _
                                        " ADD COLUMN `PourCanada` INT(3) NULL AFTER `PourSousTrait`," & vbCrLf & _
                                        " ADD COLUMN `PourUS` INT(3) NULL AFTER `PourCanada`," & vbCrLf & _
                                        " ADD COLUMN `PourEtrange` INT(3) NULL AFTER `PourUS`," & vbCrLf & _
                                        " ADD COLUMN `PourWeb` INT(3) NULL AFTER `PourEtrange`," & vbCrLf & _
                                        " ADD COLUMN `MassSalAnnuel` INT(11) NULL AFTER `PourWeb`," & vbCrLf & _
                                        " ADD COLUMN `RespVentAlcool` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `MassSalAnnuel`," & vbCrLf & _
                                        " ADD COLUMN `RemarqueRespCivil` TEXT CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RespVentAlcool`;", True)

        ' RoofMat has no AFTER and lands at the end of the table; the other eight columns follow
        ' it in order.
        G_DBConnection.AddColumnToTable("HabiEmplacements", "RoofMat", "ALTER TABLE `HabiEmplacements`" & vbCrLf & _
                                        "  ADD COLUMN `RoofMat` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL," & vbCrLf & _
                                        "  ADD COLUMN `RoofTile` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RoofMat`," & vbCrLf & _
                                        "  ADD COLUMN `SolMat` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `RoofTile`," & vbCrLf & _
                                        "  ADD COLUMN `SousSol` VARCHAR(50) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SolMat`," & vbCrLf & _
                                        "  ADD COLUMN `PlomberieMat` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `SousSol`," & vbCrLf & _
                                        "  ADD COLUMN `CatExtincteur` VARCHAR(255) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PlomberieMat`," & vbCrLf & _
                                        "  ADD COLUMN `PeneDormant` VARCHAR(75) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `CatExtincteur`," & vbCrLf & _
                                        "  ADD COLUMN `ReinforcedWindow` VARCHAR(75) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PeneDormant`," & vbCrLf & _
                                        "  ADD COLUMN `UndestructableGlass` VARCHAR(75) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `ReinforcedWindow`;", True)

        ' Routine gathers the type, parameter list and body of the procedure as text. Within this
        ' method it only reaches AddToDictio, so no CREATE PROCEDURE statement runs here.
        Dim Routine As Routine = Nothing
        Routine.ChangeTab = False
        ' In the default field list, each Y/N pair of flags becomes two 'X' markers plus a French
        ' and an English answer. With LiquideInflamableY = 1 the text is 'Oui'/'Yes'; with only
        ' LiquideInflamableN = 1 it is 'Non'/'No'; with both 0 or NULL it is an empty string.
        ' HE_NbEtage drops the decimal for whole values, so 2.0 shows as 2 and 2.46 shows as 2.5.
        Routine.RoutineType = E_RoutineType.StoredProc
        ' Arguments are pasted raw in the order select list, FROM, pWhere, pGroup, pOrder, which
        ' is not their declaration order, so each must carry its own keyword. A NULL argument
        ' makes CONCAT return NULL and PREPARE then fails, so callers pass empty strings instead.
        ' A blank or all-space pChamps selects the default field list.
        Routine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Doubled quotes inside this VB literal reach MySQL as single double-quote characters, so
        ' the procedure's own string literals are double-quoted.
        Routine.RoutineDefinition = "BEGIN 
	DECLARE pRequete TEXT; 
	DECLARE pChampsDefault TEXT; 
	 
	SET pChampsDefault = ""`HE`.`PKHabiEmplacements` AS `HE_PKHabiEmplacements`, 
  `HE`.`FKFicheClient` AS `HE_FKFicheClient`, 
  `HE`.`NoClient` AS `HE_NoClient`, 
  IF(HE.LiquideInflamableN,'X','') AS HE_EntrepotInflamNX,
  IF(HE.LiquideInflamableY,'X','') AS HE_EntrepotInflamYX,
  IF(HE.LiquideInflamableY,'Oui',IF(HE.LiquideInflamableN,'Non','')) AS HE_EntrepotInfTextFR,
  IF(HE.LiquideInflamableY,'Yes',IF(HE.LiquideInflamableN,'No','')) AS HE_EntrepotInfTextEN,
  HE.LiquideInflamableComment AS HE_HE_EntrepotInflamComment,
  IF(HE.SoudureN,'X','') AS HE_SoudureNX,
  IF(HE.SoudureY,'X','') AS HE_SoudureYX,
  IF(HE.SoudureY,'Oui',IF(HE.SoudureN,'Non','')) AS HE_SoudureTextFR,
  IF(HE.SoudureY,'Yes',IF(HE.SoudureN,'No','')) AS HE_SoudureTextEN,
  IF(HE.ServerFoodN,'X','') AS HE_ServerFoodNX,
  IF(HE.ServerFoodY,'X','') AS HE_ServerFoodYX,
  IF(HE.ServerFoodY,'Oui',IF(HE.ServerFoodN,'Non','')) AS HE_ServerFoodTextFR,
  IF(HE.ServerFoodY,'Yes',IF(HE.ServerFoodN,'No','')) AS HE_ServerFoodTextEN,
  HE.UtilisationPour AS HE_PourUtilisation,
  HE.RisqueEnvironantFront AS HE_RisqueEnvironantFront,
  HE.RisqueEnvironantBack AS HE_RisqueEnvironantBack,
  HE.RisqueEnvironantLeft AS HE_RisqueEnvironantLeft,
  HE.RisqueEnvironantRight AS HE_RisqueEnvironantRight,
  `HE`.`NoPolice` AS `HE_NoPolice`, 
  `HE`.`NoEmplacement` AS `HE_NoEmplacement`, 
  `HE`.`Rue` AS `HE_Rue`, 
  `HE`.`Ville` AS `HE_Ville`, 
  `HE`.`CPostal` AS `HE_CPostal`, 
  `HE`.`Province` AS `HE_Province`, 
  `HE`.`CodeMuni` AS `HE_CodeMuni`, 
  `HE`.`Territoire` AS `HE_Territoire`, 
  `HE`.`CodeFormule` AS `HE_CodeFormule`, 
  `HE`.`DescrFormule` AS `HE_DescrFormule`, 
  `HE`.`NoFormule` AS `HE_NoFormule`, 
  `HE`.`CodeParc` AS `HE_CodeParc`, 
  `HE`.`CodeRevetement` AS `HE_CodeRevetement`, 
  `HE`.`DescrRevetement` AS `HE_DescrRevetement`, 
  `HE`.`AnneeConst` AS `HE_AnneeConst`, 
  `HE`.`AnneeOccDepuis` AS `HE_AnneeOccDepuis`, 
  `HE`.`CodeBatiment` AS `HE_CodeBatiment`, 
  `HE`.`DescrBatiment` AS `HE_DescrBatiment`, 
  `HE`.`CodeAffectation` AS `HE_CodeAffectation`, 
  `HE`.`DescrAffectation` AS `HE_DescrAffectation`, 
  `HE`.`CodeBF` AS `HE_CodeBF`, 
  `HE`.`DescrBF` AS `HE_DescrBF`, 
  `HE`.`NbFamille` AS `HE_NbFamille`, 
  `HE`.`CodePompier` AS `HE_CodePompier`, 
  `HE`.`DescrPompier` AS `HE_DescrPompier`, 
  `HE`.`CodeIncendie` AS `HE_CodeIncendie`, 
  `HE`.`DescrIncendie` AS `HE_DescrIncendie`, 
  `HE`.`CodeVoleur` AS `HE_CodeVoleur`, 
  `HE`.`DescrVoleur` AS `HE_DescrVoleur`, 
  `HE`.`CodeExtincteur` AS `HE_CodeExtincteur`, 
  `HE`.`DescrExtincteur` AS `HE_DescrExtincteur`, 
  `HE`.`CodeDetecteur` AS `HE_CodeDetecteur`, 
  `HE`.`DescrDetecteur` AS `HE_DescrDetecteur`, 
  `HE`.`Extincteur` AS `HE_Extincteur`, 
  `HE`.`NbDetecteur` AS `HE_NbDetecteur`, 
  `HE`.`AutreSecurite` AS `HE_AutreSecurite`, 
  if(round(`HE`.`NbEtage`,0)=`HE`.`NbEtage`,ROUND(`HE`.`NbEtage`,0),round(`HE`.`NbEtage`,1)) AS `HE_NbEtage`, 
  `HE`.`RenovElectricite` AS `HE_RenovElectricite`, 
  `HE`.`RenovPlomberie` AS `HE_RenovPlomberie`, 
  `HE`.`RenovChauffage` AS `HE_RenovChauffage`, 
  `HE`.`RenovToiture` AS `HE_RenovToiture`, 
  `HE`.`CodeChauffPrinc` AS `HE_CodeChauffPrinc`, 
  `HE`.`DescrChauffPrinc` AS `HE_DescrChauffPrinc`, 
  `HE`.`CodeEnergiePrinc` AS `HE_CodeEnergiePrinc`, 
  `HE`.`DescrEnergiePrinc` AS `HE_DescrEnergiePrinc`, 
  `HE`.`ChauffPrincInstPro` AS `HE_ChauffPrincInstPro`, 
  `HE`.`CodeChauffSec` AS `HE_CodeChauffSec`, 
  `HE`.`DescrChauffSec` AS `HE_DescrChauffSec`, 
  `HE`.`CodeEnergieSec` AS `HE_CodeEnergieSec`, 
  `HE`.`DescrEnergieSec` AS `HE_DescrEnergieSec`, 
  `HE`.`ChauffSecInstPro` AS `HE_ChauffSecInstPro`, 
  `HE`.`CombInstPro` AS `HE_CombInstPro`, 
  `HE`.`CombQuestJoint` AS `HE_CombQuestJoint`, 
  `HE`.`CombApprUCL` AS `HE_CombApprUCL`, 
  `HE`.`ReservoirTypeCode` AS `HE_ReservoirTypeCode`, 
  `HE`.`ReservoirType` AS `HE_ReservoirType`, 
  `HE`.`ReservoirAns` AS `HE_ReservoirAns`, 
  `HE`.`ChauffRemarque` AS `HE_ChauffRemarque`, 
  `HE`.`CodeSecurite` AS `HE_CodeSecurite`, 
  `HE`.`DescrSecurite` AS `HE_DescrSecurite`, 
  `HE`.`CodeAmperage` AS `HE_CodeAmperage`, 
  `HE`.`DescrAmperage` AS `HE_DescrAmperage`, 
  `HE`.`NbBatiment` AS `HE_NbBatiment`, 
  `HE`.`Source` AS `HE_Source`, 
  `HE`.`Regime` AS `HE_Regime`, 
  `HE`.`Franchise` AS `HE_Franchise`, 
  `HE`.`MontantGlobal` AS `HE_MontantGlobal`, 
  `HE`.`Batiment` AS `HE_Batiment`, 
  `HE`.`ValNeufBatiment` AS `HE_ValNeufBatiment`, 
  `HE`.`Dependance` AS `HE_Dependance`, 
  `HE`.`Contenu` AS `HE_Contenu`, 
  `HE`.`ValNeufContenu` AS `HE_ValNeufContenu`, 
  `HE`.`FraisSubsistance` AS `HE_FraisSubsistance`, 
  `HE`.`RespCivile` AS `HE_RespCivile`, 
  `HE`.`FraisMedicaux` AS `HE_FraisMedicaux`, 
  `HE`.`DommagesMateriel` AS `HE_DommagesMateriel`, 
  `HE`.`Prime` AS `HE_Prime`, 
  `HE`.`Surface` AS `HE_Surface`, 
  `HE`.`UniteSurface` AS `HE_UniteSurface`, 
  `HE`.`CategorieMaison` AS `HE_CategorieMaison`, 
  `HE`.`CoutBase` AS `HE_CoutBase`, 
  `HE`.`Amenagement` AS `HE_Amenagement`, 
  `HE`.`Ajustement` AS `HE_Ajustement`, 
  `HE`.`TotalEvaluation` AS `HE_TotalEvaluation`, 
  `HE`.`CoutRemplacement` AS `HE_CoutRemplacement`, 
  `HE`.`CkEnleveDebris` AS `HE_CkEnleveDebris`, 
  `HE`.`EnleveDebris` AS `HE_EnleveDebris`, 
  `HE`.`DateEvaluation` AS `HE_DateEvaluation`, 
  `HE`.`EvaluerPar` AS `HE_EvaluerPar`, 
  `HE`.`BoeckhInclus` AS `HE_BoeckhInclus`, 
  `HE`.`CommentEval` AS `HE_CommentEval`, 
  `HE`.`EvalJointe` AS `HE_EvalJointe`, 
  `HE`.`ProfondeurPiscine` AS `HE_ProfondeurPiscine`, 
  `HE`.`LoueTiers` AS `HE_LoueTiers`, 
  `HE`.`NbPieceLoue` AS `HE_NbPieceLoue`, 
  `HE`.`NbFamilleResp` AS `HE_NbFamilleResp`, 
  `HE`.`NbEnfantGarderie` AS `HE_NbEnfantGarderie`, 
  `HE`.`NbAnimaux` AS `HE_NbAnimaux`, 
  `HE`.`ResBienSup` AS `HE_ResBienSup`, 
  `HE`.`Embarcation` AS `HE_Embarcation`, 
  `HE`.`NbLogement` AS `HE_NbLogement`, 
  `HE`.`UsageComOccas` AS `HE_UsageComOccas`, 
  `HE`.`CommerceDansLieu` AS `HE_CommerceDansLieu`, 
  `HE`.`ActiviteProf` AS `HE_ActiviteProf`, 
  `HE`.`AssureAdd` AS `HE_AssureAdd`, 
  `HE`.`BatConstruction` AS `HE_BatConstruction`, 
  `HE`.`AutreRespCivile` AS `HE_AutreRespCivile`, 
  `HE`.`NbDomestique` AS `HE_NbDomestique`, 
  `HE`.`NbDomestInt` AS `HE_NbDomestInt`, 
  `HE`.`NbDomestExt` AS `HE_NbDomestExt`, 
  `HE`.`NbChauffeur` AS `HE_NbChauffeur`, 
  `HE`.`NbDomestOccas` AS `HE_NbDomestOccas`, 
  `HE`.`RemTarification` AS `HE_RemTarification`, 
  `HE`.`RemRespCivile` AS `HE_RemRespCivile`, 
  `HE`.`RemFlottante` AS `HE_RemFlottante`, 
  `HE`.`RemBateau` AS `HE_RemBateau`, 
  `HE`.`RemSinistre` AS `HE_RemSinistre`, 
  `HE`.`NbLogis` AS `HE_NbLogis`, 
  `HE`.`Avenant` AS `HE_Avenant`, 
  `HE`.`CodeOccPar` AS `HE_CodeOccPar`, 
  `HE`.`OccPar` AS `HE_OccPar`, 
  `HE`.`CodeFumeur` AS `HE_CodeFumeur`, 
  `HE`.`Fumeur` AS `HE_Fumeur`, 
  `HE`.`CCredit` AS `HE_CCredit`, 
  `HE`.`PrimeRistourne` AS `HE_PrimeRistourne`, 
  `HE`.`PrimePage` AS `HE_PrimePage`, 
  `HE`.`PrimeTotale` AS `HE_PrimeTotale`, 
  `HE`.`Objet` AS `HE_Objet`, 
  `HE`.`DateEffPolice` AS `HE_DateEffPolice`, 
  `HE`.`DlDate` AS `HE_DlDate`, 
  `HE`.`DlSequence` AS `HE_DlSequence`, 
  `HE`.`actif` AS `HE_actif`, 
  `HE`.`DlRmk` AS `HE_DlRmk`, 
  `HE`.`DateInspection` AS `HE_DateInspection`, 
  `HE`.`ExtincteurAuto` AS `HE_ExtincteurAuto`, 
  HE.RoofMat AS HE_RoofMat,
  HE.RoofTile AS HE_RoofTile,
  HE.SolMat AS HE_SolMat,
  HE.SousSol AS HE_SousSol,
  HE.PlomberieMat AS HE_PlomberieMat,
  HE.CatExtincteur AS HE_CatExtincteur,
  YNP.DescFR AS HE_PeneDormantFR,
  YNP.DescEN AS HE_PeneDormantEN,
  YNR.DescFR AS HE_ReinforcedWindowFR,
  YNR.DescEN AS HE_ReinforcedWindowEN,
  YNU.DescFR AS HE_UndestructableGlassFR,
  YNU.DescEN AS HE_UndestructableGlassEN,
  (SELECT  
    GROUP_CONCAT(`HB`.`Description` SEPARATOR ' / ') AS `GROUP_CONCAT(``HB``.``DESCRIPTION`` SEPARATOR ' / ')`  
  FROM 
    `HabiAvenants` `HB`  
  WHERE ((`HB`.`FKFicheClient` = `HE`.`FKFicheClient`)  
      AND (`HB`.`NoPolice` = `HE`.`NoPolice`)  
      AND (`HB`.`NoEmplacement` = `HE`.`NoEmplacement`)  
      AND (`HE`.`DlSequence` = `HB`.`DlSequence`))  
  GROUP BY `HB`.`FKFicheClient`) AS `HE_Faqs`, 
  (SELECT  
    COUNT(*)  
  FROM 
    `HabiEmplacements` AS `H`  
  WHERE `H`.`FKFicheClient` = `HE`.`FKFicheClient`  
      AND `H`.`NoPolice` = `HE`.`NoPolice`  
      AND `HE`.`DlSequence` = `H`.`DlSequence`)  AS HE_NbEmplacement,
  HC.CrNom AS HC_NomCreancier, 
  IFNULL(HC.CrRue,'') AS HC_RueCreancier, 
  IFNULL(HC.CrVille,'') AS HC_VilleProvCreancier, 
  IFNULL(HC.CrCPostal,'') AS HC_CodePostalCreancier ""; 
	 
	SET pRequete = ""FROM `HabiEmplacements` `HE` 
			LEFT JOIN HabiCreanciers AS HC 
			  ON HC.FKFicheClient = HE.FKFicheClient 
			  AND HC.NoPolice = HE.NoPolice 
			  AND HC.DLSequence = HE.DLSequence 
			  AND HC.NoCreancier = 1 
			  AND HC.NoEmplacement = HE.NoEmplacement 
			LEFT JOIN EvrorenPublic.CodeNonCSIO AS YNP
			  ON YNP.Code = HE.PeneDormant
			  AND YNP.Groupe = 'YN'
			LEFT JOIN EvrorenPublic.CodeNonCSIO AS YNR
			  ON YNR.Code = HE.ReinforcedWindow
			  AND YNR.Groupe = 'YN'
			LEFT JOIN EvrorenPublic.CodeNonCSIO AS YNU
			  ON YNU.Code = HE.UndestructableGlass
			  AND YNU.Groupe = 'YN'""; 
	 
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
          END IF; 
           
          PREPARE stmt FROM @pRequete; 
	  EXECUTE stmt; 
END"
        ' The creditor join keeps only creditor number 1. IFNULL turns a missing street, city or
        ' postal code into an empty string, but HC_NomCreancier stays NULL when there is no
        ' creditor. Each YN join reads a French and an English label from the public code table
        ' and gives NULL when the code is absent. HE_Faqs joins the matching riders with ' / ',
        ' and HE_NbEmplacement counts the locations that share the client, policy and DlSequence.
        ' The definition is stored under the key SP_V_DetailsEmplacement.
        AddToDictio("SP_V_DetailsEmplacement", Routine)

    End Sub

    ''' <summary>
    ''' Same order as above: the changes run first, then SubUpdate moves to 55.
    ''' </summary>
    Private Sub Changement_1_15_50()
        ' The Zenmelia step runs first and the Ixmelix step second, as at level 45.
        ' ChangementIxmelix_1_15_50 below has no statements.
        ChangementZenmelia_1_15_50()
        ChangementIxmelix_1_15_50()

        ' There is again no WHERE clause, so every Licences row moves to 55 at once, one step past
        ' the 50 written by Changement_1_15_45.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 55;")
    End Sub

    ''' <summary>
    ''' This body is empty, so the call adds nothing to level 50.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_50()

    End Sub

End Module
