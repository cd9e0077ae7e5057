' Updates several report descriptions and registers one stored-procedure routine. The routine's
' body builds a single query from three SELECTs, which are joined by UNION: ordinary policies,
' claims, and life policies. The caller's pWhere text is appended after each SELECT. The routine
' is filled in through the With block and then passed to AddToDictio, followed by one more report
' update.
Partial Public Module Changement_1_12
    Private Sub ChangementIxmelix_1_12_95()
#Region "1_12_95"
        Dim DRTab As mEvroren.Routine
        ' Only the French description is set for this report key. The other three columns are left
        ' as they are.
        UpdateRapportTable.UpdateTable("resume_SolPolice", "Résumé des sollicitations Polices", UpdateRapportCol.DescFR)
        ' The next four calls give the same key a French and an English text in both the Desc and
        ' DescTxt columns.
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "Liste des appels B2B2C transféré en erreur", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "B2B2C calls transferred in error list", UpdateRapportCol.DescEN)
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "Liste des appels B2B2C transféré en erreur", UpdateRapportCol.DescTxtFR)
        UpdateRapportTable.UpdateTable("ListB2B2CMalTransfere", "B2B2C calls transferred in error list", UpdateRapportCol.DescTxtEN)

        'Pol Vie ajout sinistre + Polices

        With DRTab
            .ChangeTab = False
            ' Marks the routine as a stored procedure. RoutineVariables supplies its single
            ' parameter list.
            .RoutineType = e_RoutineType.StoredProc
            .RoutineVariables = "(pWhere TEXT)"
            ' pWhere is pasted after each SELECT, so it must begin a WHERE clause. The claims
            ' branch appends " AND DlSequence <= -1 AND Actif <> 0" directly after it. All three
            ' branches return the same eleven columns in the same order, which UNION requires, and
            ' UNION drops duplicate rows. For example, LPAD(PoliceNum,2,'0') turns 5 into
            ' "Pol-05-…", while life rows pad with 'V', so 7 becomes "Pol-V7-…". Life rows are
            ' flagged with FKVie = 1, and claim rows carry their PKSinistre in FKSin. The VB ""
            ' pairs become single double quotes in the SQL, and PREPARE reads the text from the
            ' session variable @pRequete.
            .RoutineDefinition = "BEGIN   
DECLARE pRequete TEXT;   
DECLARE pRequete2 TEXT;   
DECLARE pRequete3 TEXT;   
   
SET pRequete = ""SELECT      
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,2,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtFR`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                CAST(CONCAT(_utf8 'Pol-',LPAD(`Polices`.`PoliceNum`,2,_utf8 '0'),_utf8 '-',`Classes`.`DescCourtEN`,_utf8 '-',`Polices`.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                `Polices`.`FKCabinet` AS `FKCabinet`, 
                `Polices`.`FKSuccursales` AS `FKSuccursales`, 
                `Polices`.`FKFicheClient` AS `FKFicheClient`, 
                `Polices`.`PoliceNum` AS `PoliceNum`, 
                0 AS `FKVie`, 
                0 AS `FKFaceHabi`, 
                0 AS `FKFaceAuto`, 
                0 AS `FKSin`, 
                _utf8 'FKPolice' AS `CurrentChamp`  
                FROM `Polices`  
                JOIN `Classes` ON (`Classes`.`PKClasse` = `Polices`.`FKClasse`)"";   
   
SET pRequete2 = ""SELECT  
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,2,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 0),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Sin ',_utf8 'Pol-', LPAD(`Sinistres`.`NoPolice`,2,_utf8 '0'),_utf8 '-',IFNULL(`DateDlk` (`Sinistres`.`SDateEff`, 1),'??'),_utf8 ' ',IFNULL(`Sinistres`.`Circonstances`,_utf8 '')) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 IFNULL(`Sinistres`.`FKCabinet`,0) AS `FKCabinet`, 
                 IFNULL(`Sinistres`.`FKSuccursales`,0) AS `FKSuccursales`, 
                 `Sinistres`.`FKFicheClient` AS `FKFicheClient`, 
                 `Sinistres`.`NoPolice` AS `PoliceNum`, 
                 0 as `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 `Sinistres`.`PKSinistre` AS `FKSin`, 
                 _utf8 'FKSin' AS `CurrentChamp`  
                 FROM `Sinistres`""; 
                  
SET pRequete3 = ""SELECT  
                 CAST(CONCAT(_utf8 'Pol-',LPAD(PV.`PKPoliceVie`,2,_utf8 'V'),_utf8 '-',CV.`DescCourtFR`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionFR`, 
                 CAST(CONCAT(_utf8 'Pol-',LPAD(PV.`PKPoliceVie`,2,_utf8 'V'),_utf8 '-',CV.`DescCourtEN`,_utf8 '-',PV.`NoPolice`) AS CHAR CHARSET utf8) AS `DescriptionEN`, 
                 PV.`FKCabinet` AS `FKCabinet`, 
                 PV.`FKSuccursales` AS `FKSuccursales`, 
                 PV.`FKFicheClient` AS `FKFicheClient`, 
                 PV.`PKPoliceVie` AS `PoliceNum`, 
                 1 AS `FKVie`, 
                 0 AS `FKFaceHabi`, 
                 0 AS `FKFaceAuto`, 
                 0 AS `FKSin`, 
                 _utf8 'FKPolice' AS `CurrentChamp` 
                 FROM `PoliceVie` AS PV 
                 JOIN `ClasseVie` AS CV ON (CV.`PKClasseVie` = PV.`FKClasse`)""; 
 
SET @pRequete = CONCAT(pRequete,"" "",pWhere,"" UNION "",pRequete2,"" "",pWhere, "" AND DlSequence <= -1 AND Actif <> 0"", "" UNION "",pRequete3,"" "",pWhere);      
PREPARE stmt FROM @pRequete;    
EXECUTE stmt;   
END"
        End With

        ' Stores the filled routine under this procedure name.
        AddToDictio("SP_V_ListEmplacementGestionMultimediaFicheClient", DRTab)

        ' The EN column receives the same French text as the FR column.
        UpdateRapportTable.UpdateTable("lstCheque", "Chèque Grand Livre", UpdateRapportCol.DescFR)
        UpdateRapportTable.UpdateTable("lstCheque", "Chèque Grand Livre", UpdateRapportCol.DescEN)
#End Region

    End Sub
End Module
