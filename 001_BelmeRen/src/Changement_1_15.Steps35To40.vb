' Schema and data migration steps for 1_15_35 and 1_15_40, applied as raw MySQL through the shared
' G_DBConnection and through UpdateRapportTable, which rewrites one column of a stored report
' definition identified by its Ident. The 1_15_35 methods backfill nulls, register promoter
' commission reports, extend the Rapports table, and then rewrite those reports' columns, footers
' and filters. Inside ChangementZenmelia_1_15_35 the order matters: the Rapports ALTER must
' succeed before any ChampPromoteur or Promoteur UI value is written. Changement_1_15_40 runs its
' two sub-steps and then records the new SubUpdate level in Licences.
Imports MySql.Data.MySqlClient
Imports BelmeRen.CProjects
Imports Renci
Imports System.Text.RegularExpressions

Partial Public Module Changement_1_15


#Region "1_15_35"
    ''' <summary>
    ''' Every statement here writes fixed values, so running the method a second time leaves the
    ''' database in the same state.
    ''' </summary>
    Private Sub ChangementIxmelix_1_15_35()
        ' NULL = 0 is unknown in SQL, so rows with NULL flags would fall outside filters such as
        ' HonPayedByCie=0. Backfilling to 0 makes those rows match, and a re-run updates nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET HonPayedByCie=0 WHERE HonPayedByCie IS NULL;")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET GLTransfered=0 WHERE GLTransfered IS NULL;")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET ChangementTaxe=0 WHERE ChangementTaxe IS NULL;")
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET PrimeEstime=0 WHERE PrimeEstime IS NULL;")

        ' Replaces the footer definition of the echeance report. COUNT(*) is reported under
        ' FKFicheClient as the number of rows, text columns get '' placeholders, and only the
        ' premium and balance columns are summed. PrimeContrat prorates the annual premium over
        ' the period in months, e.g. PrimeAnnuel 1200 with Periode 6 gives 1200*6/12 = 600. Solde
        ' is negated, so a stored -250 sums as 250.
        UpdateRapportTable.UpdateTable("echeance", _
                             " COUNT(*) AS FKFicheClient,  
 '' AS Cli_Nom,  
 '' AS Cli_NomInvert,  
 '' AS Cli_Addr,  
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
 SUM(P.PrimeTotal) AS Prime,  
 SUM(P.PrimeAnnuel) AS PrimeAnnuel,  
 SUM(P.PrimeAnnuel*P.Periode/12) AS PrimeContrat,  
 SUM(P.Solde*-1) AS Solde,  
 '' AS Tel,  
 '' AS CodeUtil,  
 '' AS E_Nom,  
 '' AS NoteInfoSup", _
                             UpdateRapportCol.FooterSum)

        'Traduction dans Rapport
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "Prime et courriel des clients", UpdateRapportCol.DescFR)
        ' Each report gets four description strings: DescFR/DescEN and the DescTxtFR/DescTxtEN
        ' variants. The Ident keys must match the stored Idents exactly, spelling included.
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "Premium and e-mail clients", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "Prime et courriel des clients", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("PoliceActiveEmail", "Premium and e-mail clients", UpdateRapportCol.DescTxtEN)
        UpdateRapportTable.UpdateTable("SomPromoComm", "Sommaire commissions promoteur", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("SomPromoComm", "Summary commissions promoter", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("SomPromoComm", "Sommaire commissions promoteur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("SomPromoComm", "Summary commissions promoter", UpdateRapportCol.DescTxtEN)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "Sommaire commissions promoteur par plice", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "Summary commissions promoter by policy", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "Sommaire commissions promoteur par plice", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "Summary commissions promoter by policy", UpdateRapportCol.DescTxtEN)

    End Sub

    ''' <summary>
    ''' Order matters. The Rapports ALTER at the AddColumnToTable call adds ChampPromoteur and the
    ''' 'Promoteur' UI option, so it must run before the UpdateTable calls that write those values.
    ''' </summary>
    Private Sub ChangementZenmelia_1_15_35()
        ' SHOW COLUMNS returns a row only when ParAgence already defaults to 0, so the ALTER runs
        ' only while that is not yet the case. The column is redefined as nullable TINYINT(1) with
        ' default 0.
        If (G_DBConnection.GetDataTable("SHOW COLUMNS FROM Sinistres WHERE `Field` = 'ParAgence' AND `Default` = 0;", False).Rows.Count = 0) Then
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Sinistres` CHANGE `ParAgence` `ParAgence` TINYINT(1) DEFAULT 0 NULL COMMENT 'Determine si le sinistre est fermer.';")
        End If

        ' The Tables value holds the rest of a UNION query, and {0} appears once in each half,
        ' receiving the same WHERE filter. The first half groups policies by FKPromoteurPolice1,
        ' and the second, a full SELECT, by FKPromoteurPolice2. A policy with two promoters is
        ' therefore counted under each one. UNION drops rows that are identical across both
        ' halves. The FooterSum wraps the whole result as ({0}) AS Tbl and sums it. Example:
        ' MontantFixe 25, PourcentDePrime 10 on PrimeTotal 1234.56 gives 123.46, PourcentDeComm 5
        ' on 200 gives 10.00, so Total = 158.46.
        G_DBConnection.addRapport("SomPommoCommPol", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','SomPommoCommPol','Sommaire commission promoteur par Police','Sommaire commission promoteur par Police','Sommaire commission promoteur par Police','Sommaire commission promoteur par Police',NULL,NULL,'PP.`DescFR`, \r\nPP.`DescEN`, \r\nSUM(P.`PrimeTotal`) AS PrimeTotal, \r\nSUM(P.`PrimeAnnuel`) AS PrimeAnnuel, \r\nSUM(P.`CommissionMontant`) AS CommissionMontant, \r\nCOUNT(*) AS NbPolice,\r\nPP.`MontantFixe`, \r\nPP.`PourcentDePrime`,\r\nPP.`PourcentDeComm`,\r\nSUM(PP.`MontantFixe`) AS TotalFix,\r\nSUM(ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2)) AS PrimePourcent, \r\nSUM(ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2)) AS PrAnnuelPourcent, \r\nSUM(ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS CommPourcent, \r\nSUM(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS Total, \r\nSUM(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel','Polices AS P \r\nJOIN `PromoteurPolice` AS PP \r\n  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1` \r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`\r\nUNION  \r\nSELECT PP.`DescFR`, \r\nPP.`DescEN`, \r\nSUM(P.`PrimeTotal`) AS PrimeTotal, \r\nSUM(P.`PrimeAnnuel`) AS PrimeAnnuel, \r\nSUM(P.`CommissionMontant`) AS CommissionMontant, \r\nCOUNT(*) AS NbPolice,\r\nPP.`MontantFixe`, \r\nPP.`PourcentDePrime`,\r\nPP.`PourcentDeComm`,\r\nSUM(PP.`MontantFixe`) AS TotalFix,\r\nSUM(ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2)) AS PrimePourcent, \r\nSUM(ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2)) AS PrAnnuelPourcent, \r\nSUM(ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS CommPourcent, \r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2),0)) AS Total, \r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2),0)) AS TotalAnnuel\r\nFROM Polices AS P \r\nJOIN `PromoteurPolice` AS PP \r\n  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2` \r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`',NULL,NULL,NULL,NULL,'SELECT \r\n	\'\' AS `DescFR`, \r\n	\'\' AS `DescEN`, \r\n	SUM(PrimeTotal) AS PrimeTotal, \r\n	SUM(PrimeAnnuel) AS PrimeAnnuel, \r\n	SUM(CommissionMontant) AS CommissionMontant, \r\n	SUM(NbPolice) AS NbPolice,\r\n	\'\' AS `MontantFixe`, \r\n	\'\' AS `PourcentDePrime`,\r\n	\'\' AS `PourcentDeComm`,\r\n	SUM(TotalFix) AS TotalFix,\r\n	SUM(PrimePourcent) AS PrimePourcent,\r\n	SUM(PrAnnuelPourcent) AS PrAnnuelPourcent,\r\n	SUM(CommPourcent) AS CommPourcent,\r\n	SUM(Total) AS Total,\r\n	SUM(TotalAnnuel) AS TotalAnnuel\r\nFROM  \r\n({0}) AS Tbl ',NULL,NULL,NULL,'Date,DateEch,DateEff,Assureur','ChampDateEffName','Evroren',NULL,'P.FKSuccursales','P.FKModule','P.DateEffective','P.DateEcheance',NULL,NULL,'P.FKModule',NULL,NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2018-01-05 09:58:11');")
        ' Same two-branch UNION as above, but built from Operation rows joined to their policy
        ' through FKClient/PoliceNum, with GroupBy set to LCSC.GroupFacture. Its date filters
        ' point at O.DatePeriode, O.DateOp and O.DateEff. It adds no ChampFKLstCommissionPaye
        ' mapping.
        G_DBConnection.addRapport("SomPromoComm", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)
values('0','SomPromoComm','Sommaire commission promoteur','Sommaire commission promoteur','Sommaire commission promoteur','Sommaire commission promoteur','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,PrimePourcent,Total','DescFR,DescEN,MontantBrut,MontantComiComp,NbOper,MontantFixe,TotalFixe,PrimePourcent,ComPourcent,Total','PP.`DescFR`,\r\nPP.`DescEN`,\r\nSUM(O.`MontantBrut`) AS MontantBrut,\r\nSUM(O.`MontantComiComp`) AS MontantComiComp,\r\nCOUNT(*) AS NbOper,\r\nIFNULL(PP.`MontantFixe`,0) AS MontantFixe,\r\nSUM(IFNULL(PP.`MontantFixe`,0)) AS TotalFixe, \r\nSUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2),0)) AS Total','Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`\r\nUNION\r\nSELECT PP.`DescFR`,\r\nPP.`DescEN`,\r\nSUM(O.`MontantBrut`) AS MontantBrut,\r\nSUM(O.`MontantComiComp`) AS MontantComiComp,\r\nCOUNT(*) AS NbOper,\r\nIFNULL(PP.`MontantFixe`,0) AS MontantFixe,\r\nSUM(IFNULL(PP.`MontantFixe`,0)) AS MontantFixe, \r\nSUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS PrimePourcent,\r\nSUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS Total\r\nFROM Operation AS O\r\nJOIN `PromoteurPolice` AS PP\r\n  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`\r\nJOIN `LstCodeSousCodes` AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.FKFicheClient = O.FKClient\r\n  AND P.PoliceNum = O.FkPolice\r\nJOIN Clients AS C\r\n  ON C.PKClient = P.FKAssure\r\nWHERE {0}\r\nGROUP BY PP.`PKPromoteurPolice`','LCSC.`GroupFacture`',NULL,NULL,NULL,'SELECT \r\n	COUNT(*) AS FKClient,  \r\n	\'\' AS FkPolice,  \r\n	\'\' AS DescFR,  \r\n	\'\' AS DescEN,  \r\n	\'\' AS DatePeriode,  \r\n	SUM(Tlb.MontantBrut) AS MontantBrut,  \r\n	SUM(Tlb.MontantComiComp) AS MontantComiComp,  \r\n	SUM(Tlb.MontantFixe) AS MontantFixe,  \r\n	SUM(Tlb.PrimePourcent) AS PrimePourcent,  \r\n	SUM(Tlb.ComPourcent) AS ComPourcent,  \r\n	SUM(Tlb.Total) AS Total  \r\nFROM  \r\n({0}) as Tlb ',NULL,NULL,NULL,'Date,DateEff,DatePer','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2018-01-05 13:23:25');")

        ' One statement both widens the UI SET with 'Promoteur' and adds ChampPromoteur. A SET
        ' column accepts only its listed members, so the UI values written below depend on this
        ' ALTER having run.
        G_DBConnection.AddColumnToTable("Rapports", "ChampPromoteur", "ALTER TABLE `Rapports`
CHANGE `UI` `UI` SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur','CategorieClient','GenreVie','AssureurVie','CategorieVie','Promoteur') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL COMMENT 'les element UI de selection a voir, si aucun n\'est selectionner le UI ne saffichera pas',
ADD COLUMN `ChampPromoteur` TEXT CHARSET utf8 COLLATE utf8_unicode_520_ci NULL COMMENT 'Nom du champ PKPromoteurPolice' AFTER `ChampFKUserName`;", True, "DATABASE()")
        'Update RapportTable
        UpdateRapportTable.UpdateTable("PromoComm", "PP.PKPromoteurPolice", UpdateRapportCol.ChampPromoteur)
        ' Each of the four promoter reports gets PP.PKPromoteurPolice as its promoter field. The
        ' alias PP matches the PromoteurPolice join used in every one of their queries.
        UpdateRapportTable.UpdateTable("PommoCommPol", "PP.PKPromoteurPolice", UpdateRapportCol.ChampPromoteur)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "PP.PKPromoteurPolice", UpdateRapportCol.ChampPromoteur)
        UpdateRapportTable.UpdateTable("SomPromoComm", "PP.PKPromoteurPolice", UpdateRapportCol.ChampPromoteur)

        ' UI values are comma-separated members of the SET defined above. Appending Promoteur adds
        ' a promoter selector to each report's filter screen.
        UpdateRapportTable.UpdateTable("PromoComm", "Date,DateEff,DatePer,Promoteur", UpdateRapportCol.UI)
        UpdateRapportTable.UpdateTable("PommoCommPol", "Date,DateEch,DateEff,Assureur,Promoteur", UpdateRapportCol.UI)
        UpdateRapportTable.UpdateTable("SomPommoCommPol", "Date,DateEch,DateEff,Assureur,Promoteur", UpdateRapportCol.UI)
        UpdateRapportTable.UpdateTable("SomPromoComm", "Date,DateEff,DatePer,Promoteur", UpdateRapportCol.UI)

        ' The PromoComm footer gains a blank NomClient so that its columns match the NomClient
        ' column added to the detail SelectColumns. COUNT(*) AS FKClient reports the number of
        ' detail rows.
        UpdateRapportTable.UpdateTable("PromoComm", "SELECT 
	COUNT(*) AS FKClient,  
	'' AS FkPolice,  
	'' AS DescFR,  
	'' AS DescEN,  
	'' AS DatePeriode,  
	SUM(Tlb.MontantBrut) AS MontantBrut,  
	SUM(Tlb.MontantComiComp) AS MontantComiComp,  
	SUM(Tlb.MontantFixe) AS MontantFixe,  
	SUM(Tlb.PrimePourcent) AS PrimePourcent,  
	SUM(Tlb.ComPourcent) AS ComPourcent,  
	SUM(Tlb.Total) AS Total,
	'' AS NomClient
FROM  
({0}) as Tlb ", UpdateRapportCol.FooterSum)
        ' The PommoCommPol footer sums every numeric column of the detail query wrapped as Tbl,
        ' and adds a blank NomClient to match the new detail column.
        UpdateRapportTable.UpdateTable("PommoCommPol", "SELECT 
	COUNT(*) AS `FKFicheClient`,  
	'' AS `PoliceNum`,  
	'' AS DateCreation,  
	'' AS `DescFR`,  
	'' AS `DescEN`,  
	SUM(Tbl.`PrimeTotal`) AS PrimeTotal,  
	SUM(Tbl.`PrimeAnnuel`) AS PrimeAnnuel,  
	SUM(Tbl.`CommissionMontant`) AS CommissionMontant,  
	SUM(Tbl.`MontantFixe`) AS MontantFixe,  
	SUM(Tbl.PrimePourcent) AS PrimePourcent,  
	SUM(Tbl.PrAnnuelPourcent) AS PrAnnuelPourcent,  
	SUM(Tbl.CommPourcent) AS CommPourcent,  
	SUM(Tbl.Total) AS Total,  
	SUM(Tbl.TotalAnnuel) AS TotalAnnuel,
	'' AS NomClient
FROM  
({0}) as Tbl ", UpdateRapportCol.FooterSum)
        ' Rewrites the SomPromoComm select list so that the second percentage uses PourcentDeComm
        ' on MontantComiComp under the alias ComPourcent, the name its footer sums. IFNULL turns a
        ' missing fixed amount or percentage into 0, so Total stays numeric.
        UpdateRapportTable.UpdateTable("SomPromoComm", "PP.`DescFR`,
PP.`DescEN`,
SUM(O.`MontantBrut`) AS MontantBrut,
SUM(O.`MontantComiComp`) AS MontantComiComp,
COUNT(*) AS NbOper,
IFNULL(PP.`MontantFixe`,0) AS MontantFixe,
SUM(IFNULL(PP.`MontantFixe`,0)) AS TotalFixe, 
SUM(IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0)) AS PrimePourcent,
SUM(IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS ComPourcent,
SUM(IFNULL(PP.`MontantFixe`,0) + IFNULL(ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2),0) + IFNULL(ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2),0)) AS Total", UpdateRapportCol.SelectColumns)
        ' No IFNULL is applied here, so a NULL MontantFixe or percentage makes that row's Total
        ' and TotalAnnuel NULL. The outer TRIM drops the separator space when one name part is
        ' empty, e.g. Prenom NULL and Nom ' Doe ' gives 'Doe'.
        UpdateRapportTable.UpdateTable("PommoCommPol", "P.`FKFicheClient`, 
P.`PoliceNum`, 
P.DateCreation, 
PP.`DescFR`, 
PP.`DescEN`, 
P.`PrimeTotal`, 
P.`PrimeAnnuel`, 
P.`CommissionMontant`, 
PP.`MontantFixe`, 
ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) AS PrimePourcent, 
ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) AS PrAnnuelPourcent, 
ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2) AS CommPourcent, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS Total, 
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeAnnuel` / 100,2) + ROUND(PP.`PourcentDeComm` * P.`CommissionMontant` / 100,2)) AS TotalAnnuel,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient", UpdateRapportCol.SelectColumns)
        ' One row per operation. The percentages are rounded to cents per row before any footer
        ' summing. Total adds the fixed amount to both percentage amounts.
        UpdateRapportTable.UpdateTable("PromoComm", "O.`FKClient`,
O.`FkPolice`,
PP.`DescFR`,
PP.`DescEN`,
O.DatePeriode,
O.`MontantBrut`,
O.`MontantComiComp`,
PP.`MontantFixe`,
ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent,
ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2) AS ComPourcent,
(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDeComm` * O.`MontantComiComp` / 100,2)) AS Total,
TRIM(CONCAT(TRIM(IFNULL(C.Prenom,'')),' ',CONCAT(TRIM(IFNULL(C.Nom,''))))) AS NomClient", UpdateRapportCol.SelectColumns)
        ' The footer blanks NbOper and MontantFixe and sums TotalFixe instead, so the fixed amount
        ' is totalled once per operation rather than once per promoter.
        UpdateRapportTable.UpdateTable("SomPromoComm", "SELECT	
	'' AS DescFR,  
	'' AS DescEN,  
	SUM(Tlb.MontantBrut) AS MontantBrut,  
	SUM(Tlb.MontantComiComp) AS MontantComiComp,  
	'' AS NbOper,
	''AS MontantFixe,
	SUM(Tlb.TotalFixe) AS TotalFixe,
	SUM(Tlb.PrimePourcent) AS PrimePourcent,
	SUM(Tlb.ComPourcent) AS ComPourcent,
	SUM(Tlb.Total) AS Total
FROM
({0}) as Tlb ", UpdateRapportCol.FooterSum)

        ' DEFAULT 0 gives every existing user row the value 0 for this new permission.
        G_DBConnection.AddColumnToTable("DroitUtilisateurs", "D_AllowChangeModeIfPropo", "ALTER TABLE `DroitUtilisateurs` ADD COLUMN `D_AllowChangeModeIfPropo` TINYINT(1) DEFAULT 0 NULL AFTER `D_TacheLog_ChangerPolice`;", True, "DATABASE()")

        ' The ALTER and its backfill run as one batch. Grouping B2B2C by UniqueID yields one row
        ' per call, and MySQL takes the non-aggregated values from one of that call's rows. The IF
        ' keeps the party that is not the internal extension, e.g. Calling '201' = CalledExtension
        ' '201' stores Called, otherwise Calling is stored.
        G_DBConnection.AddColumnToTable("FilesSansPapier", "B2B2CNoTel", "ALTER TABLE `FilesSansPapier` ADD COLUMN `B2B2CNoTel` VARCHAR(20) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `B2B2CErrorTrf`;
UPDATE `FilesSansPapier` AS FSP
JOIN (SELECT Calling, Called, CalledExtension, UniqueID FROM B2B2C GROUP BY UniqueID)AS B2
  ON B2.`UniqueID` = FSP.`B2B2CUniqueId`
SET B2B2CNoTel = IF(B2.`Calling` = B2.`CalledExtension`, B2.`Called`, B2.`Calling`);", True, "DATABASE()")
        ' There is no primary or unique key, only the composite index on (FKFicheClient,
        ' FKPolice), so several rows may share a client/policy pair.
        G_DBConnection.CreateTableWhitSql("CommPropSequene", "CREATE TABLE `CommPropSequene` (
  `FKFicheClient` int(11) DEFAULT NULL,
  `FKPolice` int(11) DEFAULT NULL,
  `DlSequence` int(11) DEFAULT NULL,
  KEY `FKFicheClient` (`FKFicheClient`,`FKPolice`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci", "0", "DATABASE()")

        ' Runs the same backfill again, limited to rows still NULL, so numbers already stored are
        ' kept. Rows without a matching B2B2C call stay NULL because of the inner JOIN.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `FilesSansPapier` AS FSP
JOIN (SELECT Calling, Called, CalledExtension, UniqueID FROM B2B2C GROUP BY UniqueID)AS B2
  ON B2.`UniqueID` = FSP.`B2B2CUniqueId`
SET B2B2CNoTel = IF(B2.`Calling` = B2.`CalledExtension`, B2.`Called`, B2.`Calling`)
WHERE FSP.B2B2CNoTel IS NULL;")
    End Sub
#End Region


#Region "1_15_40"
    ''' <summary>
    ''' Zenmelia runs before Ixmelix, and SubUpdate is written only after both return.
    ''' </summary>
    Private Sub Changement_1_15_40()
        ChangementMaxime_1_15_40()
        ChangementDavid_1_15_40()
        ' There is no WHERE clause, so every Licences row is set to 45.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 45;")
    End Sub
#End Region

End Module
