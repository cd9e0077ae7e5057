' Applies one batch of database changes. It rewrites the detail and footer field lists of the
' PoliceEnVigueur report and hands two stored-procedure definitions to AddToDictio under their
' names. It also adds one report definition and two code rows when their keys are absent, and adds
' columns plus a document-type lookup table. Every step goes through UpdateRapportTable,
' AddToDictio or G_DBConnection. The inserts are guarded by COUNT(*) checks, so running the method
' again skips rows that already exist. The eDocs column is added before the eDocType script that
' fills it.
Partial Public Module Changement_1_13

    ''' <summary>
    ''' Steps run in a fixed order, and only the report, code and table creations have existence
    ''' checks here; the column additions and routine registrations rely on the called helpers.
    ''' </summary>
    Private Sub ChangementMaxime_1_13_17()
        'Modifier la view qui contient toutes les polices
        Dim pChamps As String = "P.`FKFicheClient`   AS P_FKFicheClient,
TRIM(CAST(CONCAT(C.`Prenom`,' ',C.`Nom`) AS CHAR CHARSET utf8)) AS C_NomComplet,
TRIM(CAST(CONCAT(C.`Nom`,' ',C.`Prenom`) AS CHAR CHARSET utf8)) AS C_NomCompletInvert,
M.`CodeFR`       AS M_CodeFR,
P.`NoPolice`      AS P_NoPolice,
P.`PoliceNum`     AS P_PoliceNum,
P.`FKStatusPolice`   AS P_FKStatusPolice,
CL.`DescCourtFR`    AS CL_DescCourtFR,
CL.`DescCourtEN`    AS CL_DescCourtEN,
SP.`NomCourtFR`    AS SP_NomCourtFR,
SP.`NomCourtEN`    AS SP_NomCourtEN,
G.DescCourtFR AS G_DescCourteFR,
G.DescCourtEN AS G_DescCourteEN,
P.`DateEcheance`  AS P_DateEcheance,
P.`DateEffective`  AS P_DateEffective,
P.`PrimeTotal`     AS P_PrimeTotal,
P.`CommissionPourcent` AS P_CommissionPourcent,
P.`CommissionMontant` AS P_CommissionMontant,
P.`FKEmployer`     AS P_FKEmployer,
DP.`Code`       AS DP_CodeProducteur,
P.`PrimeAnnuel`    AS P_PrimeAnnuel,
IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2)) AS CommissionMontantAnnuel,
ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2) AS TaxeAnnuel,
(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
CONCAT(IFNULL(C.Rue, ''), ', ', IFNULL(C.App, ''), ', ', IFNULL(C.Ville,''), ', ', IFNULL(C.CodePostal,''), ', ', IFNULL(C.Province, '')) AS Adress,
IFNULL(C.Rue, '') AS Rue,
IFNULL(C.App, '') AS App,
IFNULL(C.Ville,'') AS Ville,
IFNULL(C.CodePostal,'') AS CodePostal,
IFNULL(C.Province, '') AS Province,
CI.NomMoyenFR AS CI_NomAssureur,IFNULL(C.Telephone, '') AS TelR,
IFNULL(C.TelTrav, '') AS TelT,
IFNULL(C.TelCell, '') AS TelA"

        ' The enum members SelectColumns and FooterSum match the Rapports column names of the same
        ' name used in the insert below. Tax example: PrimeAnnuel 1200, NonTaxable 50, Periode 12,
        ' TaxeTaux 9 gives 50/12*12 = 50 non-taxable, (1200-50)*9/100 = 103.50 TaxeAnnuel and
        ' 1303.50 PrimeTaxeAnnuel. In MySQL a Periode of 0 makes the division NULL, so both tax
        ' columns are NULL for that row. CommissionMontantAnnuel takes CommissionMontant when
        ' CI.HisCime is true; otherwise it computes, for example, 1200*12.5/100 = 150.00. CONCAT
        ' returns NULL if any part is NULL, which is why each address piece is wrapped in IFNULL:
        ' a missing App yields "Rue, , Ville, ...". TRIM drops the space left when Prenom or Nom
        ' is an empty string.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", pChamps, UpdateRapportCol.SelectColumns)

        ' Footer list with the same 34 aliases in the same order as the detail list. Only the
        ' money columns are summed, and each SUM repeats the detail expression exactly, so the
        ' totals equal the sum of the per-row values. Every other column is an empty string. In
        ' MySQL, rows whose tax expression is NULL are skipped by SUM rather than making the total
        ' NULL.
        pChamps = "'' AS P_FKFicheClient,
'' AS C_NomComplet,
'' AS C_NomCompletInvert,
'' AS M_CodeFR,
'' AS P_NoPolice,
'' AS P_PoliceNum,
'' AS P_FKStatusPolice,
'' AS CL_DescCourtFR,
'' AS CL_DescCourtEN,
'' AS SP_NomCourtFR,
'' AS SP_NomCourtEN,
'' AS G_DescCourteFR,
'' AS G_DescCourteEN,
'' AS P_DateEcheance, 
'' AS P_DateEffective,
SUM(P.`PrimeTotal`) AS P_PrimeTotal,
'' AS P_CommissionPourcent, SUM(P.`CommissionMontant`) AS P_CommissionMontant,
'' AS P_FKEmployer,
'' AS DP_CodeProducteur,
SUM(P.`PrimeAnnuel`) AS P_PrimeAnnuel,
SUM(IF(CI.HisCime,P.`CommissionMontant`,ROUND((P.`PrimeAnnuel` * P.`CommissionPourcent` /100.0),2))) AS CommissionMontantAnnuel,
SUM(ROUND(((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100),2)) AS TaxeAnnuel,
SUM(P.`PrimeAnnuel` + ROUND((P.PrimeAnnuel - ROUND((P.NonTaxable/P.Periode*12),2)) * P.TaxeTaux/100,2)) AS PrimeTaxeAnnuel,
'' AS Adress,
'' AS Rue,
'' AS App,
'' AS Ville,
'' AS CodePostal,
'' AS Province,
'' AS CI_NomAssureur,
'' AS TelR,
'' AS TelT,
'' AS TelA"


        ' Same report identifier as the detail call, with FooterSum selecting which stored field
        ' receives this aggregate list.
        UpdateRapportTable.UpdateTable("PoliceEnVigueur", pChamps, UpdateRapportCol.FooterSum)

        'Changement du Stored procedure de SP_V_DetailsEmplacement Pour ajouter le group by avec la table habicreancier
        Dim NewRoutine As New mEvroren.Routine
        ' ChangeTab is set to False on this routine definition, and the second routine below does
        ' the same.
        NewRoutine.ChangeTab = False
        ' Marks the definition as a stored procedure.
        NewRoutine.RoutineType = e_RoutineType.StoredProc
        ' All four parameters are TEXT and are spliced verbatim into the statement, so callers
        ' must pass whole clauses, keywords included (for example "WHERE ...", "GROUP BY ...",
        ' "ORDER BY ..."), or empty strings.
        NewRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The procedure builds "Select <fields> FROM ... <pWhere> <pGroup> <pOrder>" with single
        ' spaces between parts and runs it. The doubled quotes are VB escapes, so """" reaches
        ' MySQL as an empty string and a blank pChamps selects the default list. CONCAT returns
        ' NULL if any argument is NULL, so callers pass empty strings rather than NULL. The
        ' session variable @pRequete is used because MySQL PREPARE accepts only a literal or a
        ' user variable, not a local one. HE_Faqs gathers the HabiAvenants descriptions for the
        ' same client, police, emplacement and DlSequence, for example "A / B", and is NULL when
        ' there are none. The ON clause keeps only creditor number 1. A location without that
        ' creditor still appears, with HC_NomCreancier NULL and the creditor address columns set
        ' to empty strings.
        NewRoutine.RoutineDefinition = "BEGIN
	DECLARE pRequete TEXT;
	DECLARE pChampsDefault TEXT;
	
	SET pChampsDefault = ""`HE`.`PKHabiEmplacements` AS `HE_PKHabiEmplacements`,
  `HE`.`FKFicheClient` AS `HE_FKFicheClient`,
  `HE`.`NoClient` AS `HE_NoClient`,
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
  `HE`.`NbEtage` AS `HE_NbEtage`,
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
  (SELECT 
    GROUP_CONCAT(`HB`.`Description` SEPARATOR ' / ') AS `GROUP_CONCAT(``HB``.``DESCRIPTION`` SEPARATOR ' / ')` 
  FROM
    `HabiAvenants` `HB` 
  WHERE ((`HB`.`FKFicheClient` = `HE`.`FKFicheClient`) 
      AND (`HB`.`NoPolice` = `HE`.`NoPolice`) 
      AND (`HB`.`NoEmplacement` = `HE`.`NoEmplacement`) 
      AND (`HE`.`DlSequence` = `HB`.`DlSequence`)) 
  GROUP BY `HB`.`FKFicheClient`) AS `HE_Faqs`,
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
			  AND HC.NoEmplacement = HE.NoEmplacement "";
	
	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
          END IF;
          
          PREPARE stmt FROM @pRequete;
	  EXECUTE stmt;
END"
        ' The routine is handed to AddToDictio under its procedure name, which is also the name
        ' used in the comment above.
        AddToDictio(("SP_V_DetailsEmplacement"), NewRoutine)

        'Modifier la requete des affaires nouvelle et quote non vendu pour tester 
        'la quote et si elle a été vendu la prime vendu.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'NewNQote';") = 0 Then
            ' The insert runs only when no Rapports row has Ident 'NewNQote', so a rerun adds no
            ' duplicate. Inside the MySQL string, \r\n become line breaks and \' a quote. The {0}
            ' placeholder appears twice in the Tables text, once in the OO join and once in the
            ' WHERE clause. Pairs with a DUP or DEP operation with SousCode 'P' are dropped by the
            ' OD IS NULL test. PrimePasVendu is the police's PrimeTotal only when no matching 'N'
            ' operation exists. For PrimeVendu, 2 O rows joined to 2 OO rows give 4 grouped rows,
            ' each OO amount counted twice, and CEILING(SQRT(4)) = 2 divides that back out.
            G_DBConnection.ExecuteNonQueryDistant("insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
 values('0','NewNQote','Nouvelle et quotation non vendu','Nouvelle et quotation non vendu','Nouvelle et quotation non vendu','Nouvelle et quotation non vendu','PkOperation,FKClient,FkPolice,DateOp,DateEff,DatePeriode,StatusFR,StatusEN,PrimePasVendu,PrimeVendu,DateEffective,Vendu,DateVendu,NomProdQuote,NomProdVendeur ','PkOperation,FKClient,FkPolice,DateOp,DateEff,DatePeriode,StatusFR,StatusEN,PrimePasVendu,PrimeVendu,DateEffective,Vendu,DateVendu,NomProdQuote,NomProdVendeur ','O.PkOperation,\r\nO.FKClient,\r\nO.FkPolice,\r\nO.DateOp,\r\nO.DateEff,\r\nO.DatePeriode,\r\nLSP.NomCourtFR AS StatusFR,\r\nLSP.NomCourtEN AS StatusEN,\r\nIF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu,\r\nROUND(SUM(IFNULL(OO.MontantBrut,0)) / CEILING(SQRT(COUNT(*))),2) AS PrimeVendu,\r\nP.DateEffective,\r\nIF(OO.PkOperation IS NULL, FALSE, TRUE) AS Vendu,\r\nOO.DateOp AS DateVendu,\r\nTRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,\'\')), \' \',TRIM(IFNULL(EPQ.Nom,\'\')))) AS NomProdQuote,\r\nTRIM(CONCAT(TRIM(IFNULL(EPV.Prenom,\'\')), \' \',TRIM(IFNULL(EPV.Nom,\'\')))) AS NomProdVendeur',' Operation AS O\r\nLEFT JOIN Operation AS OO\r\n  ON OO.FKClient = O.FKClient\r\n  AND OO.FkPolice = O.FkPolice\r\n  AND OO.Code = \'N\'\r\n  AND OO.SousCode <> \'C\'\r\n  AND {0}\r\nLEFT JOIN Operation AS OD\r\n  ON OD.FKClient = O.FKClient\r\n  AND OD.FkPolice = O.FkPolice\r\n  AND OD.Code IN (\'DUP\',\'DEP\')\r\n  AND OD.SousCode = \'P\'\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nLEFT JOIN Employers AS EPQ\r\n  ON EPQ.PKEmployer = O.PkProducteur\r\nLEFT JOIN Employers AS EPV\r\n  ON EPV.PKEmployer = OO.PkProducteur\r\nJOIN lstStatusPolice AS LSP\r\n  ON LSP.PKStatusPolice = P.FKStatusPolice\r\nWHERE O.Code IN (\'Q\',\'N\')\r\n   AND OD.PkOperation IS NULL\r\n   AND {0}\r\nGROUP BY O.FKClient, O.FkPolice\r\nORDER BY O.FKClient, O.FkPolice',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,'O.FKCie','O.FKGenre','O.FKCodeSousCode','O.TypePol',NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2016-12-20 13:16:58');")

        End If


        'Ajouter la gestion de edocs avec un fktype
        G_DBConnection.AddColumnToTable("eDocs", "FKeDocType", "ALTER TABLE `eDocs` ADD COLUMN `FKeDocType` INT(11) DEFAULT 1 NULL AFTER `NewFileName`;", True, "DATABASE()")
        ' Runs after the FKeDocType column is added, so the UPDATEs can set it. On a newly created
        ' table the seed rows get keys 1, 2 and 3, and 1 ('Aucun') matches the column default. In
        ' LIKE, \_ matches a literal underscore instead of any single character. Because the "_C"
        ' update runs second, a name containing both "_A" and "_C" ends up with 3.
        G_DBConnection.CreateTableWhitSql("eDocType", "CREATE TABLE `eDocType`(  
  `PKeDocType` INT(11) NOT NULL AUTO_INCREMENT,
  `DescFR` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci,
  `DescEN` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci,
  PRIMARY KEY (`PKeDocType`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;
INSERT INTO eDocType (DescFR,DescEN) VALUES ('Aucun','None'),('Assuré','Insured'), ('Courtié','Broker');
UPDATE eDocs SET `FKeDocType` = 2 WHERE `NewFileName` LIKE '%\_A%';
UPDATE eDocs SET `FKeDocType` = 3 WHERE `NewFileName` LIKE '%\_C%';", "0", "DATABASE()")

        'Ajouter une nouvelle cote
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSousCode = 12", 0) = 0 Then
            ' The guard checks only the key 12, not the Code/SousCode pair, so a different row
            ' already holding key 12 also skips this insert.
            G_DBConnection.ExecuteNonQueryDistant("insert into `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `Actif`, `AfficherDanslistingTypeTransaction`, `CodeRemplace`, `SousCodeRemplace`, `CodeMettreFraisDivers`, `AfficherDansDepotJournalier`, `DebitCredit`, `FKPoliceType`, `GroupForResultat`, `GroupFacture`, `GroupEncaisser`, `GroupNSF`, `FKTypeCommission`, `ChangeState`, `UpdateDate`) 
values('12','Q','RL','Cot-RL','Quote-RL','Relunched quote','Cotation relancé','CotR','Quot','CotRelance','RelQuote','Cot-Rl','Quote-Rl','1','1',NULL,NULL,'0','0','1',NULL,'0','0','0','0','0','0','2016-12-21 16:15:20');")
        End If

        ' The column is nullable with no default, so existing Cabinets rows read NULL until set.
        G_DBConnection.AddColumnToTable("Cabinets", "eDocOnClient", "ALTER TABLE `Cabinets` ADD COLUMN `eDocOnClient` VARCHAR(30) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", True, "DATABASE()")
        ' Placed after Nom and nullable, so existing Employers rows start with NULL rather than 0.
        G_DBConnection.AddColumnToTable("Employers", "NbFicheClientOuverte", "ALTER TABLE `Employers` ADD COLUMN `NbFicheClientOuverte` INT(11) NULL AFTER `Nom`;", True, "DATABASE()")

        'Inserer le SP_V_TransactionEncRembAdjust
        Dim NewsRoutine As New mEvroren.Routine
        ' Second procedure definition, built the same way as the first, with the same four TEXT
        ' parameters and the same rules for them.
        NewsRoutine.ChangeTab = False
        ' Also registered as a stored procedure.
        NewsRoutine.RoutineType = e_RoutineType.StoredProc
        ' Same parameter order as SP_V_DetailsEmplacement: pWhere, pOrder, pChamps, pGroup. The
        ' statement appends them as where, group and order.
        NewsRoutine.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' The default list flips the sign of SoldeAcompte with * -1 and returns the paid and error
        ' amounts as fixed 0.00 columns. Several aliases contain spaces or symbols ("Pol #",
        ' "Hon.", "Prime + taxe"), so a caller referring to them in pOrder or pGroup must
        ' backquote them. The inner join to LstMode drops any police without a matching mode. The
        ' left joins keep polices with no client or company, in which case NomComplet and the
        ' company names are NULL. As in the first procedure, a blank pChamps selects this default
        ' list and the text runs through a prepared statement.
        NewsRoutine.RoutineDefinition = "BEGIN

DECLARE pRequete TEXT;
DECLARE pChampsDefault TEXT;

SET pChampsDefault = "" `Polices`.`FKCabinet` AS `Cabinet`,
  `Polices`.`PKPolice`,
  `Polices`.`FKSuccursales`    AS `Succursale`,
  `Polices`.`FKFicheClient`    AS `FKFicheClient`,
  `Polices`.`FKFinancier`      AS `FKFinancier`,
  `Polices`.`PoliceNum`        AS `Pol #`,
  `Polices`.`SoldeHon`         AS `Hon.`,
  `Polices`.`SoldeHon1`        AS `Hon1`,
  `Polices`.`SoldeHon2`        AS `Hon2`,
  (`Polices`.`SoldePrime` + `Polices`.`SoldeTax`) AS `Prime + taxe`,
  `Polices`.`SoldeNonTax`      AS `Non Taxable`,
  `Polices`.`SoldePrime`       AS `SoldePrime`,
  `Polices`.`SoldeAcompte` * -1     AS `SoldeAcompte`,
  `Polices`.`SoldeTax`         AS `SoldeTax`,
  `Polices`.`Solde`            AS `solde`,
  `Polices`.`NoPolice`         AS `NoPolice`,
  `LstMode`.`CodeFR`           AS `codeFR`,
  `LstMode`.`CodeEN`           AS `codeEn`,
  `Polices`.`FKGenre`          AS `FKGenre`,
  `Polices`.`FKEmployer`       AS `FKEmployer`,
  `Polices`.`FKCie`            AS `FKCie`,
  `Polices`.`FKClasse`         AS `FKClasse`,
  `Polices`.`TaxeTaux`         AS `TaxeTaux`,
  `Polices`.`SoldeFraisDivers` AS `SoldeFraisDivers`,
  `Polices`.`FKStatusPolice`   AS `FKStatusPolice`,
  `CieDetails`.`NomCourtFR`    AS `NomCieFR`,
  `CieDetails`.`NomCourtEN`    AS `NomCieEN`,
  CAST(CONCAT(`Clients`.`Prenom`,' ',`Clients`.`Nom`) AS CHAR CHARSET utf8) AS `NomComplet`,
  0.00                         AS `FraisDiversPaye`,
  0.00                         AS `FraisDiversPayeErr`,
  0.00                         AS `HonPaye`,
  0.00                         AS `PrimeTaxePaye`,
  0.00                         AS `NonTaxablePaye`,
  0.00                         AS `PrimePaye`,
  0.00                         AS `TaxePaye`,
  0.00                         AS `HonPayeErr`,
  0.00                         AS `PrimeTaxePayeErr`,
  0.00                         AS `NonTaxablePayeErr`,
  0.00                         AS `PrimePayeErr`,
  0.00                         AS `TaxePayeErr`,
  0.00                         AS `NonTaxablePayeModed`,
  0.00                         AS `PrimePayeModed`,
  0.00                         AS `TaxePayeModed`,
  0.00                         AS `AroundissementPaye`,
  0.00                         AS `AroundissementPayeErr`"";

SET pRequete = ""FROM (((`Polices`
     JOIN `LstMode`
       ON ((`Polices`.`FKMode` = `LstMode`.`PKMode`)))
    LEFT JOIN `Clients`
      ON ((`Clients`.`PKClient` = `Polices`.`FKClient`)))
   LEFT JOIN `CieDetails`
     ON ((`CieDetails`.`PKCieDetail` = `Polices`.`FKCie`)))"";

IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
        ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);
          END IF;
          
          PREPARE stmt FROM @pRequete;

  EXECUTE stmt;
END"
        ' Handed to AddToDictio under the procedure name, in the same way as the first routine.
        AddToDictio(("SP_V_TransactionEncRembAdjust"), NewsRoutine)

        'Ajouter le code et sous code ajustement de sou pour les commission
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSousCode = 222;") = 0 Then
            ' The insert runs only when key 222 is absent, so repeated runs leave a single 'J'/'S'
            ' row.
            G_DBConnection.ExecuteNonQueryDistant("insert into `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `Actif`, `AfficherDanslistingTypeTransaction`, `CodeRemplace`, `SousCodeRemplace`, `CodeMettreFraisDivers`, `AfficherDansDepotJournalier`, `DebitCredit`, `FKPoliceType`, `GroupForResultat`, `GroupFacture`, `GroupEncaisser`, `GroupNSF`, `FKTypeCommission`, `ChangeState`, `UpdateDate`) 
values('222','J','S','Ajust-Cen','Adjust-Pen','Penny adjustment','Ajustement de cent','AjS','AjS','Ajustement de c','Penny adjustmen','Ajust-S','Ajust-S','1','1',NULL,NULL,'0','0','1',NULL,'0','0','0','0','0','0','2017-01-04 14:53:47');")
        End If
    End Sub


End Module
