Imports System.Data.SqlServerCe
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports FonctionCSharp
Imports MySql.Data.MySqlClient

Partial Public Module Changement_1_09
    ''' <summary>
    ''' Keeps the payable_producteur report definition in the Rapports table in step with the
    ''' commission formula. If the stored SelectColumns differs from the literal below, both
    ''' SelectColumns and FooterSum are overwritten in one update. The test compares against that
    ''' literal and not against the new text. So a row that already holds the new text is written
    ''' again with the same values, and rerunning this step changes nothing further.
    ''' </summary>
    Private Sub ChangementMaxime_1_9_113()
        ' The rewrite runs whenever the stored text is not exactly this string. The comparison is
        ' exact, so every space and line break inside the literal counts.
        If G_DBConnection.GetDataScalar("SELECT SelectColumns FROM Rapports WHERE Ident = 'payable_producteur'") <> "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
CAST(O.MontantBrut * ROUND(((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0)),3) / 100.0 AS DECIMAL (12, 2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
CAST(O.MontantBrut * (((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100)) * (PP.PartPaye / 100)) / 100) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS DECIMAL (12, 2)) AS Payable" Then
            ' The keys are Rapports column names and the values are their new texts. Both go into
            ' the same Update call, so the two columns change together. Row Payable is Commission
            ' plus the group's FD sum plus Hon. Hon takes the amount of the first of Hon1, Hon2
            ' and Hon3 whose type is 2, or 0 if none is. For example, with Commission 75.00, FD 10
            ' and Hon2Type 2 with Hon2Montant 20 (Hon1Type not 2), Payable is 105.00.
            Dim Dictio As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ' When TauxComiComp equals MontantComiComp, MontantComiComp is taken as the company
            ' commission amount. Otherwise it is MontantBrut times the rate (NewTauxComiComp if
            ' set) over 100. That amount is scaled by the producer and paid-share percents and
            ' rounded to 2 places. For example, 1000 at 15% with 50% producer and 100% share gives
            ' 150 * 0.5 * 1 = 75.00.
            Dictio.Add("SelectColumns", "O.FKClient AS FKFicheClient,
TRIM(CONCAT(Cli.Prenom, ' ', Cli.Nom)) AS Cli_NomComplet,
TRIM(CONCAT(Cli.Nom, ' ', Cli.Prenom)) AS Cli_NomCompletInvert,
CONCAT(Prod.Prenom, ' ', Prod.Nom) AS Prod_NomComplet,
Ci.NomCourtFR AS Ci_NomCourtFR,
Ci.NomCourtEN AS Ci_NomCourtEN,
O.NoIARD,
O.FkPolice,
O.NumOperation,
Cl.DescCourtFR AS Cl_DescCourtFR,
Cl.DescCourtEN AS Cl_DescCourtEN,
LCSC.GroupeDescFR AS LCSC_GroupeDescFR,
LCSC.GroupeDescEN AS LCSC_GroupeDescEN,
O.DateOp,
O.DateEff,
O.MontantBrut,
IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) AS TauxComiComp,
O.TauxComiProd,
PP.PartPaye,
ROUND((IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) * (O.TauxComiProd / 100.0)) * (PP.PartPaye / 100.0),3) AS TauxResultant,
ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))) AS Hon,
ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2) + (SUM(IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Payable")
            ' The aliases mirror SelectColumns in the same order, with blanks where no total
            ' applies. Keep both texts in step when either is edited.
            Dictio.Add("FooterSum", "'' AS FKFicheClient,
'' AS Cli_NomComplet,
'' AS Cli_NomCompletInvert,
'' AS Prod_NomComplet,
'' AS Ci_NomCourtFR,
'' AS Ci_NomCourtEN,
'' AS NoIARD,
'' AS FkPolice,
'' AS NumOperation,
'' AS Cl_DescCourtFR,
'' AS Cl_DescCourtEN,
'' AS LCSC_GroupeDescFR,
'' AS LCSC_GroupeDescEN,
'' AS DateOp,
'' AS DateEff,
SUM(O.MontantBrut) AS MontantBrut,
'' AS TauxComiComp,
'' AS TauxComiProd,
'' AS PartPaye,
'' AS TauxResultant,
SUM(ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2)) AS Commission,
SUM(IFNULL(F.Montant, 0)) AS FD,
SUM(IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0)))) AS Hon,
SUM(ROUND(IF(O.TauxComiComp = O.MontantComiComp,O.MontantComiComp, O.MontantBrut * IFNULL(O.NewTauxComiComp,O.`TauxComiComp`) / 100.0) * (O.TauxComiProd / 100.0) * (PP.PartPaye / 100.0) ,2) + ((IFNULL(F.Montant, 0))) + (IF(O.Hon1Type = 2,IFNULL(O.Hon1Montant, 0),IF(O.Hon2Type = 2,IFNULL(O.Hon2Montant, 0),IF(O.Hon3Type = 2,IFNULL(O.Hon3Montant, 0),0))))) AS Payable")
            ' The WHERE text matches the filter in the SELECT above, so the row that was checked
            ' is the row that gets updated. Change both strings together if the report Ident ever
            ' changes.
            G_DBConnection.Update("Rapports", Dictio, "Ident = 'payable_producteur'", False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the new-user stored procedure as a Routine object and hands it to AddToDictio. It
    ''' runs no SQL itself, so the procedure reaches the database only through whatever later uses
    ''' the registered entries.
    ''' </summary>
    Private Sub ChangementStoredProc_1_9_113()
        Dim Routine As Routine = New Routine()
        ' ChangeTab is set to False here. The rest of the file does not show what it controls, so
        ' keep the value unless that behaviour is checked.
        Routine.ChangeTab = False
        ' The definition below is a MySQL procedure body written as BEGIN ... END, so RoutineType
        ' must stay StoredProc for it to be handled as a procedure.
        Routine.RoutineType = e_RoutineType.StoredProc
        ' vFKCabinet limits every insert to the rows of V_P_ListcabinetSuccModule for that
        ' cabinet. vFKEmployer is the user being set up. vNom is written only into
        ' DroitProducteurs.Nom. The INNER JOIN with CommissionTypes has no ON clause, so MySQL
        ' treats it as a cross join. For example, 2 branch-module rows and 3 commission types give
        ' 6 Commissions rows, each with Taux 0. In CommissionPayableProducteurs the user is set to
        ' pay themself 100 percent. DroitProducteursRegroupement makes the user a child of each
        ' distinct negative FKEmployer found in DroitProducteurs for the cabinet.
        ' DroitRapportModule gets one row for every report in Rapports.
        Routine.RoutineVariables = "(vFKCabinet INT,vFKEmployer INT,vNom VARCHAR(200))"
        ' Every existing row for this user is deleted first, so calling the procedure again
        ' replaces the rights and commissions rather than duplicating them.
        Routine.RoutineDefinition = "BEGIN

