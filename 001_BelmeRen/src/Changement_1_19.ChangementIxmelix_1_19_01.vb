Partial Module Changement_1_19

#Region "Changement iAbnote"

    ''' <summary>
    ''' Runs one batch of schema, report and routine changes in order. The Polices update computes
    ''' the first day of the current month as January 1 of this year plus (current month − 1)
    ''' months. In July, for example, January 1 plus 6 months gives July 1. The update joins each
    ''' policy to its operations with Code 'DEP' and SousCode N, R or P. It sets DateFinTauxNouvelle
    ''' to the later of that first day and the operation's DateEff. This happens only where the
    ''' stored value is after DateEff and either DateEff or the stored value falls on or after that
    ''' first day.
    ''' </summary>
    Private Sub ChangementIxmelix_1_19_01()

        'Historique de facture


        G_DBConnection.AlterColumnToTable("Operation", "NewTauxComiComp", "DECIMAL(12,3)", "ALTER TABLE `Operation` CHANGE `NewTauxComiComp` `NewTauxComiComp` DECIMAL(12,3) NULL COMMENT 'Taux de commision a prendre pour les avenant/renouvellement/annulation s\'il y a eu modification(different de null)';", False)


        ''CPSQSI-2773
        G_DBConnection.AddColumnToTable("FinancierGenre", "Integration", "ALTER TABLE `FinancierGenre` ADD COLUMN `Integration` ENUM('Vellatix') NULL AFTER `DescEN`;", True, "DATABASE()")
        ' Both new columns are nullable, so existing rows stay valid without a value. The ENUM
        ' added just above admits only one value besides NULL.
        G_DBConnection.AddColumnToTable("FinancierGenreGenre", "FKFinancier", "ALTER TABLE `FinancierGenreGenre` ADD COLUMN `FKFinancier` INT NULL AFTER `FKGenre`;", True, "DATABASE()")

        'Avenant Renouvellement Annulation
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P 
	JOIN Operation AS O ON P.FKFicheCLient=O.FKClient AND P.PoliceNum=O.FKPolice AND O.Code='DEP' AND O.SousCode IN ('N','R','P') 
SET 
	P.DateFinTauxNouvelle = IF(DATE_ADD(MAKEDATE(YEAR(NOW()), 1), INTERVAL (MONTH(NOW()))-1 MONTH)>O.DateEff,DATE_ADD(MAKEDATE(YEAR(NOW()), 1), INTERVAL (MONTH(NOW()))-1 MONTH),O.DateEff) 
WHERE P.DateFinTauxNouvelle>O.DateEff AND  
	( 
		O.DateEff>=DATE_ADD(MAKEDATE(YEAR(NOW()), 1), INTERVAL (MONTH(NOW()))-1 MONTH) 
		OR 
		P.DateFinTauxNouvelle>=DATE_ADD(MAKEDATE(YEAR(NOW()), 1), INTERVAL (MONTH(NOW()))-1 MONTH) 
	); ")

        'Create rapport for PowerBi
        G_DBConnection.addRapport("PowerBI", "INSERT INTO `Rapports` ( 
  `FKCabinet`, 
  `Ident`, 
  `DescFR`, 
  `DescEN`, 
  `DescTxtFR`, 
  `DescTxtEN`, 
  `ChampsVisibleDefault`, 
  `ChampsTotalDispo`, 
  `SelectColumns`, 
  `Tables`, 
  `Where`, 
  `GroupBy`, 
  `Having`, 
  `Order`, 
  `FooterSum`, 
  `FooterResumeFR`, 
  `FooterResumeEN`, 
  `Filtrer`, 
  `UI`, 
  `DateDefault`, 
  `TypeRapport`, 
  `ChampGLGestionName`, 
  `ChampSuccName`, 
  `ChampModuleName`, 
  `ChampDateEffName`, 
  `ChampDateEchName`, 
  `ChampDateOpName`, 
  `ChampDatePerName`, 
  `ChampFKProdName`, 
  `ChampFKUserName`, 
  `ChampPromoteur`, 
  `ChampFKCategorieClient`, 
  `ChampFKCategorieVie`, 
  `ChampFKStatusPoliceName`, 
  `ChampFKCIeName`, 
  `ChampFKGenreName`, 
  `ChampFKCodeSousCodeName`, 
  `CodeSousCodeFiltre`, 
  `ChampChoixAgenceDirect`, 
  `ChampFKLstCommissionPaye`, 
  `ShowInRapportWindow`, 
  `SpecialVisualize`, 
  `ShowRowLine`, 
  `TypeDeRapport`, 
  `WhereFinDeMois`, 
  `Comptabilite`, 
  `SMS`, 
  `ChartLstColName`, 
  `ChartLstName`, 
  `ChartDisplay`, 
  `ChartLstNameEN`, 
  `ChartDisplayEN`, 
  `Actif`, 
  `Updatedate` 
) 
VALUES 
  ( 
    '0', 
    'PowerBI', 
    'PowerBI', 
    'PowerBI', 
    'PowerBI', 
    'PowerBI', 
    'O_PkOperation,O_FKClient,O_FkPolice,O_NumOperation,O_TypePol,O_NoIARD,O_NoFacture,O_DateOp,O_DateEff,O_DatePeriode,O_MontantBrut,O_MontantComiComp,O_TauxComiComp,O_NonTaxable,O_MontantTaxe,O_TauxTaxe,O_TauxComiProd,O_MontantComiProd,O_RaisonDesc,O_Honoraire,O_FDMontant,O_FDMontantTaxe,O_Reference,S_NomCourtFR,S_NomCourtEN,S_NomLongFR,S_NomLongEN,Cli_TypeClient,Cli_CodeSalut,Cli_CodeStatut,Cli_NomSalut,Cli_Nom,Cli_Prenom,Cli_NomComplet,Cli_DateNaissance,Cli_Ville,Ass_TypeClient,Ass_CodeSalut,Ass_CodeStatut,Ass_NomSalut,Ass_Nom,Ass_Prenom,Ass_NomComplet,Ass_DateNaissance,Ass_Ville,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,Ci_NomLongFR,Ci_NomLongEN,Ci_NomMoyenFR,Ci_NomMoyenEN,Ci_NomCourtFR,Ci_NomCourtEN,M_CodeModule,M_ModuleStart,M_ModuleEnd,E_Prenom,E_Nom,E_NomComplet,Prod_Prenom,Prod_Nom,Prod_NomComplet,P_DateEffective,P_DateEcheance,P_Montant,P_PrimeTotal,P_PrimeAnnuel,P_Solde,LCSC_Code,LCSC_SousCode,LCSC_DescFR,LCSC_DescEN', 
    'O_PkOperation,O_FKClient,O_FkPolice,O_NumOperation,O_TypePol,O_NoIARD,O_NoFacture,O_DateOp,O_DateEff,O_DatePeriode,O_MontantBrut,O_MontantComiComp,O_TauxComiComp,O_NonTaxable,O_MontantTaxe,O_TauxTaxe,O_TauxComiProd,O_MontantComiProd,O_RaisonDesc,O_Honoraire,O_FDMontant,O_FDMontantTaxe,O_Reference,S_NomCourtFR,S_NomCourtEN,S_NomLongFR,S_NomLongEN,Cli_TypeClient,Cli_CodeSalut,Cli_CodeStatut,Cli_NomSalut,Cli_Nom,Cli_Prenom,Cli_NomComplet,Cli_DateNaissance,Cli_Ville,Ass_TypeClient,Ass_CodeSalut,Ass_CodeStatut,Ass_NomSalut,Ass_Nom,Ass_Prenom,Ass_NomComplet,Ass_DateNaissance,Ass_Ville,Cl_DescCourtFR,Cl_DescCourtEN,Cl_DescLongFR,Cl_DescLongEN,G_Genre,G_DescCourtFR,G_DescCourtEN,G_DescLongFR,G_DescLongEN,Ci_NomLongFR,Ci_NomLongEN,Ci_NomMoyenFR,Ci_NomMoyenEN,Ci_NomCourtFR,Ci_NomCourtEN,M_CodeModule,M_ModuleStart,M_ModuleEnd,E_Prenom,E_Nom,E_NomComplet,Prod_Prenom,Prod_Nom,Prod_NomComplet,P_DateEffective,P_DateEcheance,P_Montant,P_PrimeTotal,P_PrimeAnnuel,P_Solde,LCSC_Code,LCSC_SousCode,LCSC_DescFR,LCSC_DescEN', 
    '`O`.`PkOperation`                      AS `O_PkOperation`,  \r\n`O`.`FKClient`                           AS `O_FKClient`,  \r\n`O`.`FkPolice`                           AS `O_FkPolice`,  \r\n`O`.`NumOperation`                       AS `O_NumOperation`,  \r\n`O`.`TypePol`                            AS `O_TypePol`,  \r\n`O`.`NoIARD`                             AS `O_NoIARD`,  \r\n`O`.`NoFacture`                          AS `O_NoFacture`,  \r\n`O`.`DateOp`                             AS `O_DateOp`,  \r\n`O`.`DateEff`                            AS `O_DateEff`,  \r\n`O`.`DatePeriode`                        AS `O_DatePeriode`,  \r\n`O`.`MontantBrut`                        AS `O_MontantBrut`,  \r\n`O`.`MontantComiComp`                    AS `O_MontantComiComp`,  \r\n`O`.`TauxComiComp`                       AS `O_TauxComiComp`,  \r\n`O`.`NonTaxable`                         AS `O_NonTaxable`,  \r\n`O`.`MontantTaxe`                        AS `O_MontantTaxe`,  \r\n`O`.`TauxTaxe`                           AS `O_TauxTaxe`,  \r\n`O`.`TauxComiProd`                       AS `O_TauxComiProd`,  \r\n`O`.`MontantComiProd`                    AS `O_MontantComiProd`,  \r\n`O`.`RaisonDesc`                         AS `O_RaisonDesc`,  \r\n`O`.`Honoraire`                          AS `O_Honoraire`,  \r\n`O`.`FDMontant`                          AS `O_FDMontant`,  \r\n`O`.`FDMontantTaxe`                      AS `O_FDMontantTaxe`,  \r\n`O`.`Reference`                          AS `O_Reference`,  \r\n\r\n`S`.`NomCourtFR`                         AS `S_NomCourtFR`,  \r\n`S`.`NomCourtEN`                         AS `S_NomCourtEN`,  \r\n`S`.`NomLongFR`                          AS `S_NomLongFR`,  \r\n`S`.`NomLongEN`                          AS `S_NomLongEN`,  \r\n\r\n`Cli`.`TypeClient`                       AS `Cli_TypeClient`,  \r\n`Cli`.`CodeSalut`                        AS `Cli_CodeSalut`,  \r\n`Cli`.`CodeStatut`                       AS `Cli_CodeStatut`,  \r\n`Cli`.`NomSalut`                         AS `Cli_NomSalut`,  \r\n`Cli`.`Nom`                              AS `Cli_Nom`,  \r\n`Cli`.`Prenom`                           AS `Cli_Prenom`,  \r\nCONCAT(`Cli`.`Prenom`, \' \', `Cli`.`Nom`) AS `Cli_NomComplet`,  \r\n`Cli`.`DateNaissance`                    AS `Cli_DateNaissance`,  \r\n`Cli`.`Ville`                            AS `Cli_Ville`,  \r\n\r\n`Ass`.`TypeClient`                       AS `Ass_TypeClient`,  \r\n`Ass`.`CodeSalut`                        AS `Ass_CodeSalut`,  \r\n`Ass`.`CodeStatut`                       AS `Ass_CodeStatut`,  \r\n`Ass`.`NomSalut`                         AS `Ass_NomSalut`,  \r\n`Ass`.`Nom`                              AS `Ass_Nom`,  \r\n`Ass`.`Prenom`                           AS `Ass_Prenom`,  \r\nCONCAT(`Ass`.`Prenom`, \' \', `Ass`.`Nom`) AS `Ass_NomComplet`,  \r\n`Ass`.`DateNaissance`                    AS `Ass_DateNaissance`,  \r\n`Ass`.`Ville`                            AS `Ass_Ville`,  \r\n\r\n`Cl`.`DescCourtFR`                       AS `Cl_DescCourtFR`,  \r\n`Cl`.`DescCourtEN`                       AS `Cl_DescCourtEN`,  \r\n`Cl`.`DescLongFR`                        AS `Cl_DescLongFR`,  \r\n`Cl`.`DescLongEN`                        AS `Cl_DescLongEN`,  \r\n\r\n`G`.`Genre`                              AS `G_Genre`,  \r\n`G`.`DescCourtFR`                        AS `G_DescCourtFR`,  \r\n`G`.`DescCourtEN`                        AS `G_DescCourtEN`,  \r\n`G`.`DescLongFR`                         AS `G_DescLongFR`,  \r\n`G`.`DescLongEN`                         AS `G_DescLongEN`,  \r\n\r\n`Ci`.`NomLongFR`                         AS `Ci_NomLongFR`,  \r\n`Ci`.`NomLongEN`                         AS `Ci_NomLongEN`,  \r\n`Ci`.`NomMoyenFR`                        AS `Ci_NomMoyenFR`,  \r\n`Ci`.`NomMoyenEN`                        AS `Ci_NomMoyenEN`,  \r\n`Ci`.`NomCourtFR`                        AS `Ci_NomCourtFR`,  \r\n`Ci`.`NomCourtEN`                        AS `Ci_NomCourtEN`,  \r\n\r\n`M`.`CodeModule`                         AS `M_CodeModule`,  \r\n`M`.`ModuleStart`                        AS `M_ModuleStart`,  \r\n`M`.`ModuleEnd`                          AS `M_ModuleEnd`,  \r\n\r\n`E`.`Prenom`                             AS `E_Prenom`,  \r\n`E`.`Nom`                                AS `E_Nom`,  \r\nCONCAT(TRIM(IFNULL(`E`.`Prenom`,\'\')), \' \', TRIM(IFNULL(`E`.`Nom`,\'\')))     AS `E_NomComplet`,  \r\n\r\n`Prod`.`Prenom`                             AS `Prod_Prenom`,  \r\n`Prod`.`Nom`                                AS `Prod_Nom`,  \r\nCONCAT(TRIM(IFNULL(`Prod`.`Prenom`,\'\')), \' \', TRIM(IFNULL(`Prod`.`Nom`,\'\')))     AS `Prod_NomComplet`,  \r\n\r\n`P`.`DateEffective`                      AS `P_DateEffective`,  \r\n`P`.`DateEcheance`                       AS `P_DateEcheance`,  \r\n`P`.`Montant`                            AS `P_Montant`,  \r\n`P`.`PrimeTotal`                         AS `P_PrimeTotal`,  \r\n`P`.`PrimeAnnuel`                        AS `P_PrimeAnnuel`,  \r\n`P`.`Solde`                              AS `P_Solde`,  \r\n\r\n`LCSC`.`Code`                            AS `LCSC_Code`,  \r\n`LCSC`.`SousCode`                        AS `LCSC_SousCode`,  \r\n`LCSC`.`DescFR`                          AS `LCSC_DescFR`,  \r\n`LCSC`.`DescEN`                          AS `LCSC_DescEN`', 
    'SP_V_OperationDetail', 
    'LCSC.GroupFacture', 
    ' ', 
    ' ', 
    NULL, 
    ' ', 
    NULL, 
    NULL, 
    NULL, 
    'Date,DatePer,Producteur,Assureur', 
    'ChampDatePerName', 
    'Evroren', 
    NULL, 
    'O.FKSuccursale', 
    'O.FKModule', 
    'O.DateEff', 
    NULL, 
    'O.DateOp', 
    'O.DatePeriode', 
    'O.PkProducteur', 
    'O.PKUser', 
    NULL, 
    NULL, 
    NULL, 
    NULL, 
    'O.FKCie', 
    'O.FKGenre', 
    'O.FKCodeSousCode', 
    NULL, 
    'O.TypePol', 
    NULL, 
    '1', 
    'Normal', 
    '1', 
    'Producteur', 
    NULL, 
    '0', 
    '0', 
    NULL, 
    NULL, 
    NULL, 
    NULL, 
    NULL, 
    '1', 
    '2021-01-15 15:27:40' 
  ); ")

        'Web Zone Client: Assurer
        AddToDictio("SP_WebAssurerDetailInfo", New Routine With {.ChangeTab = False, .RoutineType = e_RoutineType.StoredProc,
        .RoutineVariables = "(FKCli INT, PKFicheClient INT)",
        .RoutineDefinition = "BEGIN 
 DECLARE pRequete TEXT; 
 DECLARE OrderBy TEXT; 
 DECLARE InfoPolice TEXT; 
 DECLARE InfoVehicule TEXT; 
 DECLARE InfoCondPrinc TEXT; 
 DECLARE InfoCondOcc TEXT; 
 DECLARE InfoCondExclut TEXT; 
 DECLARE InfoHabitation TEXT; 
 DECLARE InfoDocument TEXT;   
 DECLARE InfoQuestionnaire TEXT;   
 
SET InfoPolice = CONCAT(""SELECT cast(P.PoliceNum+F.DF as DECIMAL(20,18)) AS Profondeur,  
			P.FKFicheClient,  
			P.PoliceNum,  
			P.NoPolice,  
			CONCAT(C.DescCourtFR, ' - ',P.NoPolice, 
				IF(WC.AfficherPrime OR WC.AfficherSolde,'<br>',''),IF(WC.AfficherPrime,CONCAT('Prime: ',P.PrimeTotal,'$ '),''),IF(WC.AfficherSolde,CONCAT('Solde: ',P.Solde,'$'),''), 
				'<br>(',CD.NomLongFR, 
				IF(TRIM(CD.SinEmail)<>'',CONCAT(', ',CD.SinEmail),''), 
				IF(TRIM(CD.SinTel)<>'',CONCAT(', ',CD.SinTel),''), 
				IF(TRIM(CD.SinSansFraisTel)<>'',CONCAT(', ',CD.SinSansFraisTel),''), 
			')') AS DescCourtFR,  
			-- CONCAT(C.DescCourtFR, ' - ',P.NoPolice) AS DescCourtFR,  
			CONCAT(C.DescCourtEN, ' - ',P.NoPolice, 
				IF(WC.AfficherPrime OR WC.AfficherSolde,'<br>',''),IF(WC.AfficherPrime,CONCAT('Premium: ',P.PrimeTotal,'$ '),''),IF(WC.AfficherSolde,CONCAT('Balance: ',P.Solde,'$'),''), 
				'<br>(',CD.NomLongEN, 
				IF(TRIM(CD.SinEmail)<>'',CONCAT(', ',CD.SinEmail),''), 
				IF(TRIM(CD.SinTel)<>'',CONCAT(', ',CD.SinTel),''), 
				IF(TRIM(CD.SinSansFraisTel)<>'',CONCAT(', ',CD.SinSansFraisTel),''), 
			')') AS DescCourtEN,  
			CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum) AS ColColapse,  
			'' AS TagInfo, 
			REPLACE(REPLACE(F.HTML,'!content',CONCAT('Colaps',P.FKFicheClient, '-',P.PoliceNum)),'&',C.DescCourtFR) AS HTML 
			FROM Polices AS P 
			JOIN Classes AS C 
			  ON C.PKClasse = P.FKClasse 
			left join CieDetails as CD on P.FKCie=CD.PKCieDetail 
			join WebConfig as WC 
			join (SELECT 0 as DF,'<div class=& data-toggle=""""collapse"""" data-target=""""#!content"""">?<div class=""""no-collapsable collapse in"""" id=""""!content"""">\n\r' as HTML union SELECT 1 AS DF, '</div></div>\n\r' as HTML) as F 
			WHERE P.FKStatusPolice IN (3,4) 
			AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoHabitation = CONCAT(""SELECT HE.NoPolice + HE.NoEmplacement/1000 + F.DF AS Profondeur,  
				HE.FKFicheClient,  
				HE.NoPolice,  
				HE.NoEmplacement,  
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')),  
				CONCAT(IFNULL(Rue,''),' ', IFNULL(Ville,''), ' ', IFNULL(Province,''), ' ', IFNULL(CPostal,'')),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML  
				FROM HabiEmplacements AS HE 
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '</div>\n\r' as HTML) AS F 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
				      FROM HabiEmplacements 
				      GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = HE.DLSequence 
				  AND Sec.FKFicheClient = HE.FKFicheClient 
				  AND Sec.NoPolice = HE.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = HE.FKFicheClient 
				  AND P.PoliceNum = HE.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				AND P.FKFicheClient = "", PKFicheClient); 
		 
SET InfoVehicule = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 + F.DF AS Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				VehNo,  
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')),  
				CONCAT(IFNULL(Marque,''),' ', IFNULL(Annee,''), ' ', IFNULL(Serie,'')),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'   <div>?\n\r' as HTML union SELect 1/10000 AS DF, '   </div>\n\r' as HTML) AS F 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoCondPrinc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000 +0.00001 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.1'),  
				CONCAT('Conducteur principal: ',AC.CondNom),  
				CONCAT('Principal driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond = AV.NoCondPrinc 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
				 
 SET InfoCondOcc = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00002 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.2'), CONCAT('Conducteur occasionnel: ',AC.CondNom),  
				CONCAT('Ocasional driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond IN (IFNULL(AV.NoCondOcc1,0),IFNULL(AV.NoCondOcc2,0),IFNULL(AV.NoCondOcc3,0)) 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoCondExclut = CONCAT(""SELECT AV.NoPolice + AV.VehNo/1000  +0.00003 + F.DF as Profondeur,  
				AV.FKFicheClient,  
				AV.NoPolice,  
				CONCAT(AV.VehNo,'.3'),  
				CONCAT('Conducteur exclut: ',AC.CondNom),  
				CONCAT('Excluded driver: ',AC.CondNom),  
				'' AS ColColapse,  
				'' AS TagInfo, 
				F.HTML 
				FROM AutoVehicules AS AV 
				JOIN (SELECT 0 as DF,'      <div>?\n\r' as HTML union SELect 0.000001 AS DF, '      </div>\n\r' as HTML) AS F 
				JOIN AutoConducteurs AS AC 
				  ON AC.FKFicheClient = AV.FKFicheClient 
				  AND AC.NoPolice = AV.NoPolice 
				  AND AC.DLSequence = AV.DLSequence 
				  AND AC.NoCond = AV.NoCondSec 
				JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS DLSequence 
					FROM AutoVehicules 
					GROUP BY FKFicheClient, NoPolice) AS Sec 
				  ON Sec.DLSequence = AV.DLSequence 
				  AND Sec.FKFicheClient = AV.FKFicheClient 
				  AND Sec.NoPolice = AV.NoPolice 
				JOIN Polices AS P 
				  ON P.FKFicheClient = AV.FKFicheClient 
				  AND P.PoliceNum = AV.NoPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				  AND P.FKFicheClient = "", PKFicheClient); 
 
 SET InfoDocument = CONCAT(""SELECT W.FKPolice + 0.9 AS Profondeur,  
				W.FKFicheClient,  
				W.FKPolice, 
				'',  
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'%','%25'),'&','%26'),'#','%23'),'\""','%22'),'<','%3C'),'>','%3E') , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'&','&amp;'),'<','&lt;'),'>','&gt;'),'\""','&quot;'),'''','&#39;') , '</a>') AS DescFR, 
				concat('   <a href=\""showfile.php?fid=', FSP.FileID, '&file=''',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'%','%25'),'&','%26'),'#','%23'),'\""','%22'),'<','%3C'),'>','%3E') , '''&fdate=', FSP.FilesDate, '&ftype=', 'application/pdf', '\"">',REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(FSP.FileName,'&','&amp;'),'<','&lt;'),'>','&gt;'),'\""','&quot;'),'''','&#39;') , '</a>') AS DescEN, 
				'' AS ColColapse,  
				'' AS TagInfo, 
				'?' AS HTML 
				FROM WebDocumentClient AS W 
				JOIN FilesSansPapier AS FSP 
				  ON W.FKFicheClient = FSP.FKFicheClient 
				  AND W.FKPolice = FSP.FKPolice 
				  AND W.FileID = FSP.FileID 
				  AND W.FileDate = FSP.FilesDate 
				JOIN Polices AS P 
				  ON P.FKFicheClient = W.FKFicheClient 
				  AND P.PoliceNum = W.FKPolice 
				WHERE P.FKStatusPolice IN (3,4) 
				AND P.FKFicheClient = "", PKFicheClient,"" GROUP BY W.PKWebDocumentClient ""); 
 
