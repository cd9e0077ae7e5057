' Applies one batch of database changes through G_DBConnection and UpdateRapportTable: it adds
' columns to the Licences and CommCouvertures tables, fixes one city spelling, and rewrites parts
' of stored report definitions. Each UpdateTable call passes a report identifier, an SQL fragment
' and an UpdateRapportCol member. The INSERT below shows that the member names the Rapports column
' the fragment is meant for (select list, joined tables, footer or filter). The steps run in
' written order, and that order matters. The OperPremierTroisMois row is inserted by addRapport
' before its select list, tables, footer and filter are overwritten by the later calls.
Imports System.Windows.Forms
Partial Public Module Changement_1_16

    ''' <summary>
    ''' Takes no arguments and returns nothing. All of its work goes through the shared
    ''' G_DBConnection and g_Settings objects, one statement after another.
    ''' </summary>
    Private Sub ChangementIxmelix_1_16_50()

        ' The new TINYINT(1) column defaults to 0, so every existing licence row reads as the
        ' option being off until it is set explicitly. AFTER `AccessSMS` only fixes the column's
        ' position in the table.
        G_DBConnection.AddColumnToTable("Licences", "TaxePersonaliser", "ALTER TABLE `Licences` ADD COLUMN `TaxePersonaliser` TINYINT(1) DEFAULT 0 NULL COMMENT 'Option qui donne toujours acces au taux de taxe dans les polices' AFTER `AccessSMS`;", True, "DATABASE()")

        ' Replaces the select list of the BordereauPolice report. TypePol is 'A' only when FKMode
        ' is exactly 1, and any other value, NULL included, gives 'D'. Prime removes the Flex
        ' percentage from CP.Prime, so Prime 1100 with Flex 10 gives ROUND(1100 / 1.10, 0) = 1000.
        ' The Materiel columns append ': ' plus MaterielText unless CM.Fixed is true. If no CM row
        ' matches, Fixed is NULL and the text is still appended. The fragment ends without a
        ' trailing comma, so it must be the last item in the select list.
        Call UpdateRapportTable.UpdateTable("BordereauPolice", "CD.`NomMoyenFR`,  " & vbNewLine &
"CD.`NomMoyenEN`,  " & vbNewLine &
"IF(P.`FKMode` = 1,'A','D') AS TypePol,  " & vbNewLine &
"CL.`DescCourtFR`,  " & vbNewLine &
"CL.`DescCourtEN`,  " & vbNewLine &
"TRIM(CONCAT(TRIM(IFNULL(EP.`PreNom`,'')), ' ', TRIM(IFNULL(EP.`Nom`,'')))) AS NomProd,  " & vbNewLine &
"P.`FKFicheClient`,  " & vbNewLine &
"P.`Solde`,  " & vbNewLine &
"P.`PoliceNum`,  " & vbNewLine &
"L.`NomFR` AS LangueFR,  " & vbNewLine &
"L.`NomEN` AS LangueEN,  " & vbNewLine &
"REPLACE(TRIM(CONCAT(TRIM(IFNULL(CC.`Rue`,'')),' ',TRIM(IFNULL(CC.App,'')),' ', TRIM(IFNULL(CC.Province,'')),' ', TRIM(IFNULL(CC.CodePostal,'')))),'  ',' ') AS AdressChantier,  " & vbNewLine &
"TRIM(IFNULL(CC.`Rue`,'')) AS RueChantier,  " & vbNewLine &
"TRIM(IFNULL(CC.App,'')) AS AppChantier,  " & vbNewLine &
"TRIM(IFNULL(CC.CodePostal,'')) AS CodePostalChantier,  " & vbNewLine &
"TRIM(IFNULL(CC.Province,'')) AS ProvinceChantier,  " & vbNewLine &
"IFNULL(CA.`Display_EN`,'') AS AffectationEN,  " & vbNewLine &
"IFNULL(CA.`Display_FR`,'') AS AffectationFR,  " & vbNewLine &
"IFNULL(CT.`Display_EN`,'') AS TypeChantierEN,  " & vbNewLine &
"IFNULL(CT.`Display_FR`,'') AS TypeChantierFR,  " & vbNewLine &
"CONCAT(IFNULL(CM.`Display_EN`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextEN,  " & vbNewLine &
"CONCAT(IFNULL(CM.`Display_FR`,''),IF(CM.`Fixed`,'',CONCAT(': ',CC.MaterielText))) AS MaterielTextFR,  " & vbNewLine &
"P.`NoPolice`,   " & vbNewLine &
"TRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,'')), ' ', TRIM(IFNULL(C.`Nom`,'')))) AS Nom,  " & vbNewLine &
"C.`Rue`,  " & vbNewLine &
"C.`Ville`,  " & vbNewLine &
"C.`Province`,  " & vbNewLine &
"C.`CodePostal`,  " & vbNewLine &
"CP.`LimParSin`,  " & vbNewLine &
"CP.`LimParYear`,  " & vbNewLine &
"CP.`Franchise`,  " & vbNewLine &
"CP.`FranchiseOriginal`,  " & vbNewLine &
"CP.`NbRepresentant`,  " & vbNewLine &
"CAST(P.`DateEffective` AS DATE) AS `DateEffective`,  " & vbNewLine &
"CAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,  " & vbNewLine &
"(ROUND(CP.`Prime`/((100 + CP.Flex)/100),0)) AS Prime,  " & vbNewLine &
"CP.`Flex`,  " & vbNewLine &
"CP.`PrimeAnnuel`,  " & vbNewLine &
"P.PrimeAnnuel AS AnnuelPolice, " & vbNewLine &
"SUM(O.`MontantBrut`) AS MontantBrut,  " & vbNewLine &
"SUM(O.`FDMontant` + O.Honoraire) AS `Frais`,  " & vbNewLine &
"SUM(O.`MontantTaxe`) AS MontantTaxe,  " & vbNewLine &
"SUM(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,  " & vbNewLine &
"SUM(O.`MontantComiComp`) AS MontantComiComp,  " & vbNewLine &
"SUM(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`,  " & vbNewLine &
"IFNULL(FI.ShortCode,'') AS Financement,  " & vbNewLine &
"CP.`CDPSF`,  " & vbNewLine &
"CP.NoteInfoSup,  " & vbNewLine &
"GetEmailsFormated(C.Courriel) AS Internet,  " & vbNewLine &
"S.NomLongFR AS NomSucc, " & vbNewLine &
"G.DescCourtFR AS GenreFR, " & vbNewLine &
"G.DescCourtEN AS GenreEN, " & vbNewLine &
"P.NoContractFinancement", UpdateRapportCol.SelectColumns)

        ' The WHERE compares DescFR with the spelling that has an en dash between "Lin" and
        ' "Laurentides", and the SET writes a plain hyphen. After one run nothing matches, so
        ' repeating this step changes no rows.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `LstVille` SET `DescFR` = 'Saint-Lin-Laurentides', `SansAccentFR` = 'Saint-Lin-Laurentides' WHERE DescFR = 'Saint-Lin–Laurentides';")

        ' The same string also backfills CostumOrder with each row's PKCommCouverture. This gives
        ' existing coverages an order equal to their key order. The IS NULL filter leaves any
        ' order already assigned untouched.
        G_DBConnection.AddColumnToTable("CommCouvertures", "CostumOrder", "ALTER TABLE `CommCouvertures` ADD COLUMN `CostumOrder` INT(32) NULL; UPDATE CommCouvertures SET CostumOrder= PKCommCouverture where CostumOrder is NULL;", True, "DATABASE()")

        ' Inserts the OperPremierTroisMois report definition, active and with FKCabinet 0. Its
        ' SelectColumns, Tables, Where and FooterSum values are replaced further down, so this
        ' insert must run before those UpdateTable calls for the same identifier. Inside the
        ' string, \r\n and \' are MySQL escapes for line breaks and quotes in the stored SQL.
        G_DBConnection.addRapport("OperPremierTroisMois", "INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampPromoteur`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `SMS`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','OperPremierTroisMois','Trois premier mois des contrats','3 first month','Trois premier mois des contrats','3 first month','FKClient,FkPolice,NoIARD,DateNouvelle,DateFact,DateFactFait,MontantBrut,TauxComiComp,MontantComiComp,MontantComiProd,Hon1Montant,Hon2Montant,FDMontant,NomMoyenFR,GroupeDescFR,DescCourtFR,DescCourtFR,NomProd','FKClient,FkPolice,NoIARD,DateNouvelle,DateFact,DateFactFait,MontantBrut,TauxComiComp,MontantComiComp,MontantComiProd,Hon1Montant,Hon2Montant,FDMontant,NomMoyenFR,GroupeDescFR,DescCourtFR,DescCourtFR,NomProd','	OA.`FKClient`,\r\n	OA.`FkPolice`,\r\n	OA.`NoIARD`,\r\n	OpN.`DateEff` AS DateNouvelle,\r\n	OA.`DateEff` AS DateFact,\r\n	OA.`DateOp` AS DateFactFait,\r\n	OA.`MontantBrut`,\r\n	OA.`TauxComiComp`,\r\n	OA.`MontantComiComp`,\r\n	OA.`MontantComiProd`,\r\n	OA.`Hon1Montant`,\r\n	OA.`Hon2Montant`,\r\n	OA.`FDMontant`,\r\n	CD.NomMoyenFR,\r\n	CD.NomMoyenEN,\r\n	CSC.`GroupeDescFR`,\r\n	CSC.`GroupeDescEN`,\r\n	CL.DescCourtFR AS ClasseDescFR,\r\n	CL.DescCourtEN AS ClasseDescEN,\r\n	G.DescCourtFR,\r\n	G.DescCourtEN,\r\n	CONCAT(E.Prenom, \' \', E.Nom) AS NomProd\r\n','Operation AS OpN\r\n	LEFT JOIN Operation AS OA ON\r\n		OpN.`FKClient`= OA.`FKClient` AND\r\n		OpN.`FkPolice` = OA.`FkPolice` AND\r\n		OA.`DateEff` <= DATE_ADD(OpN.`DateEff`, INTERVAL 3 MONTH)\r\n	LEFT JOIN `LstCodeSousCodes` AS CSC ON \r\n		CSC.PKCodeSousCode = OA.`FKCodeSousCode`\r\n	LEFT JOIN `Genres` AS G ON \r\n		G.PKGenre = OA.`FKGenre`\r\n	LEFT JOIN `Classes` AS CL ON \r\n		CL.PKClasse = OA.`FKClasse`\r\n	LEFT JOIN `CieDetails` AS CD ON\r\n		CD.PKCieDetail = OA.`FKCie`\r\n	LEFT JOIN Employers AS E ON\r\n		E.PKEmployer = OA.`PkProducteur`\r\n','	OpN.`Code` = \'N\' AND \r\n	CSC.GroupFacture AND\r\n	(OA.`MontantBrut` + OA.`Honoraire` + OA.`FDMontant`) <> 0',NULL,NULL,'ORDER BY OA.`FKClient`,	OA.`FkPolice`, DateFact',' COUNT(OA.`FKClient`) AS FKClient,\r\n\'\' AS `FkPolice`,\r\n\'\' AS `NoIARD`,\r\n\'\' AS DateNouvelle,\r\n\'\' AS DateFact,\r\n\'\' AS DateFactFait,\r\nSUM(OA.`MontantBrut`) AS MontantBrut,\r\n\'\' AS `TauxComiComp`,\r\nSUM(OA.`MontantComiComp`) AS MontantComiComp,\r\nSUM(OA.`MontantComiProd`) AS MontantComiProd,\r\nSUM(OA.`Hon1Montant`) AS Hon1Montant,\r\nSUM(OA.`Hon2Montant`) AS Hon2Montant,\r\nSUM(OA.`FDMontant`) AS FDMontant,\r\n\'\' AS NomMoyenFR,\r\n\'\' AS NomMoyenEN,\r\n\'\' AS GroupeDescFR,\r\n\'\' AS GroupeDescEN,\r\n\'\' AS ClasseDescFR,\r\n\'\' AS ClasseDescEM,\r\n\'\' AS DescCourtFR,\r\n\'\' AS DescCourtEN,\r\n\'\' AS NomProd',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Producteur,Assureur,Module,Succursale','ChampDatePerName','Evroren',NULL,'OA.FKSuccursale','OA.FKModule','OA.DateEff',NULL,'OA.DateOp','OA.DatePeriode','OA.PkProducteur','OA.PKUser',NULL,NULL,NULL,NULL,'OA.FKCie','OA.FKGenre','OA.FKCodeSousCode','OA.TypePol',NULL,'1','NormalFooter','0','Producteur',NULL,'0','0',NULL,NULL,NULL,NULL,NULL,'1','2018-11-06 08:58:04');")

        ' New select list for the "annulee" report. Acompte flips the sign of Solde, so a Solde of
        ' -250 shows as 250. Cli_Nom, Cli_NomInvert, Tel and E_Nom use CONCAT without IFNULL. In
        ' MySQL, one NULL part, such as a missing TelTrav, makes the whole value NULL.
        Call UpdateRapportTable.UpdateTable("annulee", "P.FKFicheClient, " & vbNewLine &
" TRIM(CONCAT(C.Prenom,' ',C.Nom)) AS Cli_Nom, " & vbNewLine &
" TRIM(CONCAT(C.Nom,' ',C.Prenom)) AS Cli_NomInvert, " & vbNewLine &
" CI.NomCourtFR  AS CI_NomCourtFR, " & vbNewLine &
" CI.NomCourtEN  AS CI_NomCourtEN, " & vbNewLine &
" M.CodeFR  AS M_CodeFR, " & vbNewLine &
" M.CodeEN  AS M_CodeEN, " & vbNewLine &
" P.PoliceNum, " & vbNewLine &
" P.DateEffective, " & vbNewLine &
" P.DateEcheance, " & vbNewLine &
" P.NoPolice, " & vbNewLine &
" CL.DescCourtFR  AS CL_DescCourtFR, " & vbNewLine &
" CL.DescCourtEN  AS CL_DescCourtEN, " & vbNewLine &
" Solde*-1 AS Acompte, " & vbNewLine &
" CONCAT(C.TelCell,' ',C.TelTrav,' ',C.Telephone) AS Tel, " & vbNewLine &
" E.CodeUtil, " & vbNewLine &
" CONCAT(E.Prenom,' ',E.Nom) AS E_Nom", UpdateRapportCol.SelectColumns)

        ' One ALTER adds both AccessFoneco and AccessMCJ. AccessMCJ is positioned AFTER
        ' AccessFoneco, so the two ADD COLUMN clauses must stay in this order. Only AccessFoneco
        ' is passed as the column name. The \' sequences escape the apostrophes inside the column
        ' comments.
        G_DBConnection.AddColumnToTable("Licences", "AccessFoneco", "ALTER TABLE `Licences` ADD COLUMN `AccessFoneco` TINYINT(1) DEFAULT 0 NULL COMMENT 's\'ils ont des lignes avec Foneco' AFTER `AccessB2B2C`, ADD COLUMN `AccessMCJ` TINYINT(1) DEFAULT 0 NULL COMMENT 's\'ils ont des lignes avec MCJ' AFTER `AccessFoneco`;", False, "DATABASE()")

        ' Both sides are upper-cased, so the database-name match ignores case. The update runs
        ' only for that one database.
        If g_Settings("CurrentDBName").ToUpper = "Callalio".ToUpper Then
            ' Turns AccessMCJ on for every licence row currently at 0. Rows holding NULL do not
            ' satisfy AccessMCJ=0 and keep their value.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET AccessMCJ=1 WHERE AccessMCJ=0;")
        End If

        ' Replaces the OperPremierTroisMois select list, adding client names, TauxComiProd and a
        ' computed Commission. When CD.HisCIME is true, Commission is OA.MontantComiProd.
        ' Otherwise the base is MontantComiComp if it equals TauxComiComp, or else MontantBrut *
        ' TauxComiComp / 100, and that base is multiplied by TauxComiProd / 100 and rounded to 2
        ' decimals. Example: MontantBrut 1000, TauxComiComp 15, MontantComiComp 150, TauxComiProd
        ' 40 gives a base of 150 and a Commission of 60.00.
        Call UpdateRapportTable.UpdateTable("OperPremierTroisMois", "	OA.`FKClient`, " & vbNewLine &
                                                                    "	TRIM(CONCAT(IFNULL(Cli.Prenom,''), ' ', IFNULL(Cli.Nom,''))) AS Cli_NomComplet, " & vbNewLine &
                                                                    "	TRIM(CONCAT(IFNULL(Cli.Nom,''), ' ', IFNULL(Cli.Prenom,''))) AS Cli_NomCompletInvert, " & vbNewLine &
                                                                    "	OA.`FkPolice`, " & vbNewLine &
                                                                    "	OA.`NoIARD`, " & vbNewLine &
                                                                    "	OpN.`DateEff` AS DateNouvelle, " & vbNewLine &
                                                                    "	OA.`DateEff` AS DateFact, " & vbNewLine &
                                                                    "	OA.`DateOp` AS DateFactFait, " & vbNewLine &
                                                                    "	OA.`MontantBrut`, " & vbNewLine &
                                                                    "	OA.`TauxComiComp`, " & vbNewLine &
                                                                    "	OA.`MontantComiComp`, " & vbNewLine &
                                                                    "	OA.`MontantComiProd`, " & vbNewLine &
                                                                    "	OA.`Hon1Montant`, " & vbNewLine &
                                                                    "	OA.`Hon2Montant`, " & vbNewLine &
                                                                    "	OA.`FDMontant`, " & vbNewLine &
                                                                    "	CD.NomMoyenFR, " & vbNewLine &
                                                                    "	CD.NomMoyenEN, " & vbNewLine &
                                                                    "	CSC.`GroupeDescFR`, " & vbNewLine &
                                                                    "	CSC.`GroupeDescEN`, " & vbNewLine &
                                                                    "	CL.DescCourtFR AS ClasseDescFR, " & vbNewLine &
                                                                    "	CL.DescCourtEN AS ClasseDescEN, " & vbNewLine &
                                                                    "	G.DescCourtFR, " & vbNewLine &
                                                                    "	G.DescCourtEN, " & vbNewLine &
                                                                    "	OA.TauxComiProd, " & vbNewLine &
                                                                    "	ROUND( " & vbNewLine &
                                                                    "	IF(CD.HisCIME, OA.MontantComiProd, " & vbNewLine &
                                                                    "	IF((OA.`TauxComiComp`) = OA.MontantComiComp,OA.MontantComiComp, OA.MontantBrut * (OA.`TauxComiComp`) / 100.0) * (OA.TauxComiProd / 100.0)) ,2) AS Commission, " & vbNewLine &
                                                                    "	CONCAT(E.Prenom, ' ', E.Nom) AS NomProd", UpdateRapportCol.SelectColumns)

        ' Replaces the joined tables. OpN is now a derived table holding the earliest 'N' DateEff
        ' per (FKClient, FkPolice), so each policy has a single anchor date. OA rows then join if
        ' dated on or before that anchor plus 3 months, with no lower bound. Example: an anchor of
        ' Jan 15 admits rows up to Apr 15. MySQL clamps month ends, so Nov 30 gives Feb 28 or 29.
        ' The nonzero-amount and GroupFacture conditions sit in inner joins, so rows failing them
        ' are dropped here. Client names come through Polices, matched on FKFicheClient and
        ' PoliceNum.
        Call UpdateRapportTable.UpdateTable("OperPremierTroisMois", "(SELECT FKClient,FkPolice,MIN(`DateEff`) AS DateEff FROM Operation WHERE `Code` = 'N' GROUP BY FKClient,FkPolice) AS OpN  " & vbNewLine &
                                                                    "	JOIN Operation AS OA ON  " & vbNewLine &
                                                                    "		OpN.`FKClient`= OA.`FKClient` AND  " & vbNewLine &
                                                                    "		OpN.`FkPolice` = OA.`FkPolice` AND  " & vbNewLine &
                                                                    "		OA.`DateEff` <= DATE_ADD(OpN.`DateEff`, INTERVAL 3 MONTH)  " & vbNewLine &
                                                                    "		AND (OA.`MontantBrut` + OA.`Honoraire` + OA.`FDMontant`) <> 0 " & vbNewLine &
                                                                    "	JOIN `LstCodeSousCodes` AS CSC ON   " & vbNewLine &
                                                                    "		CSC.GroupFacture AND CSC.PKCodeSousCode = OA.`FKCodeSousCode`  " & vbNewLine &
                                                                    "	LEFT JOIN `Genres` AS G ON   " & vbNewLine &
                                                                    "		G.PKGenre = OA.`FKGenre`  " & vbNewLine &
                                                                    "	LEFT JOIN `Classes` AS CL ON   " & vbNewLine &
                                                                    "		CL.PKClasse = OA.`FKClasse`  " & vbNewLine &
                                                                    "	LEFT JOIN `CieDetails` AS CD ON  " & vbNewLine &
                                                                    "		CD.PKCieDetail = OA.`FKCie`  " & vbNewLine &
                                                                    "	LEFT JOIN Polices AS Po ON " & vbNewLine &
                                                                    "		Po.FKFicheClient=OA.`FKClient` AND Po.PoliceNum = OA.`FkPolice` " & vbNewLine &
                                                                    "	LEFT JOIN `Clients` AS Cli ON  " & vbNewLine &
                                                                    "		Cli.PKClient = Po.`FKClient`  " & vbNewLine &
                                                                    "	LEFT JOIN Employers AS E ON  " & vbNewLine &
                                                                    "		E.PKEmployer = OA.`PkProducteur`", UpdateRapportCol.Tables)


        ' Footer definition for the same report. It lists the same aliases in the same order as
        ' the select list above, with '' wherever no total applies, so a column added to one needs
        ' a matching entry at the same position in the other. FKClient becomes a row count.
        ' Commission sums each row's already-rounded value, so the total equals the sum of the
        ' displayed amounts.
        Call UpdateRapportTable.UpdateTable("OperPremierTroisMois", "	COUNT(OA.`FKClient`) AS FKClient, " & vbNewLine &
                                                                    "	'' AS Cli_NomComplet, " & vbNewLine &
                                                                    "	'' AS Cli_NomCompletInvert, " & vbNewLine &
                                                                    "	'' AS `FkPolice`, " & vbNewLine &
                                                                    "	'' AS `NoIARD`, " & vbNewLine &
                                                                    "	'' AS DateNouvelle, " & vbNewLine &
                                                                    "	'' AS DateFact, " & vbNewLine &
                                                                    "	'' AS DateFactFait, " & vbNewLine &
                                                                    "	SUM(OA.`MontantBrut`) AS MontantBrut, " & vbNewLine &
                                                                    "	'' AS `TauxComiComp`, " & vbNewLine &
                                                                    "	sum(OA.`MontantComiComp`) as MontantComiComp, " & vbNewLine &
                                                                    "	SUM(OA.`MontantComiProd`) AS MontantComiProd, " & vbNewLine &
                                                                    "	SUM(OA.`Hon1Montant`) AS Hon1Montant, " & vbNewLine &
                                                                    "	SUM(OA.`Hon2Montant`) AS Hon2Montant, " & vbNewLine &
                                                                    "	SUM(OA.`FDMontant`) AS FDMontant, " & vbNewLine &
                                                                    "	'' AS NomMoyenFR, " & vbNewLine &
                                                                    "	'' AS NomMoyenEN, " & vbNewLine &
                                                                    "	'' AS GroupeDescFR, " & vbNewLine &
                                                                    "	'' AS GroupeDescEN, " & vbNewLine &
                                                                    "	'' AS ClasseDescFR, " & vbNewLine &
                                                                    "	'' AS ClasseDescEN, " & vbNewLine &
                                                                    "	'' AS DescCourtFR, " & vbNewLine &
                                                                    "	'' AS DescCourtEN, " & vbNewLine &
                                                                    "   '' AS TauxComiProd, " & vbNewLine &
                                                                    "	SUM(ROUND( " & vbNewLine &
                                                                    "	IF(CD.HisCIME, OA.MontantComiProd, " & vbNewLine &
                                                                    "	IF((OA.`TauxComiComp`) = OA.MontantComiComp,OA.MontantComiComp, OA.MontantBrut * (OA.`TauxComiComp`) / 100.0) * (OA.TauxComiProd / 100.0)) ,2)) AS Commission, " & vbNewLine &
                                                                    "	'' AS  NomProd ", UpdateRapportCol.FooterSum)

        ' Clears the stored filter. Its earlier conditions now live in the joins above. The
        ' derived OpN exposes only FKClient, FkPolice and DateEff, so the old OpN.`Code` test
        ' could no longer resolve.
        Call UpdateRapportTable.UpdateTable("OperPremierTroisMois", "", UpdateRapportCol.Where)


    End Sub

End Module
