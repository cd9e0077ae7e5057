Partial Module Changement_1_18

    ''' <summary>
    ''' Applies the step-40 schema and routine changes through G_DBConnection, one call after
    ''' another in a fixed order. Changement_1_18_40 runs ChangementIxmelix_1_18_40 first, then this
    ''' method, and only then writes SubUpdate = 41. Several statements here place a new column
    ''' AFTER one created earlier in this same method, so moving a call up or down can make a later
    ''' ALTER name a column that does not exist yet. Each MySQL CHANGE clause replaces the column's
    ''' whole definition, so any default, charset, collation or comment not restated in the text is
    ''' removed from that column.
    ''' </summary>
    Private Sub ChangementMaxime_1_18_40()

        ' Only Required is named in the call, but the statement changes four columns. Required,
        ' Display and AllowNull become NOT NULL, while EvrorenRequired stays nullable.
        G_DBConnection.AlterColumnToTable("Question", "Required", "TINYINT(1)",
                          "ALTER TABLE `Question`   
CHANGE `Required` `Required` TINYINT(1) DEFAULT 0 NOT NULL COMMENT 'Si cette question doit absolument être répondu.',
CHANGE `Display` `Display` TINYINT(1) DEFAULT 0 NOT NULL,
CHANGE `EvrorenRequired` `EvrorenRequired` TINYINT(1) DEFAULT 0 NULL,
CHANGE `AllowNull` `AllowNull` TINYINT(1) DEFAULT 0 NOT NULL;", False)

        ' Only Prenom is redefined here. Because CHANGE replaces the full definition, the charset,
        ' collation and NULL setting are all written out again; any default or comment the column
        ' held before and not repeated here is lost. Widening to 300 characters keeps every stored
        ' value as it is.
        G_DBConnection.AlterColumnToTable("Clients", "Prenom", "VARCHAR(300)",
                                  "ALTER TABLE `Clients`
CHANGE `Prenom` `Prenom` VARCHAR (300) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)

        ' One ALTER adds both columns. PropoConsNote goes after PropoCons, so PropoCons must come
        ' first in the statement, and FalliteNote must already exist.
        G_DBConnection.AddColumnToTable("Clients", "PropoCons",
                       "ALTER TABLE `Clients`
  ADD COLUMN `PropoCons` VARCHAR (5) CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'N/A' NULL AFTER `FalliteNote`,
  ADD COLUMN `PropoConsNote` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `PropoCons`;")

        ' The join has no condition, so every preference row takes B2B2CHideInsideCalls from
        ' Licences. With Licences empty no row is updated and the column keeps its default 0.
        G_DBConnection.AddColumnToTable("EmployesPreference", "HideAppelInterne", "ALTER TABLE `EmployesPreference`
ADD COLUMN `HideAppelInterne` TINYINT (1) DEFAULT 0 NULL;
UPDATE EmployesPreference AS EP
JOIN Licences AS L
SET EP.HideAppelInterne = L.B2B2CHideInsideCalls;")

        ' This column must exist before B2B2CTransfertTacheManuel is placed after it. The summary
        ' report reads it through S.
        G_DBConnection.AddColumnToTable("Succursales", "SomDeCompIncludeTransfert", "ALTER TABLE `Succursales` ADD COLUMN `SomDeCompIncludeTransfert` TINYINT (1) DEFAULT 0 NULL AFTER `TacheFiltrePopUp`;")

        ' Describes the stored procedure SP_V_SomCompt, which is handed to AddToDictio once all
        ' its fields are set. The body writes the shared FROM text once, then builds @pRequete
        ' from SELECT, the field list, that FROM, pWhere, pGroup and pOrder, in that order. Before
        ' it prepares the query, it inserts into FraisByOper one summed row for each Frais.FKOper
        ' that has no FraisByOper row yet, so each call fills in only missing operations and never
        ' refreshes rows already there. The inner join to Succursales drops every operation whose
        ' FKSuccursale matches no ID.
        Dim _r As New Routine
        _r.ChangeTab = False
        ' A procedure is required rather than a function: MySQL accepts PREPARE and EXECUTE in
        ' stored procedures but not in stored functions or triggers, and the caller gets the
        ' result set produced by EXECUTE.
        _r.RoutineType = e_RoutineType.StoredProc
        ' Arguments are matched by position as pWhere, pOrder, pChamps, pGroup, which is not the
        ' order the clauses are joined. For example, CALL SP_V_SomCompt('WHERE O.FKSuccursale =
        ' 3', 'ORDER BY ID', 'COUNT(*) AS N, O.FKSuccursale AS ID', 'GROUP BY O.FKSuccursale')
        ' runs SELECT COUNT(*) AS N, O.FKSuccursale AS ID FROM ... WHERE O.FKSuccursale = 3 GROUP
        ' BY O.FKSuccursale ORDER BY ID. The query sits in the user variable @pRequete rather than
        ' a local because PREPARE reads only a string literal or a user variable.
        _r.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Callers pass pWhere, pGroup and pOrder as whole clauses, keywords included, since they
        ' are pasted in as they are. A blank pChamps selects O.*. Pass '' rather than NULL: CONCAT
        ' returns NULL when any argument is NULL, and PREPARE then has no statement.
        _r.RoutineDefinition = "BEGIN 

DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 

SET pChampsDefault =""O.*""; 

SET pRequete = "" FROM Operation AS O 
				LEFT JOIN LstCodeSousCodes AS LCSC 
				  ON LCSC.PKCodeSousCode = O.FKCodeSousCode 
				LEFT JOIN `CieDetails` `Ci` 
				  ON `Ci`.`PKCieDetail` = `O`.`FKCie`
				LEFT JOIN FraisByOper AS F
				  ON F.PKOper = O.PKOperation 
				JOIN Succursales as S
				  ON S.ID = O.FKSuccursale"" ;

IF TRIM(pChamps) = """" THEN 
           SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
ELSE 
           SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
END IF; 

INSERT INTO FraisByOper  
   (SELECT F.`FKOper`,   
           F.`FKFicheClient`,   
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
               IF(FD.FKType = 1,       
                  (F.`Montant` + F.`Taxe`),       
                  0)
               ,0)
              ) AS FDCab,
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
                  IF(FD.FKType = 2,       
                     (F.`Montant` + F.`Taxe`),       
                     0)
               ,0)   
              ) AS FDProd,   
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
                  IF(FD.FKType = 3,       
                     (F.`Montant` + F.`Taxe`),       
                     0 )
                  ,0)   
              ) AS FDUser,   
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
                  IF(FD.FKType = 4,       
                     (F.`Montant` + F.`Taxe`),       
                     0)
                  ,0)   
              ) AS FDAssu,   
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
                  IF(FD.FKType = 5,       
                     (F.`Montant` + F.`Taxe`),       
                      0)
                  ,0)   
              ) AS FDSuc,   
           SUM(IF(F.FKTypeFrais <> 1 AND O.NSF = 0,     
                  IF(FD.FKType = 0,       
                     (F.`Montant` + F.`Taxe`),       
                     0)
                  ,0)   
              ) AS FDAutre ,   
           SUM(IF(F.FKTypeFrais = 1 AND O.NSF = 0,
                  (F.`Montant` + F.`Taxe`)
                  ,0)
              ) AS FDInterest,   
           SUM(IF(O.NSF <> 0, 
                  (F.`Montant` + F.`Taxe`),
                  0)
              ) AS FDNSF 
   FROM Frais AS F    
   LEFT JOIN `FraisDivers` AS FD      
      ON FD.`PKFraisDivers` = F.`FKTypeFrais`    
   LEFT JOIN Operation AS O      
      ON O.PkOperation = F.FKOper    
   LEFT JOIN FraisByOper AS FBO      
      ON FBO.PKOper = F.FKOper  
   WHERE FBO.PKOper IS NULL  
   GROUP BY F.`FKOper`) ;

PREPARE stmt FROM @pRequete; 

EXECUTE stmt; 
END"
        ' Registers the routine under the name the report query calls. The FraisByOper rows the
        ' body inserts sort each fee by type. For example, an operation with NSF = 0 that has a
        ' type-1 fee of 20 with no tax and a fee whose FraisDivers FKType is 2 for 50 plus 7.50
        ' tax gets FDInterest 20 and FDProd 57.50. With NSF = 1, both fees go to FDNSF as 77.50
        ' and every other sum is 0. A fee with no matching Operation row adds 0 to every column,
        ' because the NULL NSF fails every test. SommaireComptab reads FDAssu and the sum of
        ' FDCab, FDProd, FDUser, FDSuc and FDAutre, but not FDInterest or FDNSF.
        AddToDictio("SP_V_SomCompt", _r)

        ' The aliases O, LCSC, Ci, F and S must match the FROM built by SP_V_SomCompt, and S
        ' exists only through its Succursales join.
        UpdateRapportTable.UpdateTable("SommaireComptab",
                 "'' AS TEXT,
SUM(IF(LCSC.`GroupFacture` = 1, IF(O.TypePol = 'A',MontantBrut+MontantTaxe,0)+IF(O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe,0),0)) AS CAR_Fact,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantBrut`- MontantComiComp,0)) AS Prime,
SUM(IF(O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantComiComp`,0)) AS MontantComiComp,
SUM(IF(Ci.`Tax` = 'Assureur' AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA_Paya,
SUM(IF( (Ci.`Tax` <> 'Assureur' OR Ci.Tax IS NULL) AND O.TypePol = 'A' AND LCSC.`GroupFacture` = 1,`MontantTaxe`,0)) AS TPA,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire),0)) AS Hon,
SUM(IF(LCSC.`GroupFacture` = 1 AND O.`Code` <> 'DIV', IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0),0)) AS HonByCies,
SUM(IF(O.`Code` <> 'DIV' AND O.NSF = 0 AND LCSC.`GroupFacture` = 1,O.FDMontant + O.FDMontantTaxe,0)) AS FraisDivers,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS CAR_Interets,
SUM(IF(O.`Code` = 'DIV' AND O.NSF = 0, O.FDMontant + O.FDMontantTaxe,0)) AS Interets,
SUM(IF(LCSC.`Code` = 'ACP',O.`MontantBrut`,0)) AS Acompte,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1,(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Encaissement,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1,(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Encaissement,
SUM(IF((LCSC.`Code` IN ('E','F') OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'E',FALSE)) AND O.`NSF` <= 1, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Encaissement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)),(O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Remboursement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)),(IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Remboursement,
SUM(IF((LCSC.`Code` = 'M' OR IF(S.SomDeCompIncludeTransfert, LCSC.`Code` = 'T' AND LCSC.SousCode = 'M',FALSE)), (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Remboursement,
SUM(IF(O.`NSF` = 2, (O.`MontantBrut` + O.`MontantTaxe` + IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire) + O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS NSF,
SUM(IF(O.`NSF` = 3, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`, 0)) AS Hon_NSF,
SUM(IF(O.`NSF` = 3 , (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_NSF,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.`MontantBrut` + O.`MontantTaxe`) * LCSC.`DebitCredit`,0)) AS Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (IF(IFNULL(O.HonPayedByCie,FALSE),0,O.Honoraire)) * LCSC.`DebitCredit`,0)) AS Hon_Ajustement,
SUM(IF(LCSC.`Code` = 'J' AND O.`NSF` <> 2, (O.FDMontant + O.FDMontantTaxe) * LCSC.`DebitCredit`,0)) AS FD_Ajustement,
SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) AS AgenceDirect,
SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) AS Commission,
ROUND(SUM(IF(LCSC.GroupFacture = 1, O.`MontantComiComp`,0)) / SUM(IF(LCSC.GroupFacture = 1, O.MontantBrut ,0)) * 100,2) AS Taux,
SUM(IF( LCSC.`Code` IN('E','M','T','F'),`MontantTaxe` * -1,0)) AS PAYABLE_TPA,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDAssu`,0)) AS FDAssu,
SUM(IF(LCSC.`GroupFacture` = 1, F.`FDCab`+F.`FDProd`+F.`FDUser`+F.`FDSuc`+F.`FDAutre`,0)) AS FDAutre,
O.FKSuccursale AS ID",
UpdateRapportCol.SelectColumns)


        ' With no AFTER clause, the column is appended as the table's last column at this point,
        ' and existing preference rows get 0. IgnoreMissingNumberSearch is later placed directly
        ' after it, so this ADD must run first.
        G_DBConnection.AddColumnToTable("EmployesPreference", "AfficherMenuOuverture", "ALTER TABLE `EmployesPreference`
  ADD COLUMN `AfficherMenuOuverture` TINYINT (1) DEFAULT 0 NULL;")

        ' The call names only the first column, but every listed column is redefined.
        ' AutoExpendPersonne and AutoExpendSouscription become NOT NULL; the rest stay nullable
        ' with default 0.
        G_DBConnection.AlterColumnToTable("EmployesPreference", "ShortCutFicheClientDisplayCorriger", "TINYINT(1)",
                   "ALTER TABLE `EmployesPreference`
  CHANGE `ShortCutFicheClientDisplayCorriger` `ShortCutFicheClientDisplayCorriger` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayAbeyanceNote` `ShortCutFicheClientDisplayAbeyanceNote` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayLien` `ShortCutFicheClientDisplayLien` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayEtiquette` `ShortCutFicheClientDisplayEtiquette` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayVerifier` `ShortCutFicheClientDisplayVerifier` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayDuplicataClient` `ShortCutFicheClientDisplayDuplicataClient` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayPolice` `ShortCutFicheClientDisplayPolice` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayProposition` `ShortCutFicheClientDisplayProposition` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayQuotation` `ShortCutFicheClientDisplayQuotation` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayFacturerProposition` `ShortCutFicheClientDisplayFacturerProposition` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayRenouvellement` `ShortCutFicheClientDisplayRenouvellement` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayAvenant` `ShortCutFicheClientDisplayAvenant` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCote` `ShortCutFicheClientDisplayCote` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayAnnulation` `ShortCutFicheClientDisplayAnnulation` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayAnnulationEnPlein` `ShortCutFicheClientDisplayAnnulationEnPlein` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayConsultation` `ShortCutFicheClientDisplayConsultation` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplaySinistre` `ShortCutFicheClientDisplaySinistre` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayDuplicataPolice` `ShortCutFicheClientDisplayDuplicataPolice` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayDeplace` `ShortCutFicheClientDisplayDeplace` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCarteRose` `ShortCutFicheClientDisplayCarteRose` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCommunicationAssureur` `ShortCutFicheClientDisplayCommunicationAssureur` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCommunicationClient` `ShortCutFicheClientDisplayCommunicationClient` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCommunicationExportCalc` `ShortCutFicheClientDisplayCommunicationExportCalc` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayCommunicationInterfaceCalc` `ShortCutFicheClientDisplayCommunicationInterfaceCalc` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplaySansPapier` `ShortCutFicheClientDisplaySansPapier` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayEncaissement` `ShortCutFicheClientDisplayEncaissement` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayRemboursement` `ShortCutFicheClientDisplayRemboursement` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayAjustement` `ShortCutFicheClientDisplayAjustement` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTransfert` `ShortCutFicheClientDisplayTransfert` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayNSF` `ShortCutFicheClientDisplayNSF` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayPostdate` `ShortCutFicheClientDisplayPostdate` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayReleveCompte` `ShortCutFicheClientDisplayReleveCompte` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayHistorique` `ShortCutFicheClientDisplayHistorique` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayQuestionnaireFicheClient` `ShortCutFicheClientDisplayQuestionnaireFicheClient` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayQuestionnairePolice` `ShortCutFicheClientDisplayQuestionnairePolice` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayLog` `ShortCutFicheClientDisplayLog` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayFavorite` `ShortCutFicheClientDisplayFavorite` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayProrata` `ShortCutFicheClientDisplayProrata` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTacheNote` `ShortCutFicheClientDisplayTacheNote` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTacheAttention` `ShortCutFicheClientDisplayTacheAttention` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTacheTelephone` `ShortCutFicheClientDisplayTacheTelephone` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTacheSuivi` `ShortCutFicheClientDisplayTacheSuivi` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTacheReunion` `ShortCutFicheClientDisplayTacheReunion` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayTache` `ShortCutFicheClientDisplayTache` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayActiviter` `ShortCutFicheClientDisplayActiviter` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ShortCutFicheClientDisplayListeLog` `ShortCutFicheClientDisplayListeLog` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `ImportationAutomatiqueScan` `ImportationAutomatiqueScan` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `SuppressionImportationAutomatiqueScan` `SuppressionImportationAutomatiqueScan` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `AutoExpendPersonne` `AutoExpendPersonne` TINYINT (1) DEFAULT 0 NOT NULL,
  CHANGE `AutoExpendSouscription` `AutoExpendSouscription` TINYINT (1) DEFAULT 0 NOT NULL,
  CHANGE `AutoShowFinancementSurEncaissement` `AutoShowFinancementSurEncaissement` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `AutoShowFinancementSurReleveDeCompte` `AutoShowFinancementSurReleveDeCompte` TINYINT (1) DEFAULT 0 NULL,
  CHANGE `FacturationAvecTache` `FacturationAvecTache` TINYINT (1) DEFAULT 0 NULL;",
                   False)

        ' Relies on AfficherMenuOuverture being added just above.
        G_DBConnection.AddColumnToTable("EmployesPreference", "IgnoreMissingNumberSearch",
                   "ALTER TABLE `EmployesPreference`
ADD COLUMN `IgnoreMissingNumberSearch` TINYINT (1) DEFAULT 0 NULL AFTER `AfficherMenuOuverture`;")

        ' Relies on SomDeCompIncludeTransfert being added earlier in this method.
        G_DBConnection.AddColumnToTable("Succursales", "B2B2CTransfertTacheManuel",
                   "ALTER TABLE `Succursales`
ADD COLUMN `B2B2CTransfertTacheManuel` TINYINT (1) DEFAULT 0 NULL AFTER `SomDeCompIncludeTransfert`;")

        ' Existing Integration values must be one of these three members or NULL for the change to
        ' keep them.
        G_DBConnection.AlterColumnToTable("Financiers", "Integration", "ENUM('Vellatix','SimplePIN','FirstInsurence')",
                   "ALTER TABLE `Financiers`
  CHANGE `Integration` `Integration` ENUM ('Vellatix','SimplePIN','FirstInsurence') CHARSET utf8 COLLATE utf8_unicode_ci NULL;",
                   False)

        ' ENUM values are stored by position, so keep the existing members in their order and
        ' append new ones at the end. Rows must hold a listed value or NULL.
        G_DBConnection.AlterColumnToTable("QuickMessage", "Type", "ENUM('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache','Ajustement','Courriel')",
                   "ALTER TABLE `QuickMessage`
CHANGE `Type` `Type` ENUM('Facture','TitreDeTacheSuivis','TitreTacheToutSaufSuivis','ReleveDeCompte','Transfert','Encaissement','Remboursement','ContenuDeTache','Ajustement','Courriel') CHARSET utf8 COLLATE utf8_unicode_ci NULL;",
                   False)

        ' The name contains "--", so it needs backquotes everywhere it is used in SQL.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--SansPapierCreerNouveauFromCopy",
                   "ALTER TABLE `DroitAdministrateurs`
ADD COLUMN `D_Gestion--SansPapierCreerNouveauFromCopy` TINYINT (1) DEFAULT 0 NULL;")

        ' The column comment and collation are written out again because CHANGE would otherwise
        ' drop them. Stored values longer than 40 characters make the ALTER fail in strict SQL
        ' mode, or are cut to 40 characters otherwise, so existing data must fit within the new
        ' length.
        G_DBConnection.AlterColumnToTable("Operation", "NoIARD", "VARCHAR(40)",
                   "ALTER TABLE `Operation`
  CHANGE `NoIARD` `NoIARD` VARCHAR (40) CHARSET utf8 COLLATE utf8_unicode_ci NULL COMMENT 'Numeros de la police';",
                   False)

        ' Placed after FKEmployerOpenBy, which must exist.
        G_DBConnection.AddColumnToTable("Taches", "PoliceList",
                   "ALTER TABLE `Taches`
  ADD COLUMN `PoliceList` VARCHAR (200) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FKEmployerOpenBy`;")


        ' The INSERT writes IsDroitAdmin, so it must follow the ADD COLUMN in the same text. Each
        ' row pairs French and English labels with the control name in ctrl.
        G_DBConnection.AddColumnToTable("GLDroitList", "IsDroitAdmin",
                   "ALTER TABLE `GLDroitList` ADD COLUMN `IsDroitAdmin` TINYINT(1) DEFAULT 0 NULL;
INSERT INTO `GLDroitList` (`NomFR`,`NomEN`, `ctrl`,`IsDroitAdmin`)
VALUES('Employés','Employees','btEmployer',1),
('Configuration impôts','Tax configuration payroll','btImpotMax',1),
('Modélisateur T4','T4 Modeler','btModelT4',1),
('Modélisateur T4 sommaire','T4 Modeler summary','btModelT4Sum',1),
('Clients','Customers','btnClientGrandLivre',1),
('Configuration payes','Payroll setting','btnConfigurationComptePaye',1),
('Comptes supplémentaires payes','Additional accounts payroll','btnConfigurationCompteSupplementaire',1),
('Fournisseurs','Suppliers','btnEditCiesGrandLivre',1),
('Comptes - Préférences','Accounts - Preferences','btnGestionConfiguration',1),
('Gestion T4','T4 Management','btTemplate',1);")

    End Sub

    ''' <summary>
    ''' David's step runs before Maxime's.
    ''' </summary>
    Private Sub Changement_1_18_50()
        ' Step absent from the sources, its work unknown: ChangementDavid_1_18_50()
        ChangementMaxime_1_18_50()
    End Sub

End Module
