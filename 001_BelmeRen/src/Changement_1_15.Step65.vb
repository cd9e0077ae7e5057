' Applies one numbered update step: runs two groups of changes, then stores 78 in
' Licences.SubUpdate on the remote database. The second group rewrites the "Orphen" report's
' selected columns, FROM/WHERE clause, UI filters and producer field. It also adds a Succursales
' column and sets FullCommeNet to 0 for download configs of two company codes.
Imports BelmeRen.G_Donnees
Imports System.Text.RegularExpressions
Imports FonctionC

Partial Public Module Changement_1_15

    Private Sub Changement_1_15_65()
        ChangementMaxime_1_15_65()
        ChangementDavid_1_15_65()
        ' Runs only after both change groups return, because an exception in either would skip
        ' this line.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE Licences SET SubUpdate = 78;")
    End Sub

    Private Sub ChangementDavid_1_15_65()
        ' Auto and Habi are 0/1 flags for a class 1 or class 3 policy that is either not status 6
        ' or effective within the last six months. The Nb...Prop sums count the remaining status-6
        ' policies of each class.
        UpdateRapportTable.UpdateTable("Orphen", "P.FKFicheClient,  
C.Nom,  
C.Prenom,  
GROUP_CONCAT(DISTINCT DATE_FORMAT(P.DateEcheance,'%M') ORDER BY MONTH(P.DateEcheance)) AS MoisEcheance, 
MIN(P.DateEcheance) AS MinDateEch, 
TRIM(CONCAT(E.`Prenom`, ' ', E.nom)) AS Producteur, 
P.FKStatusPolice, 
MAX(IF(P.FKClasse = 1 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS Auto,  
MAX(IF(P.FKClasse = 3 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS Habi,  
SUM(IF(P.FKClasse = 1 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbAuto,  
SUM(IF(P.FKClasse = 3 AND (P.FKStatusPolice <> 6 OR P.DateEffective >= ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbHabi,  
SUM(IF(P.FKClasse = 1 AND (P.FKStatusPolice = 6 AND P.DateEffective < ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbAutoProp,  
SUM(IF(P.FKClasse = 3 AND (P.FKStatusPolice = 6 AND P.DateEffective < ADDDATE(NOW(), INTERVAL -6 MONTH)),1,0)) AS NbHabiProp", UpdateRapportCol.SelectColumns)
        ' HAVING keeps clients holding exactly one of the two lines: Auto=1, Habi=0 passes, while
        ' 1+1=2 is dropped. The {0} placeholder stays unfilled in this text.
        UpdateRapportTable.UpdateTable("Orphen", "Polices AS P  
LEFT JOIN Clients AS C  
  ON C.PKClient = P.FKClient  
LEFT JOIN FicheClient AS FC  
  ON FC.PKFicheClient = P.FKFicheClient  
JOIN Genres AS G  
  ON G.PKGenre = P.FKGenre  
left join Employers as E 
  on FC.`FKEmploye` = E.`PKEmployer` 
WHERE FKStatusPolice IN (3,4,6)  
  AND G.Orphelin  
  AND P.FKFicheClient IN (SELECT FKFicheClient FROM Polices AS P JOIN Genres AS G ON G.PKGenre = P.FKGenre WHERE FKStatusPolice IN (3,4,6) AND G.Orphelin  AND {0}) 
GROUP BY P.FKFicheClient  
HAVING (Auto + Habi) = 1;", UpdateRapportCol.Tables)
        UpdateRapportTable.UpdateTable("Orphen", "Date,DateEch,Producteur,Module,Succursale", UpdateRapportCol.UI)
        UpdateRapportTable.UpdateTable("Orphen", "FC.FKEmploye", UpdateRapportCol.ChampFKProdName)

        G_DBConnection.AddColumnToTable("Succursales", "SommaireComptAvecTaxe", "ALTER TABLE `Succursales` ADD COLUMN `SommaireComptAvecTaxe` TINYINT(1) DEFAULT 0 NULL COMMENT 'SommaireComptabilité Avec Taxe dans les cumulatifs';", True, "DATABASE()")

        ' The surrounding % wildcards let either code match anywhere inside CodeIBM.
        G_DBConnection.ExecuteNonQueryDistant("UPDATE DownloadConfig AS DC 
	JOIN CieDetails AS CD ON DC.`FKCieDetail`=CD.`PKCieDetail` 
	JOIN Cies AS C ON CD.`FKCie` = C.`PKCie` 
SET FullCommeNet =0 
WHERE C.`CodeIBM` LIKE '%IBM905PEMB05%' OR C.`CodeIBM` LIKE '%IBM905PAFC10%';")
    End Sub

End Module
