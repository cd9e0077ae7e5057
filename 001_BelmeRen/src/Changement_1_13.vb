' Applies a batch of schema, report-definition and routine upgrades to the application's database.
' Changement keeps the caller's routine dictionary in a module field and then runs every step
' once, in a fixed ascending order. Steps add stored procedures to that dictionary through
' AddToDictio, so the caller sees them once Changement returns. The Zenmelia part of the first
' step rewrites three reconciliation reports, adds and retypes Sinistres columns, and links
' duplicate claim copies to their original. It also registers a claims-report procedure, redefines
' the purchase journal source and backfills Operation.FKGenre. Schema and data work goes through
' the shared G_DBConnection, and report edits go through UpdateRapportTable.UpdateTable.
Partial Public Module Changement_1_13
    ''' <summary>
    ''' Holds the dictionary handed to Changement, which AddToDictio writes into. It must be
    ''' assigned before any step runs, and because it refers to the caller's own dictionary, entries
    ''' added here are visible to the caller.
    ''' </summary>
    Private dictioRoutine As Dictionary(Of String, mEvroren.Routine)

    ''' <summary>
    ''' The dictionary is stored first and the steps run after it, so AddToDictio never runs against
    ''' an unset field.
    ''' </summary>
    Public Sub Changement(ByRef dictRout As Dictionary(Of String, mEvroren.Routine))
        dictioRoutine = dictRout
        AppliquerChangements()
    End Sub
    ''' <summary>
    ''' Upsert: an existing key is overwritten. A later step that registers the same routine name
    ''' therefore replaces the earlier definition instead of hitting the duplicate-key error that
    ''' Add would raise.
    ''' </summary>
    Private Sub AddToDictio(ByRef KeyItem As String, ByRef ValueItem As Routine)
        If dictioRoutine.ContainsKey(KeyItem) Then dictioRoutine(KeyItem) = ValueItem Else dictioRoutine.Add(KeyItem, ValueItem)
    End Sub
    ''' <summary>
    ''' Steps run strictly in this order, each once per call. A later step may depend on columns or
    ''' data created by an earlier one, so new steps belong at the end of the sequence.
    ''' </summary>
    Private Sub AppliquerChangements()
        Changement_1_13_1()
        Changement_1_13_5()
        Changement_1_13_9()
        Changement_1_13_15()
        Changement_1_13_17()
        Changement_1_13_19()
        Changement_1_13_24()
        Changement_1_13_30()
        Changement_1_13_31()
        Changement_1_13_32()
        Changement_1_13_37()
        Changement_1_13_48()
        Changement_1_13_56()
        Changement_1_13_62()
        Changement_1_13_70()
    End Sub