SET InfoQuestionnaire= CONCAT(""SELECT cast(P.PoliceNum+0.0000001 as DECIMAL(20,18)) AS Profondeur,  
			P.FKFicheClient,  
			P.PoliceNum,  
			P.NoPolice,  
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">', 
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>', 
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>', 
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomFR, '</button>' ORDER BY WQ.NomFR SEPARATOR ''), 
				'</form>') AS DescCourtFR,  
			CONCAT('<form method=""""post"""" class=""""defaultCol"""" action=""""AssurerQuestion.php"""">', 
				'<input type=""""hidden"""" name=""""FKFicheClient"""" value=' ,P.FKFicheClient, '>', 
				'<input type=""""hidden"""" name=""""PoliceNum"""" value=' ,P.PoliceNum, '>', 
				GROUP_CONCAT('<button  class=""""btn btn-primary"""" name=""""FKQuestionnaire"""" value=' ,WQ.PKQuestionnaire, '>' ,WQ.NomEN, '</button>' ORDER BY WQ.NomFR SEPARATOR ''), 
				'</form>') AS DescCourtEN,  
			'' AS ColColapse,  
			'' AS TagInfo, 
			'?' AS HTML 
			FROM Polices AS P 
			JOIN `WebZoneClientQuestionnaire` AS WQ 
			  ON WQ.`FKQuestionnaireType` = P.`FKClasse` 
			WHERE P.FKStatusPolice IN (3,4) 
			AND P.FKFicheClient = "", PKFicheClient, "" GROUP BY P.FKFicheClient, P.PoliceNum""); 
							   
 SET OrderBy = "" ORDER BY FKFicheClient, PoliceNum, Profondeur ""; 
 
 SET @pRequete = CONCAT(InfoPolice, "" UNION "",InfoVehicule, "" UNION "",InfoCondPrinc, "" UNION "",InfoCondOcc, "" UNION "",InfoCondExclut, "" UNION "", InfoDocument, "" UNION "",InfoHabitation, "" UNION "", InfoQuestionnaire); 
 SET @pRequete = CONCAT('SELECT FKFicheClient, PoliceNum, Profondeur, REPLACE(HTML,''?'',DescCourtFR) AS HTMLFR, ColColapse FROM (',@pRequete ,') AS DTA ', OrderBy); 
 
 PREPARE stmt FROM @pRequete; 
 EXECUTE stmt; 
 DEALLOCATE PREPARE stmt; 
