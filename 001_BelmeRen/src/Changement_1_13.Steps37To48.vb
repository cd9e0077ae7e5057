' Database updates for version 1.13: step 37 rewrites the saved select list of the PlacementAppel
' report and the grouping of the nsf report through UpdateRapportTable, then seeds the OCCC codes;
' step 48 runs two further update routines in turn.
Imports System.Data.SqlClient
Imports BelmeRen.mEvroren

Partial Public Module Changement_1_13

#Region "Changements"

  Private Sub ChangementDavid_1_13_37()

    Dim Table As String = "PlacementAppel"
    ' A call counts as 'Sortant' when Calling matches the called extension or Called, and Numereau
    ' then shows Called instead of Calling; CallerID is blanked when Calling equals the extension.
    Dim Colonne As String = "DISTINCT TRIM(CONCAT(TRIM(IFNULL(E.`Prenom`,'')),' ',TRIM(IFNULL(E.`Nom`,'')))) AS NomEmployer,  
CAST(B2.`StartTime` AS CHAR CHARACTER SET utf8) AS StartTime,  
CAST(B2.`EndTime` AS CHAR CHARACTER SET utf8) AS EndTime, 
B2.`UniqueID`,  
IF(B2.Calling = B2.CalledExtension OR Calling = Called, 'Sortant', 'Entrant') AS TypeDappel,  
IF(Calling = B2.CalledExtension OR Calling = Called, Called, Calling) AS Numereau,  
IF(Calling = B2.CalledExtension, '',CallerID) AS CallerID, 
B2.FKFicheClient, 
B2.FKPolice, 
TRIM(CONCAT(TRIM(IFNULL(ET.`Prenom`,'')),' ',TRIM(IFNULL(ET.`Nom`,'')))) AS NomEmployerTransfere, 
B2.Raison"

    UpdateRapportTable.UpdateTable(Table, Colonne, UpdateRapportCol.SelectColumns)

    Table = "nsf"
    Colonne = "Group By O.NumOperation"
    UpdateRapportTable.UpdateTable(Table, Colonne, UpdateRapportCol.GroupBy)

    ' The count guard inserts both OCCC rows only when the group is absent, so a rerun adds no
    ' duplicates.
    If G_DBConnection.GetDataScalar("SELECT COUNT(*) FROM `EvrorenPublic`.`CodeNonCSIO` WHERE `Groupe`='OCCC';", 1) = 0 Then
      G_DBConnection.ExecuteNonQueryDistant("INSERT INTO `EvrorenPublic`.`CodeNonCSIO` (`Groupe`,`Code`,`DescFR`,`DescEN`,`UpdateDate`) 
VALUES 
  ('OCCC','-1','Bureaux d’affaires','Business office',NOW()), 
  ('OCCC','-2','Maison Modèle','Model House',NOW());")

    End If

  End Sub

#End Region

#Region "Mise à jour de la DB"

  Private Sub Changement_1_13_48()

    ChangementZenmelia_1_13_48()
    ChangementIxmelix_1_13_48()

  End Sub

#End Region

End Module
