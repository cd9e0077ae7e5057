Partial Public Class cFusion

#Region "Donnees Des Incendies"

    Private Shared Sub GetFusionHabiEmplacement(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer,
                                                ByVal EmpNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String, ByVal user As cEmployee,
                                                ByRef FusionedData As Dictionary(Of String, String),
                                                ByRef Champ As String)
        Dim Where As String
        ' Champ is placed inside IN (...) exactly as given, so it must hold quoted names separated
        ' by commas, for example '@A@','@B@'. A blank or whitespace-only Champ leaves the filter
        ' empty, so every field defined for the table is loaded.
        If Champ.Trim <> "" Then Where = "AND ChampName IN (" & Champ & ")" Else Where = ""
        ' Each row links a merge field (ChampName) to a source column name for each language. The
        ' column is Display_ followed by the language code. The lookups below need both of these
        ' columns to exist.
        Dim dtDonneesCol As DataTable = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName " &
                                                                    "WHERE TableName = 'FusionHabiEmplacement' " & Where, False)
        Dim EquipmeNo As Integer
        ' The query prepares display-ready text so the merge can copy values as they are. Checkbox
        ' columns hold "X" or an empty string, and each ...Val column holds its number only when
        ' that number is greater than zero. In the Yx/Nx pairs, a NULL or 0 flag goes to the N
        ' side: CodePompier 2 gives Yx "X" and Nx "", while CodePompier NULL gives Yx "" and Nx
        ' "X". HE.* comes last, so fields can also name raw HabiEmplacements columns next to the
        ' computed aliases.
        Dim dtFusionHabiEmplacement As DataTable = G_DBConnection.GetDataTable("SELECT fctDateFormat(DateEffPolice) AS DateEffPolice_formated, " &
                                                                               "fctDateFormat(DateEvaluation) AS DateEvaluation_formated, " &
                                                                               "CAST(IF( CodeAffectation = '1' ,'X','')AS CHAR) AS CodeAffectation1, " &
                                                                               "CAST(IF( CodeAffectation = '2' ,'X','')AS CHAR) AS CodeAffectation2, " &
                                                                               "CAST(IF( CodeAffectation = '3' ,'X','')AS CHAR) AS CodeAffectation3, " &
                                                                               "CAST(IF( CodeAffectation = '4' ,'X','')AS CHAR) AS CodeAffectation4, " &
                                                                               "CAST(IF( CodeAffectation = '8' ,'X','')AS CHAR) AS CodeAffectation8, " &
                                                                               "CAST(IF( CodeAffectation = '7' ,'X','')AS CHAR) AS CodeAffectation7, " &
                                                                               "CAST(IF( CodeAffectation = 'A' ,'X','')AS CHAR) AS CodeAffectationA, " &
                                                                               "IF(ROUND(`HE`.`NbEtage`,0)=`HE`.`NbEtage`,ROUND(`HE`.`NbEtage`,0),ROUND(`HE`.`NbEtage`,1)) AS `HE_NbEtage`, " &
                                                                               "IF(CodeRevetement = 'F' , 'X','') AS Constr1x, " &
                                                                               "IF(CodeRevetement = 'B' , 'X','') AS Constr2x, " &
                                                                               "IF(CodeRevetement = 'M' , 'X','') AS Constr3x, " &
                                                                               "IF(CodeRevetement = 'X' , 'X','') AS Constr4x, " &
                                                                               "IF(CodeBatiment = 'DX' , 'X','') AS Appart1x, " &
                                                                               "IF(CodeBatiment = 'TX' , 'X','') AS Appart2x, " &
                                                                               "IF(CodeBatiment = 'MX' , 'X','') AS Appart3x, " &
                                                                               "IF(CodeBatiment IN ('DT','CO','DW'), 'X','') AS Batiment1x, " &
                                                                               "IF(CodeBatiment = 'SD' , 'X','') AS Batiment2x, " &
                                                                               "IF(CodeBatiment = 'TH', 'X','') AS Batiment3x, " &
                                                                               "IF(CodeBatiment = 'RH', 'X','') AS Batiment4x, " &
                                                                               "IF(CodeBatiment = 'MH', 'X','') AS Batiment5x, " &
                                                                               "IF(IFNULL(CodeBatiment,'') NOT IN ('DX', 'TX', 'MX', 'DT', 'CO', 'DW', 'TH', 'RH', 'MH'),DescrBatiment,'') AS AutreBatimentDesc, " &
                                                                               "IF(CodeBF = '1' OR CodeBF = '2', 'X','') AS CodeBFx, " &
                                                                               "IF(CodePompier <> 0 AND NOT CodePompier IS NULL, 'X','') AS CodePompierYx, " &
                                                                               "IF(CodePompier <> 0 AND NOT CodePompier IS NULL, '','X') AS CodePompierNx, " &
                                                                               "IF(CodeIncendie <> 0 AND NOT CodeIncendie IS NULL, 'X','') AS CodeIncendieYx, " &
                                                                               "IF(CodeIncendie <> 0 AND NOT CodeIncendie IS NULL, '','X') AS CodeIncendieNx, " &
                                                                               "IF(CodeIncendie = 1 OR CodeIncendie = 2, 'X','') AS CodeIncendie12x, " &
                                                                               "IF(CodeIncendie = 3 OR CodeIncendie = 4, 'X','') AS CodeIncendie34x, " &
                                                                               "IF(CodeVoleur <> 0 AND NOT CodeVoleur IS NULL, 'X','') AS CodeVoleurYx, " &
                                                                               "IF(CodeVoleur <> 0 AND NOT CodeVoleur IS NULL, '','X') AS CodeVoleurNx, " &
                                                                               "IF(CodeVoleur = 1 OR CodeVoleur = 2, 'X','') AS CodeVoleur12x, " &
                                                                               "IF(CodeVoleur = 3 OR CodeVoleur = 4, 'X','') AS CodeVoleur34x, " &
                                                                               "IF(ExtincteurAuto <> 0 AND NOT ExtincteurAuto IS NULL, 'X','') AS ExtincteurAutoYx, " &
                                                                               "IF(ExtincteurAuto <> 0 AND NOT ExtincteurAuto IS NULL, '','X') AS ExtincteurAutoNx, " &
                                                                               "IF(NbDetecteur <> 0 AND NOT NbDetecteur IS NULL, 'X','') AS NbDetecteurYx, " &
                                                                               "IF(NbDetecteur <> 0 AND NOT NbDetecteur IS NULL, '','X') AS NbDetecteurNx, " &
                                                                               "SUBSTRING(RenovElectricite,2) AS RenovElectriciteAn, " &
                                                                               "SUBSTRING(RenovChauffage,2) AS RenovChauffageAn, " &
                                                                               "SUBSTRING(RenovPlomberie,2) AS RenovPlomberieAn, " &
                                                                               "SUBSTRING(RenovToiture,2) AS RenovToitureAn, " &
                                                                               "IF(SUBSTRING(RenovElectricite,1,1) = 'C','X','') AS RenovElectriciteCx, " &
                                                                               "IF(SUBSTRING(RenovElectricite,1,1) = 'P','X','') AS RenovElectricitePx, " &
                                                                               "IF(SUBSTRING(RenovChauffage,1,1) = 'C','X','') AS RenovChauffageCx, " &
                                                                               "IF(SUBSTRING(RenovChauffage,1,1) = 'P','X','') AS RenovChauffagePx, " &
                                                                               "IF(SUBSTRING(RenovPlomberie,1,1) = 'C','X','') AS RenovPlomberieCx, " &
                                                                               "IF(SUBSTRING(RenovPlomberie,1,1) = 'P','X','') AS RenovPlomberiePx, " &
                                                                               "IF(SUBSTRING(RenovToiture,1,1) = 'C','X','') AS RenovToitureCx, " &
                                                                               "IF(SUBSTRING(RenovToiture,1,1) = 'P','X','') AS RenovToiturePx, " &
                                                                               "IF(CodeChauffPrinc = 'F', DescrChauffPrinc ,IF(CodeChauffSec = 'F' ,DescrChauffSec,'')) AS ChaufCentEx, " &
                                                                               "IF(CodeChauffPrinc = 'F', DescrChauffPrinc ,'') AS ChaufCentPx, " &
                                                                               "IF(CodeChauffSec = 'F', DescrChauffSec,'') AS ChaufCentAx, " &
                                                                               "IF(CodeChauffPrinc = 'G', DescrChauffPrinc ,IF(CodeChauffSec = 'G' ,DescrChauffSec,'')) AS ChaufBiAvBoisEx, " &
                                                                               "IF(CodeChauffPrinc = 'G', DescrChauffPrinc ,'') AS ChaufBiAvBoisPx, " &
                                                                               "IF(CodeChauffSec = 'G', DescrChauffSec,'') AS ChaufBiAvBoisAx, " &
                                                                               "IF(CodeChauffPrinc = 'O', DescrChauffPrinc ,IF(CodeChauffSec = 'O' ,DescrChauffSec,'')) AS ChaufBiSansBoisEx, " &
                                                                               "IF(CodeChauffPrinc = 'O', DescrChauffPrinc ,'') AS ChaufBiSansBoisPx, " &
                                                                               "IF(CodeChauffSec = 'O', DescrChauffSec,'') AS ChaufBiSansBoisAx, " &
                                                                               "IF(CodeChauffPrinc = 'B', DescrChauffPrinc ,IF(CodeChauffSec = 'B' ,DescrChauffSec,'')) AS ChaufCentBoisEx, " &
                                                                               "IF(CodeChauffPrinc = 'B', DescrChauffPrinc ,'') AS ChaufCentBoisPx, " &
                                                                               "IF(CodeChauffSec = 'B', DescrChauffSec,'') AS ChaufCentBoisAx, " &
                                                                               "IF(CodeChauffPrinc = '4', DescrChauffPrinc ,IF(CodeChauffSec = '4' ,DescrChauffSec,'')) AS ChaufRadEEx, " &
                                                                               "IF(CodeChauffPrinc = '4', DescrChauffPrinc ,'') AS ChaufRadEPx, " &
                                                                               "IF(CodeChauffSec = '4', DescrChauffSec,'') AS ChaufRadEAx, " &
                                                                               "'' AS ChaufElectEEx, " &
                                                                               "IF(CodeChauffPrinc = 'E', DescrChauffPrinc ,'') AS ChaufElectEPx, " &
                                                                               "IF(CodeChauffSec = 'E', DescrChauffSec,'') AS ChaufElectEAx, " &
                                                                               "IF(CodeChauffPrinc = 'D', DescrChauffPrinc ,IF(CodeChauffSec = 'D' ,DescrChauffSec,'')) AS ChaufFoyerEEx, " &
                                                                               "IF(CodeChauffPrinc = 'D', DescrChauffPrinc ,'') AS ChaufFoyerEPx, " &
                                                                               "IF(CodeChauffSec = 'D', DescrChauffSec,'') AS ChaufFoyerEAx, " &
                                                                               "IF(ChauffPrincInstPro <> 0 AND NOT ChauffPrincInstPro IS NULL, 'X','') AS ChauffPrincInstProYx, " &
                                                                               "IF(ChauffPrincInstPro <> 0 AND NOT ChauffPrincInstPro IS NULL, '','X') AS ChauffPrincInstProNx, " &
                                                                               "IF(ChauffSecInstPro <> 0 AND NOT ChauffSecInstPro IS NULL, 'X','') AS ChauffSecInstProYx, " &
                                                                               "IF(ChauffSecInstPro <> 0 AND NOT ChauffSecInstPro IS NULL, '','X') AS ChauffSecInstProNx, " &
                                                                               "IF(CombInstPro <> 0 AND NOT CombInstPro IS NULL, 'X','') AS CombInstProYx, " &
                                                                               "IF(CombInstPro <> 0 AND NOT CombInstPro IS NULL, '','X') AS CombInstProNx, " &
                                                                               "IF(CombQuestJoint <> 0 AND NOT CombQuestJoint IS NULL, 'X','') AS CombQuestJointYx, " &
                                                                               "IF(CombQuestJoint <> 0 AND NOT CombQuestJoint IS NULL, '','X') AS CombQuestJointNx, " &
                                                                               "IF(CombApprUCL <> 0 AND NOT CombApprUCL IS NULL, 'X','') AS CombApprUCLYx, " &
                                                                               "IF(CombApprUCL <> 0 AND NOT CombApprUCL IS NULL, '','X') AS CombApprUCLNx, " &
                                                                               "IF(ReservoirTypeCode = 1,'X','') AS ReservoirTypeCode1x, " &
                                                                               "IF(ReservoirTypeCode = 2,'X','') AS ReservoirTypeCode2x, " &
                                                                               "IF(ReservoirTypeCode = 3,'X','') AS ReservoirTypeCode3x, " &
                                                                               "IF(ReservoirTypeCode = 4,'X','') AS ReservoirTypeCode4x, " &
                                                                               "IF(EvalJointe <> 0 AND NOT EvalJointe IS NULL, 'X','') AS EvalJointeYx, " &
                                                                               "IF(EvalJointe <> 0 AND NOT EvalJointe IS NULL, '','X') AS EvalJointeNx, " &
                                                                               "IF(LoueTiers <> 0 AND NOT LoueTiers IS NULL, 'X','') AS LoueTiersYx, " &
                                                                               "IF(LoueTiers <> 0 AND NOT LoueTiers IS NULL, '','X') AS LoueTiersNx, " &
                                                                               "'' AS Appart4x, " &
                                                                               "IF(NbPieceLoue <> 0 AND NOT NbPieceLoue IS NULL, 'X','') AS NbPieceLoueYx, " &
                                                                               "IF(NbPieceLoue <> 0 AND NOT NbPieceLoue IS NULL, '','X') AS NbPieceLoueNx, " &
                                                                               "CAST(IF(NbFamille > 0, NbFamille, '') AS CHAR) AS NbFamilleVal, " &
                                                                               "IF(NbFamille <> 0 AND NOT NbFamille IS NULL, 'X','') AS NbFamilleYx, " &
                                                                               "IF(NbFamille <> 0 AND NOT NbFamille IS NULL, '','X') AS NbFamilleNx, " &
                                                                               "IF(NbEnfantGarderie <> 0 AND NOT NbEnfantGarderie IS NULL, 'X','') AS NbEnfantGarderieYx, " &
                                                                               "IF(NbEnfantGarderie <> 0 AND NOT NbEnfantGarderie IS NULL, '','X') AS NbEnfantGarderieNx, " &
                                                                               "IF(NbAnimaux <> 0 AND NOT NbAnimaux IS NULL, 'X','') AS NbAnimauxYx, " &
                                                                               "IF(NbAnimaux <> 0 AND NOT NbAnimaux IS NULL, '','X') AS NbAnimauxNx, " &
                                                                               "CAST(IF(NbAnimaux > 0, NbAnimaux, '') AS CHAR) AS NbAnimauxVal, " &
                                                                               "IF(ResBienSup <> 0 AND NOT ResBienSup IS NULL, 'X','') AS ResBienSupYx, " &
                                                                               "IF(ResBienSup <> 0 AND NOT ResBienSup IS NULL, '','X') AS ResBienSupNx, " &
                                                                               "IF(Embarcation <> 0 AND NOT Embarcation IS NULL, 'X','') AS EmbarcationYx, " &
                                                                               "IF(Embarcation <> 0 AND NOT Embarcation IS NULL, '','X') AS EmbarcationNx, " &
                                                                               "'' AS EmbarcationDesc, " &
                                                                               "IF(UsageComOccas <> 0 AND NOT UsageComOccas IS NULL, 'X','') AS UsageComOccasYx, " &
                                                                               "IF(UsageComOccas <> 0 AND NOT UsageComOccas IS NULL, '','X') AS UsageComOccasNx, " &
                                                                               "'' AS UsageComOccasDesc, " &
                                                                               "IF(CommerceDansLieu <> 0 AND NOT CommerceDansLieu IS NULL, 'X','') AS CommerceDansLieuYx, " &
                                                                               "IF(CommerceDansLieu <> 0 AND NOT CommerceDansLieu IS NULL, '','X') AS CommerceDansLieuNx, " &
                                                                               "'' AS CommerceDansLieuDesc, " &
                                                                               "IF(ActiviteProf <> 0 AND NOT ActiviteProf IS NULL, 'X','') AS ActiviteProfYx, " &
                                                                               "IF(ActiviteProf <> 0 AND NOT ActiviteProf IS NULL, '','X') AS ActiviteProfNx, " &
                                                                               "'' AS ActiviteProfDesc, " &
                                                                               "IF(AssureAdd <> 0 AND NOT AssureAdd IS NULL, 'X','') AS AssureAddYx, " &
                                                                               "IF(AssureAdd <> 0 AND NOT AssureAdd IS NULL, '','X') AS AssureAddNx, " &
                                                                               "CAST(AssureAdd AS CHAR) AS AssureAddDesc, " &
                                                                               "IF(BatConstruction <> 0 AND NOT BatConstruction IS NULL, 'X','') AS BatConstructionYx, " &
                                                                               "IF(BatConstruction <> 0 AND NOT BatConstruction IS NULL, '','X') AS BatConstructionNx, " &
                                                                               "' VOIR MOT-A-MOT' AS IndemTxtFR, " &
                                                                               "' SEE WORDING' AS IndemTxtEN, " &
                                                                               "(G.TauxTaxe) / 100 * (IFNULL(PrimeTotale , 0)) AS MontantTaut, " &
                                                                               "(1 + (G.TauxTaxe) / 100) * (IFNULL(PrimeTotale , 0)) AS TotalPlusTaux, " &
                                                                               "CAST(IF(HE.NbDetecteur = 0, '', HE.NbDetecteur) AS CHAR) AS NbDetecteurVal, " &
                                                                               "CAST(IF(HE.ReservoirAns = 0, '', HE.ReservoirAns) AS CHAR) AS ReservoirAnsVal, " &
                                                                               "CAST(IF(NbPieceLoue > 0, NbPieceLoue, '') AS CHAR) AS NbPieceLoueVal, " &
                                                                               "CAST(IF(HE.Batiment > 0, HE.Batiment, '') AS CHAR) AS BatimentVal, " &
                                                                               "CAST(IF(HE.MontantGlobal > 0, HE.MontantGlobal, '') AS CHAR) AS MontantGlobalVal, " &
                                                                               "CAST(IF(HE.Dependance > 0, HE.Dependance, '') AS CHAR) AS DependanceVal, " &
                                                                               "CAST(IF(HE.Contenu > 0, HE.Contenu, '') AS CHAR) AS ContenuVal, " &
                                                                               "CAST(IF(HE.FraisSubsistance > 0, HE.FraisSubsistance, '') AS CHAR) AS FraisSubsistanceVal, " &
                                                                               "CAST(IF(HE.RespCivile > 0, HE.RespCivile, '') AS CHAR) AS RespCivileVal, " &
                                                                               "CAST(IF(HE.FraisMedicaux > 0, HE.FraisMedicaux, '') AS CHAR) AS FraisMedicauxVal, " &
                                                                               "CAST(IF(HE.DommagesMateriel > 0, HE.DommagesMateriel, '') AS CHAR) AS DommagesMaterielVal, " &
                                                                               "CAST(IF(HE.Prime > 0, HE.Prime, '') AS CHAR) AS PrimeVal, " &
                                                                               "CAST(IF(`NbDomestique` > 0,`NbDomestique`,'') AS CHAR) AS NbDomestiqueVal, " &
                                                                               "CAST(IF(`NbDomestInt` > 0, `NbDomestInt`,'') AS CHAR) AS NbDomestIntVal, " &
                                                                               "CAST(IF(`NbDomestExt` > 0, `NbDomestExt`,'') AS CHAR) AS NbDomestExtVal, " &
                                                                               "CAST(IF(`NbChauffeur` > 0, `NbChauffeur`, '') AS CHAR) AS NbChauffeurVal, " &
                                                                               "CAST(IF(`NbDomestOccas` > 0 , `NbDomestOccas`, '') AS CHAR) AS NbDomestOccasVal, " &
                                                                               "HE.* " &
                                                                               "FROM `HabiEmplacements` AS HE " &
                                                                               "LEFT JOIN `Polices` AS P " &
                                                                               "  ON HE.`FKFicheClient` = P.`FKFicheClient` " &
                                                                               "  AND HE.`NoPolice` = P.`PoliceNum` " &
                                                                               "LEFT JOIN `Genres` G " &
                                                                               "  ON P.`FKGenre` = G.`PKGenre` " &
                                                                               "WHERE HE.Actif='O' " &
                                                                               "  AND HE.`FKFicheClient` = " & FKFicheClient &
                                                                               "  AND HE.`NoPolice` = " & NoPolice &
                                                                               "  AND HE.`NoEmplacement` IN (" & EmpNo & ")" &
                                                                               "  AND HE.`DlSequence`=" & DlSequence, False)
        ' Counts every active emplacement of the police and sequence, without the EmpNo filter. As
        ' a result, @NbEmp@ covers the whole police, not just the emplacements being merged; for
        ' example, three active rows give "3".
        Dim dtFusionNbRow As DataTable = G_DBConnection.GetDataTable("SELECT PKHabiEmplacements FROM HabiEmplacements AS HE " &
                                                                     "WHERE HE.Actif='O' " &
                                                                     "AND HE.`FKFicheClient`=" & FKFicheClient &
                                                                    " AND HE.`NoPolice`= " & NoPolice &
                                                                     " AND HE.`DlSequence`=" & DlSequence, False)
        ' This key is added without a ContainsKey check, so the caller's dictionary must not
        ' already contain @OperTxt@; otherwise Dictionary.Add throws ArgumentException. The same
        ' applies to @NbEmp@ further down.
        FusionedData.Add("@OperTxt@", user.CodeUtil)
        ' When at least one emplacement matches, values come only from row 0. If EmpNo lists
        ' several emplacements, the other rows are not merged, and the query has no ORDER BY to
        ' decide which row comes first.
        If dtFusionHabiEmplacement.Rows.Count >= 1 Then
            For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                ' A field that is already present keeps its existing value, and the duplicate is
                ' skipped instead of making Add throw.
                If Not FusionedData.ContainsKey(drDonneesCol("ChampName").ToString) Then
                    ' The field's Display_ column names a column of the result, and the value is
                    ' that cell as text; a DBNull cell becomes an empty string. A name that is not
                    ' in the result makes the DataRow indexer throw. Some worked values from the
                    ' query: NbEtage 2.0 gives HE_NbEtage 2, and 2.46 gives 2.5. With TauxTaxe 9
                    ' and PrimeTotale 1000, MontantTaut is 90 and TotalPlusTaux is 1090.
                    ' RenovToiture "C2015" gives RenovToitureAn "2015" and RenovToitureCx "X". If
                    ' no police or genre joins, TauxTaxe is NULL and both tax fields come out
                    ' empty.
                    FusionedData.Add(drDonneesCol("ChampName").ToString, dtFusionHabiEmplacement.Rows(0)(drDonneesCol("Display_" & CodeLang).ToString).ToString)
                End If
            Next
        Else
            ' With no matching emplacement, each requested field is still created as an empty
            ' string, so every key the display table defines exists after the call.
            For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                If drDonneesCol("ChampName").ToString = "@NoHabiEmp@" Then
                    EquipmeNo = 1
                End If
                ' Uses the same duplicate guard as the branch above, so a key already in the
                ' dictionary is not overwritten.
                If Not FusionedData.ContainsKey(drDonneesCol("ChampName").ToString) Then
                    FusionedData.Add(drDonneesCol("ChampName").ToString, "")
                End If
            Next
        End If

        ' The row count is turned into text; zero active emplacements give "0". This Add throws if
        ' the caller already put @NbEmp@ in the dictionary.
        FusionedData.Add("@NbEmp@", dtFusionNbRow.Rows.Count.ToString)

        ' The tables are released once their values have been copied into strings; the dictionary
        ' holds only those strings.
        dtDonneesCol.Dispose()
        dtFusionHabiEmplacement.Dispose()
        dtFusionNbRow.Dispose()
    End Sub

    Private Shared Sub GetFusionHabiAvenant(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer,
                                            ByVal EmpNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String,
                                            ByRef FusionedData As Dictionary(Of String, String),
                                            ByRef Champ As String)
        Dim Where As String
        ' Fields in this table contain a '#' that stands for the slot number. The REPLACE lets the
        ' caller name either the bare field or its '#' form: a stored @Lim#@ matches whether Champ
        ' lists '@Lim@' or '@Lim#@'. {0} appears twice, so the same Champ text fills both IN
        ' lists.
        If Champ.Trim <> "" Then Where = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ) Else Where = ""
        ' Loads only the rows registered under FusionHabiAvenant#, which define the per-slot
        ' fields.
        Dim dtDonneesCol As DataTable = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName" &
                                                                    " WHERE TableName = 'FusionHabiAvenant#' " & Where, False)
        ' Amounts that are zero, negative or NULL become empty strings, and positive amounts are
        ' cast to text with their decimals; the copy loop later removes ".00". Rows are sorted by
        ' OrderBy, so slot numbers follow that column.
        Dim dtFusionHabiAvenant As DataTable = G_DBConnection.GetDataTable("SELECT CAST(IF(Limite > 0, Limite, '') AS CHAR) AS Limite," &
                                                                           "CAST(IF(Franchise > 0, Franchise, '') AS CHAR) AS Franchise," &
                                                                           "CAST(IF(Prime > 0, Prime, '') AS CHAR) AS Prime," &
                                                                           "Remarque,Description FROM HabiAvenants" &
                                                                           " WHERE Actif = 'O'" &
                                                                           "  AND `FKFicheClient` = " & FKFicheClient &
                                                                           "  AND `NoPolice` = " & NoPolice &
                                                                           "  AND `NoEmplacement` IN (" & EmpNo & ")" &
                                                                           "  AND `DlSequence` = " & DlSequence &
                                                                           " ORDER BY OrderBy", False)
        ' Any active avenant for the emplacements puts "X" in @AvenY@, and none puts "X" in
        ' @AvenN@, so exactly one of the two holds "X".
        If dtFusionHabiAvenant.Rows.Count > 0 Then
            FusionedData.Add("@AvenY@", "X")
            FusionedData.Add("@AvenN@", "")
        Else
            FusionedData.Add("@AvenY@", "")
            FusionedData.Add("@AvenN@", "X")
        End If
        ' All thirteen slots are always written. With 4 avenants, slots 1 to 4 get row data and
        ' slots 5 to 13 are empty; a 14th avenant and any after it are not merged.
        For i As Integer = 1 To 13
            If dtFusionHabiAvenant.Rows.Count >= i Then
                For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                    ' The '#' in the field name becomes the slot number, so @Lim#@ in slot 3
                    ' becomes @Lim3@. The value comes from row i-1 because slots start at 1 while
                    ' DataRow indexes start at 0. Replace(".00", "") turns text such as "1500.00"
                    ' into "1500", and it removes that substring wherever it occurs, including
                    ' inside Remarque or Description.
                    FusionedData.Add(drDonneesCol("ChampName").ToString.Replace("#", i.ToString), dtFusionHabiAvenant.Rows(i - 1)(drDonneesCol("Display_" & CodeLang).ToString).ToString.Replace(".00", String.Empty))
                Next
            Else
                ' Empty slots still get their keys with blank values, so all 13 numbered fields
                ' exist whatever the number of avenants.
                For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                    FusionedData.Add(drDonneesCol("ChampName").ToString.Replace("#", i.ToString), "")
                Next
            End If
        Next
        ' The summary field list is loaded without the Champ filter, so every FusionHabiAvenantCV
        ' field is added on each call. From here on, dtDonneesCol refers to this second table.
        dtDonneesCol = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName WHERE TableName = 'FusionHabiAvenantCV'", False)
        ' Rows are grouped by client, police, emplacement and sequence, giving one row per
        ' emplacement that has active avenants. Count is the number of BURG plus VM avenants.
        ' AvenCVCamb is "X" when at least one avenant is BURG, AvenCVVand is "X" when at least one
        ' is VM, and AvenCVY/AvenCVN show whether either exists. Each GROUP_CONCAT column lists
        ' one entry per BURG or VM row: the code itself for BURG, and the matching Limite,
        ' Franchise, Remarque or Prime for VM. Other codes are skipped, and an empty list becomes
        ' "".
        dtFusionHabiAvenant = G_DBConnection.GetDataTable("SELECT  SUM(CASE CodeAvenant WHEN 'BURG' THEN 1 " &
                                                          "WHEN 'VM' THEN 1 ELSE 0 END) AS `Count`," &
                                                          "IF(SUM(CASE CodeAvenant WHEN 'BURG' THEN 1 " &
                                                          "ELSE 0 END)  = 0,'','X') AS AvenCVCamb," &
                                                          "IF(SUM(CASE CodeAvenant " &
                                                          "WHEN 'VM' THEN 1 ELSE 0 END)  = 0,'','X') AS AvenCVVand," &
                                                          "IF(SUM(CASE CodeAvenant WHEN 'BURG' THEN 1 " &
                                                          "WHEN 'VM' THEN 1 ELSE 0 END)  = 0,'','X') AS AvenCVY," &
                                                          "IF(SUM(CASE CodeAvenant WHEN 'BURG' THEN 1 " &
                                                          "WHEN 'VM' THEN 1 ELSE 0 END)  = 0,'X','') AS AvenCVN," &
                                                          "CAST(IFNULL(GROUP_CONCAT(CASE CodeAvenant WHEN 'BURG' THEN CodeAvenant " &
                                                          " WHEN 'VM' THEN Limite ELSE NULL END SEPARATOR ' \ '),'') AS CHAR) AS AvenCVLimite," &
                                                          "CAST(IFNULL(GROUP_CONCAT(CASE CodeAvenant WHEN 'BURG' THEN CodeAvenant " &
                                                          " WHEN 'VM' THEN Franchise ELSE NULL END SEPARATOR ' \ '),'') AS CHAR) AS AvenCVFranchise," &
                                                          "CAST(IFNULL(GROUP_CONCAT(CASE CodeAvenant WHEN 'BURG' THEN CodeAvenant " &
                                                          " WHEN 'VM' THEN Remarque ELSE NULL END SEPARATOR ' \ '),'') AS CHAR) AS AvenCVRemarque," &
                                                          "CAST(IFNULL(GROUP_CONCAT(CASE CodeAvenant WHEN 'BURG' THEN CodeAvenant " &
                                                          " WHEN 'VM' THEN Prime ELSE NULL END SEPARATOR ' \ '),'') AS CHAR) AS AvenCVPrime " &
                                                          "FROM `HabiAvenants` " &
                                                          "WHERE Actif = 'O' " &
                                                          " AND `FKFicheClient` = " & FKFicheClient &
                                                          " AND `NoPolice`= " & NoPolice &
                                                          " AND `NoEmplacement` IN (" & EmpNo & ")" &
                                                          " AND `DlSequence` = " & DlSequence &
                                                          " GROUP BY `FKFicheClient`,`NoPolice`,`NoEmplacement`,`DlSequence` " &
                                                          "ORDER BY OrderBy", False)

        ' Only the first group is read, so when EmpNo lists several emplacements the summary
        ' describes just one of them. When no active avenant exists at all, the query returns no
        ' row and the else branch blanks every summary field. In that case AvenCVN is also empty
        ' rather than "X".
        If dtFusionHabiAvenant.Rows.Count >= 1 Then
            For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                ' Example: one BURG avenant plus one VM avenant whose Limite text is 5000.00 gives
                ' Count 2, and AvenCVCamb, AvenCVVand and AvenCVY are all "X". AvenCVN is empty,
                ' and AvenCVLimite lists BURG and 5000 once ".00" is removed.
                FusionedData.Add(drDonneesCol("ChampName").ToString, dtFusionHabiAvenant.Rows(0)(drDonneesCol("Display_" & CodeLang).ToString).ToString.Replace(".00", String.Empty))
            Next
        Else
            ' Every summary key is still added, with an empty value, so the set of keys does not
            ' depend on whether avenants exist.
            For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                FusionedData.Add(drDonneesCol("ChampName").ToString, "")
            Next
        End If
        ' Releases the summary tables once their values have been copied into FusionedData.
        dtDonneesCol.Dispose()
        dtFusionHabiAvenant.Dispose()
    End Sub

    ''' <summary>
    ''' Adds creditor fields for up to three HabiCreanciers rows of the given emplacements, using
    ''' the same '#' slot scheme as the avenant routine. Each field listed for FusionHabCreancier#
    ''' is added once per slot, with '#' replaced by 1, 2 or 3. Values are copied as the raw column
    ''' text, without the ".00" stripping or zero blanking used for avenants. Keys are added with
    ''' Add only, so none of them may be present yet.
    ''' </summary>
    Private Shared Sub GetFusionHabiCreancier(ByVal FKFicheClient As Integer, ByVal NoPolice As Integer,
                                              ByVal EmpNo As String, ByVal DlSequence As Integer, ByVal CodeLang As String,
                                              ByRef FusionedData As Dictionary(Of String, String),
                                              ByRef Champ As String)
        Dim Where As String
        ' Uses the same filter as for avenants: Champ may name a field either with or without its
        ' '#'.
        If Champ.Trim <> "" Then Where = String.Format("AND (REPLACE(ChampName,'#','') IN ({0}) OR ChampName IN ({0}))", Champ) Else Where = ""
        Dim dtDonneesCol As DataTable = G_DBConnection.GetDataTable("SELECT * FROM EvrorenPublic.ColumnDisplayName" &
                                                                    " WHERE TableName = 'FusionHabCreancier#' " & Where, False)
        ' Because of SELECT *, each field's Display_ column must name a real HabiCreanciers
        ' column. There is no ORDER BY, so which creditor lands in slot 1 depends on the order in
        ' which the database returns rows.
        Dim dtFusionHabiCreancier As DataTable = G_DBConnection.GetDataTable("SELECT * FROM `HabiCreanciers`" &
                                                                             " WHERE Actif='O'" &
                                                                             "  AND `FKFicheClient` = " & FKFicheClient &
                                                                             "  AND `NoPolice` = " & NoPolice &
                                                                             "  AND `NoEmplacement` IN (" & EmpNo & ")" &
                                                                             "  AND `DlSequence` =" & DlSequence, False)
        ' Three slots are always produced. With one creditor, slot 1 is filled and slots 2 and 3
        ' are empty; a fourth creditor is not merged.
        For i As Integer = 1 To 3
            If dtFusionHabiCreancier.Rows.Count >= i Then
                For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                    ' Row i-1 fills slot i, and '#' becomes i in the key; a DBNull cell becomes an
                    ' empty string through ToString.
                    FusionedData.Add(drDonneesCol("ChampName").ToString.Replace("#", i.ToString), dtFusionHabiCreancier.Rows(i - 1)(drDonneesCol("Display_" & CodeLang).ToString).ToString)
                Next
            Else
                ' Slots with no creditor still get their keys with blank values, so all three
                ' numbered sets of fields always exist.
                For Each drDonneesCol As DataRow In dtDonneesCol.Rows
                    FusionedData.Add(drDonneesCol("ChampName").ToString.Replace("#", i.ToString), "")
                Next
            End If
        Next
        ' Releases both tables once their values have been copied into the dictionary.
        dtDonneesCol.Dispose()
        dtFusionHabiCreancier.Dispose()
    End Sub

#End Region

End Class