#Region "1.13000 à 1.14000"
    ''' <summary>
    ''' The Zenmelia part runs to completion before the David part starts.
    ''' </summary>
    Private Sub Changement_1_13_1()
        ChangementZenmelia_1_13_1()
        ChangementDavid_1_13_1()
    End Sub
    ''' <summary>
    ''' Each report is updated through three calls keyed by report name: the select list, the WHERE
    ''' text and the HAVING text. The UpdateRapportCol value chooses which part is written.
    ''' </summary>
    Private Sub ChangementZenmelia_1_13_1()
        Dim req As String
        Dim rout As Routine
        Dim fieldName, fieldInfos, key As String
        Dim updatercol As UpdateRapportCol

        '=========================================================================================================
        '================================ INSERTION D'UN MODELE DE RAPPORT =======================================
        '=========================================================================================================
        fieldName = "conciliation"
        ' Payable adds miscellaneous fees (NULL read as 0), the tax only when the company's Tax is
        ' 'Assureur', and the gross amount, then subtracts the commission. For example, fees NULL,
        ' tax 9 with Tax 'Assureur', gross 100 and commission 15 give 0+9+100-15 = 94. FraisDivers
        ' itself has no IFNULL and can come out NULL.
        fieldInfos = "P.`NoPolice`, 
P.FKFicheClient,
O.FKLstCommissionPaye, 
O.PkOperation AS PKOper, 
LCP.DescFR AS LstCommPayeFR, 
LCP.DescEN AS LstCommPayeEN, 
LCP.Code AS LCP_Code,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
`G`.`DescCourtFR` AS `G_DescCourtFR`, 
`G`.`DescCourtEN` AS `G_DescCourtEN`, 
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, 
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, 
`O`.`DateEff`, 
`O`.`CommissionPaidDate`, 
(VMTF.MtFDCie) AS FraisDivers, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, 
`MontantBrut`, IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, 
`TauxComiComp`, 
`MontantComiComp`, 
IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, 
Ci.NomCourtFR, 
Ci.NomCourtEN"
        updatercol = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliation"
        ' Keeps invoice-grouped rows and drops operations coded 'DIV'. The Payable expression is
        ' repeated in full because WHERE cannot refer to a select-list alias, so rows with nothing
        ' payable are excluded.
        fieldInfos = "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` <> 0"
        updatercol = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliation"
        ' HAVING is overwritten as well, so no earlier HAVING text for this report survives the
        ' update.
        fieldInfos = ""
        updatercol = UpdateRapportCol.Having
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)

        fieldName = "conciliationAPaye"
        ' Same select list as the general reconciliation report; the three report variants differ
        ' only in their WHERE text.
        fieldInfos = "P.`NoPolice`, 
P.FKFicheClient,
O.FKLstCommissionPaye, 
O.PkOperation AS PKOper, 
LCP.DescFR AS LstCommPayeFR, 
LCP.DescEN AS LstCommPayeEN, 
LCP.Code AS LCP_Code,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
`G`.`DescCourtFR` AS `G_DescCourtFR`, 
`G`.`DescCourtEN` AS `G_DescCourtEN`, 
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, 
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, 
`O`.`DateEff`, 
`O`.`CommissionPaidDate`, 
(VMTF.MtFDCie) AS FraisDivers, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, 
`MontantBrut`, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, 
`TauxComiComp`, 
`MontantComiComp`, 
IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, 
Ci.NomCourtFR, 
Ci.NomCourtEN"
        updatercol = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliationAPaye"
        ' Unpaid variant: LCP.Code other than 'P', and DatePeriode no later than one month after
        ' the current time, so operations up to a month ahead are still listed.
        fieldInfos = "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code <> 'P' AND O.DatePeriode <= ADDDATE(NOW(), INTERVAL 1 MONTH) AND IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` <> 0"
        updatercol = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliationAPaye"
        fieldInfos = ""
        updatercol = UpdateRapportCol.Having
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)

        fieldName = "conciliationPaye"
        fieldInfos = "P.`NoPolice`, 
P.FKFicheClient,
O.FKLstCommissionPaye, 
O.PkOperation AS PKOper, 
LCP.DescFR AS LstCommPayeFR, 
LCP.DescEN AS LstCommPayeEN, 
LCP.Code AS LCP_Code,
TRIM(CONCAT(`Ass`.`Prenom`, ' ', `Ass`.`Nom`)) AS `Cli_NomComplet`,
TRIM(CONCAT(`Ass`.`Nom`, ' ',`Ass`.`Prenom`)) AS `Cli_NomCompletInvert`, 
Cl.DescCourtFR AS Cl_DescCourtFR, 
Cl.DescCourtEN AS Cl_DescCourtEN, 
`G`.`DescCourtFR` AS `G_DescCourtFR`, 
`G`.`DescCourtEN` AS `G_DescCourtEN`, 
`LCSC`.`GroupeDescFR` AS `LCSC_GroupeDescFR`, 
`LCSC`.`GroupeDescEN` AS `LCSC_GroupeDescEN`, 
`O`.`DateEff`, 
`O`.`CommissionPaidDate`, 
(VMTF.MtFDCie) AS FraisDivers, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) AS TPA, 
`MontantBrut`, 
IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) + `MontantBrut` AS MontantTotal, 
`TauxComiComp`, 
`MontantComiComp`, 
IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` AS Payable, 
Ci.NomCourtFR, 
Ci.NomCourtEN"
        updatercol = UpdateRapportCol.SelectColumns
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliationPaye"
        ' Paid variant: the general filter plus LCP.Code = 'P', the exact complement of the unpaid
        ' variant's code test, without any date limit.
        fieldInfos = "LCSC.`GroupFacture` = 1 AND O.Code <> 'DIV' AND LCP.Code = 'P' AND IFNULL((VMTF.MtFDCie),0)+IF(Ci.`Tax`='Assureur', `MontantTaxe`, 0 ) +`MontantBrut`-`MontantComiComp` <> 0"
        updatercol = UpdateRapportCol.Where
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)
        fieldName = "conciliationPaye"
        fieldInfos = ""
        updatercol = UpdateRapportCol.Having
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)

        '=========================================================================================================
        '================================= AJOUT D'UN CHAMPS DANS UNE TABLE ======================================
        '=========================================================================================================
        mEvroren.G_DBConnection.AddColumnToTable("Sinistres", "FKSinistreOriginal",
                                                "ALTER TABLE `Sinistres` " &
                                                 "ADD COLUMN `FKSinistreOriginal` INT(11) NULL;",
                                                 True, "DATABASE()")

        '=========================================================================================================
        '================================= MODIFICATION D'UN CHAMPS DANS UNE TABLE ======================================
        '=========================================================================================================
        mEvroren.G_DBConnection.AlterColumnToTable("Sinistres", "Montant",
                                                    "DECIMAL(13,2)",
                                                    "ALTER TABLE `Sinistres`   " & vbCrLf &
                                                    "  CHANGE `BI` `BI` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `PD` `PD` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Acc` `Acc` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Col` `Col` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `OPD` `OPD` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Bat` `Bat` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Interrupt` `Interrupt` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Autre` `Autre` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `EqCont` `EqCont` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `RespCiv` `RespCiv` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Montant` `Montant` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Frais` `Frais` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Reserve` `Reserve` DECIMAL(13,2) DEFAULT 0  NULL," & vbCrLf &
                                                    "  CHANGE `Recouvre` `Recouvre` INT(11) DEFAULT 0  NULL;", False)

        '=========================================================================================================
        '================================ CONFIGURATION DES PROCEDURES ===========================================
        '=========================================================================================================
        req = "UPDATE Sinistres AS S
JOIN (SELECT COUNT(*) AS NbCopy, TRIM(CieRef) AS CieRefTrimmed, GROUP_CONCAT(DISTINCT FKFicheClient), GROUP_CONCAT(DISTINCT PKSinistre) AS SinistreList, MIN(PKSinistre) AS PKSinOri, CieRef, SDateEff, APCV, CodeDetails, UpdateDate
FROM Sinistres 
WHERE TRIM(IFNULL(CieRef,'')) <> ''
 AND DLSequence < 0
GROUP BY CieRef, SDateEff, APCV, CodeDetails, UpdateDate
HAVING NbCopy > 1 ) AS C
ON FIND_IN_SET(S.PKSinistre, C.SinistreList)
SET S.FKSinistreOriginal = C.PKSinOri;

UPDATE Sinistres SET FKSinistreOriginal = PKSinistre
WHERE FKSinistreOriginal IS NULL;

-- Copie de la table Sinistres avant
CREATE TABLE Sinistres_BU_2016 AS SELECT * FROM Sinistres;

UPDATE Sinistres AS S
JOIN Sinistres AS S2
  ON S2.PKSinistre = S.FKSinistreOriginal
JOIN Polices AS P
  ON P.FKFicheClient = S2.FKFicheClient
  AND P.Policenum = S2.NoPolice
JOIN CieDetails AS CD
  ON CD.PKCieDetail = P.FKCie
SET S.cie = CD.Code
WHERE S.Cie IS NULL;

UPDATE Sinistres AS S
JOIN Sinistres AS S2
  ON S2.PKSinistre = S.FKSinistreOriginal
JOIN Polices AS P
  ON P.FKFicheClient = S2.FKFicheClient
  AND P.Policenum = S2.NoPolice
JOIN CieDetails AS CD
  ON CD.PKCieDetail = P.FKCie
SET S.Cie = CD.Code
WHERE CD.Code <> IFNULL(S.Cie,'') AND S.Cie = '.';

UPDATE Sinistres AS S
JOIN CieDetails AS CD
  ON CD.Code = S.Cie
  AND CD.FKSuccursale = S.FKSuccursales
  AND CD.`FKMode` = 1
SET S.CieName = CD.NomLongFR
WHERE IFNULL(S.CieName,'') <> CD.NomLongFR;

SELECT PKSinistre, FKSinistreOriginal FROM Sinistres;"

        ' The linking script is appended after this ALTER and sent in the same call; it relies on
        ' FKSinistreOriginal added above. Rows with a non-blank CieRef and negative DLSequence
        ' that share CieRef, SDateEff, APCV, CodeDetails and UpdateDate are treated as copies. For
        ' PKs 10, 14 and 22, GROUP_CONCAT gives '10,14,22', FIND_IN_SET matches all three and each
        ' gets MIN = 10. Every other row then points to itself, so no row stays NULL. Cie is
        ' filled from the original claim's policy after the backup, and CieName then comes from
        ' mode-1 company details.
        mEvroren.G_DBConnection.AlterColumnToTable("Sinistres", "CieName",
                                                        "VARCHAR(200)",
                                                        "ALTER TABLE `Sinistres` " &
                                                        "CHANGE `CieName` `CieName` VARCHAR(200) " &
                                                        "CHARSET utf8 " &
                                                        "COLLATE utf8_unicode_ci NULL;" & req, False)

        ' On every call the procedure truncates and refills the temporary SinistresGrouper table,
        ' pairing each original claim with its highest PKSinistre. The truncate is needed because
        ' CREATE TEMPORARY TABLE IF NOT EXISTS keeps the table and its rows for the rest of the
        ' connection.
        key = "SP_V_SinistresRapport"
        rout.ChangeTab = False
        rout.RoutineType = e_RoutineType.StoredProc
        ' The procedure prepends only "Select " and joins the parts with spaces. pWhere, pGroup
        ' and pOrder must therefore carry their own WHERE, GROUP BY and ORDER BY keywords or be
        ' blank. Because MySQL CONCAT returns NULL when any argument is NULL, a NULL parameter
        ' leaves no statement to prepare.
        rout.RoutineVariables = "(pWhere TEXT,pOrder TEXT,pChamps TEXT,pGroup TEXT)"
        ' Doubled quotes in the VB literal become the double-quoted MySQL strings of the body.
        ' When pChamps trims to empty, the default column list is used. Its TotalDebourse is
        ' Montant minus Recouvre with NULL read as 0, so 500.00 with no recovery gives 500.00.
        ' SinistresGrouper is left-joined as SO, which lets caller-supplied clauses refer to SO
        ' columns.
        rout.RoutineDefinition = "BEGIN
DECLARE pRequete TEXT; 
DECLARE pChampsDefault TEXT; 

CREATE TEMPORARY TABLE IF NOT EXISTS `SinistresGrouper`(  
  `FKSinistreOriginal` INT(11) NOT NULL,
  `FKSinistreMax` INT(11),
  PRIMARY KEY (`FKSinistreOriginal`),
  INDEX (`FKSinistreMax`)
) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;

TRUNCATE SinistresGrouper;

INSERT INTO SinistresGrouper (SELECT FKSinistreOriginal, 
				MAX(PKSinistre) AS FKSinistreMax
				FROM Sinistres 
				WHERE FKSinistreOriginal IS NOT NULL 
				GROUP BY FKSinistreOriginal);

SET pChampsDefault =""PKSinistre,
			Sinistres.FKFicheClient AS NoClient, 
			IF(Sinistres.ParAgence <> 0, 'Oui', 'Non') AS ParAgenceFR, 
			IF(Sinistres.ParAgence <> 0, 'Yes', 'No') AS ParAgenceEN, 
			IF(Sinistres.Ferme <> 0, 'Oui', 'Non') AS FermeFR, 
			IF(Sinistres.Ferme <> 0, 'Yes', 'No') AS FermeEN, 
			Assure,
			Sinistres.NoPolice,
			Classes.Classe,
			Sinistres.CieName,
			SDateEff,
			Details,
			Reserve,
			Recouvre,
			Sinistres.Montant,
			Polices.NoPolice AS P_NoPolice,
			Sinistres.CieRef,
			Sinistres.Montant - IFNULL(Sinistres.Recouvre,0.00) AS TotalDebourse"";
			
SET pRequete = ""FROM Sinistres 
		LEFT JOIN Succursales 
		  ON Sinistres.FKSuccursales = Succursales.ID 
		LEFT JOIN Polices 
		  ON Polices.PoliceNum = Sinistres.NoPolice AND Polices.FKFicheClient = Sinistres.FKFicheClient 
		LEFT JOIN Classes 
		  ON Polices.FKClasse = Classes.PKClasse 
		LEFT JOIN CieDetails AS CD 
		  ON CD.Code = Sinistres.Cie 
		  AND CD.FKSuccursale = Sinistres.FKSuccursales 
		  AND CD.FKMode = Polices.FKMode
		LEFT JOIN SinistresGrouper AS SO
		  ON SO.FKSinistreOriginal = Sinistres.FKSinistreOriginal"";

	IF TRIM(pChamps) = """" THEN SET @pRequete = CONCAT(""Select "",pChampsDefault,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
	ELSE SET @pRequete = CONCAT(""Select "",pChamps,"" "",pRequete,"" "",pWhere,"" "",pGroup,"" "",pOrder); 
	END IF; 	

	PREPARE stmt FROM @pRequete; 
	EXECUTE stmt; 
END"
        ' Stored under SP_V_SinistresRapport in the caller's dictionary, replacing any entry of
        ' that name.
        AddToDictio(key, rout)

        fieldName = "JournalAchat"
        ' Source text beginning after FROM. The first part keeps operations tied to a paid
        ' invoice, grouped to one row per GLInvoice. After UNION ALL, a second SELECT of 12
        ' columns lists the individual legs, and the first part's select list must match it in
        ' count and order. {0} and {1} each appear several times, so whatever replaces them must
        ' be valid in every position. {0} always stands where GO is a GLOperation row.
        fieldInfos = "GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`
LEFT JOIN GLOperation AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
WHERE GO.FKGLInvoicePay IS NOT NULL AND {1}
AND {0}
  GROUP BY GI.PKGLInvoice  
UNION ALL
SELECT '' AS DatePeriode, '' AS NoReference, GO.EntreeJournal AS Ref, GT.PKGLTransaction AS NoTransaction, GC.`Code`, GC.`Name`, IF(GO.FKCodeSource = 0,GO.Amount,0), IF(GO.FKCodeSource <> 0,GO.Amount,0), GO.FKCodeSource, GO.FKCodeDestination, GI.PKGLInvoice, 0
FROM GLInvoice AS GI 
LEFT JOIN GLTransaction AS GT 
  ON GT.`FKGLInvoice` = GI.`PKGLInvoice`  
JOIN  (
SELECT GO.FKGLTransaction, GO.FKCodeSource, 0 AS FKCodeDestination, GO.Amount, GO.DateOperation, GO.DateEffective, GO.DatePeriode, G.FKGLInvoicePay, GO.NoReference, GO.EntreeJournal
FROM GLOperation AS GO
JOIN GLOperation AS G
	  ON G.FKGLTransaction = GO.FKGLTransaction
	  AND G.HisContreEcriture
WHERE IFNULL(GO.FKCodeSource,0) <> 0
  AND {0} AND G.FKGLInvoicePay IS NOT NULL
UNION ALL
SELECT GO.FKGLTransaction, 0 AS FKCodeSource, GO.FKCodeDestination, GO.Amount, GO.DateOperation, GO.DateEffective, GO.DatePeriode, G.FKGLInvoicePay, GO.NoReference, GO.EntreeJournal
FROM GLOperation AS GO
JOIN GLOperation AS G
	  ON G.FKGLTransaction = GO.FKGLTransaction
	  AND G.HisContreEcriture
WHERE IFNULL(GO.FKCodeDestination,0) <> 0
  AND {0} AND G.FKGLInvoicePay IS NOT NULL  
)AS GO
  ON GO.`FKGLTransaction` = GT.`PKGLTransaction`
LEFT JOIN GLCode AS GC
  ON IF(GO.`FKCodeSource` = 0, GO.FKCOdeDestination, GO.FKCodeSource) = GC.`PKGLCode`
WHERE GO.FKGLInvoicePay IS NOT NULL AND {1}"
        ' The inner UNION ALL turns each qualifying operation into a source row and a destination
        ' row, each with the other code zeroed. The outer select puts the amount in the first
        ' amount column for destination legs and the second for source legs. GLCode is joined on
        ' whichever code is nonzero. For example, source 5, destination 8 and amount 200 yield
        ' (0,200) under code 5 and (200,0) under code 8.
        updatercol = UpdateRapportCol.Tables
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)

        fieldName = "JournalAchat"
        ' GO.DatePeriode works as the period column in both halves because each half defines GO,
        ' and the inner union carries DatePeriode through.
        fieldInfos = "GO.DatePeriode"
        updatercol = UpdateRapportCol.ChampDatePerName
        UpdateRapportTable.UpdateTable(fieldName, fieldInfos, updatercol)

        ' Backfills the genre of operations from their matching policy. Only NULL values are
        ' written, so rows already set are untouched and rows with no matching policy stay NULL.
        mEvroren.G_DBConnection.ExecuteNonQueryDistant("UPDATE Operation AS O
JOIN Polices AS P
  ON P.FKFicheClient = O.FKClient
  AND P.PoliceNum = O.FkPolice
SET O.FKGenre = P.FKGenre
WHERE O.FKGenre IS NULL;")
    End Sub
#End Region


End Module
