' Schema and report-definition upgrades for steps 25 to 35 of the 1.10 series, all applied through
' the shared G_DBConnection. Each numbered Changement_1_10_xx method forwards to an author-named
' routine that holds the actual statements. Every direct ExecuteNonQueryDistant or Update call
' sits behind a read of the current state (a column default, a row count or a stored text), so
' running a step again on an upgraded database neither duplicates report rows nor rewrites them.
' Step 28 depends on its order: the Emetteur table, its rights column and the new UI set member
' are in place before the report that joins and filters on Emetteur is inserted.
Partial Public Module Changement_1_10

    ''' <summary>
    ''' Step 25 work on the report catalogue and company details: it fixes a column default, seeds
    ''' the MoisAnnee report once and corrects the French label of DepotAutre.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_25()

        ' Reads the declared default of CieDetails.DisplayOrder from information_schema for the
        ' current schema. The ALTER below runs only when that default does not compare equal to 0,
        ' so repeat runs skip it.
        If G_DBConnection.GetDataScalar("SELECT column_default FROM information_schema.`COLUMNS` WHERE TABLE_SCHEMA = DATABASE() AND table_name = 'CieDetails' AND column_name = 'DisplayOrder';") <> 0 Then
            ' CHANGE keeps the column name and type and sets its default to 0 while keeping NULL
            ' allowed.
            G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `CieDetails` CHANGE `DisplayOrder` `DisplayOrder` INT(11) DEFAULT 0 NULL;")
        End If

        ' The row count guard makes the insert happen once per database; a second run finds one
        ' row and skips.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'MoisAnnee'", 0) = 0 Then
            ' Seeds a yearly pivot report grouped by YEAR(DatePeriode), with one Prime and one
            ' Commission total per month built as SUM(IF(MONTH(DatePeriode) = n, amount, 0)). For
            ' example, an Operation row dated in March with MontantBrut 100 adds 100 to MarsPrime
            ' and to TotalPrime of its year, and 0 to the other eleven month columns. The
            ' ChampsVisibleDefault and ChampsTotalDispo lists repeat the aliases of SelectColumns
            ' exactly, so the names must stay in step if an alias changes.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) VALUES('0','MoisAnnee','Mois Annee','Month year','Mois Annee','Month Year','Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission','Annee,TotalPrime,TotalCommission,JanvierPrime,JanvierCommisison,FevrierPrime,FevrierCommission,MarsPrime,MarsCommission,AvrilPrime,AvrilCommission,MaiPrime,MaiCommission,JuinPrime,JuinCommission,JuilletPrime,JuilletCommission,AoutPrime,AoutCommission,SeptembrePrime,SeptembreCommission,OctobrePrime,OctobreCommission,NovembrePrime,NovembreCommission,DecembrePrime,DecembreCommission','YEAR(DatePeriode) AS Annee,SUM(MontantBrut) AS TotalPrime, SUM(MontantComiComp) AS TotalCommission,\r\nSUM(IF(MONTH(DatePeriode) = 1,MontantBrut,0)) AS JanvierPrime, \r\nSUM(IF(MONTH(DatePeriode) = 1,MontantComiComp,0)) AS JanvierCommisison,\r\nSUM(IF(MONTH(DatePeriode) = 2,MontantBrut,0)) AS FevrierPrime,\r\nSUM(IF(MONTH(DatePeriode) = 2,MontantComiComp,0)) AS FevrierCommission,\r\nSUM(IF(MONTH(DatePeriode) = 3,MontantBrut,0)) AS MarsPrime,\r\nSUM(IF(MONTH(DatePeriode) = 3,MontantComiComp,0)) AS MarsCommission,\r\nSUM(IF(MONTH(DatePeriode) = 4,MontantBrut,0)) AS AvrilPrime,\r\nSUM(IF(MONTH(DatePeriode) = 4,MontantComiComp,0)) AS AvrilCommission,\r\nSUM(IF(MONTH(DatePeriode) = 5,MontantBrut,0)) AS MaiPrime,\r\nSUM(IF(MONTH(DatePeriode) = 5,MontantComiComp,0)) AS MaiCommission,\r\nSUM(IF(MONTH(DatePeriode) = 6,MontantBrut,0)) AS JuinPrime,\r\nSUM(IF(MONTH(DatePeriode) = 6,MontantComiComp,0)) AS JuinCommission,\r\nSUM(IF(MONTH(DatePeriode) = 7,MontantBrut,0)) AS JuilletPrime,\r\nSUM(IF(MONTH(DatePeriode) = 7,MontantComiComp,0)) AS JuilletCommission,\r\nSUM(IF(MONTH(DatePeriode) = 8,MontantBrut,0)) AS AoutPrime,\r\nSUM(IF(MONTH(DatePeriode) = 8,MontantComiComp,0)) AS AoutCommission,\r\nSUM(IF(MONTH(DatePeriode) = 9,MontantBrut,0)) AS SeptembrePrime,\r\nSUM(IF(MONTH(DatePeriode) = 9,MontantComiComp,0)) AS SeptembreCommission,\r\nSUM(IF(MONTH(DatePeriode) = 10,MontantBrut,0)) AS OctobrePrime,\r\nSUM(IF(MONTH(DatePeriode) = 10,MontantComiComp,0)) AS OctobreCommission,\r\nSUM(IF(MONTH(DatePeriode) = 11,MontantBrut,0)) AS NovembrePrime,\r\nSUM(IF(MONTH(DatePeriode) = 11,MontantComiComp,0)) AS NovembreCommission,\r\nSUM(IF(MONTH(DatePeriode) = 12,MontantBrut,0)) AS DecembrePrime,\r\nSUM(IF(MONTH(DatePeriode) = 12,MontantComiComp,0)) AS DecembreCommission','Operation AS O\r\nLEFT JOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.PKCodeSousCode = O.FKCodeSousCode','LCSC.GroupFacture','GROUP BY YEAR(DatePeriode)',NULL,NULL,NULL,NULL,NULL,'Producteur,Assureur',NULL,'Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp',NULL,'O.PkProducteur',NULL,NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-03-02 15:14:24');")
        End If

        ' Compares the stored French label with the accented text and rewrites it only when it
        ' differs. The UPDATE matches on Ident, so it changes nothing when no DepotAutre row
        ' exists.
        If G_DBConnection.GetDataScalar("SELECT DescFR FROM Rapports WHERE Ident = 'DepotAutre'") <> "Dépôt autre" Then
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports SET DescFR = 'Dépôt autre' WHERE Ident = 'DepotAutre'")
        End If

    End Sub

    ''' <summary>
    ''' Step 25 part that extends Polices with a free-text reference column.
    ''' </summary>
    Private Sub ChangementDavid_1_10_25()

        ' Adds RefTexte as varchar(500) with an empty-string default, so rows that already exist
        ' read '' rather than NULL. The column name is passed on its own next to the full DDL and
        ' the schema expression DATABASE().
        G_DBConnection.AddColumnToTable("Polices", "RefTexte", "alter table `Polices` add column `RefTexte` varchar(500) COLLATE utf8_unicode_ci DEFAULT '' ", True, "DATABASE()")

    End Sub

    ''' <summary>
    ''' Step 27 consists only of Maxime's changes.
    ''' </summary>
    Private Sub Changement_1_10_27()

        ChangementMaxime_1_10_27()

    End Sub

    ''' <summary>
    ''' Rewrites the footer summary text of three tax reports (Taxe_encais, Taxe_Fact,
    ''' Taxe_encais_calcule), then redefines the AccesAConsoleVellatix column.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_27()

        ' A single guard decides all three footer updates: only the Taxe_encais text is compared.
        ' The literal spans several source lines, so line breaks and every space count, and any
        ' difference re-runs all three updates. Because this text equals the one written to
        ' Taxe_encais below, a second run finds a match and skips.
        If G_DBConnection.GetDataScalar("SELECT FooterResumeFR FROM Rapports WHERE Ident = 'Taxe_encais'") <> "Fixe
