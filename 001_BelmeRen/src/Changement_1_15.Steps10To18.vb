' Applies schema and report-definition changes for two update steps of the 1.15 series, through
' mEvroren.G_DBConnection, against a database using MySQL syntax. The step-10 routine adds three
' nullable columns. It then inserts a policy-level promoter-commission report and rewrites four
' stored fields of the PromoComm report so that report reads from Operation rows. The step-18
' routine runs its two sub-steps in sequence and only then records the new sub-update level in
' Licences. Report SQL is kept as text in report rows and carries a {0} placeholder for the
' filter.
Imports System.Data.SqlServerCe
Imports Deltekv2
Imports System.Runtime.CompilerServices
Imports System.Data.Common

Partial Public Module Changement_1_15

    ''' <summary>
    ''' None of the report SQL below reads the three columns added here, so the column additions and
    ''' the report changes do not depend on each other's order.
    ''' </summary>
    Private Sub ChangementMaxime_1_15_10()

        ' The DDL uses MySQL backtick quoting and AFTER to place FKSinistre directly after
        ' FKPolice. The table and column names are passed separately from the DDL text, and the
        ' last argument is the text of MySQL's DATABASE() function, which names the current
        ' schema.
        mEvroren.G_DBConnection.AddColumnToTable("NoteAttentions", "FKSinistre", "ALTER TABLE `NoteAttentions`" & vbCrLf &
                                     "ADD COLUMN `FKSinistre` INT(11) NULL AFTER `FKPolice`;", True, "DATABASE()")

        ' The column name contains hyphens, so any later SQL that touches it must keep it
        ' backtick-quoted, as this statement does.
        mEvroren.G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--ChangePromoteur", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--ChangePromoteur` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")

        ' The column is nullable with no default, so existing Taches rows get NULL in
        ' FKEmployerOpenBy.
        mEvroren.G_DBConnection.AddColumnToTable("Taches", "FKEmployerOpenBy", "ALTER TABLE `Taches` ADD COLUMN `FKEmployerOpenBy` INT(11) NULL;", True, "DATABASE()")

        ' The select list is stored with literal backslash-r backslash-n pairs, which MySQL turns
        ' into CR LF inside a quoted string, so the saved text keeps one column per line. The
        ' Tables value finishes the first SELECT after FROM and then holds a whole second SELECT
        ' joined by UNION. The first half finds the promoter through FKPromoteurPolice1, the
        ' second through FKPromoteurPolice2, and both carry {0}, so one filter restricts each
        ' half. UNION drops rows that come out identical in both halves.
        mEvroren.G_DBConnection.addRapport("PommoCommPol", "insert into `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `Filtrer`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKCategorieClient`, `ChampFKCategorieVie`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`)" &
                                     vbCrLf & "values('0','PommoCommPol','Commission promoteur par Police','Commission promoteur par Police','Commission promoteur par Police','Commission promoteur par Police',NULL,'FKFicheClient,PoliceNum,DescFR,DescEN,PrimeTotal,MontantFixe,PrimePourcent,CommPourcent,Total','P.`FKFicheClient`,\" &
                                     "r\" &
                                     "nP.`PoliceNum`,\" &
                                     "r\" &
                                     "nP.DateCreation,\" &
                                     "r\" &
                                     "nPP.`DescFR`,\" &
                                     "r\" &
                                     "nPP.`DescEN`,\" &
                                     "r\" &
                                     "nP.`PrimeTotal`,\" &
                                     "r\" &
                                     "nP.`CommissionMontant`,\" &
                                     "r\" &
                                     "nPP.`MontantFixe`,\" &
                                     "r\" &
                                     "nROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) AS PrimePourcent,\" &
                                     "r\" &
                                     "nROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2) AS CommPourcent,\" &
                                     "r\" &
                                     "n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS Total','Polices AS P\" &
                                     "r\" &
                                     "nJOIN `PromoteurPolice` AS PP\" &
                                     "r\" &
                                     "n  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice1`\" &
                                     "r\" &
                                     "nWHERE {0}\" &
                                     "r\" &
                                     "nUNION \" &
                                     "r\" &
                                     "nSELECT P.`FKFicheClient`,\" &
                                     "r\" &
                                     "nP.`PoliceNum`,\" &
                                     "r\" &
                                     "nP.DateCreation,\" &
                                     "r\" &
                                     "nPP.`DescFR`,\" &
                                     "r\" &
                                     "nPP.`DescEN`,\" &
                                     "r\" &
                                     "nP.`PrimeTotal`,\" &
                                     "r\" &
                                     "nP.`CommissionMontant`,\" &
                                     "r\" &
                                     "nPP.`MontantFixe`,\" &
                                     "r\" &
                                     "nROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) AS PrimePourcent,\" &
                                     "r\" &
                                     "nROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2) AS CommPourcent,\" &
                                     "r\" &
                                     "n(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * P.`PrimeTotal` / 100,2) + ROUND(PP.`PourcentDePrime` * P.`CommissionMontant` / 100,2)) AS Total\" &
                                     "r\" &
                                     "nFROM Polices AS P\" &
                                     "r\" &
                                     "nJOIN `PromoteurPolice` AS PP\" &
                                     "r\" &
                                     "n  ON PP.`PKPromoteurPolice` = P.`FKPromoteurPolice2`\" &
                                     "r\" &
                                     "nWHERE {0}',NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,'Assureur',NULL,'Evroren',NULL,'P.FKSuccursales','P.FKModule',NULL,NULL,NULL,NULL,'P.FKModule',NULL,NULL,NULL,NULL,'P.FKCie',NULL,NULL,NULL,NULL,'1','WhereFormat','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2017-11-08 11:26:13');")

        '===================================================RAPPORT PROMOTEUR COMM 
        UpdateRapportTable.UpdateTable("PromoComm",
                                      "FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,PrimePourcent,Total",
                                      UpdateRapportCol.ChampsVisibleDefault)

        ' This sets the second field of the same report: the full list of columns a user may show,
        ' whose names match the aliases produced by the select list below.
        UpdateRapportTable.UpdateTable("PromoComm",
                                       "FKClient,FkPolice,DescFR,DescEN,MontantBrut,MontantComiComp,MontantFixe,PrimePourcent,ComPourcent,Total",
                               UpdateRapportCol.ChampsTotalDispo)

        ' Each percentage term is rounded to two decimals before it is added, so Total equals the
        ' sum of the shown columns. For example, with PourcentDePrime 5, MontantBrut 1000,
        ' MontantComiComp 150 and MontantFixe 25, PrimePourcent is 50.00, ComPourcent is 7.50 and
        ' Total is 82.50. If any operand is NULL, Total is NULL.
        UpdateRapportTable.UpdateTable("PromoComm",
                                       "O.`FKClient`," & vbCrLf &
                                       "O.`FkPolice`," & vbCrLf &
                                       "PP.`DescFR`," & vbCrLf &
                                       "PP.`DescEN`," & vbCrLf &
                                       "O.DatePeriode," & vbCrLf &
                                       "O.`MontantBrut`," & vbCrLf &
                                       "O.`MontantComiComp`," & vbCrLf &
                                       "PP.`MontantFixe`," & vbCrLf &
                                       "ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent," & vbCrLf &
                                       "ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS ComPourcent," & vbCrLf &
                                       "(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total",
                                       UpdateRapportCol.SelectColumns)

        ' This replaces the text that follows FROM. The joins to LstCodeSousCodes are inner joins,
        ' so Operation rows whose FKCodeSousCode has no match drop out of both halves of the
        ' UNION, while the second half reaches the promoter through FKPromoteurPolice2.
        UpdateRapportTable.UpdateTable("PromoComm",
                                       "Operation AS O" & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP" & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice1`" & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC" & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & vbCrLf &
                                       "WHERE {0}" & vbCrLf &
                                       "UNION" & vbCrLf &
                                       "SELECT O.`FKClient`," & vbCrLf &
                                       "O.`FkPolice`," & vbCrLf &
                                       "PP.`DescFR`," & vbCrLf &
                                       "PP.`DescEN`," & vbCrLf &
                                       "O.DatePeriode," & vbCrLf &
                                       "O.`MontantBrut`," & vbCrLf &
                                       "O.`MontantComiComp`," & vbCrLf &
                                       "PP.`MontantFixe`, " & vbCrLf &
                                       "ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) AS PrimePourcent," & vbCrLf &
                                       "ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2) AS PrimePourcent," & vbCrLf &
                                       "(PP.`MontantFixe` + ROUND(PP.`PourcentDePrime` * O.`MontantBrut` / 100,2) + ROUND(PP.`PourcentDePrime` * O.`MontantComiComp` / 100,2)) AS Total" & vbCrLf &
                                       "FROM Operation AS O" & vbCrLf &
                                       "JOIN `PromoteurPolice` AS PP" & vbCrLf &
                                       "  ON PP.`PKPromoteurPolice` = O.`FKPromoteurPolice2`" & vbCrLf &
                                       "JOIN `LstCodeSousCodes` AS LCSC" & vbCrLf &
                                       "  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`" & vbCrLf &
                                       "WHERE {0}",
                                       UpdateRapportCol.Tables)

    End Sub

    ''' <summary>
    ''' The two sub-steps run in a fixed order before the licence counter is written.
    ''' </summary>
    Private Sub Changement_1_15_18()
        ChangementZenmelia_1_15_18()
        ChangementDavid_1_15_18()
        ' This runs last, so SubUpdate becomes 20 only after both calls above return without
        ' throwing; an exception from either one propagates and skips this update.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 20;")
    End Sub

    ''' <summary>
    ''' The column is widened first so it has room for the longer semicolon-joined values written by
    ''' the next two statements.
    ''' </summary>
    Private Sub ChangementDavid_1_15_18()
        mEvroren.G_DBConnection.AlterColumnToTable("Cies", "CodeIBM", "VARCHAR(100)", "ALTER TABLE `Cies` CHANGE `CodeIBM` `CodeIBM` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
        ' The WHERE clause matches only the old single value, so a second run finds no rows and
        ' does not append the second code again.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM418PROBEL;IBM418PROMS4' WHERE CodeIBM='IBM418PROBEL';")
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM418LACAUF;IBM418PROMBF' WHERE CodeIBM='IBM418LACAUF';")
        ' Two statements run in one call. Turning NULL into 0 makes later tests such as = 0 match
        ' these rows, because in SQL NULL never equals 0.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation SET ConcilErreur = 0 WHERE `ConcilErreur` IS NULL;UPDATE Operation SET Concilier = 0 WHERE `Concilier` IS NULL;")
    End Sub

End Module
