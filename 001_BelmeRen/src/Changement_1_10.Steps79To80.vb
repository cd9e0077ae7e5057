' Applies a set of database migration steps. The first step adds a DateFinTauxNouvelle column to
' Polices and backfills it, choosing its rules from a setting read from Cabinets and the Operation
' history of each policy. It also rewrites the column lists of the 'conciliation' report when they
' differ from the expected text, and updates the French descriptions of two other report rows. All
' steps share the global G_DBConnection. Within the backfill, the column must be added before any
' UPDATE runs.
Imports Evroren = BelmeRen

Partial Public Module Changement_1_10
    '03 2023   1_10_75 
    '05 2023   1_10_79 
    '08 2023   1_10_80

    '******
    'Ajouter les modifications du 1.10.78 et plus au plus bas
    '******
    '2024-05-14
    Private Sub Changement_1_10_79()
        ' The report rewrite runs first, but it touches only the Rapports table. Its order
        ' relative to the Polices backfill therefore does not affect either result.
        ChangementMaxime_1_10_79()
        ChangementDavid_1_10_79()
    End Sub
    '2024-05-14
    Private Sub ChangementDavid_1_10_79()
        'Paramètre 2.7 va disparaitre au profil du champ DateFinTauxNouvelle
        G_DBConnection.AddColumnToTable("Polices", "DateFinTauxNouvelle", "alter table `Polices` add column `DateFinTauxNouvelle` datetime NULL COMMENT 'Date pour la commission producteur' after `DateEcheance`;", True, "DATABASE()")
        'Préparer la valeur actuelle du paramètre 2.7 dans ce champ pour les polices existantes actives

        Dim lePoliciePlusDunAn As Evroren.e_PolicePlusDunAn = CInt(G_DBConnection.GetDataScalar("SELECT NouvelPolPlusDunAnTousPareil FROM Cabinets"))

        ' The Cabinets setting picks the backfill rules. With PremiereSeulement, the first branch
        ' takes each policy's earliest N, P or Q operation date plus one year. Otherwise N, P and
        ' Q use the latest date. For example, with N operations in two successive years, the first
        ' branch ends the rate one year after the earlier one, and the second branch one year
        ' after the later one.
        If lePoliciePlusDunAn = Evroren.e_PolicePlusDunAn.PremiereSeulement Then
            '1ère nouvelle police = 1 an
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET DateFinTauxNouvelle = ADDDATE(DateEffective,INTERVAL 1 YEAR) WHERE FKStatusPolice = 3 and  isnull(DateFinTauxNouvelle);")
            ' Every UPDATE filters on ISNULL(DateFinTauxNouvelle), so the first statement that
            ' reaches a policy wins. Policies with FKStatusPolice = 3 were already set above; the
            ' rest take N first, then DEP, R, P and Q. Rows are matched on FKFicheClient =
            ' FKClient and PoliceNum = FKPolice, and policies without a matching operation stay
            ' NULL here.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='N' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='DEP' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
            ' Here R uses the earliest R date as is, with no year added, unlike the other codes in
            ' this branch.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='R' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = O.DtEff WHERE ISNULL(DateFinTauxNouvelle);")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='P' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='Q' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
        Else
            'polices dernière = 1 an        
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET DateFinTauxNouvelle = DateEcheance WHERE FKStatusPolice = 3 and  isnull(DateFinTauxNouvelle);")
            ' In this branch, status-3 policies take DateEcheance directly, and N uses the latest
            ' N date plus one year.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MAX(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='N' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
            ' DEP and R both take their earliest date with no year added.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='DEP' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = O.DtEff WHERE ISNULL(DateFinTauxNouvelle);")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MIN(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='R' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = O.DtEff WHERE ISNULL(DateFinTauxNouvelle);")
            ' P and Q use their latest date plus one year, the same rule as N in this branch.
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MAX(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='P' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
            G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices AS P JOIN (SELECT MAX(DateEff) AS DtEff,FKClient,FKPolice FROM  Operation WHERE CODE='Q' GROUP BY FKClient,FKPolice) AS O ON P.FKFicheClient=O.FKClient AND P.PoliceNum=O.FKPolice SET P.DateFinTauxNouvelle = ADDDATE(O.DtEff,INTERVAL 1 YEAR) WHERE ISNULL(DateFinTauxNouvelle);")
        End If
        ' This is the fallback for both branches: any policy still NULL gets DateEffective.
        ' Because every statement fills only NULL rows, rerunning the step leaves dates already
        ' set unchanged.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Polices SET DateFinTauxNouvelle = DateEffective WHERE isnull(DateFinTauxNouvelle);")
    End Sub
    '2024-05-14
    Private Sub ChangementMaxime_1_10_79()
        ' The stored SelectColumns is compared as an exact string, CRLF breaks and spaces
        ' included. Any textual difference therefore triggers a rewrite, and once the text
        ' matches, later runs do nothing.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'conciliation';") <> "P.`NoPolice`, " & vbCrLf &
"O.FKLstCommissionPaye, " & vbCrLf &
"O.PkOperation AS PKOper, " & vbCrLf &
"LCP.DescFR AS LstCommPayeFR, " & vbCrLf &
"LCP.DescEN AS LstCommPayeEN, " & vbCrLf &
"LCP.Code AS LCP_Code," & vbCrLf &
"TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbCrLf &
"TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, " & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR, " & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN, " & vbCrLf &
"`G`.`DescCourtFR` AS `G_DescCourtFR`, " & vbCrLf &
"`G`.`DescCourtEN` AS `G_DescCourtEN`, " & vbCrLf &
"`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, " & vbCrLf &
"`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, " & vbCrLf &
"`O`.`DateEff`, " & vbCrLf &
"`O`.`CommissionPaidDate`, " & vbCrLf &
"SUM(VMTF.MtFDCie) AS FraisDivers, " & vbCrLf &
"IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, " & vbCrLf &
"`MontantBrut`, IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, " & vbCrLf &
"`TauxComiComp`, " & vbCrLf &
"`MontantComiComp`, " & vbCrLf &
"IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, " & vbCrLf &
"Ci.NomCourtFR, " & vbCrLf &
"Ci.NomCourtEN" Then
            ' The keys are Rapports column names, and the values are the new contents written by
            ' Update.
            Dim ValuesToUpdate As New Dictionary(Of String, String)
            ' This text must stay identical to the literal in the comparison above. Otherwise the
            ' condition stays true and the row is rewritten on every run.
            ValuesToUpdate.Add("SelectColumns", "P.`NoPolice`, " & vbCrLf &
"O.FKLstCommissionPaye, " & vbCrLf &
"O.PkOperation AS PKOper, " & vbCrLf &
"LCP.DescFR AS LstCommPayeFR, " & vbCrLf &
"LCP.DescEN AS LstCommPayeEN, " & vbCrLf &
"LCP.Code AS LCP_Code," & vbCrLf &
"TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`," & vbCrLf &
"TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, " & vbCrLf &
"Cl.DescCourtFR AS Cl_DescCourtFR, " & vbCrLf &
"Cl.DescCourtEN AS Cl_DescCourtEN, " & vbCrLf &
"`G`.`DescCourtFR` AS `G_DescCourtFR`, " & vbCrLf &
"`G`.`DescCourtEN` AS `G_DescCourtEN`, " & vbCrLf &
"`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, " & vbCrLf &
"`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, " & vbCrLf &
"`O`.`DateEff`, " & vbCrLf &
"`O`.`CommissionPaidDate`, " & vbCrLf &
"SUM(VMTF.MtFDCie) AS FraisDivers, " & vbCrLf &
"IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, " & vbCrLf &
"`MontantBrut`, IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, " & vbCrLf &
"`TauxComiComp`, " & vbCrLf &
"`MontantComiComp`, " & vbCrLf &
"IFNULL(SUM(VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, " & vbCrLf &
"Ci.NomCourtFR, " & vbCrLf &
"Ci.NomCourtEN")
            ' FooterSum builds the totals row with the same aliases as SelectColumns. Text columns
            ' are blanked with '' and amounts are summed. Payable here sums per-row values with
            ' IFNULL on the fees, so a row without fees counts as zero rather than nulling the
            ' total.
            ValuesToUpdate.Add("FooterSum", "'' AS Cli_NomComplet, " & vbCrLf &
"'' AS Cli_NomCompletInvert, " & vbCrLf &
"'' AS FKLstCommissionPaye, " & vbCrLf &
"'' AS PKOper, " & vbCrLf &
"'' AS LstCommPayeFR, " & vbCrLf &
"'' AS LstCommPayeEN, " & vbCrLf &
"'' AS LCP_Code," & vbCrLf &
"'' AS NoPolice, " & vbCrLf &
"'' AS Cl_DescCourtFR, " & vbCrLf &
"'' AS Cl_DescCourtEN, " & vbCrLf &
"'' AS G_DescCourtFR, " & vbCrLf &
"'' AS G_DescCourtEN, " & vbCrLf &
"'' AS LCSC_GroupeDescFR, " & vbCrLf &
"'' AS LCSC_GroupeDescEN, " & vbCrLf &
"'' AS DateEff, " & vbCrLf &
"'' AS CommissionPaidDate, " & vbCrLf &
"SUM(VMTF.MtFDCie) AS FraisDivers, " & vbCrLf &
"SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, " & vbCrLf &
"SUM(`MontantBrut`) AS MontantBrut, " & vbCrLf &
"SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, " & vbCrLf &
"'' AS TauxComiComp, " & vbCrLf &
"SUM(`MontantComiComp`) AS MontantComiComp, " & vbCrLf &
"SUM(IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`) AS Payable, " & vbCrLf &
"'' AS NomCourtFR, " & vbCrLf &
"'' AS NomCourtEN")
            ' The update is restricted to the row whose Ident is 'conciliation', the same row read
            ' in the comparison.
            G_DBConnection.Update("Rapports", ValuesToUpdate, "Ident = 'conciliation'", False)
        End If
    End Sub

    '****
    'Modifications du 1.10.80 et plus (bande rose)
    '****
    Private Sub Changement_1_10_80()
        'Modif ticket 11891 et ajout dans le ticket 11833
        ChangementDavid_1_10_80()
    End Sub
    '2024-05-27
    Private Sub ChangementDavid_1_10_80()
        ' This runs unconditionally for 'conciliationAPaye', so repeated runs simply rewrite the
        ' same text. The backslash escapes the apostrophe inside the SQL string literal.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `Rapports` set `DescFR`= 'Conciliation - Assureurs à payer', `DescTxtFR`='Rapport de conciliation bancaire avec l\'assureur (toutes les facturations non conciliées)' WHERE Ident = 'conciliationAPaye';")
        ' The extra DescFR condition means this row changes only when its title already equals the
        ' new value. In practice only DescTxtFR can change here.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE `Rapports` set `DescFR`= 'Conciliation - Assureurs payés', `DescTxtFR`='Rapport de conciliation bancaire avec l\'assureur (toutes les facturations conciliées)' WHERE Ident = 'conciliationPaye' and `DescFR`= 'Conciliation - Assureurs payés';")
    End Sub
End Module
