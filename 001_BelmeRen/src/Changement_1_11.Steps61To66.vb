' Database migration steps for versions 1.11.61 and 1.11.66. They run against the connected MySQL
' database through two kinds of calls: `G_DBConnection` helpers, which are given literal DDL or
' DML to add, create or alter tables and columns, and `UpdateRapportTable.UpdateTable`, which
' stores a new setting for a named report. `Changement_1_11_66` runs the Maxime step first, then
' the David step.
Imports MySql.Data.MySqlClient
Imports Updates

Partial Public Module Changement_1_11
#Region "Version 1.11.61"
    Private Sub ChangementMaxime_1_11_61()
        ' The column is created with DEFAULT 1, so existing supplier rows get type 1.
        mEvroren.G_DBConnection.AddColumnToTable("GLFournisseurClient", "FKGLTypeFournisseur", "ALTER TABLE `GLFournisseurClient` ADD COLUMN `FKGLTypeFournisseur` INT(11) DEFAULT 1 NULL AFTER `FKGLGestion`;", True, "DATABASE()")
        mEvroren.G_DBConnection.CreateTableWhitSql("GLTypeFournisseur", "CREATE TABLE `GLTypeFournisseur`(`PKGLTypeFournisseur` INT(11) NOT NULL AUTO_INCREMENT, `DescFR` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci, `DescEN` VARCHAR(100) CHARSET utf8 COLLATE utf8_unicode_ci, `IsFederal` TINYINT(1) DEFAULT 0, `IsProvincial` TINYINT(1) DEFAULT 0, PRIMARY KEY (`PKGLTypeFournisseur`)) ENGINE=INNODB CHARSET=utf8 COLLATE=utf8_unicode_ci;", "0", "DATABASE()")

        ' This is a format template. `{0}` takes a list of `GLCode` keys, and `{1}` and `{2}` take
        ' extra conditions for the source half and the destination half. Only the source half
        ' limits rows to transaction type 3. UNION ALL keeps duplicates, so an operation whose
        ' source and destination both match appears twice, each time with the other side's key set
        ' to 0.
        Const SelectSom As String = "(SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, GO.`FKCodeSource`, 0 AS FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeSource`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GT.FKGLTransactionType = 3 AND GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {1}
UNION ALL
SELECT GO.`PKGLOperation`, GC.`Code`, GC.`Name`, 0 AS `FKCodeSource`, GO.FKCodeDestination, GO.`Amount`, GO.`FKPourEntity` FROM GLOperation AS GO
JOIN GLCode AS GC
  ON GC.`PKGLCode` = GO.`FKCodeDestination`
JOIN GLTransaction AS GT
  ON GT.`PKGLTransaction` = GO.`FKGLTransaction`
WHERE GC.`PKGLCode` IN ({0}) AND GO.`Amount` <> 0 AND {2}) AS GI"
        ' All three payment reports store the same unfilled template as their table clause.
        UpdateRapportTable.UpdateTable("SomVersement", SelectSom, UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("SomVersementFed", SelectSom, UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("SomVersementProv", SelectSom, UpdateRapportCol.Tables)

        ' One statement renames `NoEmployeur` to `NoProv` and adds `NoFed` after it.
        mEvroren.G_DBConnection.AddColumnToTable("GLGestion", "NoProv", "ALTER TABLE `GLGestion` CHANGE `NoEmployeur` `NoProv` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci NULL, ADD COLUMN `NoFed` VARCHAR(40) CHARSET utf8 COLLATE utf8_unicode_ci NULL AFTER `NoProv`;", True, "DATABASE()")

        ' Besides adding the new right, the statement also redefines two existing columns.
        mEvroren.G_DBConnection.AddColumnToTable("DroitAdministrateurs", "D_Gestion--ChangeRelIndividu", "ALTER TABLE `DroitAdministrateurs` CHANGE `D_Gestion--Modifier_Quick_Message` `D_Gestion--Modifier_Quick_Message` TINYINT(1) DEFAULT 0 NOT NULL, ADD COLUMN `D_Gestion--ChangeRelIndividu` TINYINT(1) DEFAULT 0 NULL AFTER `D_Gestion--Emetteur`, CHANGE `Actif` `Actif` TINYINT(1) DEFAULT 0 NULL;", True, "DATABASE()")
    End Sub

    Private Sub ChangementDavid_1_11_61()
        UpdateRapportTable.UpdateTable("MoisAnnee", "Operation AS O 
LEFT JOIN LstCodeSousCodes AS LCSC 
  ON LCSC.PKCodeSousCode = O.FKCodeSousCode 
LEFT JOIN FicheClient AS FC 
  ON FC.PKFicheClient = O.FKClient", UpdateRapportCol.Tables)

        UpdateRapportTable.UpdateTable("MoisAnnee", "Producteur,Assureur,Module,Succursale", UpdateRapportCol.UI)

        UpdateRapportTable.UpdateTable("MoisAnnee", "FC.FKModule", UpdateRapportCol.ChampModuleName)

    End Sub
#End Region
#Region "Version 1.11.66"
    Private Sub Changement_1_11_66()
        ChangementMaxime_1_11_66()
        ChangementDavid_1_11_66()
    End Sub

    Private Sub ChangementDavid_1_11_66()
        ' The update only fills `CodeIBM` when it is null or empty, so rerunning it leaves an
        ' existing code untouched.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Cies SET CodeIBM='IBM450PRMUTU' WHERE NomLongFR = 'Promutuel Deux-Montagnes (code preféré DEUX)' and  (isnull(CodeIBM) or  CodeIBM='');")
        ' Both the French and English message columns are widened to 1000 characters together.
        G_DBConnection.AlterColumnToTable("QuickMessage", "MessageFR", "VARCHAR(1000)", "ALTER TABLE `QuickMessage` CHANGE `MessageFR` `MessageFR` VARCHAR(1000) CHARSET utf8 COLLATE utf8_unicode_ci NULL, CHANGE `MessageEN` `MessageEN` VARCHAR(1000) CHARSET utf8 COLLATE utf8_unicode_ci NULL;", False)
    End Sub
#End Region
End Module
