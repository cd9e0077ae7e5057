' Applies database schema steps 78 and 80 through G_DBConnection. Each step runs its sub-steps,
' then writes the next step number into Licences.SubUpdate: step 78 writes 80 and step 80 writes
' 85. The sub-steps add a primary key, columns and an index, and update the footer definition of
' the Payable_Ass report.
Partial Public Module Changement_1_15
    Private Sub Changement_1_15_78()
        ' The SubUpdate write below comes only after both sub-steps return.
        ChangementZenmelia_1_15_78()
        ChangementIxmelix_1_15_78()

        ''''' Tjrs a la fin '''''
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 80;")
    End Sub

    Private Sub ChangementZenmelia_1_15_78()
        ' Makes PKComission3000 an auto-increment primary key in one ALTER statement.
        G_DBConnection.ExecuteNonQueryDistant("ALTER TABLE `Comission3000` CHANGE `PKComission3000` `PKComission3000` INT(11) NOT NULL AUTO_INCREMENT, ADD PRIMARY KEY (`PKComission3000`);")
        G_DBConnection.AddColumnToTable("GLConfiguration",
                                        "ComptePayeCommission",
                                        "ALTER TABLE `GLConfiguration` ADD COLUMN `ComptePayeCommission` INT(11) NULL AFTER `ComptePayeClientRegulier`;",
                                        True,
                                        "DATABASE()")
    End Sub
    Private Sub ChangementIxmelix_1_15_78()
        G_DBConnection.AddColumnToTable("EmployesPreference",
                                        "TacheNewNow",
                                        "ALTER TABLE `EmployesPreference` ADD COLUMN `TacheNewNow` TINYINT(1) DEFAULT 0 NULL COMMENT 'Creer les nouvelles tahce Now' AFTER `FKTacheListOrderBy`;",
                                        True,
                                        "DATABASE()")

        G_DBConnection.AddIndexToTable("Downloads", "TraiterLe", "TraiterLe")
    End Sub

    Private Sub Changement_1_15_80()
        ChangementMaxime_1_15_80()
        ChangementIxmelix_1_15_80()

        ''''' Tjrs a la fin '''''
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 85;")
    End Sub

    Private Sub ChangementIxmelix_1_15_80()
        ' Unlike the other column additions here, this call passes False as the fourth argument.
        G_DBConnection.AddColumnToTable("Downloads", "Concilier", "ALTER TABLE `Downloads` ADD COLUMN `Concilier` INT(1) NULL DEFAULT 0;", False, "DATABASE()")


        ' The footer row sums the per-row amounts and leaves the text columns blank. Example: a
        ' mode-1 row with MtFDCie 10, an 'Assureur' tax of 5, MontantBrut 100 and MontantComiComp
        ' 15 adds 10+5+100-15 = 100 to Payable and nothing to Recevable.
        UpdateRapportTable.UpdateTable("Payable_Ass",
                                          "COUNT(*) AS FKFicheClient, 
'' AS Cli_NomComplet, 
'' AS Cli_NomCompletInvert, 
'' AS NoPolice, 
'' AS Cl_DescCourtFR, 
'' AS Cl_DescCourtEN, 
'' AS G_DescCourtFR, 
'' AS G_DescCourtEN, 
'' AS LCSC_GroupeDescFR, 
'' AS LCSC_GroupeDescEN, 
'' AS DateEff, 
SUM(VMTF.MtFDCie) AS FraisDivers, 
SUM(IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0)) AS TPA, 
SUM(`MontantBrut`) AS MontantBrut, 
SUM(IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 )) + SUM(`MontantBrut`) AS MontantTotal, 
'' AS TauxComiComp, 
SUM(`MontantComiComp`) AS MontantComiComp, 
SUM(IF(Ci.FKMode = 1, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Assureur',`MontantTaxe`,0) + `MontantBrut` - `MontantComiComp`,0)) AS Payable, 
SUM(IF(Ci.FKMode = 2, IFNULL(VMTF.MtFDCie,0) + IF(Ci.`Tax` = 'Cabinet',`MontantTaxe`,0) + `MontantComiComp` + O.Honoraire,0)) AS Recevable, 
SUM(O.Honoraire) AS Honoraire, 
SUM(IF(IFNULL(O.HonPayedByCie,FALSE),O.Honoraire,0)) AS HonoraireCie, 
'' AS NomCourtFR, 
'' AS NomCourtEN",
                                         UpdateRapportCol.FooterSum)
    End Sub

End Module
