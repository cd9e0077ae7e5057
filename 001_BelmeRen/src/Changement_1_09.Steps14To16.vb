' Adds a monthly cancellation report definition and a view listing where a client file's
' multimedia can be attached. Each step is a private routine that changes the database through
' mEvroren.G_DBConnection. Changements_1_9_16 runs its three sub-steps in a fixed order.
Partial Public Module Changement_1_09

    Private Sub ChangementDavid_1_9_14()

        ' The count check means the insert runs only while no 'AnnulMensuel' row exists, so
        ' running this step again adds nothing.
        If mEvroren.G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'AnnulMensuel'") = 0 Then
            ' Clones every column of the report whose Ident is 'Operation_Annulation', replacing
            ' only Ident, the four descriptions and the Where clause. The new filter keeps
            ' operations with Code 'X' whose operation and effective dates are under 300 days
            ' apart in either direction (ABS), and where at least one of the five amounts is
            ' nonzero. If no source row exists, nothing is inserted and a later run tries again.
            ' If several source rows exist, for example one per FKCabinet, each one yields a copy.
            mEvroren.G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`) (SELECT  `FKCabinet`,  'AnnulMensuel' as `Ident`, 'Annulation Mensuelle' as `DescFR`, 'Monthly Cancellation' as `DescEN`,  'Liste des opérations d''annulation mensuelle' as `DescTxtFR`,  'Monthly Cancellation Operations list' as `DescTxtEN`,   `ChampsVisibleDefault`,  `ChampsTotalDispo`,  `SelectColumns`,  `Tables`, 'O.Code = ''X'' AND ABS(DATEDIFF(O.DateOp,O.DateEff)) < 300  AND (`O`.`MontantBrut` <> 0 OR `O`.`MontantTaxe` <> 0 OR O.Honoraire <> 0 OR `O`.`FDMontant` <> 0 OR O.FDMontantTaxe <> 0) ' AS `Where`,  `GroupBy`,  `Having`,  `Order`,  `FooterSum`,  `FooterResumeFR`,  `FooterResumeEN`,  `UI`,  `DateDefault`,  `TypeRapport`,  `ChampSuccName`,  `ChampModuleName`,  `ChampDateEffName`,  `ChampDateEchName`,  `ChampDateOpName`,  `ChampDatePerName`,  `ChampFKProdName`,  `ChampFKUserName`,  `ChampFKStatusPoliceName`,  `ChampFKCIeName`,  `ChampFKGenreName`,  `ChampFKCodeSousCodeName`,  `ChampChoixAgenceDirect`,  `ChampFKLstCommissionPaye`,  `ShowInRapportWindow`,  `SpecialVisualize`,  `ShowRowLine`,  `TypeDeRapport`,  `WhereFinDeMois`,  `Comptabilite`,  `ChartLstColName`,  `ChartLstName`,  `ChartDisplay`,  `ChartLstNameEN`,  `ChartDisplayEN`,  `Actif` from Rapports where Ident = 'Operation_Annulation';")
        End If
    End Sub

    Private Sub Changements_1_9_16()
        ' The sub-steps run in this order, each independently, with no result checked between
        ' them.
        ChangementKevin_1_9_16()
        ChangementMaxime_1_9_16()
        ChangementStoredProc_1_9_16()
    End Sub
    Private Sub ChangementKevin_1_9_16()
        ' The view joins three sources with UNION, which also drops duplicate rows: policies with
        ' their class, claims, and life policies with their life class. FKVie is 1 only on life
        ' rows, and FKSin holds the claim key only on claim rows. CurrentChamp names the key a row
        ' stands for. For example, policy number 5 becomes "Pol-05-…" because it is left-padded
        ' with '0', while life key 7 becomes "Pol-V7-…". Claim descriptions format SDateEff
        ' through DateDlk, passing 0 for the French column and 1 for the English one. Null cabinet
        ' and branch values are set to 0 for policy and claim rows, but not for life rows.
        mEvroren.G_DBConnection.CreateTableWhitSql("V_ListEmplacementGestionMultimediaFicheClient", "CREATE ALGORITHM=UNDEFINED DEFINER=`evroren`@`%` SQL SECURITY DEFINER VIEW `V_ListEmplacementGestionMultimediaFicheClient` AS SELECT CAST(CONCAT(_utf8'Pol-',LPAD(`Polices`.`PoliceNum`,2,_utf8'0'),_utf8'-',`Classes`.`DescCourtFR`,_utf8'-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`,CAST(CONCAT(_utf8'Pol-',LPAD(`Polices`.`PoliceNum`,2,_utf8'0'),_utf8'-',`Classes`.`DescCourtEN`,_utf8'-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`,IFNULL(`Polices`.`FKCabinet`,0) AS `FKCabinet`,IFNULL(`Polices`.`FKSuccursales`,0) AS `FKSuccursales`,`Polices`.`FKFicheClient` AS `FKFicheClient`,`Polices`.`PoliceNum` AS `PoliceNum`,0 AS `FKVie`,0 AS `FKFaceHabi`,0 AS `FKFaceAuto`,0 AS `FKSin`,_utf8'FKPolice' AS `CurrentChamp` FROM (`Polices` JOIN `Classes` ON((`Classes`.`PKClasse` = `Polices`.`FKClasse`))) UNION SELECT CAST(CONCAT(_utf8'Sin ',`DateDlk`(`Sinistres`.`SDateEff`,0),_utf8' ',IFNULL(`Sinistres`.`Circonstances`,_utf8'')) AS CHAR CHARSET utf8) AS `DescriptionFR`,CAST(CONCAT(_utf8'Sin ',`DateDlk`(`Sinistres`.`SDateEff`,1),_utf8' ',IFNULL(`Sinistres`.`Circonstances`,_utf8'')) AS CHAR CHARSET utf8) AS `DescriptionEN`,IFNULL(`Sinistres`.`FKCabinet`,0) AS `FKCabinet`,IFNULL(`Sinistres`.`FKSuccursales`,0) AS `FKSuccursales`,`Sinistres`.`FKFicheClient` AS `FKFicheClient`,`Sinistres`.`NoPolice` AS `PoliceNum`,0 AS `FKVie`,0 AS `FKFaceHabi`,0 AS `FKFaceAuto`,`Sinistres`.`PKSinistre` AS `FKSin`,_utf8'FKSin' AS `CurrentChamp` FROM `Sinistres` UNION SELECT CAST(CONCAT(_utf8'Pol-',LPAD(`PV`.`PKPoliceVie`,2,_utf8'V'),_utf8'-',`CV`.`DescCourtFR`,_utf8'-',`PV`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`,CAST(CONCAT(_utf8'Pol-',LPAD(`PV`.`PKPoliceVie`,2,_utf8'V'),_utf8'-',`CV`.`DescCourtEN`,_utf8'-',`PV`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`,`PV`.`FKCabinet` AS `FKCabinet`,`PV`.`FKSuccursales` AS `FKSuccursales`,`PV`.`FKFicheClient` AS `FKFicheClient`,`PV`.`PKPoliceVie` AS `PoliceNum`,1 AS `FKVie`,0 AS `FKFaceHabi`,0 AS `FKFaceAuto`,0 AS `FKSin`,_utf8'FKPolice' AS `CurrentChamp` FROM (`PoliceVie` `PV` JOIN `ClasseVie` `CV` ON((`CV`.`PKClasseVie` = `PV`.`FKClasse`)));", "0", "DATABASE()")
    End Sub

End Module
