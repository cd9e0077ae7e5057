' Applies one batch of database schema, data and report changes from a single private method that
' runs its steps top to bottom. Most steps hand SQL text or table and column names to the shared
' G_DBConnection object. The three report steps pass select-list SQL to
' UpdateRapportTable.UpdateTable, tagged with an UpdateRapportCol value. Only the statements in
' the direct data updates and in the eDocs status seed carry their own guard against running
' twice: their WHERE clauses or fixed keys make them match nothing new on a repeat. How the other
' calls behave on a second run is up to the G_DBConnection methods.
Partial Public Module Changement_1_16

    ''' <summary>
    ''' Private, so only code in the Changement_1_16 module can run it. The steps do not depend on
    ''' one another's results, except that the CieDetails update runs after the ALTER in the same
    ''' string.
    ''' </summary>
    Private Sub ChangementIxmelix_1_16_25()
        ' Each index here is named after the single column it covers, so eDocs gets separate
        ' indexes on Status and TraiteLe.
        G_DBConnection.AddIndexToTable("eDocs", "Status", "Status")
        G_DBConnection.AddIndexToTable("eDocs", "TraiteLe", "TraiteLe")
        ' Creates a lookup of six eDoc states with French and English labels and seeds it with
        ' fixed keys 1 to 6. AUTO_INCREMENT=7 makes the next unkeyed insert get 7. Every seeded
        ' eStatus value is one of the six ENUM members, so none is stored as an invalid enum
        ' value. eStatus is indexed so rows can be found by status name.
        G_DBConnection.CreateTableWhitSql("eDocsStatus",
                "CREATE TABLE `eDocsStatus` ( " + vbNewLine +
                "  `PKeDocStatus` INT(11) NOT NULL AUTO_INCREMENT, " + vbNewLine +
                "  `eStatus` ENUM('ToBeUploaded','Uploaded','NotFound','Closed','FileNotFound','NotXML') COLLATE utf8_unicode_ci DEFAULT NULL, " + vbNewLine +
                "  `DescFR` VARCHAR(20) COLLATE utf8_unicode_ci DEFAULT NULL, " + vbNewLine +
                "  `DescEN` VARCHAR(20) COLLATE utf8_unicode_ci DEFAULT NULL, " + vbNewLine +
                "  PRIMARY KEY (`PKeDocStatus`), " + vbNewLine +
                "  KEY `eStatus` (`eStatus`) " + vbNewLine +
                ") ENGINE=INNODB AUTO_INCREMENT=7 DEFAULT CHARSET=utf8 COLLATE=utf8_unicode_ci; " + vbNewLine +
                " " + vbNewLine +
                "INSERT  INTO `eDocsStatus`(`PKeDocStatus`,`eStatus`,`DescFR`,`DescEN`) VALUES  " + vbNewLine +
                "(1,'ToBeUploaded','À traiter','To be uploaded'), " + vbNewLine +
                "(2,'Uploaded','Traité','Uploaded'), " + vbNewLine +
                "(3,'Closed','Enlevé','Closed'), " + vbNewLine +
                "(4,'FileNotFound','eDoc non trouvé','File not found'), " + vbNewLine +
                "(5,'NotFound','Contrat non trouvé','Policy not found'), " + vbNewLine +
                "(6,'NotXML','eDoc eronné','Not XML');", "0", "DATABASE()")


        ' Report columns split each sum by policy type: _Agence counts rows where TypePol = 'A',
        ' and _Direct counts rows where it is not 'A'. A NULL TypePol makes both tests NULL, so
        ' those rows add 0 to both. _AD counts types A and D together. Tax is counted only when
        ' the company's Tax is 'Assureur'. Payable is fees + tax + gross - commission. For
        ' example, 1000 gross, 90 insurer tax, 25 fees and 150 commission give 965. Average
        ' commission is commission / gross * 100, rounded to 2 places, so 150 / 1000 gives 15.00.
        ' A NULL or zero commission sum gives 0 instead.
        UpdateRapportTable.UpdateTable("somprodass",
                       "'' AS NomLongFR, " + vbNewLine +
                       "'' AS NomLongEN, " + vbNewLine +
                       "'' AS CodeAgent, " + vbNewLine +
                       "'' AS FKRegroupementDeCies, " + vbNewLine +
                       "'' AS FKSuccursale, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantBrut_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) AS MontantTotal_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) AS MontantComiComp_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol = 'A', IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Agence, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantBrut_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',`MontantBrut` + IFNULL(VMTF.MtFDCie,0),0)) AS MontantFraisBrut_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0),0)) AS TPA_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ),0)) + SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) AS MontantTotal_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0),0)) AS FraisDivers_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) AS MontantComiComp_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol <> 'A',IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable_Direct, " + vbNewLine +
                       "SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonPayedByCie, " + vbNewLine +
                       "IF(ISNULL(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol = 'A',`MontantComiComp`,0))=0,0, ROUND(SUM(IF(O.TypePol = 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol = 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Agence, " + vbNewLine +
                       "IF(ISNULL(SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))) OR SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0))=0,0,ROUND( SUM(IF(O.TypePol <> 'A',`MontantComiComp`,0)) / SUM(IF(O.TypePol <> 'A',`MontantBrut`,0)) * 100.0,2)) AS ComiMoyenne_Direct, " + vbNewLine +
                       "SUM(IF(O.TypePol IN ('A','D'),`MontantBrut`,0)) AS MontantBrut_AD, " + vbNewLine +
                       "SUM(IF(O.TypePol IN ('A','D'),`MontantComiComp`,0)) AS MontantComiComp_AD", UpdateRapportCol.FooterSum)

        ' Producer report, one row per DP.Nom. Fees are F.Montant (NULL counts as 0) plus only the
        ' first Hon1/Hon2/Hon3 amount whose type is 2. So Hon2Type=2 at 40 and Hon3Type=2 at 30
        ' add 40. Commission uses MontantComiProd when Ci.HisCIME is true. Otherwise the base is
        ' MontantComiComp when it equals TauxComiComp, or else gross * TauxComiComp / 100, and
        ' that base is then scaled by TauxComiProd / 100. Either result is scaled by PartPaye /
        ' 100 and rounded per row before summing. For example, 1000 gross at 15% gives 150, at 40%
        ' gives 60, and at a 50% share gives 30.00.
        UpdateRapportTable.UpdateTable("somprodProducteur",
                 "DP.Nom," + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence, " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence, " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence, " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence, " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct, " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct, " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct, " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct, " + vbNewLine +
                 "SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD, " + vbNewLine +
                 "SUM(IF(O.TypePol IN ('A','D'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.SelectColumns)

        ' Repeats the producer expressions from the SelectColumns call with an empty Nom and tags
        ' them FooterSum. Any change to a formula above must be made in both lists, or the footer
        ' will stop matching the rows.
        UpdateRapportTable.UpdateTable("somprodProducteur",
                 "'' as Nom," + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', MontantBrut, 0)) AS Prime_Agence, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Agence, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commission_Agence, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol = 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommissionHonnoraireTotal_Agence, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', MontantBrut, 0)) AS Prime_Direct, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS Honnoraire_Direct, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_Direct, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol <> 'A', CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)),0)) AS CommisionHonnoraireTotal_Direct, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol IN ('A','D'), MontantBrut, 0)) AS Prime_AD, " + " " + vbNewLine +
                 "SUM(IF(O.TypePol IN ('A','D'), CAST(ROUND(IF(Ci.HisCIME, O.MontantComiProd,IF((O.`TauxComiComp`) = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * (O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),2) AS DECIMAL (12, 2)),0)) AS Commision_AD", UpdateRapportCol.FooterSum)

        ' The WHERE clause matches only the old single code, so once a row holds the
        ' semicolon-joined pair, running this again changes nothing.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM418PROMUT;IBM418PROMP8' WHERE CodeIBM='IBM418PROMUT';")
        ' Same one-way rewrite as the previous line: a single code becomes a two-code list
        ' separated by a semicolon.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM418LACAUF;IBM418PROMBF' WHERE CodeIBM='IBM418LACAUF';")

        ' The new ENUM keeps NOT NULL and lists eight logo kinds. Values already stored must stay
        ' among these members, or MySQL will not keep them as valid enum values.
        G_DBConnection.AlterColumnToTable("SuccursaleLogo",
                    "LogoType",
                    "ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2','EtatDeCompteFilligramme','CommunicationFiligramme')",
                    "ALTER TABLE `SuccursaleLogo` CHANGE `LogoType` `LogoType` ENUM('Facture','EtatDeCompte','Etiquette','CarteRose','FactFilligramme','Facture2','EtatDeCompteFilligramme','CommunicationFiligramme') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL;", False)

        ' Two statements in one string turn NULL flags into 0 on both columns. Rows already
        ' holding a value are untouched, so repeating the string has no further effect.
        G_DBConnection.ExecuteNonQueryDistant("update HonoraireDefaultValues set ChargerAgence= 0 where isnull(ChargerAgence);update HonoraireDefaultValues set ChargerDirect= 0 where isnull(ChargerDirect);")

        ' The column now holds a day count, where 0 means off. The follow-up UPDATE turns the old
        ' on value 1 into 14 days. It must run after the ALTER in the same string so that it
        ' writes to the INT(3) column.
        G_DBConnection.AlterColumnToTable("CieDetails",
                    "CreerTacheSurPropo",
                    "INT(3)",
                    "ALTER TABLE `CieDetails` CHANGE `CreerTacheSurPropo` `CreerTacheSurPropo` INT(3) DEFAULT 0 NULL COMMENT 'si 0 off sinon nb jour';" + "update `CieDetails` set CreerTacheSurPropo = 14 where CreerTacheSurPropo=1;", False)

        ' AFTER `eDocDateFormat` places the new column next to that one, so that column must
        ' already exist in Cabinets. New and existing rows start at 0 through the DEFAULT.
        G_DBConnection.AddColumnToTable("Cabinets", "eDocSousFolder", "ALTER TABLE `Cabinets` ADD COLUMN `eDocSousFolder` TINYINT(1) DEFAULT 0 NULL COMMENT 'eDocSousFolder' AFTER `eDocDateFormat`;", True, "DATABASE()")

        ' Indexes the employer foreign-key column of CARLateFees under an index that carries the
        ' same name as the column.
        G_DBConnection.AddIndexToTable("CARLateFees", "FKEmployer", "FKEmployer")


    End Sub
End Module
