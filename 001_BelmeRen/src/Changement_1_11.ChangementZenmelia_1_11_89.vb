' Applies one step of database and report-setting changes. It adds a nullable Filtrer column to
' Rapports and an Ordre column to Succursales, then rewrites stored settings of several named
' reports through UpdateRapportTable.UpdateTable. Each UpdateTable call passes a report name, a
' text value and an UpdateRapportCol member naming the Rapports setting to write: Filtrer,
' FooterSum, FooterResumeFR or FooterResumeEN. The Filtrer column is added before any call writes
' to it, so the first statement has to stay first. Footer texts come in French and English pairs
' that share the same filters and differ only in row labels.
Partial Public Module Changement_1_11
    ''' <summary>
    ''' The step is a straight sequence of calls with no branching or exception handling. An
    ''' exception from any call propagates out and the calls after it do not run, so a partly
    ''' applied step is possible.
    ''' </summary>
    Private Sub ChangementZenmelia_1_11_89()
        ' The ALTER statement uses MySQL syntax: backquoted names, a per-column utf8 character set
        ' and collation, and AFTER to place Filtrer right after FooterResumeEN. The column is
        ' VARCHAR(10) and nullable, so every Filtrer value written below must fit in ten
        ' characters. Existing report rows not set here are left NULL. DATABASE() is the MySQL
        ' function that returns the current schema name.
        G_DBConnection.AddColumnToTable("Rapports", "Filtrer", "ALTER TABLE `Rapports` ADD COLUMN `Filtrer` VARCHAR(10) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `FooterResumeEN`; ", True, "DATABASE()")
        ' encaiss gets Filtrer "1". The other reports in this step get "1", "2" or "3", all well
        ' within the ten-character limit.
        UpdateRapportTable.UpdateTable("encaiss", "1", UpdateRapportCol.Filtrer)
        ' The encaiss FooterSum is a SELECT column list. Each descriptive column is an
        ' empty-string placeholder, and each amount is a SUM in which the operation amount is
        ' multiplied by LCSC.DebitCredit. Only Honoraire is wrapped in IFNULL, so a NULL honoraire
        ' counts as 0, while a NULL in MontantBrut, MontantTaxe or FDMontant makes that row's
        ' product NULL, which SUM skips. Example: DebitCredit -1, MontantBrut 100, MontantTaxe 9,
        ' Honoraire NULL and FDMontant 5 add -114 to MontantTotal, -100 to MontantBrut, -109 to
        ' PrimeTx, 0 to Hon and -5 to FD.
        UpdateRapportTable.UpdateTable("encaiss", " '' AS FKCodeSousCode,
 '' AS FKClient,
 '' AS Client_Nom,
 '' AS Client_NomInvert,
 '' AS Ci_NomCourtFR,
 '' AS Ci_NomCourtEN,
 '' AS NoIARD,
 '' AS FkPolice,
 '' AS NumOperation,
 '' AS Cl_DescCourtFR,
 '' AS Cl_DescCourtEN,
 '' RaisonDesc,
 '' DateOp,
 '' DateEff,
 SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe+IFNULL(O.Honoraire,0)+O.FDMontant)) AS MontantTotal,
 SUM(LCSC.DebitCredit * (O.MontantBrut)) AS MontantBrut,
 SUM(LCSC.DebitCredit * (O.MontantBrut+MontantTaxe)) AS PrimeTx,
 SUM(LCSC.DebitCredit * IFNULL(O.Honoraire,0)) AS Hon,
 SUM(LCSC.DebitCredit * O.FDMontant) AS FD,
 '' AS Prod_Nom,
 '' AS LCSC_DescFR,
 '' AS LCSC_DescEN", UpdateRapportCol.FooterSum)
        ' Taxe_encais gets Filtrer "3", the same code as Taxe_encais_calcule and Taxe_Fact below.
        UpdateRapportTable.UpdateTable("Taxe_encais", "3", UpdateRapportCol.Filtrer)
        ' The footer text starts with "Fixe", then a line giving each column's cell type (Texte,
        ' Execute or Expression), then one pipe-separated line per footer row. An Execute cell
        ' reads "aggregate;condition", for example SUM(Taxable) where TauxTaxe = 9 AND
        ' Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'. The Expression cell iif(`4` = 0 OR `5` = 0,
        ' 0, `4`+`5`) refers to other cells by number and gives 0 unless both are nonzero: 120 and
        ' 80 give 200, while 120 and 0 give 0. The non-taxable rows hold fewer cells than the type
        ' line and drop the Tax = 'Cabinet' test.
        UpdateRapportTable.UpdateTable("Taxe_encais", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeFR)
        ' The English counterpart changes only the labels (Car, Insurance, Other); every filter,
        ' including Cl_DescCourtFR = 'Auto', stays as it is, so both languages total the same
        ' rows. An edit to one text needs the same edit in the other. The (a), (b), (a+c) and
        ' (b+d) cells are Texte, shown as written rather than computed.
        UpdateRapportTable.UpdateTable("Taxe_encais", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Car 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Insurance 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total Other||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeEN)
        ' Taxe_encais_calcule gets the same Filtrer code "3" as Taxe_encais.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "3", UpdateRapportCol.Filtrer)
        ' The layout matches the Taxe_encais footer, but rates are tested on TauxTaxeReel and the
        ' tax cell sums MontantReel instead of TauxTaxe and MontantTaxe. Taxable and NonTaxable
        ' are summed from the same fields in both reports. A row with TauxTaxeReel = 9 therefore
        ' lands in the 9 % lines here whatever its TauxTaxe holds. "Total autre" catches any
        ' TauxTaxeReel other than 5 or 9.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel=5 OR TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'||SUM(MontantReel) ;TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeFR)
        ' English labels over the same TauxTaxeReel and MontantReel filters as the French text
        ' above. Keep the two in step when a row changes.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Car 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel=5 OR TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Insurance 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5 %|(c)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total Other||SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'||SUM(MontantReel) ;TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeEN)
        ' Taxe_Fact also gets Filtrer "3".
        UpdateRapportTable.UpdateTable("Taxe_Fact", "3", UpdateRapportCol.Filtrer)
        ' Taxe_Fact's French footer is the same text as the Taxe_encais French footer: it filters
        ' on TauxTaxe and sums MontantTaxe. A change to the tax breakdown rows has to be repeated
        ' in each copy for these reports to keep matching totals.
        UpdateRapportTable.UpdateTable("Taxe_Fact", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Auto 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Auto 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Assurance 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Assurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeFR)
        ' The English footer for Taxe_Fact matches the Taxe_encais English footer line for line.
        UpdateRapportTable.UpdateTable("Taxe_Fact", "Fixe
Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute
Total Car 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total Car 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'
Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'
Total Insurance 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5 %|(c)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total Insurance 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'
Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'
Total Other||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'
Total 5% + 9%|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'", UpdateRapportCol.FooterResumeEN)
        ' Ordre is added as a nullable INT right after ID, and the same string then runs UPDATE
        ' Succursales SET Ordre = ID. Each existing row starts with Ordre equal to its ID (ID 7
        ' gets Ordre 7), which keeps the current ordering by ID. Rows inserted later get NULL
        ' unless the inserting code sets Ordre.
        G_DBConnection.AddColumnToTable("Succursales", "Ordre", "ALTER TABLE `Succursales` ADD COLUMN `Ordre` INT(11) NULL AFTER `ID`; UPDATE Succursales SET Ordre = ID;", True, "DATABASE()")
        ' The Operation footer has three columns: a label, then two Execute cells for the gross
        ' amount and the tax. Codes group the operations: "Volume Écrit" sums codes R, N, A and X,
        ' while "Montant à recolter" also adds E and M, leaves out J, and sums MontantReel and
        ' TaxeReel. "Encaissements" multiplies its sums by -1, so a sum of -500 becomes 500.
        ' "Acomptes" filters on FKStatusPolice = 6 instead of a code. "Honoraires", "Intérêts" and
        ' "Frais" have an empty condition and no tax cell.
        UpdateRapportTable.UpdateTable("Operation", "Fixe	
Texte|Execute|Execute	
Total Nouvelles|SUM(MontantBrut);Code = 'N'| SUM(O_MontantTaxe);Code = 'N'
Total Avenants|SUM(MontantBrut);Code = 'A'| SUM(O_MontantTaxe);Code = 'A'
Total Annulations|SUM(MontantBrut);Code = 'X'|SUM(O_MontantTaxe);Code = 'X'
Total Renouvellements|SUM(MontantBrut);Code = 'R'|SUM(O_MontantTaxe);Code = 'R'
Total Volume Écrit|SUM(MontantBrut);Code IN('R','N','A','X')|SUM(O_MontantTaxe);Code IN('R','N','A','X')
Total Honoraires|SUM(Hon);
Total Commissions|SUM(O_MontantComiComp); 
Total Acomptes|SUM(MontantBrut);FKStatusPolice = 6
Total Encaissements|SUM(MontantBrut)*-1;Code = 'E'|SUM(O_MontantTaxe)*-1;Code = 'E'
Total Remboursements|SUM(MontantBrut);Code = 'M'|SUM(O_MontantTaxe);Code = 'M'
Total Ajustements|SUM(MontantBrut);Code = 'J'| SUM(O_MontantTaxe);Code = 'J'
Total Intérêts|SUM(Interets); 
Total Frais|SUM(FD); 
Total Montant à recolter|SUM(MontantReel);Code IN('R','N','A','X','E','M')|SUM(TaxeReel);Code IN('R','N','A','X','E','M')", UpdateRapportCol.FooterResumeFR)
        ' The English footer for Operation keeps the French row labels and the same codes and
        ' filters as the French text.
        UpdateRapportTable.UpdateTable("Operation", "Fixe	
Texte|Execute|Execute	
Total Nouvelles|SUM(MontantBrut);Code = 'N'| SUM(O_MontantTaxe);Code = 'N'
Total Avenants|SUM(MontantBrut);Code = 'A'| SUM(O_MontantTaxe);Code = 'A'
Total Annulations|SUM(MontantBrut);Code = 'X'|SUM(O_MontantTaxe);Code = 'X'
Total Renouvellements|SUM(MontantBrut);Code = 'R'|SUM(O_MontantTaxe);Code = 'R'
Total Volume Écrit|SUM(MontantBrut);Code IN('R','N','A','X')|SUM(O_MontantTaxe);Code IN('R','N','A','X')
Total Honoraires|SUM(Hon);
Total Commissions|SUM(O_MontantComiComp); 
Total Acomptes|SUM(MontantBrut);FKStatusPolice = 6
Total Encaissements|SUM(MontantBrut)*-1;Code = 'E'|SUM(O_MontantTaxe)*-1;Code = 'E'
Total Remboursements|SUM(MontantBrut);Code = 'M'|SUM(O_MontantTaxe);Code = 'M'
Total Ajustements|SUM(MontantBrut);Code = 'J'| SUM(O_MontantTaxe);Code = 'J'
Total Intérêts|SUM(Interets);
Total Frais|SUM(FD);
Total Montant à recolter|SUM(MontantReel);Code IN('R','N','A','X','E','M')|SUM(TaxeReel);Code IN('R','N','A','X','E','M')", UpdateRapportCol.FooterResumeEN)
        ' Operation gets Filtrer "1" after both of its footers are written.
        UpdateRapportTable.UpdateTable("Operation", "1", UpdateRapportCol.Filtrer)
        ' FraisDivers and FraisDiversEncaisse both take Filtrer "1".
        UpdateRapportTable.UpdateTable("FraisDivers", "1", UpdateRapportCol.Filtrer)
        UpdateRapportTable.UpdateTable("FraisDiversEncaisse", "1", UpdateRapportCol.Filtrer)
        ' Interet is the only report in this step given Filtrer "2".
        UpdateRapportTable.UpdateTable("Interet", "2", UpdateRapportCol.Filtrer)
        ' Operation is set to "1" here as well as a few calls earlier, so its final value is "1"
        ' either way.
        UpdateRapportTable.UpdateTable("Operation", "1", UpdateRapportCol.Filtrer)
        ' OperFinancier takes Filtrer "1".
        UpdateRapportTable.UpdateTable("OperFinancier", "1", UpdateRapportCol.Filtrer)
        ' The two honoraire summary reports and HonParPol all take Filtrer "1".
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "1", UpdateRapportCol.Filtrer)
        UpdateRapportTable.UpdateTable("sommaire_honnoraire_encaisse", "1", UpdateRapportCol.Filtrer)
        UpdateRapportTable.UpdateTable("HonParPol", "1", UpdateRapportCol.Filtrer)
        ' OperationFacturation's French footer repeats the Operation footer rows with the same
        ' codes and filters. Only the capitalisation of "Volume écrit" and some spacing differ, so
        ' both reports total the same categories.
        UpdateRapportTable.UpdateTable("OperationFacturation", "Fixe
Texte|Execute|Execute
Total Nouvelles|SUM(MontantBrut);Code = 'N'|SUM(O_MontantTaxe);Code = 'N'
Total Avenants|SUM(MontantBrut);Code = 'A'|SUM(O_MontantTaxe);Code = 'A'
Total Annulations|SUM(MontantBrut);Code = 'X'|SUM(O_MontantTaxe);Code = 'X'
Total Renouvellements|SUM(MontantBrut);Code = 'R'|SUM(O_MontantTaxe);Code = 'R'
Total Volume écrit|SUM(MontantBrut);Code IN('R','N','A','X')|SUM(O_MontantTaxe);Code IN('R','N','A','X')
Total Honoraires|SUM(Hon);
Total Commissions|SUM(O_MontantComiComp);
Total Acomptes|SUM(MontantBrut);FKStatusPolice = 6
Total Encaissements|SUM(MontantBrut)*-1;Code = 'E'|SUM(O_MontantTaxe)*-1;Code = 'E'
Total Remboursements|SUM(MontantBrut);Code = 'M'|SUM(O_MontantTaxe);Code = 'M'
Total Ajustements|SUM(MontantBrut);Code = 'J'| SUM(O_MontantTaxe);Code = 'J'
Total Intérêts|SUM(Interets);
Total Frais|SUM(FD);
Total Montant à recolter|SUM(MontantReel);Code IN('R','N','A','X','E','M')|SUM(TaxeReel);Code IN('R','N','A','X','E','M')", UpdateRapportCol.FooterResumeFR)
        ' The English footer for OperationFacturation also keeps the French row labels and the
        ' same filters as its French text.
        UpdateRapportTable.UpdateTable("OperationFacturation", "Fixe
Texte|Execute|Execute
Total Nouvelles|SUM(MontantBrut);Code = 'N'|SUM(O_MontantTaxe);Code = 'N'
Total Avenants|SUM(MontantBrut);Code = 'A'|SUM(O_MontantTaxe);Code = 'A'
Total Annulations|SUM(MontantBrut);Code = 'X'|SUM(O_MontantTaxe);Code = 'X'
Total Renouvellements|SUM(MontantBrut);Code = 'R'|SUM(O_MontantTaxe);Code = 'R'
Total Volume écrit|SUM(MontantBrut);Code IN('R','N','A','X')|SUM(O_MontantTaxe);Code IN('R','N','A','X')
Total Honoraires|SUM(Hon);
Total Commissions|SUM(O_MontantComiComp);
Total Acomptes|SUM(MontantBrut);FKStatusPolice = 6
Total Encaissements|SUM(MontantBrut)*-1;Code = 'E'|SUM(O_MontantTaxe)*-1;Code = 'E'
Total Remboursements|SUM(MontantBrut);Code = 'M'|SUM(O_MontantTaxe);Code = 'M'
Total Ajustements|SUM(MontantBrut);Code = 'J'| SUM(O_MontantTaxe);Code = 'J'
Total Intérêts|SUM(Interets);
Total Frais|SUM(FD);
Total Montant à recolter|SUM(MontantReel);Code IN('R','N','A','X','E','M')|SUM(TaxeReel);Code IN('R','N','A','X','E','M')", UpdateRapportCol.FooterResumeEN)
        ' OperationFacturation's Filtrer is set to "1" last; as with Operation, both footers are
        ' written before its Filtrer value.
        UpdateRapportTable.UpdateTable("OperationFacturation", "1", UpdateRapportCol.Filtrer)
    End Sub
End Module
