' Schema and report-definition migration steps for versions 1.13.31, 1.13.32 and 1.13.37, all run
' against the shared G_DBConnection. Report changes go through UpdateRapportTable.UpdateTable,
' keyed by the report's Ident and the UpdateRapportCol it sets, so a report's table clause, select
' list, footers and filters are each written separately. Schema changes add columns, indexes,
' tables and lookup rows, and most one-off inserts sit behind a count or existence check so the
' step can be rerun. Each version sub runs its named sub-steps in a fixed order.
Imports Evroren.Outils.Fonctions
Partial Public Module Changement_1_13
#Region "1.13.31"
  Private Sub ChangementIxmelix_1_13_31()
    ' O rows are quotes, new business or renewals, and OO is a matching sale ('N' not sub-coded
    ' 'C') on the same client and policy. The OD join with "OD.PkOperation IS NULL" drops any
    ' policy that has a DUP or DEP operation sub-coded 'P'. The {0} placeholder appears in both
    ' the OO join and the WHERE, so one filter limits quotes and sales alike. Grouping gives one
    ' row per client and policy.
    UpdateRapportTable.UpdateTable("NewNQote", " Operation AS O 
JOIN Polices AS P 
  ON P.FKFicheClient = O.FKClient 
  AND P.PoliceNum = O.FkPolice 
LEFT JOIN Operation AS OO 
  ON OO.FKClient = O.FKClient 
  AND OO.FkPolice = O.FkPolice 
  AND OO.Code = 'N' 
  AND OO.SousCode <> 'C' 
  AND {0} 
LEFT JOIN Operation AS OD 
  ON OD.FKClient = O.FKClient 
  AND OD.FkPolice = O.FkPolice 
  AND OD.Code IN ('DUP','DEP') 
  AND OD.SousCode = 'P' 
LEFT JOIN Employers AS EPQ 
  ON EPQ.PKEmployer = O.PkProducteur 
LEFT JOIN Employers AS EPV 
  ON EPV.PKEmployer = OO.PkProducteur 
JOIN lstStatusPolice AS LSP 
  ON LSP.PKStatusPolice = P.FKStatusPolice 
LEFT JOIN `Classes`AS CL ON CL.`PKClasse` = O.FKClasse 
LEFT JOIN CieDetails AS CiQ ON CiQ.PKCieDetail = O.FKCie 
LEFT JOIN CieDetails AS CiV ON CiV.PKCieDetail = OO.FKCie 
WHERE O.Code IN ('Q','P','N') 
   AND OD.PkOperation IS NULL 
   AND {0} 
GROUP BY O.FKClient, O.FkPolice 
ORDER BY O.FKClient, O.FkPolice", UpdateRapportCol.Tables)
    ' PrimeVendu divides by COUNT(DISTINCT O.PkOperation) because each sale row is repeated once for every
    ' O row in the group. For example, two quote rows and one sale of 500 give a sum of 1000 over
    ' 2 rows, which is 500.
    UpdateRapportTable.UpdateTable("NewNQote", "O.PkOperation, 
O.FKClient, 
O.FkPolice, 
O.DateOp, 
O.DateEff, 
O.DatePeriode, 
LSP.NomCourtFR AS StatusFR, 
LSP.NomCourtEN AS StatusEN, 
CL.DescCourtFR AS ClasseFR, 
CL.DescCourtEN AS ClasseEN, 
IF(OO.PkOperation IS NULL, P.PrimeTotal, 0.00) AS PrimePasVendu, 
ROUND(SUM(IFNULL(OO.MontantBrut,0)) / COUNT(DISTINCT O.PkOperation),2) AS PrimeVendu, 
P.DateEffective, 
OO.PkOperation IS NOT NULL AS Vendu, 
IF(OO.PkOperation IS NOT NULL,1,0) AS VenduNum, 
OO.DateOp AS DateVendu, 
TRIM(CONCAT(TRIM(IFNULL(EPQ.Prenom,'')), ' ',TRIM(IFNULL(EPQ.Nom,'')))) AS NomProdQuote, 
TRIM(CONCAT(TRIM(IFNULL(EPV.Prenom,'')), ' ',TRIM(IFNULL(EPV.Nom,'')))) AS NomProdVendeur, 
CiQ.NomCourtFR AS NomCieQuote, 
CiV.NomCourtFR AS NomCieVendeur ", UpdateRapportCol.SelectColumns)

    ' FooterSum for NewNQote is cleared straight in Rapports before the French and English footer
    ' summaries are written.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET FooterSum = NULL WHERE Ident='NewNQote';")
    ' After the "Fixe" and "Texte|Execute" header lines, each "label|expression;" pair is one
    ' footer line. VenduNum is 0 or 1, so COUNT counts every policy and SUM counts sold ones: 3
    ' sold out of 12 gives 3/12*100 = 25.
    UpdateRapportTable.UpdateTable("NewNQote", "Fixe 
Texte|Execute 
Total cote   " & vbTab & "       |COUNT(VenduNum); 
Total vendu     |SUM(VenduNum); 
Pourcentage vendu     |SUM(VenduNum)/COUNT(VenduNum)*100; 
Total prime vendu      |SUM(PrimeVendu);", UpdateRapportCol.FooterResumeFR)

    ' Uses the same expressions as the French footer, so both languages show the same figures.
    UpdateRapportTable.UpdateTable("NewNQote", "Fixe 
Texte|Execute 
Total Quote   " & vbTab & "       |COUNT(VenduNum); 
Total Sold     |SUM(VenduNum); 
Pourcentage Sold     |SUM(VenduNum)/COUNT(VenduNum)*100; 
Total Premium Sold      |SUM(PrimeVendu);", UpdateRapportCol.FooterResumeEN)
    UpdateRapportTable.UpdateTable("NewNQote", "Date,DateEch,DateEff,DateOp,DatePer,Producteur,TypePol", UpdateRapportCol.UI)
    ' P is the Polices alias from the NewNQote table clause above, so these field names only
    ' resolve against that join.
    UpdateRapportTable.UpdateTable("NewNQote", "P.FKEmployer", UpdateRapportCol.ChampFKProdName)
    UpdateRapportTable.UpdateTable("NewNQote", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)
    ' Prime strips the Flex percentage: Prime 1100 with Flex 10 gives 1100/1.10 = 1000.
    ' AdressChantier replaces a double space with a single one, so an empty App turns "Rue  QC"
    ' into "Rue QC". When CM.Fixed is set, the material text is only the display label; otherwise
    ' ": " and MaterielText are appended. PrimeNette is gross minus company commission, and Frais
    ' is FDMontant plus Honoraire.
    UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`, 
CD.`NomMoyenEN`, 
IF(P.`FKMode` = 1,'A','D') AS TypePol, 
CL.`DescCourtFR`, 
CL.`DescCourtEN`, 
TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd, 
P.`FKFicheClient`, 
P.`Solde`, 
P.`PoliceNum`, 
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier, 
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier, 
TRIM(IFNULL(CC.App,'')) AS AppChantier, 
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier, 
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier, 
IFNULL(CA.`Display_EN`,'') AS AffectationEN, 
IFNULL(CA.`Display_FR`,'') AS AffectationFR, 
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN, 
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR, 
CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN, 
CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR, 
P.`NoPolice`,  
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom, 
C.`Rue`, 
C.`Ville`, 
C.`Province`, 
C.`CodePostal`, 
CP.`LimParSin`, 
CP.`LimParYear`, 
CP.`Franchise`, 
CP.`NbRepresentant`, 
CAST(P.`DateEffective` AS DATE) AS `DateEffective`, 
CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`, 
(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime, 
CP.`Flex`, 
CP.`PrimeAnnuel`, 
SUM(O.`MontantBrut`) AS MontantBrut, 
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`, 
SUM(O.`MontantTaxe`) AS MontantTaxe, 
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`, 
SUM(O.`MontantComiComp`) AS MontantComiComp, 
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`, 
IFNULL(FI.ShortCode,'') AS Financement, 
CP.`CDPSF`, 
CP.NoteInfoSup, 
CP.Internet, 
S.NomLongFR AS NomSucc", UpdateRapportCol.SelectColumns)

    UpdateRapportTable.UpdateTable("NewNQote", "Nouvelle et cotation non vendu", UpdateRapportCol.DescFR)
    UpdateRapportTable.UpdateTable("NewNQote", "New and quote not sold", UpdateRapportCol.DescEN)

    ' The long descriptions reuse the short text for this report.
    UpdateRapportTable.UpdateTable("NewNQote", "Nouvelle et cotation non vendu", UpdateRapportCol.DescTxtFR)
    UpdateRapportTable.UpdateTable("NewNQote", "New and quote not sold", UpdateRapportCol.DescTxtEN)

    UpdateRapportTable.UpdateTable("ConcilBankAssu1", "Conciliation Assureur (nouveau)", UpdateRapportCol.DescFR)
    UpdateRapportTable.UpdateTable("ConcilBankAssu1", "Conciliation Assureur (new)", UpdateRapportCol.DescEN)
    UpdateRapportTable.UpdateTable("ConcilBankAssu1", "Rapport de Conciliation Assureur (nouveau) plus détaillé", UpdateRapportCol.DescTxtFR)
    UpdateRapportTable.UpdateTable("ConcilBankAssu1", "Report of Conciliation Assureur (new) more detailed", UpdateRapportCol.DescTxtEN)

    ' The backup table's existence guards the whole block, so it runs once. The INSERT must run
    ' before the UPDATE: it copies the Clients rows matching FKRelIndividu=1 whose client is not
    ' the file's FKClient. The UPDATE then sets those rows to 2, and after that they no longer
    ' match the selection.
    If Not G_DBConnection.TableExist("Clients_Rel1Erreur", "DATABASE()") Then
      G_DBConnection.ExecuteNonQueryDistant("CREATE TABLE Clients_Rel1Erreur LIKE Clients; INSERT Clients_Rel1Erreur SELECT C.* FROM FicheClient AS FC JOIN Clients AS C ON FC.`PKFicheClient`=C.`FKFicheClient` WHERE FKRelIndividu=1 AND FC.`FKClient`<>C.`PKClient`;UPDATE FicheClient AS FC JOIN Clients AS C ON FC.`PKFicheClient`=C.`FKFicheClient` SET FKRelIndividu=2 WHERE FKRelIndividu=1 AND FC.`FKClient`<>C.`PKClient`;")
    End If
  End Sub

#End Region


#Region "1.13.32"

  ''' <summary>
  ''' The Zenmelia changes run before the Ixmelix changes.
  ''' </summary>
  Private Sub Changement_1_13_32()
    ChangementZenmelia_1_13_32()
    ChangementIxmelix_1_13_32()
  End Sub

  Private Sub ChangementZenmelia_1_13_32()
    ' Both columns are added in one ALTER. Existing rows take the default Actif = 1, so answers
    ' stored before this change stay active.
    G_DBConnection.AddColumnToTable("QuestionnaireReponse", "Actif", "ALTER TABLE `QuestionnaireReponse`
ADD COLUMN `Actif` TINYINT(1) DEFAULT 1 NULL,
ADD COLUMN `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP NULL AFTER `Actif`;", True, "DATABASE()")
    UpdateRapportTable.UpdateTable("LogOnAndOff", "Ignore", UpdateRapportCol.SpecialVisualize)

    ' The NoPoste index serves the BFrom and BTo joins that PlacementAppel makes on Calling and
    ' Called.
    G_DBConnection.AddIndexToTable("TrueFalse", "Result", "Result")
    G_DBConnection.AddIndexToTable("B2B2CPoste", "NoPoste", "NoPoste")

    G_DBConnection.AddColumnToTable("Licences", "B2B2CHideInsideCalls", "ALTER TABLE `Licences` ADD COLUMN `B2B2CHideInsideCalls` TINYINT(1) DEFAULT 0 NULL AFTER `AccessB2B2C`;", True, "DATABASE()")
    ' A call is matched to whoever was logged on the called extension at StartTime. A log with no
    ' LogFermeture counts until midnight after the day of LogOuverture. The employee comes from
    ' B2.FKEmployer, or else from that log. Licences is joined without a condition, so its flag is
    ' available on every call row.
    UpdateRapportTable.UpdateTable("PlacementAppel", "B2B2C AS B2
LEFT JOIN EmployerLog AS EL
  ON EL.`B2B2CPoste` = B2.`CalledExtension`
  AND B2.`StartTime` BETWEEN EL.`LogOuverture` AND IFNULL(EL.`LogFermeture`,DATE_FORMAT(ADDDATE(EL.`LogOuverture`, 1),'%Y-%m-%d 00:00:00'))
LEFT JOIN Employers AS E
  ON E.`PKEmployer` = IFNULL(B2.FKEmployer, EL.`FKEmploye`)
LEFT JOIN Employers AS ET
  ON ET.`PKEmployer` = B2.`FKEmployerTransferer`
LEFT JOIN B2B2CPoste AS BFrom  
  ON B2.`Calling` = BFrom.`NoPoste`
LEFT JOIN B2B2CPoste AS BTo
  ON B2.`Called` = BTo.`NoPoste`
JOIN Licences AS L", UpdateRapportCol.Tables)
    ' With B2B2CHideInsideCalls off, every CDR row is kept. With it on, a row is kept only when
    ' Calling or Called is not a known station, so a call between two listed stations is hidden.
    UpdateRapportTable.UpdateTable("PlacementAppel", "Type = 'CDR' AND IF(L.`B2B2CHideInsideCalls`, (BFrom.`PKB2B2CPoste` IS NULL OR BTo.`PKB2B2CPoste` IS NULL),TRUE)", UpdateRapportCol.Where)
    G_DBConnection.AddColumnToTable("B2B2CPoste", "TodayOnly", "ALTER TABLE `B2B2CPoste` ADD COLUMN `TodayOnly` TINYINT(1) DEFAULT 0 NULL AFTER `UpdateDate`;", True, "DATABASE()")

    ' The default of 0 leaves the new right off for every administrator until it is granted.
    G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--GestionCommercial", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--GestionCommercial` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--AssoDocFacture`;", True, "DATABASE()")

  End Sub


  Private Sub ChangementIxmelix_1_13_32()
    ' The ten seed codes take Ordre 1 to 10. ZMate is added below behind its own count check and
    ' continues the sequence at 11.
    G_DBConnection.CreateTableWhitSql("CommCouvertureType", "CREATE TABLE `CommCouvertureType`(   
  `PKCommCouvertureType` INT(11) NOT NULL AUTO_INCREMENT, 
  `CodeXML` VARCHAR(20), 
  `Ordre` INT(11), 
  `Actif` TINYINT(1) DEFAULT 1, 
  PRIMARY KEY (`PKCommCouvertureType`) 
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;INSERT INTO CommCouvertureType (CodeXML,Ordre) VALUES ('Building',1),('Contents',2),('ContEquipment',3),('CET',4),('OfficeContents',5),('ZInfo',6),('SewerBackup',7),('Earthquake',8),('Flood',9),('Boiler',10);", CStr(0), "DATABASE()")
    G_DBConnection.AddColumnToTable("CieDetails", "AdresseSecPourCheque", "ALTER TABLE `CieDetails` ADD COLUMN `AdresseSecPourCheque` TINYINT(1) DEFAULT 0 NULL AFTER `ProvinceSec`;", True, "DATABASE()")

    UpdateRapportTable.UpdateTable("BodereauPolice", "Date,DateEch,DateEff,DateOp,DatePer,Succursale,Emetteur", UpdateRapportCol.UI)
    UpdateRapportTable.UpdateTable("BodereauPolice", "P.DateEcheance", UpdateRapportCol.ChampDateEchName)

    UpdateRapportTable.UpdateTable("QuoteVenduOuPas", "Date,DateEff,DateOp,DatePer,Producteur,Module,Succursale", UpdateRapportCol.UI)

    ' The WHERE matches only the unaccented spelling, so a rerun changes nothing.
    G_DBConnection.ExecuteNonQueryDistant("UPDATE LstCodeCategorie SET DescFR ='Déplacé' WHERE DescFR ='Deplacé';")
    ' Row 6 is inserted with an explicit key, and only when it is absent, so a rerun cannot
    ' duplicate the key.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM ClientCommunicationList WHERE PKClientCommunicationList=6", 1) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `ClientCommunicationList` (`PKClientCommunicationList`, `DescFR`, `DescEN`, `DescCommFR`, `DescCommEN`) VALUES('6','Courriel-Commercial','Email-Commercial','Courriel-Commercial','Email-Commercial');")
    End If
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM CommCouvertureType WHERE CodeXML='ZMate';", 1) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("insert into `CommCouvertureType` (`CodeXML`,`Ordre`,`Actif`) values ('ZMate',11,1);")
    End If
  End Sub

#End Region

#Region "1.13.37"

  ''' <summary>
  ''' Runs its two sub-steps in this order.
  ''' </summary>
  Private Sub Changement_1_13_37()
    ChangementMaxime_1_13_37()
    ChangementDavid_1_13_37()
  End Sub

#End Region

End Module
