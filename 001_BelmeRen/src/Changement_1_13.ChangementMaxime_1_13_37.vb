' Applies one batch of database schema and report layout changes through a single private sub. It
' builds a stored procedure definition that unions three filtered SELECTs, adds columns and tables
' with SQL that backfills them, and inserts one lookup row if it is missing. It then rewrites
' column settings for several report layouts through UpdateRapportTable. All work goes through
' G_DBConnection, AddToDictio and UpdateRapportTable, and the steps share only three local layout
' variables. Steps run in source order: the last HonoraireDefaultValues change reads
' ChargerAgence, which an earlier rename creates.
Partial Public Module Changement_1_13

    ''' <summary>
    ''' Takes no input and returns nothing; every step runs in order, and only the LstCodeSousCodes
    ''' insert has its own existence check in this method.
    ''' </summary>
    Private Sub ChangementMaxime_1_13_37()

        Dim pRoutine As Routine
        ' Assigning Nothing resets every field to its default when Routine is a value type, which
        ' the member assignments below need because they write through pRoutine straight away.
        pRoutine = Nothing
        pRoutine.ChangeTab = False
        pRoutine.RoutineType = e_RoutineType.StoredProc
        ' pWhere is appended after each of the three SELECTs, so it must start with WHERE and name
        ' only columns that resolve in every branch: Polices joined to Classes, Sinistres alone,
        ' and PoliceVie joined to ClasseVie. It cannot be empty, because the Sinistres branch
        ' appends ' AND DlSequence <= -1 AND Actif <> 0' directly after it.
        pRoutine.RoutineVariables = "(pWhere TEXT)"
        ' The three branches line up by position into 11 columns; FKVie is 1 only for PoliceVie
        ' rows, FKSin carries PKSinistre only for Sinistres rows, and CurrentChamp is 'FKSin'
        ' there and 'FKPolice' otherwise. UNION drops identical rows. LPAD pads or truncates to
        ' three characters: PoliceNum 7 gives 'Pol-007-', 1234 gives 'Pol-123-', PKPoliceVie 7
        ' gives 'Pol-VV7-'. A NULL DateDlk result shows as '??'. The text goes into the user
        ' variable @pRequete because PREPARE takes a literal or a user variable, not a local one.
        pRoutine.RoutineDefinition =
            "BEGIN   
DECLARE pRequete TEXT;   
DECLARE pRequete2 TEXT;   
DECLARE pRequete3 TEXT;   
   
SET pRequete = ""SELECT      
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtFR`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,3,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtEN`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                `Polices`.`FKCabinet` AS `FKCabinet`, 
                `Polices`.`FKSuccursales` AS `FKSuccursales`, 
                `Polices`.`FKFicheClient` AS `FKFicheClient`, 
                `Polices`.`PoliceNum` AS `PoliceNum`, 
                0 AS `FKVie`, 
                0 AS `FKFaceHabi`, 
                0 AS `FKFaceAuto`, 
                0 AS `FKSin`, 
                _utf8 'FKPolice' AS `CurrentChamp`  
                FROM `Polices`  
                JOIN `Classes` ON (`Classes`.`PKClasse` = `Polices`.`FKClasse`)"";   
   
SET pRequete2 = ""SELECT  
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 0),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,3,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 1),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 IFNULL(`Sinistres`.`FKCabinet`,0) AS `FKCabinet`, 
                 IFNULL(`Sinistres`.`FKSuccursales`,0) AS `FKSuccursales`, 
                 `Sinistres`.`FKFicheClient` AS `FKFicheClient`, 
                 `Sinistres`.`NoPolice` AS `PoliceNum`, 
                 0 as `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 `Sinistres`.`PKSinistre` AS `FKSin`, 
                 _utf8 'FKSin' AS `CurrentChamp`  
                 FROM `Sinistres`""; 
                  
SET pRequete3 = ""SELECT  
                 CAST(CONCAT(_utf8 'Pol-',LPAD(PV.`PKPoliceVie`,3,_utf8 'V'),_utf8 '-',CV.`DescCourtFR`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Pol-',LPAD(PV.`PKPoliceVie`,3,_utf8 'V'),_utf8 '-',CV.`DescCourtEN`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 PV.`FKCabinet` AS `FKCabinet`, 
                 PV.`FKSuccursales` AS `FKSuccursales`, 
                 PV.`FKFicheClient` AS `FKFicheClient`, 
                 PV.`PKPoliceVie` AS `PoliceNum`, 
                 1 AS `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 0 AS `FKSin`, 
                 _utf8 'FKPolice' AS `CurrentChamp` 
                 FROM `PoliceVie` AS PV 
                 JOIN `ClasseVie` AS CV ON (CV.`PKClasseVie` = PV.`FKClasse`)""; 
 