DELETE FROM `Commissions` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionsHistory` WHERE FKEmployer = vFKEmployer;
DELETE FROM `CommissionPayableProducteurs` WHERE FKProducteur = vFKEmployer;
DELETE FROM `DroitAdministrateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitRapport` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitUtilisateurs` WHERE FKEmployer = vFKEmployer;
DELETE FROM `DroitProducteursRegroupement` WHERE `FkEnfant` = vFKEmployer;
DELETE FROM `DroitRapportModule` WHERE `FKEmployer` = vFKEmployer;

INSERT INTO `Commissions` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionsHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKType`,`Taux`,`TypeUser`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,CT.`PKTypeCommission`,0,'Producteur' FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `CommissionPayableProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKProducteur`,`FKEmployerPaye`,`PartPaye`,`TypeUser`, `TypeProd`, `FKTypeCommission`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,vFKEmployer,100,'Producteur', 1, CT.PKTypeCommission FROM `V_P_ListcabinetSuccModule` VLCSM INNER JOIN `CommissionTypes` CT WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitAdministrateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);

SET @vCode = (SELECT `CodeUtil` FROM Employers WHERE PKEmployer = vFKEmployer);
INSERT INTO `DroitProducteurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`,`FKTypeProduction`,`Nom`,`Code`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer,1,vNom,@vCode  FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitRapport` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitUtilisateurs` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKEmployer`)(SELECT vFKCabinet,VLCSM.Succ,VLCSM.Mod,vFKEmployer FROM `V_P_ListcabinetSuccModule` VLCSM WHERE VLCSM.Cab = vFKCabinet);
INSERT INTO `DroitProducteursRegroupement` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitProducteursRegroupementHistory` (`FKCabinet`,`FKSuccursale`,`FKModule`,`FKParent`,`FkEnfant`,`Actif`) (SELECT vFKCabinet,0,0,FKemployer,vFKEmployer,0  FROM (SELECT DISTINCT(`FKEmployer`) FROM `DroitProducteurs` DP WHERE DP.FKEmployer < 0 AND DP.FKCabinet = vFKCabinet ) AS FKemployer);
INSERT INTO `DroitRapportModule` (`FKRapport`,`FKEmployer`) (SELECT `PKRapport`, vFKEmployer FROM Rapports);
END"
        ' The procedure is registered under this name. Callers refer to it as SP_NewUserInserted.
        AddToDictio("SP_NewUserInserted",Routine)
    End Sub

    ''' <summary>
    ''' Version 1.9.124 has a single step, and this method only delegates to it.
    ''' </summary>
    Private Sub Changements_1_9_124()
        ChangementDavid_1_9_124()
    End Sub

    ''' <summary>
    ''' Each call passes the table, the column, the target type and a complete ALTER statement. The
    ''' statement uses CHANGE with the same old and new name, so only the column definition changes
    ''' and the column is not renamed.
    ''' </summary>
    Private Sub ChangementDavid_1_9_124()
        ' All three agent code columns get the same 250-character utf8 definition.
        G_DBConnection.AlterColumnToTable("CieDetails", "CodeAgent", "varchar(250)", "alter table `CieDetails` change `CodeAgent` `CodeAgent` varchar(250) character set utf8 collate utf8_unicode_ci NULL  comment 'Code d\'agence pour le download';", False)
        ' Unlike CieDetails, the AutoProp and HabiProp columns also get a default of ' -'. The \'
        ' inside the CieDetails comment text is MySQL's escape for a quote within a quoted string,
        ' and it must stay escaped for that statement to parse.
        G_DBConnection.AlterColumnToTable("AutoProp", "AgtCode", "varchar(250)", "alter table `AutoProp` change `AgtCode` `AgtCode` varchar(250) character set utf8 collate utf8_unicode_ci default ' -' NULL  comment 'vide';", False)
        G_DBConnection.AlterColumnToTable("HabiProp", "AgtCode", "varchar(250)", "alter table `HabiProp` change `AgtCode` `AgtCode` varchar(250) character set utf8 collate utf8_unicode_ci default ' -' NULL  comment 'vide';", False)
    End Sub

    ''' <summary>
    ''' The two steps run in a fixed order, and an exception in the first stops the second from
    ''' running.
    ''' </summary>
    Private Sub Changements_1_9_125()
        ChangementDavid_1_9_125()
        ChangementZenmelia_1_9_125()
    End Sub

    ''' <summary>
    ''' The SQL string holds two statements separated by a semicolon: it adds a tinyint(1) flag
    ''' column that defaults to 0, then sets every row to 0. The column name appears both as an
    ''' argument and inside the SQL text, so the two must match.
    ''' </summary>
    Private Sub ChangementDavid_1_9_125()
        ' The explicit UPDATE sets 0 on rows that already exist as well as relying on the column
        ' default.
        G_DBConnection.AddColumnToTable("Cabinets", "DistributionFinanceAutomatiqueCommeVieuxEvroren", "alter table `Cabinets` add column `DistributionFinanceAutomatiqueCommeVieuxEvroren` tinyint(1) DEFAULT '0' NULL COMMENT 'DistributionFinanceAutomatiqueCommeVieuxEvroren';UPDATE Cabinets SET DistributionFinanceAutomatiqueCommeVieuxEvroren=0;", True, "DATABASE()")
    End Sub
End Module