Texte|Texte|Execute|Texte|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxe=9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe=9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxe=5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe=5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b réel + d réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxe=9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe=9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxe=5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe=5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel + d réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'" Then
            ' One column-to-value map is reused for the three Update calls. Its keys are added
            ' once and later only overwritten through the indexer, because Dictionary.Add throws
            ' on a key that already exists.
            Dim Value As New Dictionary(Of String, String)

            ' Empty placeholders create both keys that the following assignments overwrite.
            Value.Add("FooterResumeFR", "")
            Value.Add("FooterResumeEN", "")

            ' Footer layout: a first line "Fixe", a second line giving a kind (Texte or Execute)
            ' for each pipe-separated column, then one line per total. Each Execute cell holds an
            ' aggregate and a condition separated by a semicolon, such as SUM(Taxable) with
            ' TauxTaxe=9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'. This version has three
            ' value pairs per row, the last one summing MontantReelReel.
            Dim FooterResumeTX As String = "Fixe
Texte|Texte|Execute|Texte|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxe=9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe=9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxe=5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe=5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b réel + d réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxe=9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe=9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxe=5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe=5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel + d réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet'"

            ' The French and English columns receive the same text; the footer has no separate
            ' translation.
            Value("FooterResumeFR") = FooterResumeTX
            Value("FooterResumeEN") = FooterResumeTX

            ' Writes both footer columns of the Taxe_encais row, selected by its Ident.
            G_DBConnection.Update("Rapports", Value, "Ident = 'Taxe_encais'", False)

            ' The Taxe_Fact footer has two value pairs per row, taxable base and MontantTaxe, with
            ' no real-amount column. Its second line therefore declares four columns after "Fixe"
            ' instead of six.
            FooterResumeTX = "Fixe
