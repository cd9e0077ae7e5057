' Applies one batch of report and schema changes. First it rewrites the footer summary definitions
' of three tax reports, each in a French and an English variant. Then it adds address-related
' columns to two database tables. Each report definition is encoded as pipe-and-newline text and
' passed to UpdateRapportTable.UpdateTable, with one call per report and language column. The
' schema changes go through G_DBConnection.AddColumnToTable as raw MySQL DDL. The report calls and
' the column additions do not depend on each other, but the UPDATE inside the last call depends on
' the ALTER in the same string.
Partial Public Module Changement_1_12
    ''' <summary>
    ''' Runs eight calls in a fixed sequence with no branching, no parameters and no local state.
    ''' The first six rewrite report tables: a French and then an English footer for Taxe_encais,
    ''' then for Taxe_Fact, then for Taxe_encais_calcule. The last two add columns. Nothing here
    ''' catches exceptions, so if a callee throws, the remaining calls in this method are skipped.
    ''' When adding a report, keep the French/English pairing, because each table is written once
    ''' per footer language column.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_9()
        ' The definition string has a fixed layout. The first line is "Fixe". The second line
        ' gives one type per column (Texte, Execute or Expression). Each later line is a footer
        ' row whose cells are separated by "|". Here ten types are declared, and each full row
        ' supplies ten cells. Those cells are a label, a tag such as (c), an Execute cell, an
        ' Expression, two more Execute cells, a second tag, a MontantTaxe sum, a third tag and a
        ' MontantReelReel sum. Every Execute cell holds an aggregate and a filter separated by
        ' ";", such as SUM(Taxable) with TauxTaxe = 9 AND Tax = 'Cabinet'.
        UpdateRapportTable.UpdateTable("Taxe_encais", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute|Texte|Execute " & vbNewLine & _
        "Total Auto 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Auto 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Auto 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel +   réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto' " & vbNewLine & _
        "Total Ass. (habi et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Assurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Assurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel +   réel)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto' " & vbNewLine & _
        "Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet' " & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'|(b réel +d) réel |SUM(MontantReel) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet' " _
            , UpdateRapportCol.FooterResumeFR)

        ' This call uses the same table, filters, column types and cell order as the French call
        ' above. Only the row labels are in English, and the target is FooterResumeEN. A filter
        ' changed in one of the two calls must therefore be changed in the other to keep both
        ' languages in step. The Expression cell iif(`4` = 0 OR `5` = 0, 0, `4`+`5`) returns zero
        ' when either referenced value is zero and their sum otherwise. For example, 120 and 80
        ' give 200, while 120 and 0 give 0, so a one-sided total is shown as zero rather than
        ' partial.
        UpdateRapportTable.UpdateTable("Taxe_encais", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute|Texte|Execute " & vbNewLine & _
        "Total Car 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Car 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Car 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d réel +   réél)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto' " & vbNewLine & _
        "Total Ins. (pers et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel)|SUM(MontantReelReel) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Insurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(  réel)|SUM(MontantReelReel) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total Insurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b réel +   réel)|SUM(MontantReelReel) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet' " & vbNewLine & _
        "Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto' " & vbNewLine & _
        "Total Other||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|Autre réel|SUM(MontantReel) ;TauxTaxe<>5 AND TauxTaxe<>9 AND Tax = 'Cabinet' " & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'|(b réel +d) réel |SUM(MontantReel) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet' " _
            , UpdateRapportCol.FooterResumeEN)

        ' This call declares eight column types instead of ten. Each row keeps the label, the tag,
        ' the taxable sums, the expression and the MontantTaxe sum, but drops the trailing tag and
        ' real-amount columns that the Taxe_encais definition carries. The rows are grouped by
        ' Cl_DescCourtFR: first the 'Auto' rows, then the rows where it is not 'Auto'. "Total
        ' autre" covers any rate other than 5 and 9, and "Total TAXE" covers rates 5 or 9 across
        ' every category. The non-taxable rows supply only three cells and filter on category
        ' alone, without the Tax = 'Cabinet' condition that every other row uses.
        UpdateRapportTable.UpdateTable("Taxe_Fact", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute" & vbNewLine & _
        "Total Auto 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Auto 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Auto 5% + 9%|(c+)|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'" & vbNewLine & _
        "Total Ass. (habi et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Assurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Assurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'" & vbNewLine & _
        "Total autre||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'" & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'" _
            , UpdateRapportCol.FooterResumeFR)

        ' This is the English twin of the Taxe_Fact definition, written to FooterResumeEN with the
        ' same eight-column layout. In each "5% + 9%" row, the third cell sums both rates
        ' together, while the fifth and sixth cells narrow the same filter to one rate each. For
        ' example, suppose the 'Auto' records have taxable sums of 300 at 5 % and 700 at 9 %. The
        ' third cell then yields 1000, and the fifth and sixth yield the two parts separately.
        ' Only the row labels differ from the French call, so label edits are the one safe
        ' divergence between the two.
        UpdateRapportTable.UpdateTable("Taxe_Fact", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute" & vbNewLine & _
        "Total Car 9 %|(c)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Car 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Car 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxe=5 OR TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'" & vbNewLine & _
        "Total Ins. (pers et comm) 9 %|(a)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantTaxe) ;TauxTaxe = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Insurance 5 %|( )|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantTaxe) ;TauxTaxe = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Insurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'" & vbNewLine & _
        "Total Other||SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'||SUM(MontantTaxe) ;TauxTaxe <> 5 AND TauxTaxe <> 9 AND Tax = 'Cabinet'" & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxe = 5 OR TauxTaxe = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantTaxe) ;(TauxTaxe = 5 OR TauxTaxe = 9)AND Tax = 'Cabinet'" _
            , UpdateRapportCol.FooterResumeEN)


        ' This call uses the same eight-column layout as Taxe_Fact. However, every rate filter
        ' here tests TauxTaxeReel instead of TauxTaxe, and the tax column sums MontantReel instead
        ' of MontantTaxe. Rows are therefore grouped by the rate stored in TauxTaxeReel. For
        ' example, a record with TauxTaxe 5 but TauxTaxeReel 9 counts in the 9 % rows of this
        ' report and in the 5 % rows of Taxe_encais. The non-taxable rows test neither rate
        ' column, so they match the ones in the other reports. The tag letters (a) to (d) are
        ' plain Texte cells and are not computed.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute" & vbNewLine & _
        "Total Auto 9 %|(c)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Auto 5 %|( )|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Auto 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxeReel=5 OR TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total non taxable Auto ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'" & vbNewLine & _
        "Total Ass. (habi et comm) 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Assurance 5 %|( )|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Assurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total non taxable Assurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'" & vbNewLine & _
        "Total autre||SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'||SUM(MontantReel) ;TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'" & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9)AND Tax = 'Cabinet'" _
            , UpdateRapportCol.FooterResumeFR)

        ' This is the English counterpart of the Taxe_encais_calcule definition, written to
        ' FooterResumeEN. Apart from the labels, it must match the French definition cell for
        ' cell. "Total Other" keeps only records whose TauxTaxeReel differs from both 5 and 9 and
        ' whose Tax is 'Cabinet'. Its tag cells are empty strings between consecutive "|"
        ' separators. Those separators keep the Texte columns in place, so the row still has eight
        ' cells and the later values stay aligned with their column types.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", _
        "Fixe" & vbNewLine & _
        "Texte|Texte|Execute|Expression|Execute|Execute|Texte|Execute" & vbNewLine & _
        "Total Car 9 %|(c)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Car 5 %|( )|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Car 5% + 9%|(c+ )|SUM(Taxable);(TauxTaxeReel=5 OR TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel=5) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel=9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'|(d+ )|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR = 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total not taxable Car ||SUM(NonTaxable);Cl_DescCourtFR = 'Auto'" & vbNewLine & _
        "Total Ins. (pers et comm) 9 %|(a)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b)|SUM(MontantReel) ;TauxTaxeReel = 9 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Insurance 5 %|( )|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|( )|SUM(MontantReel) ;TauxTaxeReel = 5 AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total Insurance 5% + 9%|(a+ )|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'|(b+ )|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Cl_DescCourtFR <> 'Auto' AND Tax = 'Cabinet'" & vbNewLine & _
        "Total not taxable Insurance ||SUM(NonTaxable);Cl_DescCourtFR <> 'Auto'" & vbNewLine & _
        "Total Other||SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'|SUM(Taxable);TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'||SUM(MontantReel) ;TauxTaxeReel <> 5 AND TauxTaxeReel <> 9 AND Tax = 'Cabinet'" & vbNewLine & _
        "Total TAXE|(a+c)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|iif(`4` = 0 OR `5` = 0, 0, `4`+`5`)|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|SUM(Taxable);(TauxTaxeReel = 5 OR TauxTaxeReel = 9) AND Tax = 'Cabinet'|(b+d)|SUM(MontantReel) ;(TauxTaxeReel = 5 OR TauxTaxeReel = 9)AND Tax = 'Cabinet'" _
            , UpdateRapportCol.FooterResumeEN)

        ' Adds an ENUM column to Succursales, placed after B2B2CPwd. The column accepts only
        ' 'Client' or 'Assurer', defaults to 'Client' and remains nullable. Its column comment
        ' says it chooses between the insured's and the client's name and address. Under MySQL
        ' rules, branch rows that already exist receive the default 'Client' when the column is
        ' created. The first two arguments name the table and column, and DATABASE() is passed as
        ' the schema argument. The statement uses MySQL-specific syntax: backtick quoting, ENUM,
        ' COMMENT and AFTER.
        G_DBConnection.AddColumnToTable("Succursales", "FactureCliAssu", "ALTER TABLE `Succursales` ADD COLUMN `FactureCliAssu` ENUM('Client','Assurer') DEFAULT 'Client'  NULL  COMMENT 'Avoir nom+addresse assurer ou client' AFTER `B2B2CPwd`;", True, "DATABASE()")


        ' One string carries two statements separated by ";". The ALTER adds ten columns in a
        ' chain of AFTER clauses starting at CodePostal. Names, streets, cities and provinces get
        ' 100 characters, and postal codes get 10. The UPDATE must follow the ALTER because it
        ' writes into those new columns. The UPDATE has no WHERE clause, so every existing invoice
        ' copies its current Nom, Rue, Ville, Province and CodePostal into both the Client and the
        ' Assurer sets. The two sets therefore start identical. Only ClientNom is passed as the
        ' column argument, even though ten columns are added.
        G_DBConnection.AddColumnToTable("Factures", "ClientNom", "ALTER TABLE `Factures` ADD COLUMN `ClientNom` VARCHAR(100) NULL AFTER `CodePostal`, ADD COLUMN `ClientRue` VARCHAR(100) NULL AFTER `ClientNom`, ADD COLUMN `ClientVille` VARCHAR(100) NULL AFTER `ClientRue`, ADD COLUMN `ClientProvince` VARCHAR(100) NULL AFTER `ClientVille`, ADD COLUMN `ClientCodePostal` VARCHAR(10) NULL AFTER `ClientProvince`, ADD COLUMN `AssurerNom` VARCHAR(100) NULL AFTER `ClientCodePostal`, ADD COLUMN `AssurerRue` VARCHAR(100) NULL AFTER `AssurerNom`, ADD COLUMN `AssurerVille` VARCHAR(100) NULL AFTER `AssurerRue`, ADD COLUMN `AssurerProvince` VARCHAR(100) NULL AFTER `AssurerVille`, ADD COLUMN `AssurerCodePostal` VARCHAR(10) NULL AFTER `AssurerProvince`" & ";UPDATE `Factures` SET `ClientNom`=Nom,`ClientRue` =Rue, `ClientVille` =Ville, `ClientProvince` =Province, `ClientCodePostal` =CodePostal, `AssurerNom` =Nom,`AssurerRue` =Rue, `AssurerVille` =Ville, `AssurerProvince` =Province, `AssurerCodePostal` =CodePostal;", True, "DATABASE()")


      End Sub

  End Module