END "})

        ' The last argument picks which Rapports field is overwritten; here it is Tables for the
        ' MoisAnneeEff report.
        UpdateRapportTable.UpdateTable("MoisAnneeEff", "SP_V_RapportMoisAnneeEff", UpdateRapportCol.Tables)

        'Page de conficguration de la page Web Assurer
        If Not G_DBConnection.TableExist("WebConfig", "DATABASE()") Then
            ' The table is created with one row of default settings. The portal procedure joins WebConfig with no
            ' condition, so until a row exists the procedure returns no policy lines. With several
            ' rows, each policy line repeats once for each distinct combination of settings.
            ' AfficherPrime and AfficherSolde default to 1, so the premium and balance are shown
            ' unless they are set to 0. The TableExist check lets the step run again without
            ' failing on CREATE TABLE.
            G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE `WebConfig` (   
  `PKWebConfig` INT(12) NOT NULL AUTO_INCREMENT, 
  `AfficherPrime` TINYINT(1) DEFAULT 1 NULL, 
  `AfficherSolde` TINYINT(1) DEFAULT 1 NULL, 
  `UrlLogo` VARCHAR(500) DEFAULT '', 
  PRIMARY KEY (`PKWebConfig`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;")
            ' The empty column list and VALUES () give every column its declared default, and
            ' PKWebConfig takes the next AUTO_INCREMENT value. This insert sits inside the same If
            ' as CREATE TABLE, so running the step again adds no second row.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `WebConfig` () VALUES ();")
        End If

        '============================================================================================

        'Avoir acces seulement à la page Sans Papier Ecoute De Appel avec les przmissions pour cette page
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_SansPapierEcouteAppel", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_SansPapierEcouteAppel` TINYINT(1) DEFAULT 1 NULL AFTER `D_ConciliationAutomatique`;", True, "DATABASE()")

        ' Gross amounts here include MontantBrutNonComi, and Taxable subtracts NonTaxable from
        ' that total. For example, 1000 gross, 200 non-commission and 150 non-taxable give
        ' MontantBrut 1200 and Taxable 1050. A missing Honoraire becomes 0, and Tax falls back to
        ' the insurer's Tax when the operation has none. TRIM removes the outer space left when
        ' the first or last name is an empty string, and NomCompletInvert puts the last name
        ' first.
        UpdateRapportTable.UpdateTable("Taxe_Fact", "O.FKClient, 
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert, 
O.DateEff, 
O.DatePeriode, 
O.DateOp, 
O.FkPolice, 
O.NumOperation, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
G.DescCourtFR AS G_DescCourtFR, 
G.DescCourtEN AS G_DescCourtEN, 
LCSC.GroupeDescFR AS LCSC_GroupeDescFR, 
LCSC.GroupeDescEN AS LCSC_GroupeDescEN, 
O.MontantBrut + O.MontantBrutNonComi as MontantBrut, 
O.MontantBrut + O.MontantBrutNonComi + O.MontantTaxe as MontantBrutEtTaxe, 
O.FDMontant as FDMontant, 
(IFNULL(O.Honoraire,0)) AS Honoraire, 
O.NonTaxable as NonTaxable, 
(O.MontantBrut + O.MontantBrutNonComi - O.NonTaxable) AS Taxable,  
O.TauxTaxe,  
O.MontantTaxe as MontantTaxe, 
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax", UpdateRapportCol.SelectColumns)

        ' This column list is identical to the one for Taxe_Fact. Change both together, or the two
        ' tax reports will compute amounts differently.
        UpdateRapportTable.UpdateTable("Taxe_FactAssureur", "O.FKClient, 
TRIM(CONCAT(`Cli`.`Prenom`, ' ', `Cli`.`Nom`)) AS NomComplet, TRIM(CONCAT(`Cli`.`Nom`, ' ', `Cli`.`Prenom`)) AS NomCompletInvert, 
O.DateEff, 
O.DatePeriode, 
O.DateOp, 
O.FkPolice, 
O.NumOperation, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
G.DescCourtFR AS G_DescCourtFR, 
G.DescCourtEN AS G_DescCourtEN, 
LCSC.GroupeDescFR AS LCSC_GroupeDescFR, 
LCSC.GroupeDescEN AS LCSC_GroupeDescEN, 
O.MontantBrut + O.MontantBrutNonComi as MontantBrut, 
O.MontantBrut + O.MontantBrutNonComi + O.MontantTaxe as MontantBrutEtTaxe, 
O.FDMontant as FDMontant, 
(IFNULL(O.Honoraire,0)) AS Honoraire, 
O.NonTaxable as NonTaxable, 
(O.MontantBrut + O.MontantBrutNonComi - O.NonTaxable) AS Taxable,  
O.TauxTaxe,  
O.MontantTaxe as MontantTaxe, 
IFNULL(O.Tax, `Ci`.`Tax`) AS Tax", UpdateRapportCol.SelectColumns)

    End Sub

#End Region

End Module