Texte|Texte|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'"

            Value("FooterResumeFR") = FooterResumeTX
            Value("FooterResumeEN") = FooterResumeTX

            ' Same map, now holding the Taxe_Fact text, written to the Taxe_Fact row.
            G_DBConnection.Update("Rapports", Value, "Ident = 'Taxe_Fact'", False)

            ' The Taxe_encais_calcule footer filters on TauxTaxeReel instead of TauxTaxe and sums
            ' MontantReel for the tax column, while the base column is still SUM(Taxable).
            FooterResumeTX = "Fixe
Texte|Texte|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'||SUM(MontantReel);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'"

            Value("FooterResumeFR") = FooterResumeTX
            Value("FooterResumeEN") = FooterResumeTX

            ' Last of the three updates; it runs under the same Taxe_encais guard even though its
            ' own text is never compared.
            G_DBConnection.Update("Rapports", Value, "Ident = 'Taxe_encais_calcule'", False)

        End If

        ' Runs outside the footer guard, so it is attempted on every pass. It sets the column to
        ' TINYINT(1) with default 0 and keeps NULL allowed; the expected type is passed separately
        ' from the DDL.
        G_DBConnection.AlterColumnToTable("Succursale", "AccesAConsoleVellatix", "tinyint(1)", "ALTER TABLE `Succursales` CHANGE `AccesAConsoleVellatix` `AccesAConsoleVellatix` TINYINT(1) DEFAULT 0 NULL;", False)

    End Sub

    ''' <summary>
    ''' Step 28 consists only of Maxime's changes.
    ''' </summary>
    Private Sub Changement_1_10_28()

        ChangementMaxime_1_10_28()

    End Sub

    ''' <summary>
    ''' Introduces the Emetteur entity end to end: table, index, rights column, branch link, a
    ''' report UI filter value and the BordereauEmetteur report. The calls on Emetteur follow its
    ''' creation, and the UI set gains 'Emetteur' before a report row whose UI value contains that
    ''' member is inserted.
    ''' </summary>
    Private Sub ChangementMaxime_1_10_28()

        ' Emetteur rows carry French and English names, a link to a company grouping
        ' (FKRegroupementDeCie), a 5-character pattern and a counter with its minimum, maximum and
        ' length, plus an active flag and an auto-maintained UpdateDate.
        G_DBConnection.CreateTableWhitSql("Emetteur",
                                       "CREATE TABLE `Emetteur`(`PKEmetteur` INT(11) NOT NULL AUTO_INCREMENT, `NomFR` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL, `NomEN` varchar(200) COLLATE utf8_unicode_ci DEFAULT NULL, `FKRegroupementDeCie` INT(11), `Patern` VARCHAR(5) CHARSET utf8 COLLATE utf8_unicode_ci, `Compteur` INT(11), `CompteurMin` INT(11), `CompteurMax` INT(11), `CompteurLength` INT(2), `FKEmployer` int(11) DEFAULT NULL, `Actif` tinyint(1) DEFAULT '1', `UpdateDate` TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`PKEmetteur`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;",
                                       "0", "DATABASE()")

        ' The composite index (FKRegroupementDeCie, Actif) covers the join of the
        ' BordereauEmetteur report, which matches Emetteur on FKRegroupementDeCie.
        G_DBConnection.AddIndexToTable("Emetteur", "FKRegroupementDeCie", "FKRegroupementDeCie, Actif")

        ' The rights column name contains hyphens, so it must stay backtick-quoted. AFTER places
        ' it next to D_Gestion--GLSeperation, which must already exist for the ALTER to succeed.
        G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--Emetteur", "ALTER TABLE `DroitAdministrateurs` ADD COLUMN `D_Gestion--Emetteur` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--GLSeperation`;", True, "DATABASE()")

        ' FKSuccursale is added after creation rather than declared in CREATE TABLE, and it is
        ' placed after NomEN.
        G_DBConnection.AddColumnToTable("Emetteur", "FKSuccursale", "ALTER TABLE `Emetteur` ADD COLUMN `FKSuccursale` INT(11) NULL AFTER `NomEN`;", True, "DATABASE()")

        ' Redefines the UI SET with every previous member in the same order and 'Emetteur'
        ' appended at the end. In MySQL a SET value is stored by member position, so keeping
        ' earlier positions leaves existing UI values intact. The column comment's apostrophe is
        ' escaped as \' inside the SQL text.
        G_DBConnection.AlterColumnToTable("Rapports", "UI", "SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur')", "ALTER TABLE `Rapports` CHANGE `UI` `UI` SET('Date','DateEch','DateEff','DateOp','DatePer','Producteur','Sous-Agent','User','TypePol','StatusPol','TypeAction','Assureur','Module','Succursale','CommissionPaye','GLCode','Emetteur') CHARSET utf8 COLLATE utf8_unicode_ci NOT NULL  COMMENT 'les element UI de selection a voir, si aucun n\'est selectionner le UI ne saffichera pas';", False)

        ' The count guard keeps the report from being inserted twice on a rerun.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'BordereauEmetteur'") = 0 Then
            ' Operation rows are joined to CieDetails by FKCie, then to Emetteur through the
            ' company grouping, to Polices by client and police number, and to the insured client.
            ' CommProp is left-joined on the highest DLSequence per client and police, so a policy
            ' with no CommProp row still appears with empty CP fields. Derived columns: for
            ' MontantBrut 1000, MontantTaxe 90, Honoraire 25, FDMontant 10 and MontantComiComp
            ' 150, Frais is 35, Total is 1125 and PrimeNette is 850. Nom trims each part and turns
            ' NULL into '' before trimming the whole, so a missing Prenom leaves no leading space.
            G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `Rapports` (`FKCabinet`, `Ident`, `DescFR`, `DescEN`, `DescTxtFR`, `DescTxtEN`, `ChampsVisibleDefault`, `ChampsTotalDispo`, `SelectColumns`, `Tables`, `Where`, `GroupBy`, `Having`, `Order`, `FooterSum`, `FooterResumeFR`, `FooterResumeEN`, `UI`, `DateDefault`, `TypeRapport`, `ChampGLGestionName`, `ChampSuccName`, `ChampModuleName`, `ChampDateEffName`, `ChampDateEchName`, `ChampDateOpName`, `ChampDatePerName`, `ChampFKProdName`, `ChampFKUserName`, `ChampFKStatusPoliceName`, `ChampFKCIeName`, `ChampFKGenreName`, `ChampFKCodeSousCodeName`, `ChampChoixAgenceDirect`, `ChampFKLstCommissionPaye`, `ShowInRapportWindow`, `SpecialVisualize`, `ShowRowLine`, `TypeDeRapport`, `WhereFinDeMois`, `Comptabilite`, `ChartLstColName`, `ChartLstName`, `ChartDisplay`, `ChartLstNameEN`, `ChartDisplayEN`, `Actif`, `Updatedate`) 
VALUES('0','BordereauEmetteur','Bordereau emetteur','Bordereau emetteur','Bordereau emetteur','Bordereau emetteur','NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette','NoPolice,Nom,Rue,Ville,Province,CodePostal,LimParSin,LimParYear,Franchise,NbRepresentant,DateEffective,DateExpiration,Prime,Flex,PrimeAnnuel,MontantBrut,Frais,MontantTaxe,Total,MontantComiComp,PrimeNette','P.`NoPolice`, \r\nTRIM(CONCAT(TRIM(IFNULL(C.`Prenom`,\'\')), \' \', TRIM(IFNULL(C.`Nom`,\'\')))) AS Nom,\r\nC.`Rue`,\r\nC.`Ville`,\r\nC.`Province`,\r\nC.`CodePostal`,\r\nCP.`LimParSin`,\r\nCP.`LimParYear`,\r\nCP.`Franchise`,\r\nCP.`NbRepresentant`,\r\nCAST(P.`DateEffective` AS DATE) AS `DateEffective`,\r\nCAST(P.`DateEcheance` AS DATE) AS `DateExpiration`,\r\nCP.`Prime`,\r\nCP.`Flex`,\r\nCP.`PrimeAnnuel`,\r\nO.`MontantBrut`,\r\n(O.`FDMontant` + O.Honoraire) AS `Frais`,\r\nO.`MontantTaxe`,\r\n(O.`MontantBrut` + O.`MontantTaxe` + O.`Honoraire` + O.`FDMontant`) AS `Total`,\r\nO.`MontantComiComp`,\r\n(O.`MontantBrut` - O.`MontantComiComp`) AS `PrimeNette`','Operation AS O\r\nJOIN CieDetails as CD\r\n  ON CD.PKCieDetail = O.FKCie\r\nJOIN Emetteur AS E\r\n  ON E.FKRegroupementDeCie= CD.FKRegroupementDeCies\r\nJOIN LstCodeSousCodes AS LCSC\r\n  ON LCSC.`PKCodeSousCode` = O.`FKCodeSousCode`\r\nJOIN Polices AS P\r\n  ON P.`FKFicheClient` = O.`FKClient`\r\n  AND P.`PoliceNum` = O.`FkPolice`\r\nJOIN Clients AS C\r\n  ON C.`PKClient` = P.`FKAssure`\r\nLEFT JOIN (SELECT FKFicheClient, NoPolice, MAX(DLSequence) AS MaxSequence FROM `CommProp` AS CP GROUP BY FKFicheClient, NoPolice) AS CPM\r\n  ON CPM.FKFicheClient = P.`FKFicheClient`\r\n  AND CPM.NoPolice = P.`PoliceNum`\r\nLEFT JOIN CommProp AS CP\r\n  ON CP.`FKFicheClient` = P.`FKFicheClient`\r\n  AND CP.`NoPolice` = P.`PoliceNum`\r\n  AND CP.`DlSequence` = CPM.MaxSequence','LCSC.GroupFacture',NULL,NULL,'ORDER BY P.`NoPolice`',NULL,NULL,NULL,'Date,DateEff,DateOp,DatePer,Emetteur','ChampDatePerName','Evroren',NULL,'O.FKSuccursale','O.FKModule','O.DateEff',NULL,'O.DateOp','O.DatePeriode','O.PkProducteur','O.PKUser',NULL,'O.FKCie',NULL,NULL,NULL,NULL,'1','Normal','0','Producteur',NULL,'0',NULL,NULL,NULL,NULL,NULL,'1','2015-03-10 14:02:10');")
        End If

    End Sub

    ''' <summary>
    ''' Step 32 consists only of Maxime's change.
    ''' </summary>
    Private Sub Changement_1_10_32()


        Changementmaxime_1_10_32()


    End Sub

    ''' <summary>
    ''' Step 32 deactivates the client_police_vigueur report.
    ''' </summary>
    Private Sub Changementmaxime_1_10_32()

        ' Bare "AND Actif" counts only rows whose flag is non-zero, so once the report is inactive
        ' later runs skip the UPDATE.
        If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM Rapports WHERE Ident = 'client_police_vigueur' AND Actif") > 0 Then
            ' Clears Actif on every row with this Ident, not only the first one found.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Rapports Set Actif = FALSE WHERE Ident = 'client_police_vigueur'")
        End If

    End Sub

    ''' <summary>
    ''' Step 35 consists only of David's change.
    ''' </summary>
    Private Sub Changement_1_10_35()
        ChangementDavid_1_10_35()
    End Sub

    Private Sub ChangementDavid_1_10_35()
        ' Adds ModeInteret as an enum of two modes placed after InclurePostDate, with 'ModePolice'
        ' as its default. The same string carries an UPDATE after the ALTER that sets ModeInteret
        ' to 'ModePolice' on every existing Succursales row.
        G_DBConnection.AddColumnToTable("Succursales", "ModeInteret", "alter table `Succursales` add column `ModeInteret` enum('ModeFicheClient','ModePolice') DEFAULT 'ModePolice' NULL after `InclurePostDate`;UPDATE Succursales SET ModeInteret='ModePolice';", True, "DATABASE()")
    End Sub

End Module
