Partial Public Module Changement_1_15


    ''' <summary>
    ''' Zenmelia changes run before Ixmelix changes, and both run before the marker update.
    ''' </summary>
    Private Sub Changement_1_15_60()
        ChangementZenmelia_1_15_60()
        ChangementIxmelix_1_15_60()

        ' The version marker is written only after both steps return. An exception in either step
        ' leaves it unchanged.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 65;")
    End Sub

    Private Sub ChangementIxmelix_1_15_60()
        '1a - Modifier la vue V_PromoComm (laisser les données de 1.15.51) - ajouter un filtre pour BL_BrokerLicID <> 'D7' sur le UI_District.
        UpdateRapportTable.UpdateTable("PromoComm", "Date,DateEch,DateEff,Assureur,Promoteur", UpdateRapportCol.UI)
        '1c - Modifier de la meme maniere le rapport XML "SomPromoComm" (2 occurrences par rapport).
        UpdateRapportTable.UpdateTable("SomPromoComm", "Date,DateEch,DateEff,Assureur,Promoteur", UpdateRapportCol.UI)
        '4a  - Creer une nouvelle table avec les colonnes suivantes:

        G_DBConnection.CreateTableWhitSql("PolicyWorksIntegration", "CREATE TABLE `PolicyWorksIntegration`(   
  `PKPolicyWorksIntegration` INT(11) NOT NULL AUTO_INCREMENT, 
  `CommandLine` VARCHAR(500), 
  `ErrorMessage` TEXT, 
  `FileUsed` TEXT, 
  `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP, 
  PRIMARY KEY (`PKPolicyWorksIntegration`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        '4B - Pour l'insertion des enregistrements, je vais les laisser dans la table. Ils seront tous la.
        '4C - Il y aura un ecran qui affichage les resultats de la table avec un rapport XML approprié. Rien de plus.

        '2A - Créer une nouvelle vue qui aura toutes les colonnes de la table de carte rose, incluant les détails
        'http://stackoverflow.com/questions/16557764/mysql-convert-ms-sql-top-1-query
        Dim sSql As Routine
        sSql.ChangeTab = False
        sSql.RoutineType = e_RoutineType.StoredProc
        ' The parameter order here is where, order, fields, group, which is not the order used to
        ' build the SELECT, so callers must pass arguments in this declared order.
        sSql.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Every argument is pasted raw into the SQL text, so pWhere, pGroup and pOrder must carry
        ' their own WHERE, GROUP BY and ORDER BY keywords, or be empty strings. A NULL in any
        ' argument makes CONCAT return NULL, and PREPARE then has nothing to run, so callers pass
        ' '' rather than NULL. When pChamps is empty or only spaces, the default column list is
        ' used.
        sSql.RoutineDefinition = "BEGIN  
DECLARE pRequete TEXT;  
DECLARE pChampsDefault TEXT;  
  
SET pChampsDefault = ""  
				IFNULL(CR.`SuccursaleDisplay`,'') AS SuccursaleDisplay,  
				IFNULL(CR.`NomAssure1`,'') AS NomAssure1,  
				IFNULL(CR.`NomAssure2`,'') AS NomAssure2,  
				IFNULL(CR.`Rue`,'') AS Rue,  
				IFNULL(CR.`App`,'') AS App,  
				IFNULL(CR.`Ville`,'') AS Ville,  
				IFNULL(CR.`Province`,'') AS Province,  
				IFNULL(CR.`CodePostal`,'') AS CodePostal,  
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Rue`,''),' ',IFNULL(CR.`App`,''))),'') AS RueApp,  
				IFNULL(TRIM(CONCAT(IFNULL(CR.`Ville`,''),', ', IFNULL(CR.`Province`,''),' ', IFNULL(CR.`CodePostal`,''))),'') AS VilProvCP,  
				IFNULL(CR.`FKPolice`,'') AS FKPolice,  
				IFNULL(CR.`NoPolice`,'') AS NoPolice,  
				IFNULL(DATE_FORMAT(CR.`DateDebut`,'%d-%m-%Y'),'01-01-1753') AS DateDebut,  
				IFNULL(DATE_FORMAT(CR.`DateFin`,'%d-%m-%Y'),'01-01-1753') AS DateFin,  
				IFNULL(CR.`FKAssureur`,'') AS FKAssureur,  
				IFNULL(IF(CR.`AutoAnnee1` = 0,'', CR.AutoAnnee1),'') AS AutoAnnee1,  
				IFNULL(CR.`AutoMarque1`,'') AS AutoMarque1,  
				IFNULL(CR.`AutoSerie1`,'') AS AutoSerie1,  
				IFNULL(CR.`AutoVhCode1`,'') AS AutoVhCode1,  
				IFNULL(IF(CR.`AutoAnnee2` = 0,'', CR.AutoAnnee2),'') AS AutoAnnee2,  
				IFNULL(CR.`AutoMarque2`,'') AS AutoMarque2,  
				IFNULL(CR.`AutoSerie2`,'') AS AutoSerie2,  
				IFNULL(CR.`AutoVhCode2`,'') AS AutoVhCode2,  
				IFNULL(IF(CR.`AutoAnnee3` = 0,'', CR.AutoAnnee3),'') AS AutoAnnee3,  
				IFNULL(CR.`AutoMarque3`,'') AS AutoMarque3,  
				IFNULL(CR.`AutoSerie3`,'') AS AutoSerie3,  
				IFNULL(CR.`AutoVhCode3`,'') AS AutoVhCode3,  
				IFNULL(IF(CR.`AutoAnnee4` = 0,'', CR.AutoAnnee4),'') AS AutoAnnee4,  
				IFNULL(CR.`AutoMarque4`,'') AS AutoMarque4,  
				IFNULL(CR.`AutoSerie4`,'') AS AutoSerie4,  
				IFNULL(CR.`AutoVhCode4`,'') AS AutoVhCode4,  
				IFNULL(CR.`FKCieDetail`,'') AS FKCieDetail,  
				IFNULL(CR.`NomCie`,'') AS NomCie,  
				IFNULL(CR.`AddresseCie`,'') AS AddresseCie,  
				IFNULL(S.TelBurreau,'') AS TelBurreau,  
				IFNULL(S.TelFax,'') AS TelFax,  
				IFNULL(S.TelSansFrais,'') AS TelSansFrais,  
				TRIM(S.NomLongFR) AS NomSucc_FR,  
				TRIM(S.NomLongEN) AS NomSucc_EN,  
				TRIM(CONCAT(TRIM(IFNULL(Adresse1,'')),' ',TRIM(IFNULL(Adresse2,'')))) AS AdressSuc,  
				TRIM(IFNULL(MsgEnTeteFR,'')) SuccEnTete_FR,  
				TRIM(IFNULL(MsgEnTeteEN,'')) SuccEnTete_EN,  
				'' AS Logo,  
				IFNULL(CR.`Flotte`,'') AS Flotte, 
				IF(CD.SinSansFraisTel IS NULL,'',CONCAT('urgence-sinistre: ',CD.SinSansFraisTel)) AS SinTelSansFrais_FR, 
				IF(CD.SinSansFraisTel IS NULL,'',CONCAT('emergency-disaster: ',CD.SinSansFraisTel)) AS SinTelSansFrais_EN, 
				CD.Rue AS RueCie, 
				CD.App AS AppCie, 
				CD.Ville AS VilleCie, 
				CD.CPPostal as CPCie, 
				CD.Province as ProvCie, 
				Cies.Code as CodeCieCSIO, 
				S.Rue as RueCourtier, 
				S.APP as AppCourtier, 
				S.Ville as VilleCourtier, 
				S.CodePostal AS CPCourtier, 
				S.Province as ProvCourtier,  
				CR.`DateDebut` AS DateDebutDate,  
				CR.`DateFin` AS DateFinDate"";  
  
SET pRequete = ""FROM CarteRose AS CR  
                JOIN Succursales AS S   
                  ON S.ID = CR.FKSuccursale 
		JOIN CieDetails AS CD 
		  ON CD.PKCieDetail = CR.FKCieDetail 
		LEFT JOIN Cies 
		  ON CD.FKCie=Cies.PKCie"";  
  
IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""SELECT "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
        ELSE SET @pRequete = CONCAT(""SELECT "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder);  
END IF;            
        PREPARE stmt FROM @pRequete;  
EXECUTE stmt;  
END"
        AddToDictio("SP_V_CarteRoses", sSql)
        '3a - Ajouter les délai(s) de Delivery, BUT sur EMPLOYER - Ajouter les 2 fields facultatifs eDeliveryUser, eDeliveryPwd
        G_DBConnection.AddColumnToTable("Employers", "eDeliveryUser", "ALTER TABLE `Employers` ADD COLUMN `eDeliveryUser` VARCHAR(100) NULL, ADD COLUMN `eDeliveryPwd` VARCHAR(100) NULL;", True, "DATABASE()")

        'V2
        '2a - Modifier la vue V_LogOnAndOff (avec toujours de la lectures directe dans la table EmployerLog) - retirer le field pour la colonne BL_LogTypeENG
        'Dans Ecrans >  Gestion administrative > Historique des usagers
        'Je veux remplacer la colonne "User" qui apparait pour afficher la colonne "UserName" de la vue, par la valeur UI_Employe
        'Je veux aussi, pour une raison que je m'explique mal, que la colonne "Date" affiche LogOuverture au lieux de UI_Date
        UpdateRapportTable.UpdateTable("LogOnAndOff", "EL.FKEmploye", UpdateRapportCol.ChampFKUserName)
        ' This call, and the ones after it, each rewrite one part of the same LogOnAndOff
        ' definition. The select list, tables and grouping must stay consistent with each other.
        UpdateRapportTable.UpdateTable("LogOnAndOff", "Date,DateEff,User", UpdateRapportCol.UI)
        'Dans Ecrans >  Gestion administrative > Historique des usagers > Details AC
        'Le titre "Logging History" devrait plutot s'appeller "Loggin history", comme dans la vue (Notez que ce correctif devra se faire sur plusieurs vues semblables)
        'Cliquer sur les traductions, et changer la traduction pour cette description, soit le title Connexions. Nous avons déjà d'autre vues semblables à modifier.
        UpdateRapportTable.UpdateTable("LogOnAndOff", "Loggin history", UpdateRapportCol.DescEN)
        '2b - Afficher aussi a l'usager, le nombre de dossier ouvert dans le temps (table FicheClientOpenLog, grace a un LEFT JOIN sur FKEmployerID et la periode de connexion)
        'Dans Ecrans >  Gestion administrative > Historique des usagers
        'Je veux avoir également une colonne affichant le nombre d'ouverture de dossier par l'usager sur la période. Donc sur chaque ligne, pour la ligne de connexion de l'employé, chercher combien de dossiers il a ouvert entre la date de connexion et la date de deconnexion (sans cette ligne dans la table evidement)
        'Pour les bons stand-by, c'est déjà en place et fonctionnel.
        UpdateRapportTable.UpdateTable("LogOnAndOff", "FKEmploye,  
DATE_FORMAT(LogOuverture,'%Y-%m-%d %H:%i:%s') AS Ouverture,  
IF(Actif,IFNULL(LogFermeture,'Connecté'), IFNULL(LogFermeture,'Erreur')) AS FermetureFR,  
IF(Actif,IFNULL(LogFermeture,'Connected'), IFNULL(LogFermeture,'Error')) AS FermetureEN,  
CONCAT(TRIM(IFNULL(E.Prenom,'')),' ', TRIM(IFNULL(E.Nom,''))) AS NomEmployer 
, Count(FC.`FKFicheClientID`) as NbFcOuvert", UpdateRapportCol.SelectColumns)
        '2c - Ajouter un GROUP BY sur EL.PKEmployerLog dans la vue (qui elle reste dépendante d'une lecture directe dans la table EmployerLog).
        UpdateRapportTable.UpdateTable("LogOnAndOff", "EmployerLog AS EL 
JOIN Employers AS E 
  ON EL.FKEmploye = E.PKEmployer 
left join   `FicheClientOpenLog` as FC 
  on EL.`FKEmploye`= FC.`FKEmployerID` and EL.`LogOuverture`<= FC.`Date` and ifnull(EL.`LogFermeture`,EL.`LogOuverture`)>= FC.`Date`", UpdateRapportCol.Tables)
        ' The grouping is required because the select list now has Count over a left join. Without
        ' it, all log rows would collapse into one. Sessions with no opened files still appear
        ' with a count of 0. An open session with no LogFermeture only counts files opened at the
        ' exact LogOuverture instant.
        UpdateRapportTable.UpdateTable("LogOnAndOff", "GROUP BY EL.`PKEmployerLog`", UpdateRapportCol.GroupBy)


    End Sub

End Module