SET @pRequete = CONCAT(pRequete,"" "",pWhere,"" UNION "",pRequete2,"" "",pWhere, "" AND DlSequence <= -1 AND Actif <> 0"", "" UNION "",pRequete3,"" "",pWhere);      
PREPARE stmt FROM @pRequete;    
EXECUTE stmt;   
END"
        ' Hands the filled definition to AddToDictio under the procedure name; no CREATE statement
        ' is issued anywhere in this method itself.
        AddToDictio("SP_V_ListEmplacementGestionMultimediaFicheClient", pRoutine)

        ' The script adds ChequeRendu and fills it, for bank accounts only, with the next cheque
        ' number. That number is one more than the highest NoCheque among GLOperation rows whose
        ' FkCodeSource is that code, and a NULL NoCheque counts as 0. Cheques 102 and 105 give
        ' 106, and an account with no operations gets 1 through the LEFT JOIN and IFNULL. Codes
        ' that are not bank accounts stay NULL.
        G_DBConnection.AddColumnToTable("GLCode", "ChequeRendu", "ALTER TABLE `GLCode` ADD COLUMN `ChequeRendu` SMALLINT(5) NULL AFTER `IsBankAccount`;
UPDATE GLCode AS G
LEFT JOIN (SELECT MAX(IFNULL(NoCheque, 0)+1) AS NoCheque, PKGLCode
	FROM GLOperation 
	JOIN GLCode 
	  ON PKGLCode = FkCodeSource 
	WHERE isBankAccount = 1
	GROUP BY PKGLCode) AS C
  ON G.PKGLCode = C.PKGLCode
SET G.ChequeRendu = IFNULL(NoCheque,1)
WHERE isBankAccount = 1;", True, "DATABASE()")

        ' Renames ChargerDefault to ChargerAgence, keeping its values, then adds ChargerDirect and
        ' copies ChargerAgence into it, so both start equal. The CHANGE needs ChargerDefault to
        ' exist when this script runs.
        G_DBConnection.AddColumnToTable("HonoraireDefaultValues", "ChargerDirect", "ALTER TABLE `HonoraireDefaultValues` CHANGE `ChargerDefault` `ChargerAgence` TINYINT(1) DEFAULT 0 NULL, ADD COLUMN `ChargerDirect` TINYINT(1) DEFAULT 0 NULL AFTER `ChargerAgence`; UPDATE HonoraireDefaultValues SET ChargerDirect = ChargerAgence;", True, "DATABASE()")
        ' Existing licence rows receive 0 from the column default when the column is added.
        G_DBConnection.AddColumnToTable("Licences", "AccessWeb", "ALTER TABLE `Licences` ADD COLUMN `AccessWeb` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' Each row pairs DateConsilOri with DateConsilNew for the referenced FKEmployer,
        ' FKOperation and FKCommissionPaye. updateDate is filled by its default at insert and,
        ' lacking ON UPDATE, is not refreshed by later updates. The FK columns are plain INT with
        ' no foreign key constraint.
        G_DBConnection.CreateTableWhitSql("LogConsiliation", "CREATE TABLE `LogConsiliation`(  
  `PKLogConsiliation` INT(11) NOT NULL AUTO_INCREMENT,
  `FKEmployer` INT(11),
  `FKOperation` INT(11),
  `FKCommissionPaye` INT(11),
  `DateConsilOri` DATE,
  `DateConsilNew` DATE,
  `updateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`PKLogConsiliation`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' UserName and UserPwd are VARBINARY, so they hold raw bytes and compare byte for byte,
        ' case included. Actif defaults to 1, so new rows are active unless set otherwise. As in
        ' LogConsiliation, the FK columns carry no constraint.
        G_DBConnection.CreateTableWhitSql("AccesClientWeb", "CREATE TABLE `AccesClientWeb`(  
  `PKAccesClientWeb` INT(11) NOT NULL AUTO_INCREMENT,
  `FKClient` INT(11),
  `FKFicheClient` INT(11),
  `UserName` VARBINARY(128),
  `UserPwd` VARBINARY(128),
  `Actif` TINYINT(1) DEFAULT 1,
  PRIMARY KEY (`PKAccesClientWeb`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' The count check makes the insert happen once: the row uses the explicit id 6, so a rerun
        ' skips it rather than inserting that id again.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM LstCodeSousCodes WHERE PKCodeSousCode = 6") = 0 Then
            ' Numeric flags are written as quoted strings, and MySQL converts them to the column
            ' types on insert.
            G_DBConnection.ExecuteNonQueryDistant("insert into `LstCodeSousCodes` (`PKCodeSousCode`, `Code`, `SousCode`, `DescFR`, `DescEN`, `NotesEN`, `NotesFR`, `DescCourteFR`, `DescCourteEN`, `DescMoyenFR`, `DescMoyenEN`, `GroupeDescFR`, `GroupeDescEN`, `Actif`, `AfficherDanslistingTypeTransaction`, `CodeRemplace`, `SousCodeRemplace`, `CodeMettreFraisDivers`, `AfficherDansDepotJournalier`, `DebitCredit`, `FKPoliceType`, `GroupForResultat`, `GroupFacture`, `GroupEncaisser`, `GroupNSF`, `FKTypeCommission`, `ChangeState`, `UpdateDate`)
values('6','P','C','Prop-Cont','Prop-Cont','Application Continuation','Proposition continuité','Prp','Prp','Proposition','Proposition','Prop-Cont','Prop-Cont','1','1',NULL,NULL,'1','0','1',NULL,'0','0','0','0','0','0','2017-03-02 13:50:54');")
        End If

        ' These three locals are reassigned before every UpdateRapportTable call. Each of the five
        ' bordereau layouts below is updated three times, with ChampsVisibleDefault,
        ' ChampsTotalDispo and SelectColumns in that order.
        Dim pLayoutID As String
        Dim pColumnList As String
        Dim pOptionFlag As UpdateRapportCol

        '----------------------------------------------------------
        'BORDEREAU PAR POLICE 
        '----------------------------------------------------------
        pLayoutID = "BordereauPolice"
        ' Each name here matches an alias or column of this layout's SelectColumns fragment below.
        ' The fragment also yields columns such as Financement, CDPSF and NomSucc that neither
        ' name list contains.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsVisibleDefault
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BordereauPolice"
        ' This list is identical to the one above. Keeping a layout consistent therefore means
        ' editing both name lists and its fragment together.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,NomMoyenFR,NomMoyenEN,TypePol,DescCourtFR,DescCourtEN,NomProd,FKFicheClient,Solde,PoliceNum,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsTotalDispo
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BordereauPolice"
        ' The fragment has no FROM or GROUP BY, so the aliases P, C, CP, CD, CL, EP, CC, CA, CT,
        ' CM, O, FI and S must match the query it is placed into. TypePol is 'A' only when FKMode
        ' is 1, so a NULL FKMode gives 'D'. Prime removes the Flex percentage: Prime 1100 with
        ' Flex 10 gives ROUND(1100 / 1.1) = 1000, while Flex -100 divides by zero and yields NULL.
        pColumnList = "CD.`NomMoyenFR`, 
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
P.PrimeAnnuel AS AnnuelPolice,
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
S.NomLongFR AS NomSucc"
        ' For a policy with MontantBrut 1000, MontantTaxe 90, Honoraire 25, FDMontant 10 and
        ' MontantComiComp 150, Frais is 35, Total 1125 and PrimeNette 850. If any addend in a row
        ' is NULL, that row's expression is NULL and SUM skips it entirely.
        pOptionFlag = UpdateRapportCol.SelectColumns
        ' Nom and NomProd trim each part before joining, and the outer TRIM removes the joining
        ' space when one part is empty: a NULL Prenom with Nom 'Smith' gives 'Smith'.
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        '----------------------------------------------------------
        ' BordereauEmetteur
        '----------------------------------------------------------
        pLayoutID = "BordereauEmetteur"
        ' Compared with BordereauPolice, these lists leave out NomMoyenFR/EN, TypePol,
        ' DescCourtFR/EN, NomProd, FKFicheClient, Solde and PoliceNum, and the fragment below
        ' leaves out the same columns.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsVisibleDefault
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BordereauEmetteur"
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsTotalDispo
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BordereauEmetteur"
        ' BordereauEmetteur, BorderoEmtChantier, BorderoEmtCombineCom and BorderoEmtGCR get
        ' identical lists and fragments, so a change to one expression must be copied to all four.
        ' AdressChantier collapses the double space left by one empty part: Rue "12 Main", an
        ' empty App, Province "QC" and CodePostal "H1A" give "12 Main QC H1A". MaterielText shows
        ' only the label when CM.Fixed is true. Otherwise it appends ": " and the text, and a NULL
        ' CC.MaterielText counts as empty text. With no CM row, Fixed counts as true and only the
        ' empty label is shown.
        pColumnList = "C.`Rue`,
REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Ville,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,
TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,
TRIM(IFNULL(CC.App,'')) AS AppChantier,
TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,
TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,
IFNULL(CA.`Display_EN`,'') AS AffectationEN,
IFNULL(CA.`Display_FR`,'') AS AffectationFR,
IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,
IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,
CONCAT(IFNULL(CM.`Display_EN`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextEN,
CONCAT(IFNULL(CM.`Display_FR`,''),IF(IFNULL(CM.`Fixed`,1),'',CONCAT(': ',IFNULL(CC.MaterielText,'')))) AS MaterielTextFR,
P.`NoPolice`, 
TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,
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
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        ' Only this fragment puts CC.Ville into AdressChantier and wraps CM.Fixed and
        ' CC.MaterielText in IFNULL. The three Bordero* fragments below omit both. In those
        ' fragments a missing CM row makes IF take its else branch, and a NULL MaterielText then
        ' makes the whole MaterielText column NULL.
        pOptionFlag = UpdateRapportCol.SelectColumns
        ' Besides the columns missing from its name lists, this fragment also leaves out
        ' Financement, CDPSF, NoteInfoSup, Internet and NomSucc, which BordereauPolice selects.
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        '----------------------------------------------------------
        ' BorderoEmtChantier
        '----------------------------------------------------------
        pLayoutID = "BorderoEmtChantier"
        ' BorderoEmtChantier receives the same two name lists as BordereauEmetteur, word for word.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsVisibleDefault
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtChantier"
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsTotalDispo
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtChantier"
        ' This fragment differs from BordereauEmetteur's only in AdressChantier and MaterielText.
        ' Fixed 0 with Display_EN 'Frame' and MaterielText 'steel' gives 'Frame: steel'. Fixed 1
        ' gives just 'Frame'.
        pColumnList = "C.`Rue`,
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
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        pOptionFlag = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        '----------------------------------------------------------
        ' BorderoEmtCombineCom
        '----------------------------------------------------------
        pLayoutID = "BorderoEmtCombineCom"
        ' BorderoEmtCombineCom receives the same two name lists as BordereauEmetteur and
        ' BorderoEmtChantier.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsVisibleDefault
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtCombineCom"
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsTotalDispo
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtCombineCom"
        ' REPLACE collapses one empty part only. Rue '5 Elm', empty App, Province 'ON' and
        ' CodePostal 'K1A' give '5 Elm ON K1A'. With both App and Province empty, the three spaces
        ' between Rue and CodePostal become two, since REPLACE does not rescan its output.
        pColumnList = "C.`Rue`,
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
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        pOptionFlag = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        '----------------------------------------------------------
        ' BorderoEmtGCR
        '----------------------------------------------------------
        pLayoutID = "BorderoEmtGCR"
        ' BorderoEmtGCR receives the same two name lists as the three layouts above.
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsVisibleDefault
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtGCR"
        pColumnList = "NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,AnnuelPolice,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette,AdressChantier,RueChantier,AppChantier,ProvinceChantier,CodePostalChantier,AffectationEN,AffectationFR,TypeChantierEN,TypeChantierFR,MaterielTextEN,MaterielTextFR"
        pOptionFlag = UpdateRapportCol.ChampsTotalDispo
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        pLayoutID = "BorderoEmtGCR"
        ' This fragment is the same as the BorderoEmtChantier and BorderoEmtCombineCom fragments.
        ' A change to AdressChantier or MaterielText has to be repeated in all of them and, with
        ' its extra Ville and IFNULL parts kept, in BordereauEmetteur.
        pColumnList = "C.`Rue`,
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
P.PrimeAnnuel AS AnnuelPolice,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,
SUM(O.`MontantTaxe`) AS MontantTaxe,
SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,
SUM(O.`MontantComiComp`) AS MontantComiComp,
SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`"
        pOptionFlag = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)

        ' Existing preference rows get 'Ask' from the default. As an ENUM, the column accepts only
        ' 'Ask', 'Always' or 'Never', and other values fail or are stored as the empty error value
        ' depending on SQL mode.
        G_DBConnection.AddColumnToTable("EmployesPreference", "SauvegardeRecu", "ALTER TABLE `EmployesPreference`
  ADD COLUMN `SauvegardeRecu` ENUM('Ask','Always','Never') CHARSET utf8 COLLATE utf8_unicode_ci DEFAULT 'Ask' NULL AFTER `SauvegardeFusion`;", True, "DATABASE()")
        ' The CHANGE keeps CummunicationChangeNameOnSave's name and redefines its type, default
        ' and comment in the same ALTER. The new RecuChangeNameOnSave column is placed AFTER it,
        ' so that column has to exist.
        G_DBConnection.AddColumnToTable("EmployesPreference", "RecuChangeNameOnSave", "ALTER TABLE `EmployesPreference`   
  CHANGE `CummunicationChangeNameOnSave` `CummunicationChangeNameOnSave` TINYINT(1) DEFAULT 0 NULL COMMENT 'savoir si la personne a le droit de changer le nom lors de la sauvegarde du document dans le sans papier',
  ADD COLUMN `RecuChangeNameOnSave` TINYINT(1) DEFAULT 0 NULL COMMENT 'savoir si la person veut renommer le nom du recu' AFTER `CummunicationChangeNameOnSave`;", True, "DATABASE()")

        pLayoutID = "AnnulSure"
        ' Only MontantAnnule and MontantNouveau carry SUM expressions; every other column is set
        ' to '' so it contributes no total. O and OO must be aliases in this layout's report
        ' query, and as in the bordereau totals, a row with any NULL O addend is left out of
        ' MontantAnnule.
        pColumnList = "'' AS `RaisonDesc`,
'' AS Classe,
'' AS AssureurAnnul,
'' AS NomAssureAnnul,
'' AS NomEmployerAnnul,
'' AS NomProdAnnule,
'' AS FCAnnule,
'' AS PoliceAnnule,
'' AS NoContratAnnule,
'' AS DateOpAnnule,
'' AS DateEffAnnule,
SUM(O.MontantBrut + O.MontantTaxe + O.Honoraire + O.FDMontant) AS MontantAnnule,
'' AS AssureurNouv,  
'' AS NomClientNouv,
'' AS NomEmployerNouv,
'' AS NomProdNouv,  
'' AS FCNouveau,
'' AS PoliceNouveau,
'' AS NoContratNouveau,
'' AS DateOpNouveau,
'' AS DateEffNouveau,
SUM(OO.Total) AS MontantNouveau"
        ' AnnulSure gets only this FooterSum call in this method, with no name lists and no
        ' SelectColumns fragment.
        pOptionFlag = UpdateRapportCol.FooterSum
        UpdateRapportTable.UpdateTable(pLayoutID, pColumnList, pOptionFlag)


        ' Creates one row per FKFicheClient that counts its policies by FKStatusPolice: 1 and 5
        ' both count as Cote, 2 as Annul, 3 as Nouv, 4 as Renou and 6 as Prop. Total counts every
        ' policy, including statuses none of the five columns take. A client with statuses 1, 5, 2
        ' and 7 gets Cote 2, Annul 1, Total 4 and 0 elsewhere. The GROUP BY yields one row per
        ' client.
        G_DBConnection.CreateTableWhitSql("PolicesStatut", "CREATE TABLE `PolicesStatut` (
	`FKFicheClient` INT (11),
	`Cote` INT (11),
	`Annul` INT (11),
	`Nouv` INT (11),
	`Renou` INT (11),
	`Prop` INT (11),
	`Total` INT (11),
	PRIMARY KEY (`FKFicheClient`)
);  
INSERT INTO PolicesStatut (`FKFicheClient`,`Cote`,`Annul`,`Nouv`,`Renou`,`Prop`,`Total`)
SELECT FKFicheClient,
	SUM(IF(FKStatusPolice=1 OR FKStatusPolice=5,1,0)) AS Cote, 
	SUM(IF(FKStatusPolice=2,1,0)) AS Annul, 
	SUM(IF(FKStatusPolice=3,1,0)) AS Nouv, 
	SUM(IF(FKStatusPolice=4,1,0)) AS Renou, 
	SUM(IF(FKStatusPolice=6,1,0)) AS Prop,
	COUNT(*) AS Total
FROM Polices GROUP BY FKFicheClient
ON DUPLICATE KEY UPDATE 
  Cote=VALUES(Cote),
  Annul=VALUES(Annul),
  Nouv=VALUES(Nouv),
  Renou=VALUES(Renou),
  Prop=VALUES(Prop);", "0", "DATABASE()")

        ' Adds a new ChargerDefault column after Pourcent and copies ChargerAgence into it. This
        ' has to run after the rename near the top, which needs the old ChargerDefault, since this
        ' step reads ChargerAgence and reuses the freed name.
        G_DBConnection.AddColumnToTable("HonoraireDefaultValues", "ChargerDefault", "ALTER TABLE `HonoraireDefaultValues` ADD COLUMN `ChargerDefault` TINYINT(1) DEFAULT 0 NULL AFTER `Pourcent`; UPDATE HonoraireDefaultValues SET ChargerDefault = ChargerAgence;", True, "DATABASE()")
    End Sub

End Module
