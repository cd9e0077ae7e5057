' Rebuilds the stored query of the "DetailPolPerso" report through two
' UpdateRapportTable.UpdateTable calls on the same report key: one sets the select columns and one
' sets the FROM clause. Together they produce, for each policy with status 3 or 4, a bold header
' row, its vehicle rows, its dwelling location rows and a blank row, all sorted by DlSequence.
Partial Public Module Changement_1_15

    ''' <summary>
    ''' The column list builds DlSequence from the client key, the policy number left-padded to five
    ''' digits, and a trailing row-type digit. For example, client 12 with policy 3 gives 12000030
    ''' for the header row. The other branches use suffix 1 for vehicles, 2 for dwellings and 9 for
    ''' blank rows, so sorting keeps each policy's rows together in that order.
    ''' </summary>
    Private Sub ChangementDavid_1_15_40()
        ' Vu le 4 Août 2016
        ' on modifie la requete du rapport clients de la section Polices Personnelles
        UpdateRapportTable.UpdateTable("DetailPolPerso", "P.FKFicheClient,P.PoliceNum,CONCAT('C',P.FKFicheClient,'P',P.PoliceNum,' - ', IFNULL(C.Prenom,''), ' ', IFNULL(C.Nom,''), ', ', IFNULL(CD.`NomMoyenFR`,'---'),' (',IFNULL(P.`NoPolice`,'---'), '), ', FORMAT(P.`PrimeAnnuel`,2) ,' $ : ',DATE(P.`DateEffective`), ' <--> ', DATE(P.`DateEcheance`) ) AS PutInOneText, 
'' AS Info1, 
'' AS `Info2`, 
'' AS `Info3`, 
CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),0) AS UNSIGNED) AS DlSequence,  
1 AS PutInOne,  
1 AS NeedToBeBold ", UpdateRapportCol.SelectColumns)
        ' The first union branch takes the columns set just above, so every branch must keep the
        ' same nine columns in the same order. The vehicle and dwelling branches join against a
        ' MAX(DlSequence) subquery, so only the latest entry per client and policy appears. Every
        ' WHERE repeats the same {0} placeholder after the status filter.
        UpdateRapportTable.UpdateTable("DetailPolPerso", "Polices AS P 
	LEFT JOIN Clients AS C ON 
		C.`PKClient`= P.`FKClient` 
	LEFT JOIN CieDetails AS CD 
		ON P.`FKCie` = CD.`PKCieDetail` 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT AV.FKFicheClient,AV.NoPolice AS PoliceNum,'' AS PutInOneText,AV.`Marque` AS Info1,VT.`DescFR` AS Info2 ,AV.Annee AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),1) AS UNSIGNED) AS DLSequence, 0 AS PutInOne, 0 AS NeedToBeBold  
FROM `AutoVehicules` AS AV  
	JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS DlSequence FROM `AutoVehicules` GROUP BY FKFicheClient,NoPolice) AS MDlSeq 
		ON AV.`FKFicheClient` = MDlSeq.`FKFicheClient` AND AV.`NoPolice`=MDlSeq.`NoPolice` AND AV.`DlSequence`=MDlSeq.`DlSequence` 
	JOIN Polices AS P ON P.`FKFicheClient`= AV.FKFicheClient AND P.`PoliceNum` = AV.NoPolice 
	LEFT JOIN (SELECT `Code`,DescFR,DescEN FROM EvrorenPublic.CodeCSIO WHERE Groupe='BODCT' GROUP BY `Code`) AS VT 
		ON AV.Type=VT.Code 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT HE.FKFicheClient,HE.NoPolice AS PoliceNum,'' AS PutInOneText,HE.`DescrFormule` AS Info1,HE.`Rue` AS Info2 ,HE.`Ville` AS Info3 ,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),2) AS UNSIGNED) ASDLSequence, 0 AS PutInOne, 0 AS NeedToBeBold  
FROM `HabiEmplacements` AS HE  
	JOIN (SELECT FKFicheClient,NoPolice,MAX(`DlSequence`) AS DlSequence FROM `HabiEmplacements` GROUP BY FKFicheClient,NoPolice) AS MDlSeq 
		ON HE.`FKFicheClient` = MDlSeq.`FKFicheClient` AND HE.`NoPolice`=MDlSeq.`NoPolice` AND HE.`DlSequence`=MDlSeq.`DlSequence` 
	JOIN Polices AS P ON P.`FKFicheClient`= HE.FKFicheClient AND P.`PoliceNum` = HE.NoPolice 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
UNION ALL 
SELECT NULL AS FKFicheClient, NULL AS PoliceNum,'' AS PutInOneText,'' AS Info1,'' AS `Info2`,'' AS `Info3`,CAST(CONCAT(P.FKFicheClient,LPAD(P.PoliceNum,5,0),9) AS UNSIGNED) AS DlSequence, 0 AS PutInOne, 0 AS NeedToBeBold 
FROM Polices AS P 
	LEFT JOIN CieDetails AS CD 
		ON P.`FKCie` = CD.`PKCieDetail` 
WHERE P.`FKStatusPolice` IN (3,4) {0} 
ORDER BY `DlSequence`", UpdateRapportCol.Tables)

    End Sub

End Module
