' Rewrites the French and English description texts of report entries, each entry picked out by a
' string key such as "Police" or "nsf". The first routine makes one long, fixed series of calls to
' UpdateRapportTable.UpdateTable. Each call passes a report key, a literal text and an
' UpdateRapportCol value that chooses which of four description columns (DescFR, DescEN,
' DescTxtFR, DescTxtEN) receives the text. The second routine does no updating of its own and only
' runs two other step routines in a fixed order. No state is held here between calls, and every
' value comes from literals in the code.
Partial Public Module Changement_1_12
    ''' <summary>
    ''' Calls are grouped into blank-line-separated blocks, one block per key. A key gets from one
    ''' to four calls, and a column not named for a key gets no call at all in this routine. For
    ''' example, "Cotation" gets only DescTxtEN, while "NouvellePolices" gets all four columns.
    ''' Adding a text for a key means adding one more call with the right UpdateRapportCol value.
    ''' </summary>
    Private Sub ChangementIxmelix_1_12_64()

        ' This is a full four-column block. The French text goes to both DescFR and DescTxtFR, and
        ' the English text goes to both DescEN and DescTxtEN, so the short and long columns get
        ' identical wording in each language.
        UpdateRapportTable.UpdateTable("NouvellePolices", "Nouvelle police 1er terme seulement", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("NouvellePolices", "New policy only first term", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("NouvellePolices", "Nouvelle police 1er terme seulement", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("NouvellePolices", "New policy only first term", UpdateRapportCol.DescTxtEN)

        ' This key follows the same four-column pattern as the block above, with the texts paired
        ' by language.
        UpdateRapportTable.UpdateTable("QuoteVenduOuPas", "Cotation vendue ou non", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("QuoteVenduOuPas", "Quotation sold or not", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("QuoteVenduOuPas", "Cotation vendue ou non", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("QuoteVenduOuPas", "Quotation sold or not", UpdateRapportCol.DescTxtEN)

        ' Only the two English columns are set for this key, so this routine sends nothing to its
        ' French columns.
        UpdateRapportTable.UpdateTable("LogOnAndOff", "Loggin history", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("LogOnAndOff", "Loggin history", UpdateRapportCol.DescTxtEN)

        ' Only the two long-text columns, DescTxtFR and DescTxtEN, are set here; DescFR and DescEN
        ' get no call for this key.
        UpdateRapportTable.UpdateTable("AjustGroupe", "Ajustement groupé par type", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("AjustGroupe", "Grouped adjustment by type", UpdateRapportCol.DescTxtEN)

        ' This key gets three calls. DescEN and DescTxtEN receive the same English text, and
        ' DescTxtFR receives a French text with more words than the English one. DescFR is not
        ' sent anything.
        UpdateRapportTable.UpdateTable("BordereauPolice", "Slip & Policies", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("BordereauPolice", "Bordereau & Polices pour les émetteurs", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("BordereauPolice", "Slip & Policies", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("BordereauEmetteur", "Transmitter Slip", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("BordereauEmetteur", "Bordereau émetteur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("BordereauEmetteur", "Transmitter Slip", UpdateRapportCol.DescTxtEN)

        ' DescFR and DescTxtFR both get the French text and DescTxtEN gets the English one. Unlike
        ' the full blocks above, DescEN gets no call for this key.
        UpdateRapportTable.UpdateTable("DetailFacture", "Détail factures", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("DetailFacture", "Détail factures", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("DetailFacture", "Invoice detail", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("DetailFournisseur", "Détail fournisseur", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("DetailFournisseur", "Provider detail", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("DetailFournisseur", "Détail fournisseur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("DetailFournisseur", "Provider detail", UpdateRapportCol.DescTxtEN)

        ' This is a single-column key, where only DescTxtEN is passed.
        UpdateRapportTable.UpdateTable("rio_campain", "Campain return on investment", UpdateRapportCol.DescTxtEN)

        ' This block and the next two cover the three "conciliation" keys. Each of them sets both
        ' long-text columns and neither short column.
        UpdateRapportTable.UpdateTable("conciliation", "Rapport de conciliation assureurs", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("conciliation", "Report of conciliation insurers", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("conciliationAPaye", "Rapport de conciliation assureurs à payer  (toutes les factures non conciliées)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("conciliationAPaye", "Report of conciliation insurers to pay (all non-reconciled invoices)", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("conciliationPaye", "Rapport de conciliation assureurs payés  (toutes les factures conciliées)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("conciliationPaye", "Report of conciliation paid insurers (all reconciled invoices)", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Cotation", "Quotations list", UpdateRapportCol.DescTxtEN)

        ' This key sets only DescTxtFR, and no English text is passed for it here.
        UpdateRapportTable.UpdateTable("DeplacePossible", "Liste des polices déplacées probable", UpdateRapportCol.DescTxtFR)

        UpdateRapportTable.UpdateTable("DepotAutre", "Dépôt autre", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("DepotAutre", "Other deposit", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Depot", "Bank deposit", UpdateRapportCol.DescTxtEN)

        ' "echeance" and the next key, "echeanceTotal", get parallel wording in both languages.
        ' The texts differ only in scope: active policies here, all policies there.
        UpdateRapportTable.UpdateTable("echeance", "Liste d'échéances des polices actives", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("echeance", "List of deadlines for active policies", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("echeanceTotal", "Liste d'échéances de toutes les polices", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("echeanceTotal", "List of deadlines for all policies", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("encaiss", "List of receipts", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("entre_argent", "Liste des opérations qui représentent les entrées d'argent", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("entre_argent", "List of operations that represent money entries", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("FraisDivers", "List of miscellaneous costs according to billing", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("FraisDiversEncaisse", "Liste des frais divers selon les encaissements / remboursements", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("FraisDiversEncaisse", "List of miscellaneous charges according to receipts / payments", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("sommaire_honnoraire_facture", "List charged emoluments", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("HonParPol", "Emoluments by policy", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Interet", "List charges interests", UpdateRapportCol.DescTxtEN)

        ' The short DescFR column gets a shorter French title than DescTxtFR. The long French and
        ' English columns carry the extra word about the cards being produced.
        UpdateRapportTable.UpdateTable("carte_rose", "Liste des cartes roses", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("carte_rose", "Liste des cartes roses produites", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("carte_rose", "List of produced pink cards", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("FicheEnVigueur", "Customer list in force", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("PoliceEnVigueur", "List of policies in force", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("PoliceAvecSource", "Liste des polices en vigueur avec source", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("PoliceAvecSource", "List of policies in force with source", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("ProfAjout", "Liste des professions ajoutées", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("ProfAjout", "List of occupations added", UpdateRapportCol.DescTxtEN)

        ' "MoisAnnee" sets only DescTxtFR and "nanr" sets only DescTxtEN. They are separate keys
        ' even though no blank line divides them.
        UpdateRapportTable.UpdateTable("MoisAnnee", "Mois Année", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("nanr", "List of non-renewed, not cancelled, policies whose due date has expired", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("nsf", "Liste des chèques sans provision", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("nsf", "List of NSF", UpdateRapportCol.DescTxtEN)

        ' DescEN gets a short label and DescTxtEN gets a full sentence. This split between a brief
        ' and a longer English text also holds for the payable_producteur_ variants below.
        UpdateRapportTable.UpdateTable("OperFinancier", "Operation (financial)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("OperFinancier", "List of operations concerning the financing companies", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Operation", "List of operations", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Operation_Nouvelle", "New Operations list", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Payable_Ass", "Sum payable to insurers", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("payable_producteur", "Sum payable to producers", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("payable_sous-agents", "Sum payable to sub agents", UpdateRapportCol.DescTxtEN)

        ' This block and the next two are the three "payable_producteur_" variants. Each sets
        ' DescEN and DescTxtEN, with the long text naming the source of the amounts (receipts and
        ' refunds, agency, direct).
        UpdateRapportTable.UpdateTable("payable_producteur_actuel", "Pay - Producers (actualized)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("payable_producteur_actuel", "Sum payable to producers following the receipts and refunds", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("payable_producteur_Agence", "Pay - Producer (agency)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("payable_producteur_Agence", "Sum payable to producers from agency transactions", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("payable_producteur_Direct", "Pay - Producer (direct)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("payable_producteur_Direct", "Sum payable to producers from direct transactions", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Police", "Policies", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("Police", "List of policies", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("postdate", "List of receipts posdates", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("proposition", "List of propositions", UpdateRapportCol.DescTxtEN)

        ' This block gives DescEN a short title, while both long-text columns get a summary
        ' sentence about entries and exits by insurer.
        UpdateRapportTable.UpdateTable("Baniere", "Banner reports", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("Baniere", "Résumé des entrées et sorties par assureur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("Baniere", "Summary entries and exits by insurer", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("RatioPerte", "Loss ratio", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("log", "Activity record", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("log", "List of user transactions", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Remboursement", "List of repayments", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("resultat", "Summary of transactions by category", UpdateRapportCol.DescTxtEN)

        ' This is a three-column block; DescFR is the only column not sent a text for this key.
        UpdateRapportTable.UpdateTable("resume_RefFicheClient", "Summary of client references", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("resume_RefFicheClient", "Résumé des références clients actuels", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("resume_RefFicheClient", "Summary of current customer references", UpdateRapportCol.DescTxtEN)

        ' This key has all four columns, but unlike "NouvellePolices" the short and long texts
        ' differ within each language. The DescTxt values add the word for "current".
        UpdateRapportTable.UpdateTable("resume_SolPolice", "Résumé des solicitations Polices", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("resume_SolPolice", "Summary of solicitation Policies", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("resume_SolPolice", "Résumé des sollicitations polices actuelles", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("resume_SolPolice", "Summary of the current policies solicitations", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("resume_facturation", "Summary of billing", UpdateRapportCol.DescTxtEN)

        ' The "-0-" at the start of both literals is plain text inside the string and is passed
        ' unchanged.
        UpdateRapportTable.UpdateTable("Debalance", "Solde à -0-, distribué incorrectement", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("Debalance", "-0- balance, distributed incorrectly", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Solde_Reporte", "List of policies that have deferred balances", UpdateRapportCol.DescTxtEN)

        ' This is a three-column block. DescEN gets a short English title, while DescTxtFR and
        ' DescTxtEN get the longer description of annual premiums of policies in force by
        ' producer.
        UpdateRapportTable.UpdateTable("sommaire_police_par_producteur_prime_annualise", "Summary annualized effect by producer", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("sommaire_police_par_producteur_prime_annualise", "Sommaire des primes annuelles des polices en vigueur par producteur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("sommaire_police_par_producteur_prime_annualise", "Summary of the annual premiums of the policies in force by producer", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("PoliceClient", "Summary of customers with policies in force", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("SommaireComptab", "Summary of accounting", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("SomProdModule", "Sommaire de production - Assureur par module", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("SomProdModule", "Production summary - Insurer by module", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("somprodass", "Summary of production - Insurers", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("somprodProducteur", "Summary of production - Producers", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("somprodSouAgent", "Summary of production - Subagents", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("somprodUser", "Summary of production - Users", UpdateRapportCol.DescTxtEN)

        ' This is a full four-column block with identical short and long text in each language,
        ' the same pattern as "NouvellePolices".
        UpdateRapportTable.UpdateTable("sommaire_police_par_genre_prime_annualise", "Sommaire des polices en vigueur par Genre (Prime annualisée)", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("sommaire_police_par_genre_prime_annualise", "Summary of active policy by Gender (Annualize premium)", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("sommaire_police_par_genre_prime_annualise", "Sommaire des polices en vigueur par Genre (Prime annualisée)", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("sommaire_police_par_genre_prime_annualise", "Summary of active policy by Gender (Annualize premium)", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("sommaire_police_en_vigueur", "Summary policies in force by insurer (annualized premium)", UpdateRapportCol.DescTxtEN)

        ' Only DescTxtFR is set for this key.
        UpdateRapportTable.UpdateTable("profils_agence_summary", "Sommaire profil d'agence", UpdateRapportCol.DescTxtFR)

        UpdateRapportTable.UpdateTable("Tache", "Task list", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Taxe_encais", "Montant des taxes payables au gouvernement en rapport avec les encaissements et les remboursements", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("Taxe_encais", "Amount of tax payable to the Government in relation to receipts and refunds", UpdateRapportCol.DescTxtEN)

        ' These are the longest literals in the routine. Each one is passed whole in a single call
        ' to its long-text column.
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "Montant des taxes payables au gouvernement en rapport avec les encaissements et les remboursements regroupé par le taux calculer sur les opérations", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("Taxe_encais_calcule", "Amount of the tax payable to the Government in relation to receipts and refunds combined rate calculated on transactions", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Taxe_Fact", "Amount of taxes payable to the government according to what the firm charged", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("Acompte", "Report of payments", UpdateRapportCol.DescTxtEN)

        ' This block and the two after it each set only the DescTxtFR and DescTxtEN pair.
        UpdateRapportTable.UpdateTable("ajust1", "Liste des ajustements", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("ajust1", "List of adjustments", UpdateRapportCol.DescTxtEN)

        UpdateRapportTable.UpdateTable("AnnulSure", "Liste des polices annulées", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("AnnulSure", "List of cancelled policies", UpdateRapportCol.DescTxtEN)

        ' This is the last block. After it the routine returns without any further work.
        UpdateRapportTable.UpdateTable("annulee", "Liste des annulées", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("annulee", "List of cancelled", UpdateRapportCol.DescTxtEN)
    End Sub

    ''' <summary>
    ''' Runs the 1.12.73 changes. The Zenmelia set completes before the Ixmelix set starts, and this
    ''' routine does nothing else.
    ''' </summary>
    Private Sub Changement_1_12_73()
        ' No Try block surrounds these calls. If this first call throws, the exception leaves this
        ' routine and the second call never runs.
        ChangementMaxime_1_12_73()
        ' Nothing follows this call, so once it returns, or throws, this routine ends with the
        ' same outcome.
        ChangementIxmelix_1_12_73()
    End Sub
End Module
